' Client for a WCF service whose one operation, RiceviFile, sends a named file and gets back a
' reply object. A call starts in a convenience method, which wraps a fileSdIBase_Type in a
' RiceviFileRequest. It then passes through the interface implementation, which hands the request
' to the channel owned by ClientBase, and comes back as a RiceviFileResponse. The constructors
' only decide how ClientBase finds its binding and address.
Namespace SdIRiceviFilePA

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class SdIRiceviFileClient
        Inherits System.ServiceModel.ClientBase(Of FatturaPA.SdIRiceviFilePA.SdIRiceviFile)
        Implements FatturaPA.SdIRiceviFilePA.SdIRiceviFile

        ''' <summary>
        ''' ClientBase reads both the binding and the address from the application configuration
        ''' entry for the SdIRiceviFile contract.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' The remoteAddress string replaces the configured address, while the named configuration
        ''' entry still supplies the binding.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Builds the client entirely from the arguments, without reading any configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' The EditorBrowsable setting hides this from IntelliSense. It passes the request to the
        ''' channel as it is, so faults and communication exceptions reach the caller unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SdIRiceviFilePA_SdIRiceviFile_RiceviFile(ByVal request As FatturaPA.SdIRiceviFilePA.RiceviFileRequest) As FatturaPA.SdIRiceviFilePA.RiceviFileResponse Implements FatturaPA.SdIRiceviFilePA.SdIRiceviFile.RiceviFile
            Return MyBase.Channel.RiceviFile(request)
        End Function

        ''' <summary>
        ''' Wraps the caller's file in a new request, calls the interface member and returns only
        ''' the inner reply. A Nothing argument is still wrapped and sent.
        ''' </summary>
        Public Function RiceviFile(ByVal fileSdIAccoglienza As FatturaPA.SdIRiceviFilePA.fileSdIBase_Type) As FatturaPA.SdIRiceviFilePA.rispostaSdIRiceviFile_Type
            Dim inValue As FatturaPA.SdIRiceviFilePA.RiceviFileRequest = New FatturaPA.SdIRiceviFilePA.RiceviFileRequest()
            inValue.fileSdIAccoglienza = fileSdIAccoglienza
            ' The class's own name RiceviFile belongs to this wrapper, so the cast is what reaches
            ' the channel-backed interface member.
            Dim retVal As FatturaPA.SdIRiceviFilePA.RiceviFileResponse = CType(Me, FatturaPA.SdIRiceviFilePA.SdIRiceviFile).RiceviFile(inValue)
            Return retVal.rispostaSdIRiceviFile
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SdIRiceviFilePA_SdIRiceviFile_RiceviFileAsync(ByVal request As FatturaPA.SdIRiceviFilePA.RiceviFileRequest) As System.Threading.Tasks.Task(Of FatturaPA.SdIRiceviFilePA.RiceviFileResponse) Implements FatturaPA.SdIRiceviFilePA.SdIRiceviFile.RiceviFileAsync
            Return MyBase.Channel.RiceviFileAsync(request)
        End Function

        ''' <summary>
        ''' Unlike RiceviFile, the task yields the whole RiceviFileResponse, so callers read
        ''' rispostaSdIRiceviFile themselves after awaiting it.
        ''' </summary>
        Public Function RiceviFileAsync(ByVal fileSdIAccoglienza As FatturaPA.SdIRiceviFilePA.fileSdIBase_Type) As System.Threading.Tasks.Task(Of FatturaPA.SdIRiceviFilePA.RiceviFileResponse)
            Dim inValue As FatturaPA.SdIRiceviFilePA.RiceviFileRequest = New FatturaPA.SdIRiceviFilePA.RiceviFileRequest()
            inValue.fileSdIAccoglienza = fileSdIAccoglienza
            Return CType(Me, FatturaPA.SdIRiceviFilePA.SdIRiceviFile).RiceviFileAsync(inValue)
        End Function
    End Class
End Namespace
