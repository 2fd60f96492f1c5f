' Wraps a remote SOAP service reached over HTTP. Each operation gets a blocking method that sends
' its arguments through Invoke and casts the first returned object, plus two Async overloads that
' start the same request through InvokeAsync. A private handler then turns the outcome of an async
' call into a typed Completed event. Handlers are reached through per-operation SendOrPostCallback
' fields that are created on first async use and then reused. The constructor loads the endpoint
' from application settings. The shadowed Url and UseDefaultCredentials properties share one flag,
' so default credentials granted automatically to a localhost endpoint are withdrawn when the URL
' leaves localhost.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TESTScaricaRicevutaMAJ
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ScaricaRicevutaMASoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class ScaricaRicevutaMA
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Delegate that InvokeAsync calls back when a ControlloDati request finishes. It stays
        ''' Nothing until the first ControlloDatiAsync call builds it, and every later async call of
        ''' that operation reuses the same instance. Every OperationCompleted field below follows
        ''' this same lifecycle for its own operation.
        ''' </summary>
        Private ControlloDatiOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Shared by every RestituisciRicevutaAsync call on this instance, so concurrent calls all
        ''' complete through one handler and can be told apart only by the userState each one
        ''' carried.
        ''' </summary>
        Private RestituisciRicevutaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Kept apart from the RestituisciRicevuta delegate because the two operations raise
        ''' different events with different argument types.
        ''' </summary>
        Private RestituisciRicevutaAlfaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for an operation with no return value; its handler reports only
        ''' error, cancellation and user state.
        ''' </summary>
        Private ControlloRicevutaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ControlloAutorizzazioniInvioOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Like the ControlloRicevuta field, this serves an operation that returns nothing, so no
        ''' typed result reaches its event.
        ''' </summary>
        Private SalvaLOGOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvaLOGXMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvaLOGXMLNEWOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for the WL operation, which returns no value.
        ''' </summary>
        Private WLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvaGUIDPIVAOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LeggiGUIDPIVAOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaFattureACQOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaFattureACQNEWOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' One of four completion delegates for the VerificaFattureACQ family; each variant keeps
        ''' its own delegate and event even though their signatures match.
        ''' </summary>
        Private VerificaFattureACQV3OperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaFattureACQDEVOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SpostaFileACQOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaPartitaIVAGuidOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ElencoFattureOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RiapriFattureAcqOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ContaFattureACQOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ContaFattureACQDEVOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for the only operation here that sends no arguments.
        ''' </summary>
        Private TestBooleanoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ElencoGIUDPIVAOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaRicevuteVenOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AttivaAlertOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AttivaAlertV2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaAlertOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Last of the per-operation completion delegates; like the others it stays Nothing until
        ''' ScaricaMTAsync is first called.
        ''' </summary>
        Private ScaricaMTOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Becomes True once the caller, or the constructor for a non-local endpoint, has decided
        ''' UseDefaultCredentials. While it is False, the Url setter may switch default credentials
        ''' off when the URL leaves a localhost endpoint.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor runs before any property is touched, so the URL and credential
            ' properties assigned below already exist on the protocol object.
            MyBase.New
            ' This assignment passes through the shadowed Url setter rather than the base one. The
            ' setter's credential reset needs the flag False and the old base URL local, and the
            ' flag is only decided after this line.
            Me.Url = My.MySettings.Default.FatturaPA_ScaricaRicevutaMAJ_ScaricaRicevutaMA
            ' A localhost endpoint on port 1024 or above, as tested by
            ' IsLocalFileSystemWebService, automatically gets the process's default credentials.
            ' Any other endpoint leaves credentials to the caller.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Goes through the shadowed UseDefaultCredentials setter, which also writes True
                ' into useDefaultCredentialsSetExplicitly as a side effect.
                Me.UseDefaultCredentials = true
                ' Must come after the line above: it undoes the True that the shadowed setter just
                ' wrote, so the credentials count as granted automatically. A later move to a
                ' non-local URL can then clear them; swapping the two lines would pin them on.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint marks the credential setting as already chosen, so no later
                ' URL change through this class touches UseDefaultCredentials. The base default is
                ' left as it is.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Hides the base Url so that URL changes made through this type can adjust credentials.
        ''' Code that sets Url through a SoapHttpClientProtocol or other base-type reference reaches
        ''' the base property directly and skips that step.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reads the base value unchanged; the class keeps no URL copy of its own.
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current URL is local, the credentials were
                ' granted automatically, and the new URL is not local. Moving from localhost port
                ' 8080 to a remote host clears default credentials, while moving from localhost
                ' 8080 to localhost 9090 keeps them. AndAlso short-circuits, so the new value is
                ' parsed only when the first two hold, and only then can a string that is not an
                ' absolute URI throw here.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes MyBase directly so useDefaultCredentialsSetExplicitly stays False.
                    ' Assigning through Me.UseDefaultCredentials would instead record the reset as
                    ' the caller's explicit choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new URL is stored only after the check, because the check reads the old URL
                ' from MyBase.Url; storing first would compare the new URL with itself.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this type, even of the value already in place, marks the setting
        ''' as explicit. From then on the Url setter stops resetting it.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reads the base value as is; the flag plays no part in reading.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base value is updated before the flag, so a failure in the base setter
                ' leaves the flag untouched.
                MyBase.UseDefaultCredentials = value
                ' Among the members shown, only the constructor sets the flag back to False. One
                ' explicit assignment therefore pins the credential setting for the rest of the
                ' instance's life.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event ControlloDatiCompleted As ControlloDatiCompletedEventHandler
        
        '''<remarks/>
        Public Event RestituisciRicevutaCompleted As RestituisciRicevutaCompletedEventHandler
        
        '''<remarks/>
        Public Event RestituisciRicevutaAlfaCompleted As RestituisciRicevutaAlfaCompletedEventHandler
        
        '''<remarks/>
        Public Event ControlloRicevutaCompleted As ControlloRicevutaCompletedEventHandler
        
        '''<remarks/>
        Public Event ControlloAutorizzazioniInvioCompleted As ControlloAutorizzazioniInvioCompletedEventHandler
        
        '''<remarks/>
        Public Event SalvaLOGCompleted As SalvaLOGCompletedEventHandler
        
        '''<remarks/>
        Public Event SalvaLOGXMLCompleted As SalvaLOGXMLCompletedEventHandler
        
        '''<remarks/>
        Public Event SalvaLOGXMLNEWCompleted As SalvaLOGXMLNEWCompletedEventHandler
        
        '''<remarks/>
        Public Event WLCompleted As WLCompletedEventHandler
        
        '''<remarks/>
        Public Event SalvaGUIDPIVACompleted As SalvaGUIDPIVACompletedEventHandler
        
        '''<remarks/>
        Public Event LeggiGUIDPIVACompleted As LeggiGUIDPIVACompletedEventHandler
        
        '''<remarks/>
        Public Event VerificaFattureACQCompleted As VerificaFattureACQCompletedEventHandler
        
        '''<remarks/>
        Public Event VerificaFattureACQNEWCompleted As VerificaFattureACQNEWCompletedEventHandler
        
        '''<remarks/>
        Public Event VerificaFattureACQV3Completed As VerificaFattureACQV3CompletedEventHandler
        
        '''<remarks/>
        Public Event VerificaFattureACQDEVCompleted As VerificaFattureACQDEVCompletedEventHandler
        
        '''<remarks/>
        Public Event SpostaFileACQCompleted As SpostaFileACQCompletedEventHandler
        
        '''<remarks/>
        Public Event VerificaPartitaIVAGuidCompleted As VerificaPartitaIVAGuidCompletedEventHandler
        
        '''<remarks/>
        Public Event ElencoFattureCompleted As ElencoFattureCompletedEventHandler
        
        '''<remarks/>
        Public Event RiapriFattureAcqCompleted As RiapriFattureAcqCompletedEventHandler
        
        '''<remarks/>
        Public Event ContaFattureACQCompleted As ContaFattureACQCompletedEventHandler
        
        '''<remarks/>
        Public Event ContaFattureACQDEVCompleted As ContaFattureACQDEVCompletedEventHandler
        
        '''<remarks/>
        Public Event TestBooleanoCompleted As TestBooleanoCompletedEventHandler
        
        '''<remarks/>
        Public Event ElencoGIUDPIVACompleted As ElencoGIUDPIVACompletedEventHandler
        
        '''<remarks/>
        Public Event VerificaRicevuteVenCompleted As VerificaRicevuteVenCompletedEventHandler
        
        '''<remarks/>
        Public Event AttivaAlertCompleted As AttivaAlertCompletedEventHandler
        
        '''<remarks/>
        Public Event AttivaAlertV2Completed As AttivaAlertV2CompletedEventHandler
        
        '''<remarks/>
        Public Event VerificaAlertCompleted As VerificaAlertCompletedEventHandler
        
        '''<remarks/>
        Public Event ScaricaMTCompleted As ScaricaMTCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ControlloDati", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ControlloDati(ByVal Credenziali As String, ByVal PIVA As String) As String
            ' Blocks until the response arrives. Invoke finds this method by its name and reads
            ' its SoapDocumentMethod attribute for the action and namespaces, so the string must
            ' match the method name exactly. Array elements map to parameters by position, so
            ' Credenziali stays first and PIVA second. Network errors and SOAP faults surface as
            ' exceptions thrown from Invoke.
            Dim results() As Object = Me.Invoke("ControlloDati", New Object() {Credenziali, PIVA})
            ' The wrapped response carries one return value, read from index 0 and converted to
            ' String by CType; with Option Strict Off the conversion is checked only at run time.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ControlloDatiAsync(ByVal Credenziali As String, ByVal PIVA As String)
            ' Shorthand overload that passes Nothing as userState. Several calls started this way
            ' at once cannot be told apart by state in their completion events.
            Me.ControlloDatiAsync(Credenziali, PIVA, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ControlloDatiAsync(ByVal Credenziali As String, ByVal PIVA As String, ByVal userState As Object)
            ' Lazy creation: testing for Nothing keeps a single delegate per operation instead of
            ' allocating a new one for every async call.
            If (Me.ControlloDatiOperationCompleted Is Nothing) Then
                ' Binds the shared delegate to this instance's private handler, which is how the
                ' base class gets back into typed event raising.
                Me.ControlloDatiOperationCompleted = AddressOf Me.OnControlloDatiOperationCompleted
            End If
            ' Returns at once while the request runs in the background. The completion delegate is
            ' posted through the synchronization context captured when the call started, so in a
            ' UI application the event handler runs on the UI thread. The argument array must
            ' mirror the one in ControlloDati so both forms send the same request.
            Me.InvokeAsync("ControlloDati", New Object() {Credenziali, PIVA}, Me.ControlloDatiOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the completion object built by the base class, typed only as Object because
        ''' SendOrPostCallback is untyped.
        ''' </summary>
        Private Sub OnControlloDatiOperationCompleted(ByVal arg As Object)
            ' ControlloDatiCompletedEvent is the hidden backing field VB creates for the
            ' ControlloDatiCompleted event. With no handler attached the outcome is discarded
            ' without building event arguments, and any error it carried goes unseen.
            If (Not (Me.ControlloDatiCompletedEvent) Is Nothing) Then
                ' The cast holds because InvokeAsync always passes an InvokeCompletedEventArgs to
                ' the delegate it was given.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the response objects, and the typed arguments class receives it
                ' together with the error, the cancellation flag and the caller's userState.
                ' Handlers should therefore look at Error and Cancelled before using the result.
                RaiseEvent ControlloDatiCompleted(Me, New ControlloDatiCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RestituisciRicevuta", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RestituisciRicevuta(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvio As Long, ByVal SiglaRicevuta As String) As String
            ' Sends Credenziali, IDCodice, DataDoc, ProgressivioInvio and SiglaRicevuta in this
            ' order. The serializer writes DataDoc as an XML date-time and ProgressivioInvio as a
            ' 64-bit long under wrapped literal style. Each element takes its parameter's name, so
            ' renaming a parameter changes the request the service receives.
            Dim results() As Object = Me.Invoke("RestituisciRicevuta", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvio, SiglaRicevuta})
            ' The answer comes back as a single String in results(0), as with ControlloDati.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RestituisciRicevutaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvio As Long, ByVal SiglaRicevuta As String)
            ' Delegates to the six-argument overload with no user state.
            Me.RestituisciRicevutaAsync(Credenziali, IDCodice, DataDoc, ProgressivioInvio, SiglaRicevuta, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RestituisciRicevutaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvio As Long, ByVal SiglaRicevuta As String, ByVal userState As Object)
            ' Same lazy delegate setup as ControlloDatiAsync, bound here to the
            ' RestituisciRicevuta handler.
            If (Me.RestituisciRicevutaOperationCompleted Is Nothing) Then
                Me.RestituisciRicevutaOperationCompleted = AddressOf Me.OnRestituisciRicevutaOperationCompleted
            End If
            ' The five arguments are packed in the same order as the blocking call; a difference
            ' between the two arrays would make synchronous and asynchronous calls send different
            ' requests.
            Me.InvokeAsync("RestituisciRicevuta", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvio, SiglaRicevuta}, Me.RestituisciRicevutaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs on the context captured at InvokeAsync time, not necessarily on the thread that
        ''' finished the network call.
        ''' </summary>
        Private Sub OnRestituisciRicevutaOperationCompleted(ByVal arg As Object)
            ' Skips all work when nobody subscribed to RestituisciRicevutaCompleted.
            If (Not (Me.RestituisciRicevutaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The String result reaches handlers through
                ' RestituisciRicevutaCompletedEventArgs, built from the same Results array the
                ' blocking form reads at index 0.
                RaiseEvent RestituisciRicevutaCompleted(Me, New RestituisciRicevutaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RestituisciRicevutaAlfa", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RestituisciRicevutaAlfa(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvioAlfa As String, ByVal SiglaRicevuta As String) As String
            ' Same wire shape as RestituisciRicevuta except for the fourth element:
            ' ProgressivioInvioAlfa is a String, so a value such as "12A" can be sent where the
            ' other operation accepts only a Long.
            Dim results() As Object = Me.Invoke("RestituisciRicevutaAlfa", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvioAlfa, SiglaRicevuta})
            ' A single String result at index 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RestituisciRicevutaAlfaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvioAlfa As String, ByVal SiglaRicevuta As String)
            ' No user state is attached to calls started this way.
            Me.RestituisciRicevutaAlfaAsync(Credenziali, IDCodice, DataDoc, ProgressivioInvioAlfa, SiglaRicevuta, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RestituisciRicevutaAlfaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvioAlfa As String, ByVal SiglaRicevuta As String, ByVal userState As Object)
            ' Lazily creates the delegate for the Alfa variant; it never shares the
            ' RestituisciRicevuta one.
            If (Me.RestituisciRicevutaAlfaOperationCompleted Is Nothing) Then
                Me.RestituisciRicevutaAlfaOperationCompleted = AddressOf Me.OnRestituisciRicevutaAlfaOperationCompleted
            End If
            ' Argument order matches RestituisciRicevutaAlfa exactly, including the string
            ' progressive in fourth place.
            Me.InvokeAsync("RestituisciRicevutaAlfa", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvioAlfa, SiglaRicevuta}, Me.RestituisciRicevutaAlfaOperationCompleted, userState)
        End Sub
        
        Private Sub OnRestituisciRicevutaAlfaOperationCompleted(ByVal arg As Object)
            ' Returns silently when no handler listens.
            If (Not (Me.RestituisciRicevutaAlfaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised with RestituisciRicevutaAlfaCompletedEventArgs so handlers can read the
                ' String result next to the error and cancellation state.
                RaiseEvent RestituisciRicevutaAlfaCompleted(Me, New RestituisciRicevutaAlfaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ControlloRicevuta", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub ControlloRicevuta(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvio As Long, ByVal SiglaRicevuta As String, ByVal NomeFile As String)
            ' The array Invoke returns is ignored because this operation declares no return value.
            ' The call still blocks until the response arrives, and a fault still throws. NomeFile
            ' is the sixth element, after the same five values RestituisciRicevuta sends.
            Me.Invoke("ControlloRicevuta", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvio, SiglaRicevuta, NomeFile})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ControlloRicevutaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvio As Long, ByVal SiglaRicevuta As String, ByVal NomeFile As String)
            ' Forwards all six values plus a Nothing user state.
            Me.ControlloRicevutaAsync(Credenziali, IDCodice, DataDoc, ProgressivioInvio, SiglaRicevuta, NomeFile, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ControlloRicevutaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvio As Long, ByVal SiglaRicevuta As String, ByVal NomeFile As String, ByVal userState As Object)
            ' Creates the ControlloRicevuta delegate on first use only.
            If (Me.ControlloRicevutaOperationCompleted Is Nothing) Then
                Me.ControlloRicevutaOperationCompleted = AddressOf Me.OnControlloRicevutaOperationCompleted
            End If
            ' The six-value array mirrors the blocking ControlloRicevuta call element for element.
            Me.InvokeAsync("ControlloRicevuta", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvio, SiglaRicevuta, NomeFile}, Me.ControlloRicevutaOperationCompleted, userState)
        End Sub
        
        Private Sub OnControlloRicevutaOperationCompleted(ByVal arg As Object)
            ' No subscribers means no event and no record of the outcome.
            If (Not (Me.ControlloRicevutaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A void operation has no typed arguments class, so handlers receive plain
                ' AsyncCompletedEventArgs carrying only Error, Cancelled and UserState;
                ' invokeArgs.Results is not passed on.
                RaiseEvent ControlloRicevutaCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ControlloAutorizzazioniInvio", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ControlloAutorizzazioniInvio(ByVal LIC As String, ByVal Credenziali As String) As Boolean
            ' Argument order here is LIC then Credenziali, unlike ControlloDati where Credenziali
            ' comes first. Both are Strings, so swapping them compiles without complaint and sends
            ' the wrong values.
            Dim results() As Object = Me.Invoke("ControlloAutorizzazioniInvio", New Object() {LIC, Credenziali})
            ' The boolean element in the response is converted to Boolean by CType at index 0.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ControlloAutorizzazioniInvioAsync(ByVal LIC As String, ByVal Credenziali As String)
            ' Passes Nothing as userState to the three-argument overload.
            Me.ControlloAutorizzazioniInvioAsync(LIC, Credenziali, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ControlloAutorizzazioniInvioAsync(ByVal LIC As String, ByVal Credenziali As String, ByVal userState As Object)
            ' Lazy one-time creation of this operation's completion delegate.
            If (Me.ControlloAutorizzazioniInvioOperationCompleted Is Nothing) Then
                Me.ControlloAutorizzazioniInvioOperationCompleted = AddressOf Me.OnControlloAutorizzazioniInvioOperationCompleted
            End If
            ' Array order matches the blocking call: LIC, Credenziali.
            Me.InvokeAsync("ControlloAutorizzazioniInvio", New Object() {LIC, Credenziali}, Me.ControlloAutorizzazioniInvioOperationCompleted, userState)
        End Sub
        
        Private Sub OnControlloAutorizzazioniInvioOperationCompleted(ByVal arg As Object)
            ' Guard on the event's backing field, as in the other handlers.
            If (Not (Me.ControlloAutorizzazioniInvioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed arguments carry the Boolean result from Results alongside error and
                ' cancellation state.
                RaiseEvent ControlloAutorizzazioniInvioCompleted(Me, New ControlloAutorizzazioniInvioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvaLOG", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SalvaLOG(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String)
            ' Fire-and-wait call with no result. GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE and
            ' Credenziali go out in this order, with DATAORA serialized as an XML date-time.
            Me.Invoke("SalvaLOG", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SalvaLOGAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String)
            ' Shorthand async form without user state.
            Me.SalvaLOGAsync(GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SalvaLOGAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, ByVal userState As Object)
            ' Creates the SalvaLOG delegate the first time an async save is started.
            If (Me.SalvaLOGOperationCompleted Is Nothing) Then
                Me.SalvaLOGOperationCompleted = AddressOf Me.OnSalvaLOGOperationCompleted
            End If
            ' The five values are packed in the same order as the blocking SalvaLOG.
            Me.InvokeAsync("SalvaLOG", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali}, Me.SalvaLOGOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvaLOGOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, an async save that failed leaves no trace on the
            ' client.
            If (Not (Me.SalvaLOGCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' No result to pass on, so only error, cancellation and user state reach handlers.
                RaiseEvent SalvaLOGCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvaLOGXML", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SalvaLOGXML(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String)
            ' Sends eight values. The XmlElement attribute on FileXML makes the serializer write
            ' the bytes as base64 text, so the element grows by about a third: a 3,000-byte file
            ' becomes 4,000 characters. The async overloads carry no such attribute, but
            ' InvokeAsync looks up this method by name, so async calls encode FileXML the same
            ' way.
            Me.Invoke("SalvaLOGXML", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SalvaLOGXMLAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String)
            ' Forwards the eight values with a Nothing user state.
            Me.SalvaLOGXMLAsync(GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SalvaLOGXMLAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String, ByVal userState As Object)
            ' Creates the SalvaLOGXML delegate on first async use.
            If (Me.SalvaLOGXMLOperationCompleted Is Nothing) Then
                Me.SalvaLOGXMLOperationCompleted = AddressOf Me.OnSalvaLOGXMLOperationCompleted
            End If
            ' Same eight-element order as the blocking call; the byte array goes out
            ' base64-encoded through this method's metadata.
            Me.InvokeAsync("SalvaLOGXML", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario}, Me.SalvaLOGXMLOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvaLOGXMLOperationCompleted(ByVal arg As Object)
            ' Skips event raising when no one has subscribed.
            If (Not (Me.SalvaLOGXMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Void operation, so plain AsyncCompletedEventArgs without results.
                RaiseEvent SalvaLOGXMLCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvaLOGXMLNEW", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SalvaLOGXMLNEW(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String, ByVal VERSIONE As String)
            ' Same eight values as SalvaLOGXML followed by VERSIONE as a ninth String element.
            ' FileXML is base64-encoded in the same way.
            Me.Invoke("SalvaLOGXMLNEW", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario, VERSIONE})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SalvaLOGXMLNEWAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String, ByVal VERSIONE As String)
            ' Shorthand form; the user state passed on is Nothing.
            Me.SalvaLOGXMLNEWAsync(GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario, VERSIONE, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SalvaLOGXMLNEWAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String, ByVal VERSIONE As String, ByVal userState As Object)
            ' One delegate for all SalvaLOGXMLNEW async calls on this instance.
            If (Me.SalvaLOGXMLNEWOperationCompleted Is Nothing) Then
                Me.SalvaLOGXMLNEWOperationCompleted = AddressOf Me.OnSalvaLOGXMLNEWOperationCompleted
            End If
            ' Nine-element array in the same order as the blocking method, ending with VERSIONE.
            Me.InvokeAsync("SalvaLOGXMLNEW", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario, VERSIONE}, Me.SalvaLOGXMLNEWOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvaLOGXMLNEWOperationCompleted(ByVal arg As Object)
            ' No handler, no event.
            If (Not (Me.SalvaLOGXMLNEWCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Reports only completion status, as this operation returns nothing.
                RaiseEvent SalvaLOGXMLNEWCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WL", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub WL(ByVal GuidP As String, ByVal Credenziali As String, ByVal Elimina As Boolean)
            ' Sends GuidP, Credenziali and the Boolean Elimina to the WL operation and waits; no
            ' value comes back.
            Me.Invoke("WL", New Object() {GuidP, Credenziali, Elimina})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub WLAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal Elimina As Boolean)
            ' Starts WL asynchronously with no user state.
            Me.WLAsync(GuidP, Credenziali, Elimina, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub WLAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal Elimina As Boolean, ByVal userState As Object)
            ' Lazily creates the WL completion delegate.
            If (Me.WLOperationCompleted Is Nothing) Then
                Me.WLOperationCompleted = AddressOf Me.OnWLOperationCompleted
            End If
            ' Three values in the same order as the blocking WL.
            Me.InvokeAsync("WL", New Object() {GuidP, Credenziali, Elimina}, Me.WLOperationCompleted, userState)
        End Sub
        
        Private Sub OnWLOperationCompleted(ByVal arg As Object)
            ' Handler does nothing if WLCompleted has no subscribers.
            If (Not (Me.WLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Plain completion arguments, since WL has no result.
                RaiseEvent WLCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvaGUIDPIVA", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SalvaGUIDPIVA(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal Elimina As Boolean)
            ' Four values, with the Boolean Elimina last; the call blocks and returns nothing.
            Me.Invoke("SalvaGUIDPIVA", New Object() {GuidP, Credenziali, PartitaIVA, Elimina})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SalvaGUIDPIVAAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal Elimina As Boolean)
            ' Shorthand async form for SalvaGUIDPIVA.
            Me.SalvaGUIDPIVAAsync(GuidP, Credenziali, PartitaIVA, Elimina, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SalvaGUIDPIVAAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal Elimina As Boolean, ByVal userState As Object)
            ' Delegate is built once and reused for later SalvaGUIDPIVA async calls.
            If (Me.SalvaGUIDPIVAOperationCompleted Is Nothing) Then
                Me.SalvaGUIDPIVAOperationCompleted = AddressOf Me.OnSalvaGUIDPIVAOperationCompleted
            End If
            ' Element order matches the blocking call: GuidP, Credenziali, PartitaIVA, Elimina.
            Me.InvokeAsync("SalvaGUIDPIVA", New Object() {GuidP, Credenziali, PartitaIVA, Elimina}, Me.SalvaGUIDPIVAOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvaGUIDPIVAOperationCompleted(ByVal arg As Object)
            ' Nothing is raised when no handler listens.
            If (Not (Me.SalvaGUIDPIVACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Void operation, so no Results are handed to handlers.
                RaiseEvent SalvaGUIDPIVACompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LeggiGUIDPIVA", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LeggiGUIDPIVA(ByVal GuidP As String, ByVal Credenziali As String) As System.Data.DataSet
            ' Two string arguments, GuidP then Credenziali; the response is a DataSet rather than
            ' a scalar.
            Dim results() As Object = Me.Invoke("LeggiGUIDPIVA", New Object() {GuidP, Credenziali})
            ' The DataSet is rebuilt from the XML of the response, schema and rows together, and
            ' cast from Object.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LeggiGUIDPIVAAsync(ByVal GuidP As String, ByVal Credenziali As String)
            ' No user state for calls started through this overload.
            Me.LeggiGUIDPIVAAsync(GuidP, Credenziali, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LeggiGUIDPIVAAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal userState As Object)
            ' Creates the LeggiGUIDPIVA delegate on first async use.
            If (Me.LeggiGUIDPIVAOperationCompleted Is Nothing) Then
                Me.LeggiGUIDPIVAOperationCompleted = AddressOf Me.OnLeggiGUIDPIVAOperationCompleted
            End If
            ' Same two-element array as the blocking LeggiGUIDPIVA.
            Me.InvokeAsync("LeggiGUIDPIVA", New Object() {GuidP, Credenziali}, Me.LeggiGUIDPIVAOperationCompleted, userState)
        End Sub
        
        Private Sub OnLeggiGUIDPIVAOperationCompleted(ByVal arg As Object)
            ' Guard on the backing field of LeggiGUIDPIVACompleted.
            If (Not (Me.LeggiGUIDPIVACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The deserialized DataSet travels to handlers inside
                ' LeggiGUIDPIVACompletedEventArgs.
                RaiseEvent LeggiGUIDPIVACompleted(Me, New LeggiGUIDPIVACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaFattureACQ", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaFattureACQ(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String) As String
            ' VerificaFattureACQ, VerificaFattureACQNEW, VerificaFattureACQV3 and
            ' VerificaFattureACQDEV all take three Strings in the order GuidP, Credenziali,
            ' PartitaIVA and return a String. Only the operation name, and so the SOAP action,
            ' tells them apart on the client side.
            Dim results() As Object = Me.Invoke("VerificaFattureACQ", New Object() {GuidP, Credenziali, PartitaIVA})
            ' String result at index 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VerificaFattureACQAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String)
            ' Passes Nothing as user state.
            Me.VerificaFattureACQAsync(GuidP, Credenziali, PartitaIVA, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VerificaFattureACQAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal userState As Object)
            ' Lazy delegate for the first of the VerificaFattureACQ variants.
            If (Me.VerificaFattureACQOperationCompleted Is Nothing) Then
                Me.VerificaFattureACQOperationCompleted = AddressOf Me.OnVerificaFattureACQOperationCompleted
            End If
            ' Three strings in the same order as the blocking call.
            Me.InvokeAsync("VerificaFattureACQ", New Object() {GuidP, Credenziali, PartitaIVA}, Me.VerificaFattureACQOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaFattureACQOperationCompleted(ByVal arg As Object)
            ' No subscribers, no event.
            If (Not (Me.VerificaFattureACQCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' String result delivered through VerificaFattureACQCompletedEventArgs.
                RaiseEvent VerificaFattureACQCompleted(Me, New VerificaFattureACQCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaFattureACQNEW", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaFattureACQNEW(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String) As String
            ' Identical arguments to VerificaFattureACQ; only the operation name differs, which
            ' selects a different SOAP action.
            Dim results() As Object = Me.Invoke("VerificaFattureACQNEW", New Object() {GuidP, Credenziali, PartitaIVA})
            ' Cast of the single String response.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VerificaFattureACQNEWAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String)
            ' Async shorthand without user state.
            Me.VerificaFattureACQNEWAsync(GuidP, Credenziali, PartitaIVA, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VerificaFattureACQNEWAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal userState As Object)
            ' This variant has its own delegate, so its completions never reach the
            ' VerificaFattureACQ event.
            If (Me.VerificaFattureACQNEWOperationCompleted Is Nothing) Then
                Me.VerificaFattureACQNEWOperationCompleted = AddressOf Me.OnVerificaFattureACQNEWOperationCompleted
            End If
            ' Same three-string order: GuidP, Credenziali, PartitaIVA.
            Me.InvokeAsync("VerificaFattureACQNEW", New Object() {GuidP, Credenziali, PartitaIVA}, Me.VerificaFattureACQNEWOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaFattureACQNEWOperationCompleted(ByVal arg As Object)
            ' Event raised only when a handler is attached.
            If (Not (Me.VerificaFattureACQNEWCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Typed arguments specific to the NEW variant carry its String result.
                RaiseEvent VerificaFattureACQNEWCompleted(Me, New VerificaFattureACQNEWCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaFattureACQV3", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaFattureACQV3(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String) As String
            ' Third variant with the same three strings; choosing the wrong method name here
            ' silently calls a different remote operation.
            Dim results() As Object = Me.Invoke("VerificaFattureACQV3", New Object() {GuidP, Credenziali, PartitaIVA})
            ' Returns the String at index 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VerificaFattureACQV3Async(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String)
            ' No user state attached.
            Me.VerificaFattureACQV3Async(GuidP, Credenziali, PartitaIVA, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VerificaFattureACQV3Async(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal userState As Object)
            ' Separate lazily created delegate for the V3 variant.
            If (Me.VerificaFattureACQV3OperationCompleted Is Nothing) Then
                Me.VerificaFattureACQV3OperationCompleted = AddressOf Me.OnVerificaFattureACQV3OperationCompleted
            End If
            ' Argument order is unchanged from the other variants.
            Me.InvokeAsync("VerificaFattureACQV3", New Object() {GuidP, Credenziali, PartitaIVA}, Me.VerificaFattureACQV3OperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaFattureACQV3OperationCompleted(ByVal arg As Object)
            ' Backing-field check for VerificaFattureACQV3Completed.
            If (Not (Me.VerificaFattureACQV3CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' V3-specific arguments class wraps the String result.
                RaiseEvent VerificaFattureACQV3Completed(Me, New VerificaFattureACQV3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaFattureACQDEV", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaFattureACQDEV(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String) As String
            ' Fourth variant of the same call shape, sent under the VerificaFattureACQDEV action.
            Dim results() As Object = Me.Invoke("VerificaFattureACQDEV", New Object() {GuidP, Credenziali, PartitaIVA})
            ' Converts results(0) to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VerificaFattureACQDEVAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String)
            ' Shorthand without user state.
            Me.VerificaFattureACQDEVAsync(GuidP, Credenziali, PartitaIVA, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VerificaFattureACQDEVAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal userState As Object)
            ' Builds the DEV variant's delegate once.
            If (Me.VerificaFattureACQDEVOperationCompleted Is Nothing) Then
                Me.VerificaFattureACQDEVOperationCompleted = AddressOf Me.OnVerificaFattureACQDEVOperationCompleted
            End If
            ' Same GuidP, Credenziali, PartitaIVA order as the blocking DEV call.
            Me.InvokeAsync("VerificaFattureACQDEV", New Object() {GuidP, Credenziali, PartitaIVA}, Me.VerificaFattureACQDEVOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaFattureACQDEVOperationCompleted(ByVal arg As Object)
            ' No handler means the result is dropped.
            If (Not (Me.VerificaFattureACQDEVCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Typed arguments for the DEV variant.
                RaiseEvent VerificaFattureACQDEVCompleted(Me, New VerificaFattureACQDEVCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SpostaFileACQ", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SpostaFileACQ(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal ID As Long)
            ' Blocks and returns nothing. ID is a Long and goes out as the fourth element, after
            ' the three strings in the GuidP, Credenziali, PartitaIVA order.
            Me.Invoke("SpostaFileACQ", New Object() {GuidP, Credenziali, PartitaIVA, ID})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SpostaFileACQAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal ID As Long)
            ' Async shorthand passing no user state.
            Me.SpostaFileACQAsync(GuidP, Credenziali, PartitaIVA, ID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SpostaFileACQAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal ID As Long, ByVal userState As Object)
            ' Creates the SpostaFileACQ delegate on first use.
            If (Me.SpostaFileACQOperationCompleted Is Nothing) Then
                Me.SpostaFileACQOperationCompleted = AddressOf Me.OnSpostaFileACQOperationCompleted
            End If
            ' Element order matches the blocking SpostaFileACQ, with the Long ID last.
            Me.InvokeAsync("SpostaFileACQ", New Object() {GuidP, Credenziali, PartitaIVA, ID}, Me.SpostaFileACQOperationCompleted, userState)
        End Sub
        
        Private Sub OnSpostaFileACQOperationCompleted(ByVal arg As Object)
            ' No subscribers, no event.
            If (Not (Me.SpostaFileACQCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Void operation, so only status information reaches handlers.
                RaiseEvent SpostaFileACQCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaPartitaIVAGuid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaPartitaIVAGuid(ByVal GuidP As String, ByVal PartitaIVA As String, ByVal Credenziali As String) As Boolean
            ' Order here is GuidP, PartitaIVA, Credenziali, with Credenziali and PartitaIVA
            ' swapped compared with VerificaFattureACQ. All three are Strings, so passing them in
            ' the other family's order compiles and sends mismatched values.
            Dim results() As Object = Me.Invoke("VerificaPartitaIVAGuid", New Object() {GuidP, PartitaIVA, Credenziali})
            ' Boolean result converted by CType.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VerificaPartitaIVAGuidAsync(ByVal GuidP As String, ByVal PartitaIVA As String, ByVal Credenziali As String)
            ' Forwards the three strings and a Nothing user state.
            Me.VerificaPartitaIVAGuidAsync(GuidP, PartitaIVA, Credenziali, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VerificaPartitaIVAGuidAsync(ByVal GuidP As String, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal userState As Object)
            ' Lazy delegate for VerificaPartitaIVAGuid.
            If (Me.VerificaPartitaIVAGuidOperationCompleted Is Nothing) Then
                Me.VerificaPartitaIVAGuidOperationCompleted = AddressOf Me.OnVerificaPartitaIVAGuidOperationCompleted
            End If
            ' Keeps the GuidP, PartitaIVA, Credenziali order of the blocking call.
            Me.InvokeAsync("VerificaPartitaIVAGuid", New Object() {GuidP, PartitaIVA, Credenziali}, Me.VerificaPartitaIVAGuidOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaPartitaIVAGuidOperationCompleted(ByVal arg As Object)
            ' Handler exits when no one subscribed.
            If (Not (Me.VerificaPartitaIVAGuidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Boolean result carried in the typed event arguments.
                RaiseEvent VerificaPartitaIVAGuidCompleted(Me, New VerificaPartitaIVAGuidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ElencoFatture", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ElencoFatture(ByVal DataI As Date, ByVal DataF As Date, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String) As System.Data.DataSet
            ' Sends two Dates, DataI and DataF, as XML date-time values, then PartitaIVA,
            ' Credenziali and GUID. This operation names its identifier element GUID rather than
            ' GuidP on the wire, because the element takes the parameter name.
            Dim results() As Object = Me.Invoke("ElencoFatture", New Object() {DataI, DataF, PartitaIVA, Credenziali, GUID})
            ' The response is rebuilt into a DataSet and cast from Object.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ElencoFattureAsync(ByVal DataI As Date, ByVal DataF As Date, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String)
            ' Shorthand async form with no user state.
            Me.ElencoFattureAsync(DataI, DataF, PartitaIVA, Credenziali, GUID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ElencoFattureAsync(ByVal DataI As Date, ByVal DataF As Date, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String, ByVal userState As Object)
            ' One delegate per instance for ElencoFatture async calls.
            If (Me.ElencoFattureOperationCompleted Is Nothing) Then
                Me.ElencoFattureOperationCompleted = AddressOf Me.OnElencoFattureOperationCompleted
            End If
            ' Five-element array in the same order as the blocking ElencoFatture.
            Me.InvokeAsync("ElencoFatture", New Object() {DataI, DataF, PartitaIVA, Credenziali, GUID}, Me.ElencoFattureOperationCompleted, userState)
        End Sub
        
        Private Sub OnElencoFattureOperationCompleted(ByVal arg As Object)
            ' Guard on the backing field of ElencoFattureCompleted.
            If (Not (Me.ElencoFattureCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The DataSet result is handed to handlers through
                ' ElencoFattureCompletedEventArgs.
                RaiseEvent ElencoFattureCompleted(Me, New ElencoFattureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RiapriFattureAcq", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub RiapriFattureAcq(ByVal Lista As System.Data.DataTable, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String)
            ' Sends a whole DataTable as the first element; the serializer writes its schema and
            ' rows into the request. A DataTable without a TableName cannot be serialized, so such
            ' a call throws before anything is sent. Nothing comes back.
            Me.Invoke("RiapriFattureAcq", New Object() {Lista, PartitaIVA, Credenziali, GUID})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RiapriFattureAcqAsync(ByVal Lista As System.Data.DataTable, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String)
            ' Forwards the table and strings with a Nothing user state.
            Me.RiapriFattureAcqAsync(Lista, PartitaIVA, Credenziali, GUID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RiapriFattureAcqAsync(ByVal Lista As System.Data.DataTable, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String, ByVal userState As Object)
            ' Creates the RiapriFattureAcq delegate on first use.
            If (Me.RiapriFattureAcqOperationCompleted Is Nothing) Then
                Me.RiapriFattureAcqOperationCompleted = AddressOf Me.OnRiapriFattureAcqOperationCompleted
            End If
            ' The DataTable goes first, as in the blocking call, followed by PartitaIVA,
            ' Credenziali and GUID.
            Me.InvokeAsync("RiapriFattureAcq", New Object() {Lista, PartitaIVA, Credenziali, GUID}, Me.RiapriFattureAcqOperationCompleted, userState)
        End Sub
        
        Private Sub OnRiapriFattureAcqOperationCompleted(ByVal arg As Object)
            ' No subscribers, no event.
            If (Not (Me.RiapriFattureAcqCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Void operation, so handlers get status only, without results.
                RaiseEvent RiapriFattureAcqCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ContaFattureACQ", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ContaFattureACQ(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String) As Integer
            ' Three strings in the GuidP, Credenziali, PartitaIVA order; the response is an
            ' integer.
            Dim results() As Object = Me.Invoke("ContaFattureACQ", New Object() {GuidP, Credenziali, PartitaIVA})
            ' CType converts the integer element at index 0 to Integer.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ContaFattureACQAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String)
            ' Async shorthand without user state.
            Me.ContaFattureACQAsync(GuidP, Credenziali, PartitaIVA, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ContaFattureACQAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal userState As Object)
            ' Lazy delegate for ContaFattureACQ.
            If (Me.ContaFattureACQOperationCompleted Is Nothing) Then
                Me.ContaFattureACQOperationCompleted = AddressOf Me.OnContaFattureACQOperationCompleted
            End If
            ' Same three-string order as the blocking count.
            Me.InvokeAsync("ContaFattureACQ", New Object() {GuidP, Credenziali, PartitaIVA}, Me.ContaFattureACQOperationCompleted, userState)
        End Sub
        
        Private Sub OnContaFattureACQOperationCompleted(ByVal arg As Object)
            ' Handler returns early when nothing is subscribed.
            If (Not (Me.ContaFattureACQCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Integer result delivered through ContaFattureACQCompletedEventArgs.
                RaiseEvent ContaFattureACQCompleted(Me, New ContaFattureACQCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ContaFattureACQDEV", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ContaFattureACQDEV(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String) As Integer
            ' Same shape as ContaFattureACQ, sent under the ContaFattureACQDEV action.
            Dim results() As Object = Me.Invoke("ContaFattureACQDEV", New Object() {GuidP, Credenziali, PartitaIVA})
            ' Integer conversion of the single result.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ContaFattureACQDEVAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String)
            ' No user state.
            Me.ContaFattureACQDEVAsync(GuidP, Credenziali, PartitaIVA, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ContaFattureACQDEVAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal userState As Object)
            ' Separate delegate from ContaFattureACQ, so the two counts raise different events.
            If (Me.ContaFattureACQDEVOperationCompleted Is Nothing) Then
                Me.ContaFattureACQDEVOperationCompleted = AddressOf Me.OnContaFattureACQDEVOperationCompleted
            End If
            ' Argument order unchanged from the blocking DEV count.
            Me.InvokeAsync("ContaFattureACQDEV", New Object() {GuidP, Credenziali, PartitaIVA}, Me.ContaFattureACQDEVOperationCompleted, userState)
        End Sub
        
        Private Sub OnContaFattureACQDEVOperationCompleted(ByVal arg As Object)
            ' Skip when unsubscribed.
            If (Not (Me.ContaFattureACQDEVCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Integer result in the DEV-specific arguments class.
                RaiseEvent ContaFattureACQDEVCompleted(Me, New ContaFattureACQDEVCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TestBooleano", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TestBooleano() As Boolean
            ' New Object(-1) {} is an empty array, since an upper bound of -1 gives zero elements.
            ' The request carries only the wrapper element and no parameters.
            Dim results() As Object = Me.Invoke("TestBooleano", New Object(-1) {})
            ' Boolean result taken from index 0.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TestBooleanoAsync()
            ' The only overload chain here whose shorthand passes nothing but the user state.
            Me.TestBooleanoAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TestBooleanoAsync(ByVal userState As Object)
            ' Lazy delegate for TestBooleano.
            If (Me.TestBooleanoOperationCompleted Is Nothing) Then
                Me.TestBooleanoOperationCompleted = AddressOf Me.OnTestBooleanoOperationCompleted
            End If
            ' Sends the same empty argument array as the blocking call.
            Me.InvokeAsync("TestBooleano", New Object(-1) {}, Me.TestBooleanoOperationCompleted, userState)
        End Sub
        
        Private Sub OnTestBooleanoOperationCompleted(ByVal arg As Object)
            ' No handler, no event.
            If (Not (Me.TestBooleanoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Boolean result wrapped in TestBooleanoCompletedEventArgs.
                RaiseEvent TestBooleanoCompleted(Me, New TestBooleanoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ElencoGIUDPIVA", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ElencoGIUDPIVA(ByVal Credenziali As String) As String
            ' A single String argument, Credenziali, sent under the ElencoGIUDPIVA action as
            ' spelled; the answer is one String.
            Dim results() As Object = Me.Invoke("ElencoGIUDPIVA", New Object() {Credenziali})
            ' String result at index 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ElencoGIUDPIVAAsync(ByVal Credenziali As String)
            ' Forwards Credenziali with a Nothing user state.
            Me.ElencoGIUDPIVAAsync(Credenziali, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ElencoGIUDPIVAAsync(ByVal Credenziali As String, ByVal userState As Object)
            ' Creates the ElencoGIUDPIVA delegate on first use.
            If (Me.ElencoGIUDPIVAOperationCompleted Is Nothing) Then
                Me.ElencoGIUDPIVAOperationCompleted = AddressOf Me.OnElencoGIUDPIVAOperationCompleted
            End If
            ' One-element array, matching the blocking call.
            Me.InvokeAsync("ElencoGIUDPIVA", New Object() {Credenziali}, Me.ElencoGIUDPIVAOperationCompleted, userState)
        End Sub
        
        Private Sub OnElencoGIUDPIVAOperationCompleted(ByVal arg As Object)
            ' Guard on the event's backing field.
            If (Not (Me.ElencoGIUDPIVACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' String result passed on in typed arguments.
                RaiseEvent ElencoGIUDPIVACompleted(Me, New ElencoGIUDPIVACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaRicevuteVen", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaRicevuteVen(ByVal Credenziali As String, ByVal PIVA As String, ByVal GUIDP As String, ByVal ANNO As String) As Integer
            ' Order is Credenziali, PIVA, GUIDP, ANNO. ANNO is a String here, so a year goes out
            ' as text, for example "2024", not as a number, and the service decides how to read
            ' it. The result is an Integer.
            Dim results() As Object = Me.Invoke("VerificaRicevuteVen", New Object() {Credenziali, PIVA, GUIDP, ANNO})
            ' CType to Integer on the single returned value.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VerificaRicevuteVenAsync(ByVal Credenziali As String, ByVal PIVA As String, ByVal GUIDP As String, ByVal ANNO As String)
            ' No user state attached.
            Me.VerificaRicevuteVenAsync(Credenziali, PIVA, GUIDP, ANNO, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VerificaRicevuteVenAsync(ByVal Credenziali As String, ByVal PIVA As String, ByVal GUIDP As String, ByVal ANNO As String, ByVal userState As Object)
            ' Lazy creation of the VerificaRicevuteVen delegate.
            If (Me.VerificaRicevuteVenOperationCompleted Is Nothing) Then
                Me.VerificaRicevuteVenOperationCompleted = AddressOf Me.OnVerificaRicevuteVenOperationCompleted
            End If
            ' Same four-element order as the blocking call.
            Me.InvokeAsync("VerificaRicevuteVen", New Object() {Credenziali, PIVA, GUIDP, ANNO}, Me.VerificaRicevuteVenOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaRicevuteVenOperationCompleted(ByVal arg As Object)
            ' No subscribers, no event.
            If (Not (Me.VerificaRicevuteVenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Integer result delivered through VerificaRicevuteVenCompletedEventArgs.
                RaiseEvent VerificaRicevuteVenCompleted(Me, New VerificaRicevuteVenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AttivaAlert", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AttivaAlert(ByVal GuidP As String, ByVal Credenziali As String, ByVal StringaEmail As String, ByVal IDCodice As String) As String
            ' Four strings in the order GuidP, Credenziali, StringaEmail, IDCodice; StringaEmail
            ' travels as a single string element, whatever it contains. The answer is a String.
            Dim results() As Object = Me.Invoke("AttivaAlert", New Object() {GuidP, Credenziali, StringaEmail, IDCodice})
            ' String at index 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AttivaAlertAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal StringaEmail As String, ByVal IDCodice As String)
            ' Shorthand async form with no user state.
            Me.AttivaAlertAsync(GuidP, Credenziali, StringaEmail, IDCodice, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AttivaAlertAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal StringaEmail As String, ByVal IDCodice As String, ByVal userState As Object)
            ' Lazy delegate for AttivaAlert.
            If (Me.AttivaAlertOperationCompleted Is Nothing) Then
                Me.AttivaAlertOperationCompleted = AddressOf Me.OnAttivaAlertOperationCompleted
            End If
            ' Four-element array identical in order to the blocking call.
            Me.InvokeAsync("AttivaAlert", New Object() {GuidP, Credenziali, StringaEmail, IDCodice}, Me.AttivaAlertOperationCompleted, userState)
        End Sub
        
        Private Sub OnAttivaAlertOperationCompleted(ByVal arg As Object)
            ' Handler exits when unsubscribed.
            If (Not (Me.AttivaAlertCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' String result in AttivaAlertCompletedEventArgs.
                RaiseEvent AttivaAlertCompleted(Me, New AttivaAlertCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AttivaAlertV2", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AttivaAlertV2(ByVal GuidP As String, ByVal Credenziali As String, ByVal StringaEmail As String, ByVal IDCodice As String, ByVal REVERSEC As Boolean) As String
            ' Same four strings as AttivaAlert plus the Boolean REVERSEC as a fifth element, sent
            ' under its own SOAP action.
            Dim results() As Object = Me.Invoke("AttivaAlertV2", New Object() {GuidP, Credenziali, StringaEmail, IDCodice, REVERSEC})
            ' String result at index 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AttivaAlertV2Async(ByVal GuidP As String, ByVal Credenziali As String, ByVal StringaEmail As String, ByVal IDCodice As String, ByVal REVERSEC As Boolean)
            ' Forwards five values and a Nothing user state.
            Me.AttivaAlertV2Async(GuidP, Credenziali, StringaEmail, IDCodice, REVERSEC, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AttivaAlertV2Async(ByVal GuidP As String, ByVal Credenziali As String, ByVal StringaEmail As String, ByVal IDCodice As String, ByVal REVERSEC As Boolean, ByVal userState As Object)
            ' Separate delegate from AttivaAlert, so V2 completions raise only
            ' AttivaAlertV2Completed.
            If (Me.AttivaAlertV2OperationCompleted Is Nothing) Then
                Me.AttivaAlertV2OperationCompleted = AddressOf Me.OnAttivaAlertV2OperationCompleted
            End If
            ' Five-element array, REVERSEC last, as in the blocking call.
            Me.InvokeAsync("AttivaAlertV2", New Object() {GuidP, Credenziali, StringaEmail, IDCodice, REVERSEC}, Me.AttivaAlertV2OperationCompleted, userState)
        End Sub
        
        Private Sub OnAttivaAlertV2OperationCompleted(ByVal arg As Object)
            ' No handler, no event.
            If (Not (Me.AttivaAlertV2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' String result wrapped in V2-specific arguments.
                RaiseEvent AttivaAlertV2Completed(Me, New AttivaAlertV2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaAlert", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaAlert(ByVal GuidP As String, ByVal Credenziali As String, ByVal IDCodice As String) As String
            ' Three strings in the order GuidP, Credenziali, IDCodice; returns a String.
            Dim results() As Object = Me.Invoke("VerificaAlert", New Object() {GuidP, Credenziali, IDCodice})
            ' Single String result cast from Object.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VerificaAlertAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal IDCodice As String)
            ' No user state for this form.
            Me.VerificaAlertAsync(GuidP, Credenziali, IDCodice, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VerificaAlertAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal IDCodice As String, ByVal userState As Object)
            ' Lazily creates the VerificaAlert delegate.
            If (Me.VerificaAlertOperationCompleted Is Nothing) Then
                Me.VerificaAlertOperationCompleted = AddressOf Me.OnVerificaAlertOperationCompleted
            End If
            ' Same three-element order as the blocking VerificaAlert.
            Me.InvokeAsync("VerificaAlert", New Object() {GuidP, Credenziali, IDCodice}, Me.VerificaAlertOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaAlertOperationCompleted(ByVal arg As Object)
            ' Skips work when no one subscribed.
            If (Not (Me.VerificaAlertCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' String result in VerificaAlertCompletedEventArgs.
                RaiseEvent VerificaAlertCompleted(Me, New VerificaAlertCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ScaricaMT", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ScaricaMT(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal IDRIGO As Long) As String
            ' Three strings in the GuidP, Credenziali, PartitaIVA order, then IDRIGO as a 64-bit
            ' Long; the answer is a String.
            Dim results() As Object = Me.Invoke("ScaricaMT", New Object() {GuidP, Credenziali, PartitaIVA, IDRIGO})
            ' String at index 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ScaricaMTAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal IDRIGO As Long)
            ' Forwards four values with a Nothing user state.
            Me.ScaricaMTAsync(GuidP, Credenziali, PartitaIVA, IDRIGO, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ScaricaMTAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal IDRIGO As Long, ByVal userState As Object)
            ' Creates the ScaricaMT delegate on first async use.
            If (Me.ScaricaMTOperationCompleted Is Nothing) Then
                Me.ScaricaMTOperationCompleted = AddressOf Me.OnScaricaMTOperationCompleted
            End If
            ' Same four-element order as the blocking ScaricaMT, with IDRIGO last.
            Me.InvokeAsync("ScaricaMT", New Object() {GuidP, Credenziali, PartitaIVA, IDRIGO}, Me.ScaricaMTOperationCompleted, userState)
        End Sub
        
        Private Sub OnScaricaMTOperationCompleted(ByVal arg As Object)
            ' Guard on the backing field of ScaricaMTCompleted.
            If (Not (Me.ScaricaMTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' String result passed to handlers through ScaricaMTCompletedEventArgs.
                RaiseEvent ScaricaMTCompleted(Me, New ScaricaMTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards to the base class, which cancels the pending call started with this same
            ' userState object; that call's Completed event then reports Cancelled. Calls started
            ' without a user state give the caller no object of their own to pass here.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL counts as a local endpoint for the credential rules in the
        ''' constructor and the Url setter.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or the empty string counts as not local and returns before any parsing, so
            ' an unset URL never grants default credentials.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Parsing requires an absolute URI; a relative or malformed string makes the Uri
            ' constructor throw, and the exception reaches whoever set the URL.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Only the high-port localhost case reaches this return.
                Return true
            End If
            ' Every other parsed URL, including remote hosts on any port, is treated as not local.
            Return false
        End Function
    End Class
    
End Namespace
