' Missing generated code of the SdIRiceviFilePA service reference (SDI SdIRiceviFile, public WSDL):
' the request and reply messages of RiceviFile and the error code of the reply.
Namespace SdIRiceviFilePA

    ''' <summary>
    ''' XmlSerializer writes and reads each member by its name, so renaming a member changes the
    ''' value on the wire. The underlying numbers follow declaration order starting at 0, so the
    ''' first member is the enum's default.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/trasmissione/v1.0/types")>  _
    Public Enum erroreInvio_Type
        EI01
        EI02
        EI03
    End Enum

    ''' <summary>
    ''' IsWrapped False puts fileSdIAccoglienza directly into the SOAP body with no wrapper element
    ''' around it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>  _
    Public Class RiceviFileRequest

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/trasmissione/v1.0/types", Order:=0)>  _
        Public fileSdIAccoglienza As FatturaPA.SdIRiceviFilePA.fileSdIBase_Type
    End Class

    ''' <summary>
    ''' The reply is unwrapped in the same way: the body holds only rispostaSdIRiceviFile.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>  _
    Public Class RiceviFileResponse

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/trasmissione/v1.0/types", Order:=0)>  _
        Public rispostaSdIRiceviFile As FatturaPA.SdIRiceviFilePA.rispostaSdIRiceviFile_Type
    End Class
End Namespace
