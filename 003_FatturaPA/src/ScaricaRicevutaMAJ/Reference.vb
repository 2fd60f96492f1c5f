Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ScaricaRicevutaMAJ
    
    ''' <summary>
    ''' HTTP SOAP client for the service. The synchronous methods block the calling thread until the
    ''' reply arrives or Timeout expires, which is 100,000 ms unless changed. The ...Async methods
    ''' return at once and report through the matching ...Completed event. That event runs on the
    ''' context that started the call, so in Windows Forms it arrives on the UI thread.
    ''' DebuggerStepThrough makes the debugger step over every member here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ScaricaRicevutaMASoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class ScaricaRicevutaMA
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One cached completion callback per operation. Each field is filled lazily by its
        ''' ...Async method and stays Nothing until the first asynchronous call.
        ''' </summary>
        Private ControlloDatiOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Each of these fields holds a delegate bound to its own On...OperationCompleted method. A
        ''' completion is therefore routed only to the event of the operation that started it, never
        ''' to another operation's event.
        ''' </summary>
        Private RestituisciRicevutaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RestituisciRicevutaAlfaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ControlloRicevutaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ControlloAutorizzazioniInvioOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvaLOGOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvaLOGXMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvaLOGXMLNEWOperationCompleted As System.Threading.SendOrPostCallback
        
        Private WLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvaGUIDPIVAOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LeggiGUIDPIVAOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaFattureACQOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaFattureACQNEWOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaFattureACQV3OperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaFattureACQDEVOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SpostaFileACQOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaPartitaIVAGuidOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ElencoFattureOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RiapriFattureAcqOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ContaFattureACQOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ContaFattureACQDEVOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TestBooleanoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ElencoGIUDPIVAOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaRicevuteVenOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AttivaAlertOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AttivaAlertV2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaAlertOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Each operation has the same set of pieces: a field here, an event, a synchronous method,
        ''' two ...Async overloads and a private handler. All of them are matched by name, so adding
        ''' or renaming an operation means changing every piece.
        ''' </summary>
        Private ScaricaMTOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This flag stays False only while the constructor's automatic choice of default
        ''' credentials for a local endpoint is in force. It becomes True when the endpoint is
        ''' remote at construction, or as soon as any value is assigned to UseDefaultCredentials
        ''' through this class.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The credential setup runs once, here. The endpoint comes from the application settings,
        ''' and the local-or-remote test below then sets UseDefaultCredentials and the explicit flag
        ''' together. Any later endpoint change goes through the Url setter, and that setter reads
        ''' the flag set here to decide whether to switch default credentials off.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs first. Timeout, Url and the credential settings therefore
            ' hold their base defaults before this constructor assigns anything.
            MyBase.New
            ' Assigned through the shadowed Url property, so the credential rule in its setter
            ' already applies to the configured endpoint.
            Me.Url = My.MySettings.Default.FatturaPA_ScaricaRicevutaMAJ_ScaricaRicevutaMA
            ' A local endpoint gets the current Windows credentials by default. The flag stays
            ' False so that a later move to a remote URL removes them again.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed property, so it also sets the explicit
                ' flag to True. That side effect is why the next line has to put the flag back.
                Me.UseDefaultCredentials = true
                ' This line must come after the one above. In the reverse order the flag would end
                ' up True, and a later switch to a remote URL would keep sending the current
                ' Windows credentials.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a remote endpoint the credential setting is left to the caller, and no later
                ' URL change alters it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This property uses Shadows, not Overrides, so the credential logic runs only when Url is
        ''' reached through a ScaricaRicevutaMA reference. Setting Url through a
        ''' SoapHttpClientProtocol variable skips it.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' The getter reads straight from the base and has no side effects. It also returns
                ' a URL that was assigned through a base-class reference, even though that
                ' assignment bypassed the setter below.
                Return MyBase.Url
            End Get
            Set
                ' Example: a client built with a localhost URL on port 8080 starts with default
                ' credentials on and the flag False. Assigning a URL on another host makes all
                ' three tests true, so the credentials are switched off. Assigning a localhost URL
                ' on port 8081 fails the third test, so they stay on. Nothing in this setter turns
                ' them back on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Written through MyBase so this automatic change is not recorded as an
                    ' explicit choice by the caller.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new URL is stored only after the test, because the test must read the old
                ' value from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Also Shadows. An assignment made through a base-class reference does not set the
        ''' explicit flag, so a later URL change can still turn default credentials off.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' As with Url, the getter only reads the base value. The extra behaviour lives in
                ' the setter.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base value is what requests actually use. The flag written below affects
                ' only the Url setter's automatic reset, not the credentials that are sent.
                MyBase.UseDefaultCredentials = value
                ' Any assignment, even of the value already in place, counts as explicit and
                ' disables the automatic switch in the Url setter.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each event is raised only from the matching On...OperationCompleted method, after an
        ''' ...Async call finishes, fails or is cancelled.
        ''' </summary>
        Public Event ControlloDatiCompleted As ControlloDatiCompletedEventHandler
        
        ''' <summary>
        ''' A handler attached here receives only RestituisciRicevuta completions. The Alfa variant
        ''' raises its own RestituisciRicevutaAlfaCompleted event instead.
        ''' </summary>
        Public Event RestituisciRicevutaCompleted As RestituisciRicevutaCompletedEventHandler
        
        Public Event RestituisciRicevutaAlfaCompleted As RestituisciRicevutaAlfaCompletedEventHandler
        
        Public Event ControlloRicevutaCompleted As ControlloRicevutaCompletedEventHandler
        
        Public Event ControlloAutorizzazioniInvioCompleted As ControlloAutorizzazioniInvioCompletedEventHandler
        
        Public Event SalvaLOGCompleted As SalvaLOGCompletedEventHandler
        
        Public Event SalvaLOGXMLCompleted As SalvaLOGXMLCompletedEventHandler
        
        Public Event SalvaLOGXMLNEWCompleted As SalvaLOGXMLNEWCompletedEventHandler
        
        Public Event WLCompleted As WLCompletedEventHandler
        
        Public Event SalvaGUIDPIVACompleted As SalvaGUIDPIVACompletedEventHandler
        
        Public Event LeggiGUIDPIVACompleted As LeggiGUIDPIVACompletedEventHandler
        
        ''' <summary>
        ''' The four VerificaFattureACQ variants each have a separate event. A handler on this one
        ''' does not see completions of the NEW, V3 or DEV calls.
        ''' </summary>
        Public Event VerificaFattureACQCompleted As VerificaFattureACQCompletedEventHandler
        
        Public Event VerificaFattureACQNEWCompleted As VerificaFattureACQNEWCompletedEventHandler
        
        Public Event VerificaFattureACQV3Completed As VerificaFattureACQV3CompletedEventHandler
        
        Public Event VerificaFattureACQDEVCompleted As VerificaFattureACQDEVCompletedEventHandler
        
        Public Event SpostaFileACQCompleted As SpostaFileACQCompletedEventHandler
        
        Public Event VerificaPartitaIVAGuidCompleted As VerificaPartitaIVAGuidCompletedEventHandler
        
        Public Event ElencoFattureCompleted As ElencoFattureCompletedEventHandler
        
        Public Event RiapriFattureAcqCompleted As RiapriFattureAcqCompletedEventHandler
        
        Public Event ContaFattureACQCompleted As ContaFattureACQCompletedEventHandler
        
        Public Event ContaFattureACQDEVCompleted As ContaFattureACQDEVCompletedEventHandler
        
        Public Event TestBooleanoCompleted As TestBooleanoCompletedEventHandler
        
        Public Event ElencoGIUDPIVACompleted As ElencoGIUDPIVACompletedEventHandler
        
        Public Event VerificaRicevuteVenCompleted As VerificaRicevuteVenCompletedEventHandler
        
        Public Event AttivaAlertCompleted As AttivaAlertCompletedEventHandler
        
        Public Event AttivaAlertV2Completed As AttivaAlertV2CompletedEventHandler
        
        Public Event VerificaAlertCompleted As VerificaAlertCompletedEventHandler
        
        ''' <summary>
        ''' Handlers are called in the order they were attached. If no handler is attached, the
        ''' matching ...Async call still goes to the service.
        ''' </summary>
        Public Event ScaricaMTCompleted As ScaricaMTCompletedEventHandler
        
        ''' <summary>
        ''' Document/literal wrapped operation: each parameter name becomes the XML element name on
        ''' the wire. Renaming a parameter, even fixing its spelling, changes the request the server
        ''' receives. The action URI and namespaces must match the service exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ControlloDati", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ControlloDati(ByVal Credenziali As String, ByVal PIVA As String) As String
            ' The string passed to Invoke must equal the name of this method, because the call's
            ' serialization metadata is looked up by that name. The array must list the arguments
            ' in the same order as the parameters. A SOAP fault or transport error is thrown from
            ' here to the caller.
            Dim results() As Object = Me.Invoke("ControlloDati", New Object() {Credenziali, PIVA})
            ' The first element of results is the return value. If it is Nothing, CType yields
            ' Nothing rather than throwing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards with Nothing as userState. The completion event then carries no
        ''' state that tells this call apart from other ControlloDati calls.
        ''' </summary>
        Public Overloads Sub ControlloDatiAsync(ByVal Credenziali As String, ByVal PIVA As String)
            Me.ControlloDatiAsync(Credenziali, PIVA, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState passed here comes back unchanged as UserState in the completion event. It
        ''' is also the key that CancelAsync uses to find this call.
        ''' </summary>
        Public Overloads Sub ControlloDatiAsync(ByVal Credenziali As String, ByVal PIVA As String, ByVal userState As Object)
            ' The callback delegate is created once, on the first async call, and reused for every
            ' later call of this operation.
            If (Me.ControlloDatiOperationCompleted Is Nothing) Then
                ' The delegate is bound to this instance. Completions are therefore handled by the
                ' client that started the call, never by another ScaricaRicevutaMA object.
                Me.ControlloDatiOperationCompleted = AddressOf Me.OnControlloDatiOperationCompleted
            End If
            ' The async path reuses the serialization metadata of the synchronous ControlloDati
            ' method by name, so the array order must match its parameters. A non-Nothing
            ' userState must differ from that of every call still running on this instance.
            Me.InvokeAsync("ControlloDati", New Object() {Credenziali, PIVA}, Me.ControlloDatiOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This handler is called through the SendOrPostCallback given to InvokeAsync, and arg
        ''' holds the InvokeCompletedEventArgs for that call. It is the only place that raises
        ''' ControlloDatiCompleted.
        ''' </summary>
        Private Sub OnControlloDatiOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the result and any error of the async call are discarded
            ' without notice.
            If (Not (Me.ControlloDatiCompletedEvent) Is Nothing) Then
                ' The cast relies on arg coming from InvokeAsync. The callback field is private
                ' and is passed nowhere else, so no other type reaches this line.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are passed through unchanged, so a failed call
                ' still raises the event, with Error set.
                RaiseEvent ControlloDatiCompleted(Me, New ControlloDatiCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The SOAPAction header carries this action URI, and the request wrapper element takes the
        ''' method name. RestituisciRicevuta must keep this name for both the element and the Invoke
        ''' lookup to match.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RestituisciRicevuta", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RestituisciRicevuta(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvio As Long, ByVal SiglaRicevuta As String) As String
            ' The five values go out in declared order. DataDoc is written as an xsd:dateTime
            ' whose Kind decides whether an offset or Z follows it, and the Long progressive is
            ' written as decimal text, so 42 becomes 42.
            Dim results() As Object = Me.Invoke("RestituisciRicevuta", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvio, SiglaRicevuta})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards with Nothing as userState. Use the six-argument overload when
        ''' several receipt requests may be pending at once and the handler has to tell them apart.
        ''' </summary>
        Public Overloads Sub RestituisciRicevutaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvio As Long, ByVal SiglaRicevuta As String)
            Me.RestituisciRicevutaAsync(Credenziali, IDCodice, DataDoc, ProgressivioInvio, SiglaRicevuta, Nothing)
        End Sub
        
        ''' <summary>
        ''' DataDoc and ProgressivioInvio are value types, so each is boxed as a copy into the
        ''' Object array. Changing the caller's variables after this call does not alter the request
        ''' already queued.
        ''' </summary>
        Public Overloads Sub RestituisciRicevutaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvio As Long, ByVal SiglaRicevuta As String, ByVal userState As Object)
            If (Me.RestituisciRicevutaOperationCompleted Is Nothing) Then
                Me.RestituisciRicevutaOperationCompleted = AddressOf Me.OnRestituisciRicevutaOperationCompleted
            End If
            ' The method returns once the request is queued. The receipt text arrives only through
            ' RestituisciRicevutaCompleted, on the context captured when this call was made.
            Me.InvokeAsync("RestituisciRicevuta", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvio, SiglaRicevuta}, Me.RestituisciRicevutaOperationCompleted, userState)
        End Sub
        
        Private Sub OnRestituisciRicevutaOperationCompleted(ByVal arg As Object)
            If (Not (Me.RestituisciRicevutaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A fault from the service is not thrown at this point. It arrives in the Error
                ' property of the event arguments, so a handler must check Error before it uses
                ' the result.
                RaiseEvent RestituisciRicevutaCompleted(Me, New RestituisciRicevutaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same request as RestituisciRicevuta except the progressive is sent as a String, in an
        ''' element with its own name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RestituisciRicevutaAlfa", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RestituisciRicevutaAlfa(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvioAlfa As String, ByVal SiglaRicevuta As String) As String
            ' This call is identical to RestituisciRicevuta apart from the fourth value. A String
            ' progressive keeps its text exactly, leading zeros and letters included: 00042 stays
            ' 00042, whereas the Long form would send 42.
            Dim results() As Object = Me.Invoke("RestituisciRicevutaAlfa", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvioAlfa, SiglaRicevuta})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards with Nothing as userState, so completions of this overload carry
        ''' no way to tell one call from another.
        ''' </summary>
        Public Overloads Sub RestituisciRicevutaAlfaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvioAlfa As String, ByVal SiglaRicevuta As String)
            Me.RestituisciRicevutaAlfaAsync(Credenziali, IDCodice, DataDoc, ProgressivioInvioAlfa, SiglaRicevuta, Nothing)
        End Sub
        
        Public Overloads Sub RestituisciRicevutaAlfaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvioAlfa As String, ByVal SiglaRicevuta As String, ByVal userState As Object)
            If (Me.RestituisciRicevutaAlfaOperationCompleted Is Nothing) Then
                Me.RestituisciRicevutaAlfaOperationCompleted = AddressOf Me.OnRestituisciRicevutaAlfaOperationCompleted
            End If
            ' The name string must include the Alfa suffix. With the plain name, InvokeAsync would
            ' apply the metadata of the Long variant to these arguments.
            Me.InvokeAsync("RestituisciRicevutaAlfa", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvioAlfa, SiglaRicevuta}, Me.RestituisciRicevutaAlfaOperationCompleted, userState)
        End Sub
        
        Private Sub OnRestituisciRicevutaAlfaOperationCompleted(ByVal arg As Object)
            If (Not (Me.RestituisciRicevutaAlfaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Results array is handed whole to the event arguments. The same args object
                ' also carries Error and Cancelled, so a failed or cancelled call still reaches
                ' the handler.
                RaiseEvent RestituisciRicevutaAlfaCompleted(Me, New RestituisciRicevutaAlfaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' There is no return value, but the synchronous call still waits for the reply and throws
        ''' if the service reports a fault.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ControlloRicevuta", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub ControlloRicevuta(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvio As Long, ByVal SiglaRicevuta As String, ByVal NomeFile As String)
            ' Six arguments are sent, with NomeFile last and as the only one beyond
            ' RestituisciRicevuta's list. The array Invoke returns is discarded, because the reply
            ' carries no value.
            Me.Invoke("ControlloRicevuta", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvio, SiglaRicevuta, NomeFile})
        End Sub
        
        ''' <summary>
        ''' This overload forwards with Nothing as userState. Because the operation returns nothing,
        ''' the completion event is the only sign that the call finished.
        ''' </summary>
        Public Overloads Sub ControlloRicevutaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvio As Long, ByVal SiglaRicevuta As String, ByVal NomeFile As String)
            Me.ControlloRicevutaAsync(Credenziali, IDCodice, DataDoc, ProgressivioInvio, SiglaRicevuta, NomeFile, Nothing)
        End Sub
        
        Public Overloads Sub ControlloRicevutaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvio As Long, ByVal SiglaRicevuta As String, ByVal NomeFile As String, ByVal userState As Object)
            If (Me.ControlloRicevutaOperationCompleted Is Nothing) Then
                Me.ControlloRicevutaOperationCompleted = AddressOf Me.OnControlloRicevutaOperationCompleted
            End If
            ' There is no result to read, so the Error property of ControlloRicevutaCompleted is
            ' the only way to learn whether this check succeeded.
            Me.InvokeAsync("ControlloRicevuta", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvio, SiglaRicevuta, NomeFile}, Me.ControlloRicevutaOperationCompleted, userState)
        End Sub
        
        Private Sub OnControlloRicevutaOperationCompleted(ByVal arg As Object)
            If (Not (Me.ControlloRicevutaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Operations without a return value raise plain AsyncCompletedEventArgs, so
                ' handlers get only Error, Cancelled and UserState.
                RaiseEvent ControlloRicevutaCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ControlloAutorizzazioniInvio", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ControlloAutorizzazioniInvio(ByVal LIC As String, ByVal Credenziali As String) As Boolean
            ' LIC comes first and Credenziali second. Both are Strings, so passing them in the
            ' swapped order still compiles and sends the values under the wrong element names.
            Dim results() As Object = Me.Invoke("ControlloAutorizzazioniInvio", New Object() {LIC, Credenziali})
            ' If results(0) is Nothing, CType gives False instead of throwing.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' This overload forwards with Nothing as userState. The Boolean answer arrives only
        ''' through ControlloAutorizzazioniInvioCompleted.
        ''' </summary>
        Public Overloads Sub ControlloAutorizzazioniInvioAsync(ByVal LIC As String, ByVal Credenziali As String)
            Me.ControlloAutorizzazioniInvioAsync(LIC, Credenziali, Nothing)
        End Sub
        
        Public Overloads Sub ControlloAutorizzazioniInvioAsync(ByVal LIC As String, ByVal Credenziali As String, ByVal userState As Object)
            If (Me.ControlloAutorizzazioniInvioOperationCompleted Is Nothing) Then
                Me.ControlloAutorizzazioniInvioOperationCompleted = AddressOf Me.OnControlloAutorizzazioniInvioOperationCompleted
            End If
            ' The argument order here must match the synchronous method exactly: LIC first, then
            ' Credenziali.
            Me.InvokeAsync("ControlloAutorizzazioniInvio", New Object() {LIC, Credenziali}, Me.ControlloAutorizzazioniInvioOperationCompleted, userState)
        End Sub
        
        Private Sub OnControlloAutorizzazioniInvioOperationCompleted(ByVal arg As Object)
            If (Not (Me.ControlloAutorizzazioniInvioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean answer travels inside invokeArgs.Results. If Error is set, there is
                ' no valid answer to read.
                RaiseEvent ControlloAutorizzazioniInvioCompleted(Me, New ControlloAutorizzazioniInvioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns nothing; success is known only from the absence of an exception.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvaLOG", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SalvaLOG(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String)
            ' DATAORA carries the time of day as well as the date. Its Kind decides whether an
            ' offset, Z or nothing is written after the value.
            Me.Invoke("SalvaLOG", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali})
        End Sub
        
        Public Overloads Sub SalvaLOGAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String)
            ' This overload forwards with Nothing as userState. The log request is still sent and
            ' completed even if no handler is attached.
            Me.SalvaLOGAsync(GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, Nothing)
        End Sub
        
        Public Overloads Sub SalvaLOGAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, ByVal userState As Object)
            If (Me.SalvaLOGOperationCompleted Is Nothing) Then
                Me.SalvaLOGOperationCompleted = AddressOf Me.OnSalvaLOGOperationCompleted
            End If
            ' SalvaLOGAsync returns at once, but the request still runs to completion. Its outcome
            ' is reported only through SalvaLOGCompleted.
            Me.InvokeAsync("SalvaLOG", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali}, Me.SalvaLOGOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvaLOGOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvaLOGCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only an AsyncCompletedEventArgs is built here, and invokeArgs.Results is ignored
                ' because the operation returns nothing.
                RaiseEvent SalvaLOGCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' FileXML is sent as base64 text inside the SOAP body, so the payload grows by about a
        ''' third: a 300,000-byte file becomes a 400,000-character element. The whole array is held
        ''' in memory.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvaLOGXML", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SalvaLOGXML(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String)
            ' FileXML is sixth, between Credenziali and CodiceDest. The base64Binary attribute on
            ' that parameter sets its encoding, and the seven other values are sent as text or
            ' dateTime.
            Me.Invoke("SalvaLOGXML", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario})
        End Sub
        
        ''' <summary>
        ''' This overload's FileXML parameter has no base64Binary attribute. The encoding still
        ''' comes from the synchronous SalvaLOGXML method, whose metadata InvokeAsync uses.
        ''' </summary>
        Public Overloads Sub SalvaLOGXMLAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String)
            ' This overload forwards with Nothing as userState. The byte array is passed on by
            ' reference, not copied.
            Me.SalvaLOGXMLAsync(GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario, Nothing)
        End Sub
        
        Public Overloads Sub SalvaLOGXMLAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String, ByVal userState As Object)
            If (Me.SalvaLOGXMLOperationCompleted Is Nothing) Then
                Me.SalvaLOGXMLOperationCompleted = AddressOf Me.OnSalvaLOGXMLOperationCompleted
            End If
            ' The array is stored by reference in the Object array, and the request body may be
            ' written after this method returns. Leave its bytes unchanged until
            ' SalvaLOGXMLCompleted is raised.
            Me.InvokeAsync("SalvaLOGXML", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario}, Me.SalvaLOGXMLOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvaLOGXMLOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvaLOGXMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only Error, Cancelled and UserState reach the handler, because the operation
                ' returns nothing.
                RaiseEvent SalvaLOGXMLCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same arguments as SalvaLOGXML, with VERSIONE added at the end. The two are separate
        ''' service operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvaLOGXMLNEW", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SalvaLOGXMLNEW(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String, ByVal VERSIONE As String)
            ' VERSIONE is appended ninth. Base64 writes each group of three bytes as four
            ' characters, so a 1,000-byte file takes 334 groups, or 1,336 characters.
            Me.Invoke("SalvaLOGXMLNEW", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario, VERSIONE})
        End Sub
        
        Public Overloads Sub SalvaLOGXMLNEWAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String, ByVal VERSIONE As String)
            ' This overload forwards with Nothing as userState and passes FileXML by reference.
            Me.SalvaLOGXMLNEWAsync(GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario, VERSIONE, Nothing)
        End Sub
        
        Public Overloads Sub SalvaLOGXMLNEWAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String, ByVal VERSIONE As String, ByVal userState As Object)
            If (Me.SalvaLOGXMLNEWOperationCompleted Is Nothing) Then
                Me.SalvaLOGXMLNEWOperationCompleted = AddressOf Me.OnSalvaLOGXMLNEWOperationCompleted
            End If
            ' The same reference rule applies as for SalvaLOGXMLAsync: keep the byte array
            ' unchanged until SalvaLOGXMLNEWCompleted fires.
            Me.InvokeAsync("SalvaLOGXMLNEW", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario, VERSIONE}, Me.SalvaLOGXMLNEWOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvaLOGXMLNEWOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvaLOGXMLNEWCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SalvaLOGXMLNEWCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Elimina is sent as an xsd:boolean element, and nothing comes back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WL", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub WL(ByVal GuidP As String, ByVal Credenziali As String, ByVal Elimina As Boolean)
            ' The values are sent in the order GuidP, Credenziali, Elimina. A Boolean cannot be
            ' Nothing, so Elimina is always present in the request, even when False.
            Me.Invoke("WL", New Object() {GuidP, Credenziali, Elimina})
        End Sub
        
        Public Overloads Sub WLAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal Elimina As Boolean)
            Me.WLAsync(GuidP, Credenziali, Elimina, Nothing)
        End Sub
        
        Public Overloads Sub WLAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal Elimina As Boolean, ByVal userState As Object)
            If (Me.WLOperationCompleted Is Nothing) Then
                Me.WLOperationCompleted = AddressOf Me.OnWLOperationCompleted
            End If
            ' The argument order must stay the same as in WL, and the outcome is reported only
            ' through WLCompleted.
            Me.InvokeAsync("WL", New Object() {GuidP, Credenziali, Elimina}, Me.WLOperationCompleted, userState)
        End Sub
        
        Private Sub OnWLOperationCompleted(ByVal arg As Object)
            If (Not (Me.WLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent WLCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same arguments as WL, with PartitaIVA inserted before Elimina. Both take GuidP and
        ''' Credenziali in that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvaGUIDPIVA", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SalvaGUIDPIVA(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal Elimina As Boolean)
            ' PartitaIVA sits third, before Elimina. The parameter order sets the order of child
            ' elements inside the request wrapper.
            Me.Invoke("SalvaGUIDPIVA", New Object() {GuidP, Credenziali, PartitaIVA, Elimina})
        End Sub
        
        Public Overloads Sub SalvaGUIDPIVAAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal Elimina As Boolean)
            Me.SalvaGUIDPIVAAsync(GuidP, Credenziali, PartitaIVA, Elimina, Nothing)
        End Sub
        
        Public Overloads Sub SalvaGUIDPIVAAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal Elimina As Boolean, ByVal userState As Object)
            If (Me.SalvaGUIDPIVAOperationCompleted Is Nothing) Then
                Me.SalvaGUIDPIVAOperationCompleted = AddressOf Me.OnSalvaGUIDPIVAOperationCompleted
            End If
            ' SalvaGUIDPIVACompleted reports only success, failure or cancellation. No value comes
            ' back.
            Me.InvokeAsync("SalvaGUIDPIVA", New Object() {GuidP, Credenziali, PartitaIVA, Elimina}, Me.SalvaGUIDPIVAOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvaGUIDPIVAOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvaGUIDPIVACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SalvaGUIDPIVACompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LeggiGUIDPIVA", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LeggiGUIDPIVA(ByVal GuidP As String, ByVal Credenziali As String) As System.Data.DataSet
            ' The reply carries a serialized DataSet, which is read into a new DataSet object on
            ' each call.
            Dim results() As Object = Me.Invoke("LeggiGUIDPIVA", New Object() {GuidP, Credenziali})
            ' CType only casts here. A reply with no return element yields Nothing, so callers
            ' must check for it before reading Tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub LeggiGUIDPIVAAsync(ByVal GuidP As String, ByVal Credenziali As String)
            Me.LeggiGUIDPIVAAsync(GuidP, Credenziali, Nothing)
        End Sub
        
        Public Overloads Sub LeggiGUIDPIVAAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal userState As Object)
            If (Me.LeggiGUIDPIVAOperationCompleted Is Nothing) Then
                Me.LeggiGUIDPIVAOperationCompleted = AddressOf Me.OnLeggiGUIDPIVAOperationCompleted
            End If
            Me.InvokeAsync("LeggiGUIDPIVA", New Object() {GuidP, Credenziali}, Me.LeggiGUIDPIVAOperationCompleted, userState)
        End Sub
        
        Private Sub OnLeggiGUIDPIVAOperationCompleted(ByVal arg As Object)
            If (Not (Me.LeggiGUIDPIVACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The DataSet built from the reply travels inside invokeArgs.Results to the event
                ' arguments.
                RaiseEvent LeggiGUIDPIVACompleted(Me, New LeggiGUIDPIVACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' VerificaFattureACQ, ...NEW, ...V3 and ...DEV share one signature and differ only in the
        ''' service operation they call. Calling the wrong one compiles and runs against a different
        ''' operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaFattureACQ", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaFattureACQ(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String) As String
            ' Three Strings are sent in the order GuidP, Credenziali, PartitaIVA, and the reply is
            ' read back as a String.
            Dim results() As Object = Me.Invoke("VerificaFattureACQ", New Object() {GuidP, Credenziali, PartitaIVA})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub VerificaFattureACQAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String)
            Me.VerificaFattureACQAsync(GuidP, Credenziali, PartitaIVA, Nothing)
        End Sub
        
        Public Overloads Sub VerificaFattureACQAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal userState As Object)
            If (Me.VerificaFattureACQOperationCompleted Is Nothing) Then
                Me.VerificaFattureACQOperationCompleted = AddressOf Me.OnVerificaFattureACQOperationCompleted
            End If
            Me.InvokeAsync("VerificaFattureACQ", New Object() {GuidP, Credenziali, PartitaIVA}, Me.VerificaFattureACQOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaFattureACQOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaFattureACQCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaFattureACQCompleted(Me, New VerificaFattureACQCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Only this action URI and the method name set this call apart from VerificaFattureACQ.
        ''' Keep both in step with the Invoke string below.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaFattureACQNEW", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaFattureACQNEW(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String) As String
            ' The arguments match VerificaFattureACQ one for one. Only the operation name in this
            ' string changes the call.
            Dim results() As Object = Me.Invoke("VerificaFattureACQNEW", New Object() {GuidP, Credenziali, PartitaIVA})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub VerificaFattureACQNEWAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String)
            Me.VerificaFattureACQNEWAsync(GuidP, Credenziali, PartitaIVA, Nothing)
        End Sub
        
        Public Overloads Sub VerificaFattureACQNEWAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal userState As Object)
            If (Me.VerificaFattureACQNEWOperationCompleted Is Nothing) Then
                Me.VerificaFattureACQNEWOperationCompleted = AddressOf Me.OnVerificaFattureACQNEWOperationCompleted
            End If
            Me.InvokeAsync("VerificaFattureACQNEW", New Object() {GuidP, Credenziali, PartitaIVA}, Me.VerificaFattureACQNEWOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaFattureACQNEWOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaFattureACQNEWCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaFattureACQNEWCompleted(Me, New VerificaFattureACQNEWCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The suffix V3 has to be identical in the action URI, the method name and both Invoke
        ''' strings.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaFattureACQV3", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaFattureACQV3(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String) As String
            ' If the Invoke string differs from the method name, the metadata lookup fails and the
            ' call throws before anything reaches the service.
            Dim results() As Object = Me.Invoke("VerificaFattureACQV3", New Object() {GuidP, Credenziali, PartitaIVA})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub VerificaFattureACQV3Async(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String)
            Me.VerificaFattureACQV3Async(GuidP, Credenziali, PartitaIVA, Nothing)
        End Sub
        
        Public Overloads Sub VerificaFattureACQV3Async(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal userState As Object)
            If (Me.VerificaFattureACQV3OperationCompleted Is Nothing) Then
                Me.VerificaFattureACQV3OperationCompleted = AddressOf Me.OnVerificaFattureACQV3OperationCompleted
            End If
            Me.InvokeAsync("VerificaFattureACQV3", New Object() {GuidP, Credenziali, PartitaIVA}, Me.VerificaFattureACQV3OperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaFattureACQV3OperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaFattureACQV3CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaFattureACQV3Completed(Me, New VerificaFattureACQV3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DEV names a separate service operation. The endpoint is still the one in Url, whatever
        ''' name is called.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaFattureACQDEV", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaFattureACQDEV(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String) As String
            ' A handler on VerificaFattureACQCompleted never sees DEV results, because DEV
            ' completions raise only VerificaFattureACQDEVCompleted.
            Dim results() As Object = Me.Invoke("VerificaFattureACQDEV", New Object() {GuidP, Credenziali, PartitaIVA})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub VerificaFattureACQDEVAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String)
            Me.VerificaFattureACQDEVAsync(GuidP, Credenziali, PartitaIVA, Nothing)
        End Sub
        
        Public Overloads Sub VerificaFattureACQDEVAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal userState As Object)
            If (Me.VerificaFattureACQDEVOperationCompleted Is Nothing) Then
                Me.VerificaFattureACQDEVOperationCompleted = AddressOf Me.OnVerificaFattureACQDEVOperationCompleted
            End If
            Me.InvokeAsync("VerificaFattureACQDEV", New Object() {GuidP, Credenziali, PartitaIVA}, Me.VerificaFattureACQDEVOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaFattureACQDEVOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaFattureACQDEVCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaFattureACQDEVCompleted(Me, New VerificaFattureACQDEVCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ID is a Long. Values above Integer.MaxValue pass unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SpostaFileACQ", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SpostaFileACQ(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal ID As Long)
            ' ID is fourth and is the only value that is not a String. Nothing is read from the
            ' reply.
            Me.Invoke("SpostaFileACQ", New Object() {GuidP, Credenziali, PartitaIVA, ID})
        End Sub
        
        Public Overloads Sub SpostaFileACQAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal ID As Long)
            Me.SpostaFileACQAsync(GuidP, Credenziali, PartitaIVA, ID, Nothing)
        End Sub
        
        Public Overloads Sub SpostaFileACQAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal ID As Long, ByVal userState As Object)
            If (Me.SpostaFileACQOperationCompleted Is Nothing) Then
                Me.SpostaFileACQOperationCompleted = AddressOf Me.OnSpostaFileACQOperationCompleted
            End If
            ' The Long ID is boxed as a copy, so the request keeps the value it had at the moment
            ' of this call.
            Me.InvokeAsync("SpostaFileACQ", New Object() {GuidP, Credenziali, PartitaIVA, ID}, Me.SpostaFileACQOperationCompleted, userState)
        End Sub
        
        Private Sub OnSpostaFileACQOperationCompleted(ByVal arg As Object)
            If (Not (Me.SpostaFileACQCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SpostaFileACQCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The order is GuidP, PartitaIVA, Credenziali, unlike VerificaFattureACQ, which puts
        ''' Credenziali second. All three are String, so a swap is not caught at compile time.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaPartitaIVAGuid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaPartitaIVAGuid(ByVal GuidP As String, ByVal PartitaIVA As String, ByVal Credenziali As String) As Boolean
            ' The array follows this method's own order, GuidP then PartitaIVA then Credenziali,
            ' and it must match the element order the service expects.
            Dim results() As Object = Me.Invoke("VerificaPartitaIVAGuid", New Object() {GuidP, PartitaIVA, Credenziali})
            ' A missing value converts to False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub VerificaPartitaIVAGuidAsync(ByVal GuidP As String, ByVal PartitaIVA As String, ByVal Credenziali As String)
            Me.VerificaPartitaIVAGuidAsync(GuidP, PartitaIVA, Credenziali, Nothing)
        End Sub
        
        Public Overloads Sub VerificaPartitaIVAGuidAsync(ByVal GuidP As String, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal userState As Object)
            If (Me.VerificaPartitaIVAGuidOperationCompleted Is Nothing) Then
                Me.VerificaPartitaIVAGuidOperationCompleted = AddressOf Me.OnVerificaPartitaIVAGuidOperationCompleted
            End If
            ' The async form keeps the same order. Arguments copied from a VerificaFattureACQAsync
            ' call must have their last two values swapped.
            Me.InvokeAsync("VerificaPartitaIVAGuid", New Object() {GuidP, PartitaIVA, Credenziali}, Me.VerificaPartitaIVAGuidOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaPartitaIVAGuidOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaPartitaIVAGuidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaPartitaIVAGuidCompleted(Me, New VerificaPartitaIVAGuidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DataI and DataF are sent as xsd:dateTime values, so their time parts and Kind travel
        ''' with them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ElencoFatture", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ElencoFatture(ByVal DataI As Date, ByVal DataF As Date, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String) As System.Data.DataSet
            ' DataI comes first, then DataF. This client sends both as given and does not check
            ' that DataI is not later than DataF.
            Dim results() As Object = Me.Invoke("ElencoFatture", New Object() {DataI, DataF, PartitaIVA, Credenziali, GUID})
            ' A missing DataSet in the reply yields Nothing rather than an empty DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub ElencoFattureAsync(ByVal DataI As Date, ByVal DataF As Date, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String)
            Me.ElencoFattureAsync(DataI, DataF, PartitaIVA, Credenziali, GUID, Nothing)
        End Sub
        
        Public Overloads Sub ElencoFattureAsync(ByVal DataI As Date, ByVal DataF As Date, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String, ByVal userState As Object)
            If (Me.ElencoFattureOperationCompleted Is Nothing) Then
                Me.ElencoFattureOperationCompleted = AddressOf Me.OnElencoFattureOperationCompleted
            End If
            ' The two dates are boxed as copies when the array is built, so later changes to the
            ' caller's variables have no effect.
            Me.InvokeAsync("ElencoFatture", New Object() {DataI, DataF, PartitaIVA, Credenziali, GUID}, Me.ElencoFattureOperationCompleted, userState)
        End Sub
        
        Private Sub OnElencoFattureOperationCompleted(ByVal arg As Object)
            If (Not (Me.ElencoFattureCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The list of invoices reaches the handler as the DataSet inside
                ' invokeArgs.Results.
                RaiseEvent ElencoFattureCompleted(Me, New ElencoFattureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Lista is serialized into the request as XML. A DataTable with no TableName cannot be
        ''' serialized, and the call then fails with InvalidOperationException before anything is
        ''' sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RiapriFattureAcq", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub RiapriFattureAcq(ByVal Lista As System.Data.DataTable, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String)
            ' Lista goes first, ahead of three Strings. A table with a TableName but no rows is
            ' still sent, so an empty list reaches the service instead of being skipped.
            Me.Invoke("RiapriFattureAcq", New Object() {Lista, PartitaIVA, Credenziali, GUID})
        End Sub
        
        Public Overloads Sub RiapriFattureAcqAsync(ByVal Lista As System.Data.DataTable, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String)
            Me.RiapriFattureAcqAsync(Lista, PartitaIVA, Credenziali, GUID, Nothing)
        End Sub
        
        Public Overloads Sub RiapriFattureAcqAsync(ByVal Lista As System.Data.DataTable, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String, ByVal userState As Object)
            If (Me.RiapriFattureAcqOperationCompleted Is Nothing) Then
                Me.RiapriFattureAcqOperationCompleted = AddressOf Me.OnRiapriFattureAcqOperationCompleted
            End If
            ' Lista is passed by reference, and the request may be written after this method
            ' returns. Leave the table unchanged until RiapriFattureAcqCompleted is raised.
            Me.InvokeAsync("RiapriFattureAcq", New Object() {Lista, PartitaIVA, Credenziali, GUID}, Me.RiapriFattureAcqOperationCompleted, userState)
        End Sub
        
        Private Sub OnRiapriFattureAcqOperationCompleted(ByVal arg As Object)
            If (Not (Me.RiapriFattureAcqCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' There is no return value, so only Error, Cancelled and UserState are forwarded.
                RaiseEvent RiapriFattureAcqCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ContaFattureACQ and ContaFattureACQDEV share one signature and differ only in the
        ''' operation name sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ContaFattureACQ", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ContaFattureACQ(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String) As Integer
            ' The reply is read as a 32-bit xsd:int. A value that does not parse as one makes the
            ' call throw instead of returning.
            Dim results() As Object = Me.Invoke("ContaFattureACQ", New Object() {GuidP, Credenziali, PartitaIVA})
            ' A missing value converts to 0 rather than throwing.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub ContaFattureACQAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String)
            Me.ContaFattureACQAsync(GuidP, Credenziali, PartitaIVA, Nothing)
        End Sub
        
        Public Overloads Sub ContaFattureACQAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal userState As Object)
            If (Me.ContaFattureACQOperationCompleted Is Nothing) Then
                Me.ContaFattureACQOperationCompleted = AddressOf Me.OnContaFattureACQOperationCompleted
            End If
            Me.InvokeAsync("ContaFattureACQ", New Object() {GuidP, Credenziali, PartitaIVA}, Me.ContaFattureACQOperationCompleted, userState)
        End Sub
        
        Private Sub OnContaFattureACQOperationCompleted(ByVal arg As Object)
            If (Not (Me.ContaFattureACQCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ContaFattureACQCompleted(Me, New ContaFattureACQCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ContaFattureACQDEV", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ContaFattureACQDEV(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String) As Integer
            ' The call has the same shape as ContaFattureACQ and only the name string differs, so
            ' the two counts come from separate operations.
            Dim results() As Object = Me.Invoke("ContaFattureACQDEV", New Object() {GuidP, Credenziali, PartitaIVA})
            ' A missing value converts to 0 rather than throwing.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub ContaFattureACQDEVAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String)
            Me.ContaFattureACQDEVAsync(GuidP, Credenziali, PartitaIVA, Nothing)
        End Sub
        
        Public Overloads Sub ContaFattureACQDEVAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal userState As Object)
            If (Me.ContaFattureACQDEVOperationCompleted Is Nothing) Then
                Me.ContaFattureACQDEVOperationCompleted = AddressOf Me.OnContaFattureACQDEVOperationCompleted
            End If
            Me.InvokeAsync("ContaFattureACQDEV", New Object() {GuidP, Credenziali, PartitaIVA}, Me.ContaFattureACQDEVOperationCompleted, userState)
        End Sub
        
        Private Sub OnContaFattureACQDEVOperationCompleted(ByVal arg As Object)
            If (Not (Me.ContaFattureACQDEVCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ContaFattureACQDEVCompleted(Me, New ContaFattureACQDEVCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' There are no arguments, so the request body holds only the empty wrapper element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TestBooleano", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TestBooleano() As Boolean
            ' New Object(-1) {} is an empty array, the argument list for an operation that takes
            ' no parameters.
            Dim results() As Object = Me.Invoke("TestBooleano", New Object(-1) {})
            ' A reply of false and a missing value both give False here, so this line cannot tell
            ' them apart.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub TestBooleanoAsync()
            ' This overload forwards with Nothing as userState, and the result arrives only
            ' through TestBooleanoCompleted.
            Me.TestBooleanoAsync(Nothing)
        End Sub
        
        Public Overloads Sub TestBooleanoAsync(ByVal userState As Object)
            If (Me.TestBooleanoOperationCompleted Is Nothing) Then
                Me.TestBooleanoOperationCompleted = AddressOf Me.OnTestBooleanoOperationCompleted
            End If
            ' The same empty argument array is used for the asynchronous form.
            Me.InvokeAsync("TestBooleano", New Object(-1) {}, Me.TestBooleanoOperationCompleted, userState)
        End Sub
        
        Private Sub OnTestBooleanoOperationCompleted(ByVal arg As Object)
            If (Not (Me.TestBooleanoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean answer is carried in invokeArgs.Results.
                RaiseEvent TestBooleanoCompleted(Me, New TestBooleanoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The operation name is used as spelled in the SOAP action, in the Invoke string and in
        ''' the event name. All three must stay identical.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ElencoGIUDPIVA", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ElencoGIUDPIVA(ByVal Credenziali As String) As String
            ' Credenziali is the only argument. The reply is a single String.
            Dim results() As Object = Me.Invoke("ElencoGIUDPIVA", New Object() {Credenziali})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ElencoGIUDPIVAAsync(ByVal Credenziali As String)
            Me.ElencoGIUDPIVAAsync(Credenziali, Nothing)
        End Sub
        
        Public Overloads Sub ElencoGIUDPIVAAsync(ByVal Credenziali As String, ByVal userState As Object)
            If (Me.ElencoGIUDPIVAOperationCompleted Is Nothing) Then
                Me.ElencoGIUDPIVAOperationCompleted = AddressOf Me.OnElencoGIUDPIVAOperationCompleted
            End If
            ' One argument plus the callback and userState. The name string keeps the same
            ' spelling as the synchronous method.
            Me.InvokeAsync("ElencoGIUDPIVA", New Object() {Credenziali}, Me.ElencoGIUDPIVAOperationCompleted, userState)
        End Sub
        
        Private Sub OnElencoGIUDPIVAOperationCompleted(ByVal arg As Object)
            If (Not (Me.ElencoGIUDPIVACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ElencoGIUDPIVACompleted(Me, New ElencoGIUDPIVACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ANNO is sent as a String, not as a number, so its exact text reaches the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaRicevuteVen", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaRicevuteVen(ByVal Credenziali As String, ByVal PIVA As String, ByVal GUIDP As String, ByVal ANNO As String) As Integer
            ' ANNO follows GUIDP. With four Strings in a row, only the order tells them apart, and
            ' a swap compiles without warning.
            Dim results() As Object = Me.Invoke("VerificaRicevuteVen", New Object() {Credenziali, PIVA, GUIDP, ANNO})
            ' A missing value converts to 0 rather than throwing.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub VerificaRicevuteVenAsync(ByVal Credenziali As String, ByVal PIVA As String, ByVal GUIDP As String, ByVal ANNO As String)
            Me.VerificaRicevuteVenAsync(Credenziali, PIVA, GUIDP, ANNO, Nothing)
        End Sub
        
        Public Overloads Sub VerificaRicevuteVenAsync(ByVal Credenziali As String, ByVal PIVA As String, ByVal GUIDP As String, ByVal ANNO As String, ByVal userState As Object)
            If (Me.VerificaRicevuteVenOperationCompleted Is Nothing) Then
                Me.VerificaRicevuteVenOperationCompleted = AddressOf Me.OnVerificaRicevuteVenOperationCompleted
            End If
            ' The order of the four Strings must match the synchronous method, since InvokeAsync
            ' uses that method's metadata.
            Me.InvokeAsync("VerificaRicevuteVen", New Object() {Credenziali, PIVA, GUIDP, ANNO}, Me.VerificaRicevuteVenOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaRicevuteVenOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaRicevuteVenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The count reaches the handler in invokeArgs.Results. If Error is set, there is
                ' no count to read.
                RaiseEvent VerificaRicevuteVenCompleted(Me, New VerificaRicevuteVenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AttivaAlert", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AttivaAlert(ByVal GuidP As String, ByVal Credenziali As String, ByVal StringaEmail As String, ByVal IDCodice As String) As String
            ' StringaEmail is written as XML text. Characters such as & and < are escaped on the
            ' wire and arrive at the service as typed.
            Dim results() As Object = Me.Invoke("AttivaAlert", New Object() {GuidP, Credenziali, StringaEmail, IDCodice})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub AttivaAlertAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal StringaEmail As String, ByVal IDCodice As String)
            Me.AttivaAlertAsync(GuidP, Credenziali, StringaEmail, IDCodice, Nothing)
        End Sub
        
        Public Overloads Sub AttivaAlertAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal StringaEmail As String, ByVal IDCodice As String, ByVal userState As Object)
            If (Me.AttivaAlertOperationCompleted Is Nothing) Then
                Me.AttivaAlertOperationCompleted = AddressOf Me.OnAttivaAlertOperationCompleted
            End If
            ' The argument order here must stay GuidP, Credenziali, StringaEmail, IDCodice, as in
            ' the synchronous method.
            Me.InvokeAsync("AttivaAlert", New Object() {GuidP, Credenziali, StringaEmail, IDCodice}, Me.AttivaAlertOperationCompleted, userState)
        End Sub
        
        Private Sub OnAttivaAlertOperationCompleted(ByVal arg As Object)
            If (Not (Me.AttivaAlertCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AttivaAlertCompleted(Me, New AttivaAlertCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same arguments as AttivaAlert, with the Boolean REVERSEC added last. Each calls its own
        ''' operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AttivaAlertV2", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AttivaAlertV2(ByVal GuidP As String, ByVal Credenziali As String, ByVal StringaEmail As String, ByVal IDCodice As String, ByVal REVERSEC As Boolean) As String
            ' REVERSEC is a Boolean, so it is always sent, even when False. The reply is a String,
            ' as for AttivaAlert.
            Dim results() As Object = Me.Invoke("AttivaAlertV2", New Object() {GuidP, Credenziali, StringaEmail, IDCodice, REVERSEC})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub AttivaAlertV2Async(ByVal GuidP As String, ByVal Credenziali As String, ByVal StringaEmail As String, ByVal IDCodice As String, ByVal REVERSEC As Boolean)
            Me.AttivaAlertV2Async(GuidP, Credenziali, StringaEmail, IDCodice, REVERSEC, Nothing)
        End Sub
        
        Public Overloads Sub AttivaAlertV2Async(ByVal GuidP As String, ByVal Credenziali As String, ByVal StringaEmail As String, ByVal IDCodice As String, ByVal REVERSEC As Boolean, ByVal userState As Object)
            If (Me.AttivaAlertV2OperationCompleted Is Nothing) Then
                Me.AttivaAlertV2OperationCompleted = AddressOf Me.OnAttivaAlertV2OperationCompleted
            End If
            ' REVERSEC is boxed as a copy, so the request keeps the value it had at the moment of
            ' the call.
            Me.InvokeAsync("AttivaAlertV2", New Object() {GuidP, Credenziali, StringaEmail, IDCodice, REVERSEC}, Me.AttivaAlertV2OperationCompleted, userState)
        End Sub
        
        Private Sub OnAttivaAlertV2OperationCompleted(ByVal arg As Object)
            If (Not (Me.AttivaAlertV2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AttivaAlertV2Completed(Me, New AttivaAlertV2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaAlert", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaAlert(ByVal GuidP As String, ByVal Credenziali As String, ByVal IDCodice As String) As String
            ' GuidP and Credenziali lead, as in AttivaAlert, followed by IDCodice and without
            ' StringaEmail.
            Dim results() As Object = Me.Invoke("VerificaAlert", New Object() {GuidP, Credenziali, IDCodice})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub VerificaAlertAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal IDCodice As String)
            Me.VerificaAlertAsync(GuidP, Credenziali, IDCodice, Nothing)
        End Sub
        
        Public Overloads Sub VerificaAlertAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal IDCodice As String, ByVal userState As Object)
            If (Me.VerificaAlertOperationCompleted Is Nothing) Then
                Me.VerificaAlertOperationCompleted = AddressOf Me.OnVerificaAlertOperationCompleted
            End If
            Me.InvokeAsync("VerificaAlert", New Object() {GuidP, Credenziali, IDCodice}, Me.VerificaAlertOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaAlertOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaAlertCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaAlertCompleted(Me, New VerificaAlertCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' IDRIGO is sent as a 64-bit Long. The element name is taken from the parameter as
        ''' written.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ScaricaMT", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ScaricaMT(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal IDRIGO As Long) As String
            ' Three Strings come first, then the Long. A value such as 5,000,000,000 is written in
            ' full as decimal text.
            Dim results() As Object = Me.Invoke("ScaricaMT", New Object() {GuidP, Credenziali, PartitaIVA, IDRIGO})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ScaricaMTAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal IDRIGO As Long)
            Me.ScaricaMTAsync(GuidP, Credenziali, PartitaIVA, IDRIGO, Nothing)
        End Sub
        
        Public Overloads Sub ScaricaMTAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal IDRIGO As Long, ByVal userState As Object)
            If (Me.ScaricaMTOperationCompleted Is Nothing) Then
                Me.ScaricaMTOperationCompleted = AddressOf Me.OnScaricaMTOperationCompleted
            End If
            ' IDRIGO is boxed as a copy when the array is built.
            Me.InvokeAsync("ScaricaMT", New Object() {GuidP, Credenziali, PartitaIVA, IDRIGO}, Me.ScaricaMTOperationCompleted, userState)
        End Sub
        
        Private Sub OnScaricaMTOperationCompleted(ByVal arg As Object)
            If (Not (Me.ScaricaMTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The String reply reaches the handler in invokeArgs.Results.
                RaiseEvent ScaricaMTCompleted(Me, New ScaricaMTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancellation is keyed on the userState given to the ...Async call. Use a distinct state
        ''' object for each call you may want to cancel on its own.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' A call through a base-class reference reaches the same base method, so this Shadows
            ' declaration changes nothing about how cancellation works.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' The constructor and the Url setter both use this test to run the automatic credential
        ''' rule. It returns True only for an absolute URL whose host is localhost and whose port is
        ''' at least 1024.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing, or the String.Empty instance itself, returns False before any parsing is
            ' attempted.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Returning False here means an unset URL never counts as local. The Url setter
                ' therefore never switches credentials off when the old value was unset.
                Return false
            End If
            ' The Uri constructor throws UriFormatException for a relative or malformed address. A
            ' bad endpoint in the settings therefore makes construction of the client fail here.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Example: localhost on port 8080 gives True. Localhost on the default port 80 gives
            ' False, because 80 is below 1024. A loopback IP address on port 8080 also gives
            ' False, because the host is compared as text.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Both conditions hold, so the endpoint counts as local and qualifies for default
                ' credentials.
                Return true
            End If
            ' Every other absolute URL, including other hosts on the same machine, is treated as
            ' remote.
            Return false
        End Function
    End Class
    
End Namespace
