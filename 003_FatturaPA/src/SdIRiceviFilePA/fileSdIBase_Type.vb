' Missing generated code of the SdIRiceviFilePA service reference (SDI SdIRiceviFile, public
' WSDL): the file sent to the SDI and the SDI's reply, as in sdiRiceviFileTest/Reference.vb.
Namespace SdIRiceviFilePA

    ''' <summary>
    ''' Order fixes NomeFile before File on the wire. Unqualified writes both child elements without
    ''' the types namespace, which applies only to the type itself.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/trasmissione/v1.0/types")>  _
    Public Class fileSdIBase_Type

        Private nomeFileField As String

        ''' <summary>
        ''' Raw file bytes, sent as base64 text. The XML therefore carries about four characters for
        ''' every three bytes, so 300 bytes become 400 characters.
        ''' </summary>
        Private fileField() As Byte

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property NomeFile() As String
            Get
                Return Me.nomeFileField
            End Get
            Set
                Me.nomeFileField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary", Order:=1)>  _
        Public Property File() As Byte()
            Get
                Return Me.fileField
            End Get
            Set
                Me.fileField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/trasmissione/v1.0/types")>  _
    Public Class rispostaSdIRiceviFile_Type

        ''' <summary>
        ''' Kept as a String although the schema type is integer. A value with any number of digits
        ''' is held as text and cannot overflow a numeric type.
        ''' </summary>
        Private identificativoSdIField As String

        ''' <summary>
        ''' When the element is absent, this keeps its default, Date.MinValue.
        ''' </summary>
        Private dataOraRicezioneField As Date

        ''' <summary>
        ''' Without a value from the reply, this holds the enum default, EI01, so its meaning
        ''' depends on ErroreSpecified.
        ''' </summary>
        Private erroreField As erroreInvio_Type

        Private erroreFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer", Order:=0)>  _
        Public Property IdentificativoSdI() As String
            Get
                Return Me.identificativoSdIField
            End Get
            Set
                Me.identificativoSdIField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property DataOraRicezione() As Date
            Get
                Return Me.dataOraRicezioneField
            End Get
            Set
                Me.dataOraRicezioneField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property Errore() As erroreInvio_Type
            Get
                Return Me.erroreField
            End Get
            Set
                Me.erroreField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this flag off the wire. XmlSerializer checks it to decide whether to
        ''' write Errore and sets it True when Errore is read, so check ErroreSpecified before
        ''' trusting Errore.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ErroreSpecified() As Boolean
            Get
                Return Me.erroreFieldSpecified
            End Get
            Set
                Me.erroreFieldSpecified = value
            End Set
        End Property
    End Class
End Namespace
