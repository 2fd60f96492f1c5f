' Acts as a SOAP client proxy for one operation, RiceviFile, which sends a byte array plus seven
' string arguments and returns a string. The constructor takes the endpoint from application
' settings. Calls go either synchronously through Invoke or asynchronously through InvokeAsync,
' and async completion is routed through a cached callback to the RiceviFileCompleted event as
' typed event arguments. Url and UseDefaultCredentials are shadowed so that default credentials
' are switched on for a localhost endpoint on a port of 1024 or above. They are switched off again
' when the URL moves to a remote endpoint, unless the caller chose them explicitly.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace SdIRiceviFileMA
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SdIRiceviFileMASoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class SdIRiceviFileMA
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first asynchronous call and reused, so all pending calls share one
        ''' delegate to OnRiceviFileOperationCompleted.
        ''' </summary>
        Private RiceviFileOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' While False, moving Url from a local to a non-local endpoint turns default credentials
        ''' off. It becomes True once the caller assigns UseDefaultCredentials or the configured
        ''' endpoint is not local.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.FatturaPA_SdIRiceviFileMA_SdIRiceviFileMA
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' The shadowed setter marks the flag True, so the next line must come after it to
                ' record that this choice was automatic. Swapping the two lines would stop the Url
                ' setter from ever clearing the credentials.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: with the current URL on localhost port 8080, the flag False and a new
                ' URL on another host, credentials are switched off. If the new URL is also
                ' localhost at port 1024 or above, or the caller set UseDefaultCredentials, they
                ' are left as they are.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the flag stays False and later URL
                    ' changes are still handled automatically.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment, True or False, fixes the choice so later Url changes no longer
                ' alter it.
                Me.useDefaultCredentialsSetExplicitly = True
            End Set
        End Property
        
        Public Event RiceviFileCompleted As RiceviFileCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RiceviFile", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RiceviFile(ByVal mPassword As String, ByVal mGuid As String, ByVal mPartitaIVA As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal FileB() As Byte, ByVal mCodiceDest As String, ByVal mPivaCessionario As String, ByVal Versione As String, ByVal NomeFile As String) As String
            ' Arguments are passed by position and must match this method's parameter order for
            ' serialization; the XmlElement attribute sends FileB as base64 text. The first
            ' returned value is cast to String.
            Dim results() As Object = Me.Invoke("RiceviFile", New Object() {mPassword, mGuid, mPartitaIVA, FileB, mCodiceDest, mPivaCessionario, Versione, NomeFile})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RiceviFileAsync(ByVal mPassword As String, ByVal mGuid As String, ByVal mPartitaIVA As String, ByVal FileB() As Byte, ByVal mCodiceDest As String, ByVal mPivaCessionario As String, ByVal Versione As String, ByVal NomeFile As String)
            Me.RiceviFileAsync(mPassword, mGuid, mPartitaIVA, FileB, mCodiceDest, mPivaCessionario, Versione, NomeFile, Nothing)
        End Sub
        
        Public Overloads Sub RiceviFileAsync(ByVal mPassword As String, ByVal mGuid As String, ByVal mPartitaIVA As String, ByVal FileB() As Byte, ByVal mCodiceDest As String, ByVal mPivaCessionario As String, ByVal Versione As String, ByVal NomeFile As String, ByVal userState As Object)
            ' The delegate is built once and then reused for every later call.
            If (Me.RiceviFileOperationCompleted Is Nothing) Then
                Me.RiceviFileOperationCompleted = AddressOf Me.OnRiceviFileOperationCompleted
            End If
            ' userState is returned in the event arguments and is the key CancelAsync uses to find
            ' this call.
            Me.InvokeAsync("RiceviFile", New Object() {mPassword, mGuid, mPartitaIVA, FileB, mCodiceDest, mPivaCessionario, Versione, NomeFile}, Me.RiceviFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnRiceviFileOperationCompleted(ByVal arg As Object)
            ' RiceviFileCompletedEvent is the event's backing delegate. With no handlers attached,
            ' the outcome, including any error, is dropped without notice.
            If (Not (Me.RiceviFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RiceviFileCompleted(Me, New RiceviFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending call started with the same userState; its handler then sees
        ''' Cancelled set, and Result throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Nothing returns False before any parsing. New Uri throws UriFormatException for a
        ''' relative or malformed string, and that exception propagates to the constructor or the
        ''' Url setter.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' A URL without an explicit port takes the scheme default, 80 for http, so a plain
            ' localhost URL fails this test; the host comparison ignores case.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return True
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub RiceviFileCompletedEventHandler(ByVal sender As Object, ByVal e As RiceviFileCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RiceviFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Wraps the outcome of one asynchronous RiceviFile call; the array is kept for Result, and
        ''' the rest goes to the base class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Throws if the call failed or was cancelled; otherwise returns the first element as
        ''' String, or Nothing when that element is Nothing.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
