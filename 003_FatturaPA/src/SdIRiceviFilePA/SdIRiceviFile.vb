' Missing generated code of the SdIRiceviFilePA service reference (SDI SdIRiceviFile, public
' WSDL): the service contract that SdIRiceviFileClient implements.
Namespace SdIRiceviFilePA

    ''' <summary>
    ''' ConfigurationName is the contract name an endpoint in the configuration must give for a
    ''' client of this interface to find its binding and address.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/trasmissione/v1.0", ConfigurationName:="SdIRiceviFilePA.SdIRiceviFile")>  _
    Public Interface SdIRiceviFile

        ''' <summary>
        ''' SupportFaults lets SOAP faults in the reply surface as fault exceptions on the client.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.fatturapa.it/SdIRiceviFile/RiceviFile", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function RiceviFile(ByVal request As RiceviFileRequest) As RiceviFileResponse

        ''' <summary>
        ''' It shares RiceviFile's Action, so both forms send the same message. This form returns a
        ''' Task that completes with the reply.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.fatturapa.it/SdIRiceviFile/RiceviFile", ReplyAction:="*")>  _
        Function RiceviFileAsync(ByVal request As RiceviFileRequest) As System.Threading.Tasks.Task(Of RiceviFileResponse)
    End Interface
End Namespace
