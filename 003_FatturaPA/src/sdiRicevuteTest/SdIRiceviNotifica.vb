' Same contract as the sdiRicevute copy, with the same namespace, actions and serializer settings.
' Its own ConfigurationName means clients built on it read a separate endpoint entry from
' configuration. This lets the two copies point at different addresses without changing code.
Option Strict On
Option Explicit On

Imports System
Imports System.Threading.Tasks
Imports System.ServiceModel
Imports System.Xml.Serialization


Namespace sdiRicevuteTest
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.ServiceModel.ServiceContractAttribute(Namespace:="http://www.fatturapa.gov.it/sdi/ws/ricezione/v1.0", ConfigurationName:="sdiRicevuteTest.SdIRiceviNotifica")>  _
    Public Interface SdIRiceviNotifica
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.fatturapa.it/SdIRicezioneNotifiche/NotificaEsito", ReplyAction:="*")>  _
        <System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function NotificaEsito(ByVal request As NotificaEsitoRequest) As NotificaEsitoResponse
        
        ''' <summary>
        ''' Keeping the Action equal to the synchronous one makes the pair one operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.fatturapa.it/SdIRicezioneNotifiche/NotificaEsito", ReplyAction:="*")>  _
        Function NotificaEsitoAsync(ByVal request As NotificaEsitoRequest) As System.Threading.Tasks.Task(Of NotificaEsitoResponse)
    End Interface
End Namespace
