' Client proxy that calls a remote SOAP web service over HTTP, built on SoapHttpClientProtocol.
' Each service operation has three parts: a blocking function that calls Invoke and casts the
' first result, a pair of Async overloads that start InvokeAsync, and a private completion handler
' that turns the base class's callback into a typed public event. The constructor reads the
' endpoint from application settings. The shadowed Url and UseDefaultCredentials properties share
' one flag, so default credentials turned on automatically for a localhost endpoint are dropped
' again when the URL moves to another host. Async results are delivered only through the Completed
' events; if no handler is attached when a call finishes, its result is discarded.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WBFE
    
    ''' <summary>
    ''' The binding attribute names the SOAP binding this proxy follows, and every operation below
    ''' is declared against it. DebuggerStepThrough makes the debugger step over these members
    ''' rather than into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServizioFattElettronicaSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class ServizioFattElettronica
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Cached completion delegate for VerificaLicenzaAsync. It is created on the first async
        ''' call and reused afterwards; the eight fields below serve their own operations in the
        ''' same way.
        ''' </summary>
        Private VerificaLicenzaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CodiceAttivazioneOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AttivaLicenzaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RinnovaLicenzaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PubblicaGUIDClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DisattivazioneLicenzaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private NumeroDisattivazioniOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PubblicaGUIDClienteNewOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RestituisciDatasetOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a caller has assigned UseDefaultCredentials, or once the constructor found a
        ''' non-local URL. While it stays False, the Url setter may switch default credentials off
        ''' again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Example: a setting pointing at localhost on port 8080 counts as local, so
        ''' UseDefaultCredentials becomes True and the flag is left False. A remote host, or
        ''' localhost on port 80, only sets the flag to True and leaves the base default for
        ''' credentials.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Assigned through the shadowed Url property, so the same local/remote check runs here
            ' as for any later change.
            Me.Url = My.MySettings.Default.ElteRo_WBFE_ServizioFattElettronica
            ' Local means host localhost on a port of 1024 or above, as decided by
            ' IsLocalFileSystemWebService.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must come after the line above. Assigning through the shadowed
                ' UseDefaultCredentials property marks the flag True, and resetting it here
                ' records that the choice was automatic, so a later move to a remote URL can undo
                ' it.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting URL pins the flag, so later Url changes never touch the
                ' credentials setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base property so that changing the endpoint can also revoke default
        ''' credentials that were granted automatically.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current URL is local, credentials were never
                ' set explicitly, and the new URL is not local. Moving from localhost port 8080 to
                ' a remote host turns credentials off; moving from localhost 8080 to localhost
                ' 9000 leaves them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the explicit flag stays False;
                    ' assigning Me.UseDefaultCredentials would mark the choice as explicit. Moving
                    ' back to a local URL later does not turn credentials on again, since only the
                    ' constructor does that.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Stored only after the check, because the check compares against the old URL
                ' still held in MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any assignment by a caller, True or False, counts as
        ''' explicit and stops the Url setter from overriding it.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Setting the flag here is what makes the constructor reset it afterwards when it
                ' grants credentials automatically.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised from the matching private completion handler. Because the event is declared
        ''' without custom accessors, VB supplies the hidden VerificaLicenzaCompletedEvent field
        ''' that the handler tests; the events below follow the same pattern.
        ''' </summary>
        Public Event VerificaLicenzaCompleted As VerificaLicenzaCompletedEventHandler
        
        Public Event CodiceAttivazioneCompleted As CodiceAttivazioneCompletedEventHandler
        
        Public Event AttivaLicenzaCompleted As AttivaLicenzaCompletedEventHandler
        
        Public Event RinnovaLicenzaCompleted As RinnovaLicenzaCompletedEventHandler
        
        Public Event PubblicaGUIDClienteCompleted As PubblicaGUIDClienteCompletedEventHandler
        
        Public Event DisattivazioneLicenzaCompleted As DisattivazioneLicenzaCompletedEventHandler
        
        Public Event NumeroDisattivazioniCompleted As NumeroDisattivazioniCompletedEventHandler
        
        Public Event PubblicaGUIDClienteNewCompleted As PubblicaGUIDClienteNewCompletedEventHandler
        
        Public Event RestituisciDatasetCompleted As RestituisciDatasetCompletedEventHandler
        
        ''' <summary>
        ''' Document/literal wrapped SOAP: the request and response are wrapped in elements named
        ''' after the operation, and the first argument is the SOAPAction value the server
        ''' dispatches on.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaLicenza", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaLicenza(ByVal GUID As String) As Boolean
            ' Invoke finds this method's SOAP metadata by the name given and pairs the array with
            ' the method's parameters by position, so the array order must match the signature. It
            ' blocks until the response arrives and throws on a SOAP fault or a transport error.
            Dim results() As Object = Me.Invoke("VerificaLicenza", New Object() {GUID})
            ' Element 0 holds the deserialized return value, typed from this method's declared
            ' return type.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Convenience overload that forwards Nothing as userState, so the Completed event will
        ''' report UserState as Nothing.
        ''' </summary>
        Public Overloads Sub VerificaLicenzaAsync(ByVal GUID As String)
            Me.VerificaLicenzaAsync(GUID, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState travels with the call and comes back in the Completed event, letting one
        ''' handler tell concurrent calls apart and letting CancelAsync name this call.
        ''' </summary>
        Public Overloads Sub VerificaLicenzaAsync(ByVal GUID As String, ByVal userState As Object)
            ' The delegate is built once here and reused for every later call of this operation.
            If (Me.VerificaLicenzaOperationCompleted Is Nothing) Then
                Me.VerificaLicenzaOperationCompleted = AddressOf Me.OnVerificaLicenzaOperationCompleted
            End If
            ' Returns at once. The base class calls the delegate when a response, an error or a
            ' cancellation arrives, on the synchronization context captured at this call, for
            ' example the UI thread in a forms application.
            Me.InvokeAsync("VerificaLicenza", New Object() {GUID}, Me.VerificaLicenzaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' arg is the InvokeCompletedEventArgs built by the base class; its Results array has the
        ''' same layout as the array Invoke returns.
        ''' </summary>
        Private Sub OnVerificaLicenzaOperationCompleted(ByVal arg As Object)
            ' Tests the event's hidden backing field; with no subscriber, the result and any error
            ' are dropped silently.
            If (Not (Me.VerificaLicenzaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are passed on unchanged alongside Results.
                RaiseEvent VerificaLicenzaCompleted(Me, New VerificaLicenzaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern as VerificaLicenza, with two strings sent machine code first, then GUID.
        ''' Swapping them in the array would send each value under the other parameter's element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CodiceAttivazione", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CodiceAttivazione(ByVal CodiceMacchina As String, ByVal GUID As String) As String
            Dim results() As Object = Me.Invoke("CodiceAttivazione", New Object() {CodiceMacchina, GUID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CodiceAttivazioneAsync(ByVal CodiceMacchina As String, ByVal GUID As String)
            Me.CodiceAttivazioneAsync(CodiceMacchina, GUID, Nothing)
        End Sub
        
        Public Overloads Sub CodiceAttivazioneAsync(ByVal CodiceMacchina As String, ByVal GUID As String, ByVal userState As Object)
            If (Me.CodiceAttivazioneOperationCompleted Is Nothing) Then
                Me.CodiceAttivazioneOperationCompleted = AddressOf Me.OnCodiceAttivazioneOperationCompleted
            End If
            Me.InvokeAsync("CodiceAttivazione", New Object() {CodiceMacchina, GUID}, Me.CodiceAttivazioneOperationCompleted, userState)
        End Sub
        
        Private Sub OnCodiceAttivazioneOperationCompleted(ByVal arg As Object)
            If (Not (Me.CodiceAttivazioneCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CodiceAttivazioneCompleted(Me, New CodiceAttivazioneCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The XmlElement attribute sends CodiceAttivazione1 under the element name
        ''' CodiceAttivazione, so the local parameter name differs from the name on the wire without
        ''' changing the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AttivaLicenza", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AttivaLicenza(ByVal CodiceMacchina As String, <System.Xml.Serialization.XmlElementAttribute("CodiceAttivazione")> ByVal CodiceAttivazione1 As String, ByVal GUID As String, ByVal DataAttivazione As Date, ByVal DataScadenza As Date, ByVal Attivazione As Boolean) As Integer
            ' Six values in signature order. The two Date values are value types and are always
            ' sent, and the Integer result comes back as element 0.
            Dim results() As Object = Me.Invoke("AttivaLicenza", New Object() {CodiceMacchina, CodiceAttivazione1, GUID, DataAttivazione, DataScadenza, Attivazione})
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Overload without userState; it forwards Nothing, as the other operations do.
        ''' </summary>
        Public Overloads Sub AttivaLicenzaAsync(ByVal CodiceMacchina As String, ByVal CodiceAttivazione1 As String, ByVal GUID As String, ByVal DataAttivazione As Date, ByVal DataScadenza As Date, ByVal Attivazione As Boolean)
            Me.AttivaLicenzaAsync(CodiceMacchina, CodiceAttivazione1, GUID, DataAttivazione, DataScadenza, Attivazione, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy delegate and InvokeAsync steps as VerificaLicenzaAsync, with the six values in
        ''' the order used by the blocking call.
        ''' </summary>
        Public Overloads Sub AttivaLicenzaAsync(ByVal CodiceMacchina As String, ByVal CodiceAttivazione1 As String, ByVal GUID As String, ByVal DataAttivazione As Date, ByVal DataScadenza As Date, ByVal Attivazione As Boolean, ByVal userState As Object)
            If (Me.AttivaLicenzaOperationCompleted Is Nothing) Then
                Me.AttivaLicenzaOperationCompleted = AddressOf Me.OnAttivaLicenzaOperationCompleted
            End If
            Me.InvokeAsync("AttivaLicenza", New Object() {CodiceMacchina, CodiceAttivazione1, GUID, DataAttivazione, DataScadenza, Attivazione}, Me.AttivaLicenzaOperationCompleted, userState)
        End Sub
        
        Private Sub OnAttivaLicenzaOperationCompleted(ByVal arg As Object)
            If (Not (Me.AttivaLicenzaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AttivaLicenzaCompleted(Me, New AttivaLicenzaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the GUID and a Date and returns the service's Integer result; the async members
        ''' below follow the shared pattern.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RinnovaLicenza", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RinnovaLicenza(ByVal GUID As String, ByVal DataNuovaScadenza As Date) As Integer
            Dim results() As Object = Me.Invoke("RinnovaLicenza", New Object() {GUID, DataNuovaScadenza})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub RinnovaLicenzaAsync(ByVal GUID As String, ByVal DataNuovaScadenza As Date)
            Me.RinnovaLicenzaAsync(GUID, DataNuovaScadenza, Nothing)
        End Sub
        
        Public Overloads Sub RinnovaLicenzaAsync(ByVal GUID As String, ByVal DataNuovaScadenza As Date, ByVal userState As Object)
            If (Me.RinnovaLicenzaOperationCompleted Is Nothing) Then
                Me.RinnovaLicenzaOperationCompleted = AddressOf Me.OnRinnovaLicenzaOperationCompleted
            End If
            Me.InvokeAsync("RinnovaLicenza", New Object() {GUID, DataNuovaScadenza}, Me.RinnovaLicenzaOperationCompleted, userState)
        End Sub
        
        Private Sub OnRinnovaLicenzaOperationCompleted(ByVal arg As Object)
            If (Not (Me.RinnovaLicenzaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RinnovaLicenzaCompleted(Me, New RinnovaLicenzaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends fourteen values in one wrapped request and returns a Boolean. The array in the
        ''' body and the one in the async overload must both keep this exact parameter order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PubblicaGUIDCliente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PubblicaGUIDCliente(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal mLicenza As Boolean, ByVal mMultiAziendale As Boolean, ByVal GG15 As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date) As Boolean
            Dim results() As Object = Me.Invoke("PubblicaGUIDCliente", New Object() {GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, mLicenza, mMultiAziendale, GG15, Disattivato, DataDisattivazione, Annotazione, DataScadenza})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub PubblicaGUIDClienteAsync(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal mLicenza As Boolean, ByVal mMultiAziendale As Boolean, ByVal GG15 As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date)
            Me.PubblicaGUIDClienteAsync(GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, mLicenza, mMultiAziendale, GG15, Disattivato, DataDisattivazione, Annotazione, DataScadenza, Nothing)
        End Sub
        
        Public Overloads Sub PubblicaGUIDClienteAsync(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal mLicenza As Boolean, ByVal mMultiAziendale As Boolean, ByVal GG15 As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date, ByVal userState As Object)
            If (Me.PubblicaGUIDClienteOperationCompleted Is Nothing) Then
                Me.PubblicaGUIDClienteOperationCompleted = AddressOf Me.OnPubblicaGUIDClienteOperationCompleted
            End If
            ' Kept in the same order as the array in PubblicaGUIDCliente, because both are matched
            ' by position to the same parameter list.
            Me.InvokeAsync("PubblicaGUIDCliente", New Object() {GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, mLicenza, mMultiAziendale, GG15, Disattivato, DataDisattivazione, Annotazione, DataScadenza}, Me.PubblicaGUIDClienteOperationCompleted, userState)
        End Sub
        
        Private Sub OnPubblicaGUIDClienteOperationCompleted(ByVal arg As Object)
            If (Not (Me.PubblicaGUIDClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PubblicaGUIDClienteCompleted(Me, New PubblicaGUIDClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Single-GUID operation returning an Integer, with the same sync, async and event layout
        ''' as VerificaLicenza.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DisattivazioneLicenza", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DisattivazioneLicenza(ByVal GUID As String) As Integer
            Dim results() As Object = Me.Invoke("DisattivazioneLicenza", New Object() {GUID})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub DisattivazioneLicenzaAsync(ByVal GUID As String)
            Me.DisattivazioneLicenzaAsync(GUID, Nothing)
        End Sub
        
        Public Overloads Sub DisattivazioneLicenzaAsync(ByVal GUID As String, ByVal userState As Object)
            If (Me.DisattivazioneLicenzaOperationCompleted Is Nothing) Then
                Me.DisattivazioneLicenzaOperationCompleted = AddressOf Me.OnDisattivazioneLicenzaOperationCompleted
            End If
            Me.InvokeAsync("DisattivazioneLicenza", New Object() {GUID}, Me.DisattivazioneLicenzaOperationCompleted, userState)
        End Sub
        
        Private Sub OnDisattivazioneLicenzaOperationCompleted(ByVal arg As Object)
            If (Not (Me.DisattivazioneLicenzaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DisattivazioneLicenzaCompleted(Me, New DisattivazioneLicenzaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Single-GUID operation returning an Integer, shaped like DisattivazioneLicenza but
        ''' dispatched under its own action name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/NumeroDisattivazioni", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function NumeroDisattivazioni(ByVal GUID As String) As Integer
            Dim results() As Object = Me.Invoke("NumeroDisattivazioni", New Object() {GUID})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub NumeroDisattivazioniAsync(ByVal GUID As String)
            Me.NumeroDisattivazioniAsync(GUID, Nothing)
        End Sub
        
        Public Overloads Sub NumeroDisattivazioniAsync(ByVal GUID As String, ByVal userState As Object)
            If (Me.NumeroDisattivazioniOperationCompleted Is Nothing) Then
                Me.NumeroDisattivazioniOperationCompleted = AddressOf Me.OnNumeroDisattivazioniOperationCompleted
            End If
            Me.InvokeAsync("NumeroDisattivazioni", New Object() {GUID}, Me.NumeroDisattivazioniOperationCompleted, userState)
        End Sub
        
        Private Sub OnNumeroDisattivazioniOperationCompleted(ByVal arg As Object)
            If (Not (Me.NumeroDisattivazioniCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent NumeroDisattivazioniCompleted(Me, New NumeroDisattivazioniCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same fourteen values as PubblicaGUIDCliente, plus mPlus as a fifteenth. It is a separate
        ''' operation with its own action, not an overload, so the caller chooses which one the
        ''' server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PubblicaGUIDClienteNew", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PubblicaGUIDClienteNew(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal mLicenza As Boolean, ByVal mMultiAziendale As Boolean, ByVal GG15 As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date, ByVal mPlus As Boolean) As Boolean
            ' mPlus must stay last in the array so it lines up with the last parameter.
            Dim results() As Object = Me.Invoke("PubblicaGUIDClienteNew", New Object() {GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, mLicenza, mMultiAziendale, GG15, Disattivato, DataDisattivazione, Annotazione, DataScadenza, mPlus})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub PubblicaGUIDClienteNewAsync(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal mLicenza As Boolean, ByVal mMultiAziendale As Boolean, ByVal GG15 As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date, ByVal mPlus As Boolean)
            Me.PubblicaGUIDClienteNewAsync(GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, mLicenza, mMultiAziendale, GG15, Disattivato, DataDisattivazione, Annotazione, DataScadenza, mPlus, Nothing)
        End Sub
        
        Public Overloads Sub PubblicaGUIDClienteNewAsync(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal mLicenza As Boolean, ByVal mMultiAziendale As Boolean, ByVal GG15 As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date, ByVal mPlus As Boolean, ByVal userState As Object)
            If (Me.PubblicaGUIDClienteNewOperationCompleted Is Nothing) Then
                Me.PubblicaGUIDClienteNewOperationCompleted = AddressOf Me.OnPubblicaGUIDClienteNewOperationCompleted
            End If
            Me.InvokeAsync("PubblicaGUIDClienteNew", New Object() {GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, mLicenza, mMultiAziendale, GG15, Disattivato, DataDisattivazione, Annotazione, DataScadenza, mPlus}, Me.PubblicaGUIDClienteNewOperationCompleted, userState)
        End Sub
        
        Private Sub OnPubblicaGUIDClienteNewOperationCompleted(ByVal arg As Object)
            If (Not (Me.PubblicaGUIDClienteNewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PubblicaGUIDClienteNewCompleted(Me, New PubblicaGUIDClienteNewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends one string and returns a System.Data.DataSet, which the XML serializer rebuilds
        ''' from the schema and data carried in the response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RestituisciDataset", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RestituisciDataset(ByVal Qry As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("RestituisciDataset", New Object() {Qry})
            ' The cast holds because the declared return type is DataSet, so the deserializer
            ' produced that type for element 0.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RestituisciDatasetAsync(ByVal Qry As String)
            Me.RestituisciDatasetAsync(Qry, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy delegate pattern; the DataSet reaches the caller through
        ''' RestituisciDatasetCompleted rather than as a return value.
        ''' </summary>
        Public Overloads Sub RestituisciDatasetAsync(ByVal Qry As String, ByVal userState As Object)
            If (Me.RestituisciDatasetOperationCompleted Is Nothing) Then
                Me.RestituisciDatasetOperationCompleted = AddressOf Me.OnRestituisciDatasetOperationCompleted
            End If
            Me.InvokeAsync("RestituisciDataset", New Object() {Qry}, Me.RestituisciDatasetOperationCompleted, userState)
        End Sub
        
        Private Sub OnRestituisciDatasetOperationCompleted(ByVal arg As Object)
            If (Not (Me.RestituisciDatasetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RestituisciDatasetCompleted(Me, New RestituisciDatasetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows CancelAsync to expose it on this type. It forwards to the base, which cancels
        ''' the pending call started with the same userState.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL counts as local: the host must be localhost, compared without
        ''' regard to case, and the port must be 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or empty yields False, so an unset URL never triggers default credentials.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Throws UriFormatException for a string that is not an absolute URI, so a malformed
            ' setting makes the constructor or the Url setter fail.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
