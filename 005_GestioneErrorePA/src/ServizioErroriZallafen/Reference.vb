' Wraps one SOAP operation, SendMailServizioErroriZallaFen, as a client class over
' SoapHttpClientProtocol. The operation takes a password and an error text and returns a Boolean.
' The synchronous method blocks on Invoke. The Async overloads call InvokeAsync and route
' completion through a cached callback, which raises the Completed event with a typed args object
' whose Result rethrows any failure. The constructor reads the endpoint from application settings,
' and the Url and UseDefaultCredentials overrides share a flag so that automatically enabled
' credentials are switched off again when the URL leaves localhost.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServizioErroriZallafen
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServizioErroriZallaFenSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class ServizioErroriZallaFen
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first asynchronous call and reused afterwards, so every InvokeAsync for
        ''' this operation completes through the same handler.
        ''' </summary>
        Private SendMailServizioErroriZallaFenOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor enabled default credentials by itself for a localhost
        ''' URL; any assignment through UseDefaultCredentials sets it to true, and the Url setter
        ''' then leaves credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.GestioneErrorePA_ServizioErroriZallafen_ServizioErroriZallaFen
            ' A localhost endpoint on port 1024 or above gets the current user's credentials
            ' automatically, and the flag stays false to mark that choice as automatic.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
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
                ' Credentials are dropped only when all three conditions hold: the old URL was
                ' local, they were enabled automatically, and the new URL is not local. For
                ' example, moving from localhost port 8080 to another host clears them, while an
                ' explicit earlier setting is kept.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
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
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event SendMailServizioErroriZallaFenCompleted As SendMailServizioErroriZallaFenCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendMailServizioErroriZallaFen", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendMailServizioErroriZallaFen(ByVal PasswordDiAccessoAlServizio As String, ByVal TestoErrore As String) As Boolean
            ' Invoke sends the two arguments as the wrapped request and returns the response
            ' parts, with the Boolean return value as the first element.
            Dim results() As Object = Me.Invoke("SendMailServizioErroriZallaFen", New Object() {PasswordDiAccessoAlServizio, TestoErrore})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SendMailServizioErroriZallaFenAsync(ByVal PasswordDiAccessoAlServizio As String, ByVal TestoErrore As String)
            Me.SendMailServizioErroriZallaFenAsync(PasswordDiAccessoAlServizio, TestoErrore, Nothing)
        End Sub
        
        Public Overloads Sub SendMailServizioErroriZallaFenAsync(ByVal PasswordDiAccessoAlServizio As String, ByVal TestoErrore As String, ByVal userState As Object)
            If (Me.SendMailServizioErroriZallaFenOperationCompleted Is Nothing) Then
                Me.SendMailServizioErroriZallaFenOperationCompleted = AddressOf Me.OnSendMailServizioErroriZallaFenOperationCompleted
            End If
            Me.InvokeAsync("SendMailServizioErroriZallaFen", New Object() {PasswordDiAccessoAlServizio, TestoErrore}, Me.SendMailServizioErroriZallaFenOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendMailServizioErroriZallaFenOperationCompleted(ByVal arg As Object)
            ' The args object is built only when a handler is attached; otherwise the completion
            ' is ignored.
            If (Not (Me.SendMailServizioErroriZallaFenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendMailServizioErroriZallaFenCompleted(Me, New SendMailServizioErroriZallaFenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' True only for host localhost, in any letter case, on a port of 1024 or more: localhost
        ''' on port 8080 gives true, while localhost on default port 80 gives false. Null or empty
        ''' gives false, and a string that is not an absolute URI makes the Uri constructor throw.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SendMailServizioErroriZallaFenCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws the stored error, or a cancellation exception, before the results array
                ' is read, because after a failed or cancelled call it holds no usable value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub SendMailServizioErroriZallaFenCompletedEventHandler(ByVal sender As Object, ByVal e As SendMailServizioErroriZallaFenCompletedEventArgs)
    
End Namespace
