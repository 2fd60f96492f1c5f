' Acts as a SOAP client proxy for the RiceviFile operation, which uploads a byte array with seven
' string arguments and returns a string. The constructor reads the endpoint from application
' settings. Invoke performs blocking calls, while InvokeAsync runs calls in the background and
' reports through a cached callback that raises RiceviFileCompleted with typed arguments. Shadowed
' Url and UseDefaultCredentials properties turn default credentials on for a localhost endpoint on
' port 1024 or above. They turn them off again when the URL moves away from localhost, as long as
' the caller never set them.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace SdIRiceviFileMA2
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SdIRiceviFileMASoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class SdIRiceviFileMA
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Built lazily by the first asynchronous call and shared by every later one.
        ''' </summary>
        Private RiceviFileOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were chosen automatically for a local endpoint; in
        ''' that state a move to a non-local Url clears them.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.FatturaPA_SdIRiceviFileMA2_SdIRiceviFileMA
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Assigning through the shadowed property sets the flag True, which is why the
                ' following line resets it to False; reversing the order would leave the
                ' credentials fixed for good.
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
                ' Example: the old URL is localhost on port 5000, the flag is False and the new
                ' URL is remote, so default credentials are turned off. A new localhost URL on
                ' port 1024 or above, or an explicit caller choice, leaves them unchanged.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Goes through the base property so the flag is not marked as an explicit
                    ' choice.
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
                ' Once the caller assigns a value here, Url changes stop adjusting credentials.
                Me.useDefaultCredentialsSetExplicitly = True
            End Set
        End Property
        
        Public Event RiceviFileCompleted As RiceviFileCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RiceviFile", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RiceviFile(ByVal mPassword As String, ByVal mGuid As String, ByVal mPartitaIVA As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal FileB() As Byte, ByVal mCodiceDest As String, ByVal mPivaCessionario As String, ByVal Versione As String, ByVal NomeFile As String) As String
            ' The object array must list arguments in the declared parameter order because
            ' serialization matches them by position; FileB travels as base64. The reply's first
            ' value is cast to String.
            Dim results() As Object = Me.Invoke("RiceviFile", New Object() {mPassword, mGuid, mPartitaIVA, FileB, mCodiceDest, mPivaCessionario, Versione, NomeFile})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RiceviFileAsync(ByVal mPassword As String, ByVal mGuid As String, ByVal mPartitaIVA As String, ByVal FileB() As Byte, ByVal mCodiceDest As String, ByVal mPivaCessionario As String, ByVal Versione As String, ByVal NomeFile As String)
            Me.RiceviFileAsync(mPassword, mGuid, mPartitaIVA, FileB, mCodiceDest, mPivaCessionario, Versione, NomeFile, Nothing)
        End Sub
        
        Public Overloads Sub RiceviFileAsync(ByVal mPassword As String, ByVal mGuid As String, ByVal mPartitaIVA As String, ByVal FileB() As Byte, ByVal mCodiceDest As String, ByVal mPivaCessionario As String, ByVal Versione As String, ByVal NomeFile As String, ByVal userState As Object)
            ' The delegate is created only once and then reused.
            If (Me.RiceviFileOperationCompleted Is Nothing) Then
                Me.RiceviFileOperationCompleted = AddressOf Me.OnRiceviFileOperationCompleted
            End If
            ' userState comes back in the completion arguments and identifies the call to
            ' CancelAsync.
            Me.InvokeAsync("RiceviFile", New Object() {mPassword, mGuid, mPartitaIVA, FileB, mCodiceDest, mPivaCessionario, Versione, NomeFile}, Me.RiceviFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnRiceviFileOperationCompleted(ByVal arg As Object)
            ' Checks the event's backing delegate; if nothing is subscribed, the result and any
            ' error are silently discarded.
            If (Not (Me.RiceviFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RiceviFileCompleted(Me, New RiceviFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Only the pending call that was started with this userState is cancelled; its handler
        ''' gets Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' An empty or Nothing URL counts as non-local. Otherwise the string is parsed with New
        ''' Uri, which throws UriFormatException on malformed or relative input.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both conditions must hold: port 1024 or above and the host localhost in any letter
            ' case. Default ports such as 80 or 443 therefore never qualify.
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
        ''' Stores the reply array for Result and hands error, cancellation and user state to the
        ''' base class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Reading this on a failed or cancelled call throws; otherwise it returns the first reply
        ''' value as String.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
