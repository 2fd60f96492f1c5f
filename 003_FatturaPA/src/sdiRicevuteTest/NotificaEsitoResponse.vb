' Missing generated code of the sdiRicevuteTest service reference (SDI SdIRiceviNotifica, public WSDL):
' the reply message of NotificaEsito and its outcome code.
Namespace sdiRicevuteTest

    ''' <summary>
    ''' Same names and values as the esitoNotifica_Type of sdiRicevute but a separate type, so a
    ''' value must be converted between the two namespaces.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/ricezione/v1.0/types")>  _
    Public Enum esitoNotifica_Type
        ''' <summary>
        ''' Value 0, so an unset Esito reads as ES00.
        ''' </summary>
        ES00
        ES01
        ES02
    End Enum

    ''' <summary>
    ''' Wrapped: both body members are read inside one rispostaNotificaEsito element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="rispostaNotificaEsito", WrapperNamespace:="http://www.fatturapa.gov.it/sdi/ws/ricezione/v1.0/types", IsWrapped:=True)>  _
    Public Class NotificaEsitoResponse

        ''' <summary>
        ''' Unqualified: Esito has no namespace of its own; Order 0 puts it first.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/ricezione/v1.0/types", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Esito As FatturaPA.sdiRicevuteTest.esitoNotifica_Type

        ''' <summary>
        ''' Order 1: read after Esito, as this namespace's own fileSdIBase_Type.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/ricezione/v1.0/types", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ScartoEsito As FatturaPA.sdiRicevuteTest.fileSdIBase_Type
    End Class
End Namespace
