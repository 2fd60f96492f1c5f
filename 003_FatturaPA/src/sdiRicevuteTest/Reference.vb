' Defines the NotificaEsito file type, request message and WCF client under this namespace, as
' types separate from those in sdiRicevute even though the layout is the same. A
' NotificaEsitoRequest carries an identifier, a file name and file bytes inside one wrapper
' element. The client forwards it over the channel that ClientBase manages and hands back the
' parts of the response. fileSdIBase_Type describes the optional file that comes back together
' with the outcome.
Namespace sdiRicevuteTest

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/ricezione/v1.0/types")>  _
    Public Class fileSdIBase_Type
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private nomeFileField As String

        Private fileField() As Byte

        ''' <summary>
        ''' Order makes XmlSerializer emit NomeFile before File, and both are written without a
        ''' namespace prefix.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property NomeFile() As String
            Get
                Return Me.nomeFileField
            End Get
            Set
                Me.nomeFileField = value
                Me.RaisePropertyChanged("NomeFile")
            End Set
        End Property

        ''' <summary>
        ''' Bytes are sent as Base64, which grows them by a third: 300 bytes become 400 characters.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary", Order:=1)>  _
        Public Property File() As Byte()
            Get
                Return Me.fileField
            End Get
            Set
                ' No equality check comes before the event, so assigning the same array again
                ' still notifies listeners.
                Me.fileField = value
                Me.RaisePropertyChanged("File")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raising the event with no listeners attached does nothing in Visual Basic.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' The fileSdI wrapper element encloses all body members, so the service sees one element
    ''' holding the identifier, the name and the bytes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="fileSdI", WrapperNamespace:="http://www.fatturapa.gov.it/sdi/ws/ricezione/v1.0/types", IsWrapped:=True)>  _
    Public Class NotificaEsitoRequest

        ''' <summary>
        ''' Held as a String although typed xs:integer, so an identifier longer than any .NET
        ''' integer type still fits.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/ricezione/v1.0/types", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>  _
        Public IdentificativoSdI As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/ricezione/v1.0/types", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public NomeFile As String

        ''' <summary>
        ''' The array reference is stored as given, so edits the caller makes after assignment are
        ''' what gets serialized.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/ricezione/v1.0/types", Order:=2),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary")>  _
        Public File() As Byte

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Fills all three body members in one step, keeping the references passed in.
        ''' </summary>
        Public Sub New(ByVal IdentificativoSdI As String, ByVal NomeFile As String, ByVal File() As Byte)
            MyBase.New
            Me.IdentificativoSdI = IdentificativoSdI
            Me.NomeFile = NomeFile
            Me.File = File
        End Sub
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class SdIRiceviNotificaClient
        Inherits System.ServiceModel.ClientBase(Of FatturaPA.sdiRicevuteTest.SdIRiceviNotifica)
        Implements FatturaPA.sdiRicevuteTest.SdIRiceviNotifica

        ''' <summary>
        ''' Takes the binding and address from the configuration entry for this namespace's
        ''' SdIRiceviNotifica contract.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' remoteAddress overrides the configured address, while the binding comes from the named
        ''' entry.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Hidden from IntelliSense. The request goes to the channel unchanged, and channel
        ''' exceptions propagate to the caller.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function NotificaEsito(ByVal request As FatturaPA.sdiRicevuteTest.NotificaEsitoRequest) As FatturaPA.sdiRicevuteTest.NotificaEsitoResponse Implements FatturaPA.sdiRicevuteTest.SdIRiceviNotifica.NotificaEsito
            Return MyBase.Channel.NotificaEsito(request)
        End Function

        ''' <summary>
        ''' Returns the outcome through the function name and the optional returned file through
        ''' ScartoEsito. The cast on the call reaches the interface overload that talks to the
        ''' channel.
        ''' </summary>
        Public Function NotificaEsito(ByVal IdentificativoSdI As String, ByVal NomeFile As String, ByVal File() As Byte, <System.Runtime.InteropServices.OutAttribute()> ByRef ScartoEsito As FatturaPA.sdiRicevuteTest.fileSdIBase_Type) As FatturaPA.sdiRicevuteTest.esitoNotifica_Type
            Dim inValue As FatturaPA.sdiRicevuteTest.NotificaEsitoRequest = New FatturaPA.sdiRicevuteTest.NotificaEsitoRequest()
            inValue.IdentificativoSdI = IdentificativoSdI
            inValue.NomeFile = NomeFile
            inValue.File = File
            Dim retVal As FatturaPA.sdiRicevuteTest.NotificaEsitoResponse = CType(Me, FatturaPA.sdiRicevuteTest.SdIRiceviNotifica).NotificaEsito(inValue)
            ' If the channel call throws, execution never reaches this line and ScartoEsito is
            ' left as the caller set it.
            ScartoEsito = retVal.ScartoEsito
            NotificaEsito = retVal.Esito
        End Function

        ''' <summary>
        ''' The async call takes the message contract directly, so the caller builds the request and
        ''' unpacks Esito and ScartoEsito from the awaited response.
        ''' </summary>
        Public Function NotificaEsitoAsync(ByVal request As FatturaPA.sdiRicevuteTest.NotificaEsitoRequest) As System.Threading.Tasks.Task(Of FatturaPA.sdiRicevuteTest.NotificaEsitoResponse) Implements FatturaPA.sdiRicevuteTest.SdIRiceviNotifica.NotificaEsitoAsync
            Return MyBase.Channel.NotificaEsitoAsync(request)
        End Function
    End Class
End Namespace
