' Declares the WCF contract for sending an outcome notification through NotificaEsito, in a
' blocking form and a task-based form that share one SOAP action. Its ConfigurationName ties it to
' an endpoint entry in configuration. The sdiRicevuteTest copy differs only in namespace and in
' that name.
Option Strict On
Option Explicit On

Imports System
Imports System.Threading.Tasks
Imports System.ServiceModel
Imports System.Xml.Serialization


Namespace sdiRicevute
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.ServiceModel.ServiceContractAttribute(Namespace:="http://www.fatturapa.gov.it/sdi/ws/ricezione/v1.0", ConfigurationName:="sdiRicevute.SdIRiceviNotifica")>  _
    Public Interface SdIRiceviNotifica
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.fatturapa.it/SdIRicezioneNotifiche/NotificaEsito", ReplyAction:="*")>  _
        <System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function NotificaEsito(ByVal request As NotificaEsitoRequest) As NotificaEsitoResponse
        
        ''' <summary>
        ''' Same Action as the synchronous method, so WCF maps both to a single operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.fatturapa.it/SdIRicezioneNotifiche/NotificaEsito", ReplyAction:="*")>  _
        Function NotificaEsitoAsync(ByVal request As NotificaEsitoRequest) As System.Threading.Tasks.Task(Of NotificaEsitoResponse)
    End Interface
End Namespace
