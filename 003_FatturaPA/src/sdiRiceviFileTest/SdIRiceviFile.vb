' Declares the WCF service contract for submitting a file through RiceviFile, in a blocking form
' and a task-based form. Both forms use the same SOAP action, so WCF treats them as one operation.
' Messages use XmlSerializer, with fault support.
Option Strict On
Option Explicit On

Imports System
Imports System.Threading.Tasks
Imports System.ServiceModel
Imports System.Xml.Serialization


Namespace sdiRiceviFileTest
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.ServiceModel.ServiceContractAttribute(Namespace:="http://www.fatturapa.gov.it/sdi/ws/trasmissione/v1.0", ConfigurationName:="sdiRiceviFileTest.SdIRiceviFile")>  _
    Public Interface SdIRiceviFile
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.fatturapa.it/SdIRiceviFile/RiceviFile", ReplyAction:="*")>  _
        <System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function RiceviFile(ByVal request As RiceviFileRequest) As RiceviFileResponse
        
        ''' <summary>
        ''' The Action must stay identical to the synchronous method's, or WCF will not pair this
        ''' Task form with it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.fatturapa.it/SdIRiceviFile/RiceviFile", ReplyAction:="*")>  _
        Function RiceviFileAsync(ByVal request As RiceviFileRequest) As System.Threading.Tasks.Task(Of RiceviFileResponse)
    End Interface
End Namespace
