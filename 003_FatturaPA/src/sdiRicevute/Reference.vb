' Holds the file type, the request message and the WCF client for a NotificaEsito operation. The
' operation sends an identifier, a file name and file bytes, and gets back an outcome plus an
' optional returned file. The synchronous helper spreads its arguments into a NotificaEsitoRequest
' and calls the channel held by ClientBase. It then splits the NotificaEsitoResponse into a return
' value and a ByRef output. fileSdIBase_Type is the shape of that returned file.
Namespace sdiRicevute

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
        ''' NomeFile is written before File, both unqualified, and File travels as Base64 text. Each
        ''' setter stores its value and raises PropertyChanged without comparing it with the old
        ''' value.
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

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary", Order:=1)>  _
        Public Property File() As Byte()
            Get
                Return Me.fileField
            End Get
            Set
                Me.fileField = value
                Me.RaisePropertyChanged("File")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' With no handler attached, RaiseEvent simply does nothing.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' IsWrapped puts the three body members inside a single fileSdI element in the given
    ''' namespace, instead of sending them as separate top-level body parts.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="fileSdI", WrapperNamespace:="http://www.fatturapa.gov.it/sdi/ws/ricezione/v1.0/types", IsWrapped:=True)>  _
    Public Class NotificaEsitoRequest

        ''' <summary>
        ''' Orders 0 to 2 fix the child sequence as IdentificativoSdI, NomeFile, File. The
        ''' identifier is a String here but is typed xs:integer on the wire.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/ricezione/v1.0/types", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>  _
        Public IdentificativoSdI As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/ricezione/v1.0/types", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public NomeFile As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/ricezione/v1.0/types", Order:=2),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary")>  _
        Public File() As Byte

        ''' <summary>
        ''' Leaves all three members Nothing; they are public fields, so they can be filled
        ''' afterwards.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Stores the given references as they are, so the byte array is not copied.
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
        Inherits System.ServiceModel.ClientBase(Of FatturaPA.sdiRicevute.SdIRiceviNotifica)
        Implements FatturaPA.sdiRicevute.SdIRiceviNotifica

        ''' <summary>
        ''' Reads both binding and address from the configuration entry for the SdIRiceviNotifica
        ''' contract.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Builds the client from code alone, without reading configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Hidden from IntelliSense. It passes the message contract to the channel untouched.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function NotificaEsito(ByVal request As FatturaPA.sdiRicevute.NotificaEsitoRequest) As FatturaPA.sdiRicevute.NotificaEsitoResponse Implements FatturaPA.sdiRicevute.SdIRiceviNotifica.NotificaEsito
            Return MyBase.Channel.NotificaEsito(request)
        End Function

        ''' <summary>
        ''' Flattened form: the caller passes the three fields and receives Esito as the return
        ''' value and ScartoEsito through the ByRef argument. OutAttribute marks that argument as
        ''' output-only for other .NET languages.
        ''' </summary>
        Public Function NotificaEsito(ByVal IdentificativoSdI As String, ByVal NomeFile As String, ByVal File() As Byte, <System.Runtime.InteropServices.OutAttribute()> ByRef ScartoEsito As FatturaPA.sdiRicevute.fileSdIBase_Type) As FatturaPA.sdiRicevute.esitoNotifica_Type
            Dim inValue As FatturaPA.sdiRicevute.NotificaEsitoRequest = New FatturaPA.sdiRicevute.NotificaEsitoRequest()
            inValue.IdentificativoSdI = IdentificativoSdI
            inValue.NomeFile = NomeFile
            inValue.File = File
            ' The cast selects the interface overload that takes a NotificaEsitoRequest. If this
            ' call throws, ScartoEsito keeps whatever the caller passed in.
            Dim retVal As FatturaPA.sdiRicevute.NotificaEsitoResponse = CType(Me, FatturaPA.sdiRicevute.SdIRiceviNotifica).NotificaEsito(inValue)
            ' Assigned even when the response holds Nothing, so after a successful call the
            ' caller's previous value is always replaced.
            ScartoEsito = retVal.ScartoEsito
            NotificaEsito = retVal.Esito
        End Function

        ''' <summary>
        ''' The async call takes only the message-contract form, so callers build the
        ''' NotificaEsitoRequest themselves and read Esito and ScartoEsito from the awaited
        ''' response.
        ''' </summary>
        Public Function NotificaEsitoAsync(ByVal request As FatturaPA.sdiRicevute.NotificaEsitoRequest) As System.Threading.Tasks.Task(Of FatturaPA.sdiRicevute.NotificaEsitoResponse) Implements FatturaPA.sdiRicevute.SdIRiceviNotifica.NotificaEsitoAsync
            Return MyBase.Channel.NotificaEsitoAsync(request)
        End Function
    End Class
End Namespace
