' Holds the XML data types and the WCF client for a RiceviFile operation. fileSdIBase_Type carries
' a file name and its bytes outward. rispostaSdIRiceviFile_Type carries the reply: an identifier,
' a receipt time and an optional error. Both types are shaped for XmlSerializer, with a fixed
' element order and unqualified child elements, and every setter raises PropertyChanged so the
' objects can be data-bound. The client wraps a fileSdIBase_Type in a RiceviFileRequest, sends it
' through the channel held by ClientBase and unwraps the reply. These classes are distinct CLR
' types from the same-named ones in SdIRiceviFilePA, and instances cannot be passed between the
' two clients.
Namespace sdiRiceviFileTest

    ''' <summary>
    ''' Elements of this type are written with the schema namespace given in XmlType, so that
    ''' namespace must match the one the service's schema expects.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/trasmissione/v1.0/types")>  _
    Public Class fileSdIBase_Type
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private nomeFileField As String

        ''' <summary>
        ''' The setter stores the caller's array reference without copying it, so later changes to
        ''' that array appear in what gets serialized.
        ''' </summary>
        Private fileField() As Byte

        ''' <summary>
        ''' Order 0 here and Order 1 on File make XmlSerializer write, and expect, NomeFile before
        ''' File.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property NomeFile() As String
            Get
                Return Me.nomeFileField
            End Get
            Set
                ' No comparison with the old value is made, so assigning the same name again still
                ' raises PropertyChanged.
                Me.nomeFileField = value
                Me.RaisePropertyChanged("NomeFile")
            End Set
        End Property

        ''' <summary>
        ''' base64Binary sends the bytes as Base64 text, so a 3-byte array becomes 4 characters. A
        ''' Nothing array writes no element at all.
        ''' </summary>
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
        ''' RaiseEvent does nothing when no handler is attached, so the setters need no subscriber.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fatturapa.gov.it/sdi/ws/trasmissione/v1.0/types")>  _
    Public Class rispostaSdIRiceviFile_Type
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private identificativoSdIField As String

        Private dataOraRicezioneField As Date

        Private erroreField As erroreInvio_Type

        Private erroreFieldSpecified As Boolean

        ''' <summary>
        ''' The identifier is kept as text. On the wire it is typed xs:integer, which has no fixed
        ''' size, so a String avoids any .NET numeric range limit.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer", Order:=0)>  _
        Public Property IdentificativoSdI() As String
            Get
                Return Me.identificativoSdIField
            End Get
            Set
                Me.identificativoSdIField = value
                Me.RaisePropertyChanged("IdentificativoSdI")
            End Set
        End Property

        ''' <summary>
        ''' Date is a value type. If the reply lacks this element, the property stays at
        ''' Date.MinValue, and because it has no Specified partner it is always written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property DataOraRicezione() As Date
            Get
                Return Me.dataOraRicezioneField
            End Get
            Set
                Me.dataOraRicezioneField = value
                Me.RaisePropertyChanged("DataOraRicezione")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property Errore() As erroreInvio_Type
            Get
                Return Me.erroreField
            End Get
            Set
                Me.erroreField = value
                Me.RaisePropertyChanged("Errore")
            End Set
        End Property

        ''' <summary>
        ''' XmlSerializer writes Errore only when this flag is True, and it sets the flag to True
        ''' when it reads an Errore element. Code that fills Errore must also set the flag, and
        ''' readers should test the flag before relying on Errore.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ErroreSpecified() As Boolean
            Get
                Return Me.erroreFieldSpecified
            End Get
            Set
                Me.erroreFieldSpecified = value
                Me.RaisePropertyChanged("ErroreSpecified")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class SdIRiceviFileClient
        Inherits System.ServiceModel.ClientBase(Of FatturaPA.sdiRiceviFileTest.SdIRiceviFile)
        Implements FatturaPA.sdiRiceviFileTest.SdIRiceviFile

        ''' <summary>
        ''' Takes the binding and address from the configuration entry for this namespace's
        ''' SdIRiceviFile contract.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' The string address overrides the configured one. The binding still comes from the named
        ''' entry.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Works without any configuration file, because the binding and address are both supplied
        ''' here.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Hidden from IntelliSense. It hands the request to the channel unchanged, so faults and
        ''' communication exceptions propagate directly.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function sdiRiceviFileTest_SdIRiceviFile_RiceviFile(ByVal request As FatturaPA.sdiRiceviFileTest.RiceviFileRequest) As FatturaPA.sdiRiceviFileTest.RiceviFileResponse Implements FatturaPA.sdiRiceviFileTest.SdIRiceviFile.RiceviFile
            Return MyBase.Channel.RiceviFile(request)
        End Function

        ''' <summary>
        ''' Wraps the file, calls through the interface and returns only rispostaSdIRiceviFile. The
        ''' cast is needed because RiceviFile on this class names this wrapper, not the interface
        ''' member that uses the channel.
        ''' </summary>
        Public Function RiceviFile(ByVal fileSdIAccoglienza As FatturaPA.sdiRiceviFileTest.fileSdIBase_Type) As FatturaPA.sdiRiceviFileTest.rispostaSdIRiceviFile_Type
            Dim inValue As FatturaPA.sdiRiceviFileTest.RiceviFileRequest = New FatturaPA.sdiRiceviFileTest.RiceviFileRequest()
            inValue.fileSdIAccoglienza = fileSdIAccoglienza
            Dim retVal As FatturaPA.sdiRiceviFileTest.RiceviFileResponse = CType(Me, FatturaPA.sdiRiceviFileTest.SdIRiceviFile).RiceviFile(inValue)
            Return retVal.rispostaSdIRiceviFile
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function sdiRiceviFileTest_SdIRiceviFile_RiceviFileAsync(ByVal request As FatturaPA.sdiRiceviFileTest.RiceviFileRequest) As System.Threading.Tasks.Task(Of FatturaPA.sdiRiceviFileTest.RiceviFileResponse) Implements FatturaPA.sdiRiceviFileTest.SdIRiceviFile.RiceviFileAsync
            Return MyBase.Channel.RiceviFileAsync(request)
        End Function

        ''' <summary>
        ''' The task completes with the full RiceviFileResponse rather than the unwrapped reply,
        ''' unlike the synchronous wrapper.
        ''' </summary>
        Public Function RiceviFileAsync(ByVal fileSdIAccoglienza As FatturaPA.sdiRiceviFileTest.fileSdIBase_Type) As System.Threading.Tasks.Task(Of FatturaPA.sdiRiceviFileTest.RiceviFileResponse)
            Dim inValue As FatturaPA.sdiRiceviFileTest.RiceviFileRequest = New FatturaPA.sdiRiceviFileTest.RiceviFileRequest()
            inValue.fileSdIAccoglienza = fileSdIAccoglienza
            Return CType(Me, FatturaPA.sdiRiceviFileTest.SdIRiceviFile).RiceviFileAsync(inValue)
        End Function
    End Class
End Namespace
