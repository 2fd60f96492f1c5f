' A SOAP-over-HTTP client for a remote licensing service that checks, activates, renews,
' deactivates and publishes client licences. Each remote operation has one blocking method and two
' async overloads. The blocking method passes the operation name and a positional argument array
' to Invoke and casts the first returned value. The async pair queues the same call through
' InvokeAsync and later raises that operation's Completed event from a private callback. The
' endpoint address comes from application settings. Url and UseDefaultCredentials are shadowed and
' share one flag, so that moving off a localhost endpoint drops credentials that were switched on
' automatically but keeps credentials the caller chose.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WBFatturazione
    
    ''' <summary>
    ''' The binding name and namespace in these attributes are read by SoapHttpClientProtocol when
    ''' it builds requests, so they must match the service description. DebuggerStepThrough makes
    ''' the debugger step over the whole class instead of entering each proxy method.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServizioAttivazioniFatturazioneNetSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class ServizioAttivazioniFatturazioneNet
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each operation has one callback field like this one. It stays Nothing until the first
        ''' async call of that operation, then holds a delegate to the matching
        ''' On...OperationCompleted method, which every later call reuses.
        ''' </summary>
        Private VerificaLicenzaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CodiceAttivazioneGestionaleOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AttivaLicenzaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RinnovaLicenzaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PubblicaGUIDClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PubblicaGUIDClienteGestionaleOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RestituisciDatasetOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CodiceAttivazioneOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DisattivazioneLicenzaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private NumeroDisattivazioniOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This field follows the same rule: ForzaNrDisattivazioniAsync fills it lazily and then
        ''' reuses it.
        ''' </summary>
        Private ForzaNrDisattivazioniOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while UseDefaultCredentials was turned on by the constructor because the
        ''' endpoint is on localhost. True once the caller assigns UseDefaultCredentials, or when
        ''' the constructor finds a non-local endpoint. Only the Url setter reads it.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The endpoint comes from the settings entry, and credentials are decided from that
        ''' address. A caller who needs different credentials must set UseDefaultCredentials after
        ''' construction, which also fixes the flag to True.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' This assignment goes through the shadowed Url setter below, not straight to the base
            ' property. So the credential check in the setter also runs here, with the flag still
            ' at its default of False.
            Me.Url = Global.ElteRo.My.MySettings.Default.ElteRo_WBFatturazione_ServizioAttivazioniFatturazioneNet
            ' Example: an address with host localhost and port 8080 passes the check. Credentials
            ' are enabled and marked as not explicit, so a later move to a remote host can
            ' withdraw them.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other address, the base default for credentials is left as it is. The
                ' flag is marked explicit so the Url setter will never change credentials
                ' afterwards.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Because this uses Shadows and not Overrides, the extra logic runs only when the object
        ''' is reached through a variable of this class's type. Code holding it as
        ''' SoapHttpClientProtocol sets the base Url directly and skips the check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current address is local, credentials were
                ' not chosen by the caller, and the new address is not local. Example: moving from
                ' localhost:8080 to a host on port 80 clears credentials. Moving from
                ' localhost:8080 to localhost:9090 keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property directly so the flag stays False. The setter
                    ' only ever turns credentials off: moving back to a localhost address later
                    ' does not turn them on again.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new address is stored only after the check, because the check must read the
                ' old address from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property, even False, marks the choice as explicit. After
        ''' that, changing Url never touches credentials.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each Completed event is raised only from its matching On...OperationCompleted method.
        ''' Its arguments carry the results array, any error, the cancellation flag and the
        ''' userState given when the call was started.
        ''' </summary>
        Public Event VerificaLicenzaCompleted As VerificaLicenzaCompletedEventHandler
        
        Public Event CodiceAttivazioneGestionaleCompleted As CodiceAttivazioneGestionaleCompletedEventHandler
        
        Public Event AttivaLicenzaCompleted As AttivaLicenzaCompletedEventHandler
        
        Public Event RinnovaLicenzaCompleted As RinnovaLicenzaCompletedEventHandler
        
        Public Event PubblicaGUIDClienteCompleted As PubblicaGUIDClienteCompletedEventHandler
        
        Public Event PubblicaGUIDClienteGestionaleCompleted As PubblicaGUIDClienteGestionaleCompletedEventHandler
        
        Public Event RestituisciDatasetCompleted As RestituisciDatasetCompletedEventHandler
        
        Public Event CodiceAttivazioneCompleted As CodiceAttivazioneCompletedEventHandler
        
        Public Event DisattivazioneLicenzaCompleted As DisattivazioneLicenzaCompletedEventHandler
        
        Public Event NumeroDisattivazioniCompleted As NumeroDisattivazioniCompletedEventHandler
        
        Public Event ForzaNrDisattivazioniCompleted As ForzaNrDisattivazioniCompletedEventHandler
        
        ''' <summary>
        ''' Literal, wrapped document style: the request body is one element named after the
        ''' operation, with one child element per parameter, named as in the signature. The action
        ''' string travels in the SOAPAction header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaLicenza", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaLicenza(ByVal GUID As String) As Boolean
            ' Invoke uses the name string to find this method's SOAP metadata, so the string must
            ' equal the method name. Invoke blocks until the response arrives and throws if the
            ' service returns a fault. The result array holds the return value at index 0.
            Dim results() As Object = Me.Invoke("VerificaLicenza", New Object() {GUID})
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' This overload passes Nothing as the userState, so CancelAsync can only reach such a call
        ''' by passing Nothing.
        ''' </summary>
        Public Overloads Sub VerificaLicenzaAsync(ByVal GUID As String)
            Me.VerificaLicenzaAsync(GUID, Nothing)
        End Sub
        
        ''' <summary>
        ''' InvokeAsync returns at once. When the call finishes, the base class posts the callback
        ''' through the synchronization context that was current when the call began, so a call
        ''' started from a UI thread raises the event back on that thread.
        ''' </summary>
        Public Overloads Sub VerificaLicenzaAsync(ByVal GUID As String, ByVal userState As Object)
            If (Me.VerificaLicenzaOperationCompleted Is Nothing) Then
                Me.VerificaLicenzaOperationCompleted = AddressOf Me.OnVerificaLicenzaOperationCompleted
            End If
            Me.InvokeAsync("VerificaLicenza", New Object() {GUID}, Me.VerificaLicenzaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The argument is always the InvokeCompletedEventArgs built by the base class. A failed
        ''' call is reported through its Error property rather than thrown here, and Results and
        ''' Error are passed on unchanged.
        ''' </summary>
        Private Sub OnVerificaLicenzaOperationCompleted(ByVal arg As Object)
            ' VerificaLicenzaCompletedEvent is the hidden field Visual Basic creates behind the
            ' event. It is Nothing when no handler is attached, and in that case the completion is
            ' dropped without building arguments.
            If (Not (Me.VerificaLicenzaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaLicenzaCompleted(Me, New VerificaLicenzaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This returns the service's string answer for a machine code and GUID pair.
        ''' CodiceAttivazione further down has the same parameters and return type but sends a
        ''' different SOAP action, so the two are not interchangeable.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CodiceAttivazioneGestionale", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CodiceAttivazioneGestionale(ByVal CodiceMacchina As String, ByVal GUID As String) As String
            ' The argument order must match the parameter order. Invoke maps array positions to
            ' this method's parameters and does not use names.
            Dim results() As Object = Me.Invoke("CodiceAttivazioneGestionale", New Object() {CodiceMacchina, GUID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CodiceAttivazioneGestionaleAsync(ByVal CodiceMacchina As String, ByVal GUID As String)
            Me.CodiceAttivazioneGestionaleAsync(CodiceMacchina, GUID, Nothing)
        End Sub
        
        ''' <summary>
        ''' As with every async overload here, the callback delegate is created once per client and
        ''' shared by all later calls of this operation.
        ''' </summary>
        Public Overloads Sub CodiceAttivazioneGestionaleAsync(ByVal CodiceMacchina As String, ByVal GUID As String, ByVal userState As Object)
            If (Me.CodiceAttivazioneGestionaleOperationCompleted Is Nothing) Then
                Me.CodiceAttivazioneGestionaleOperationCompleted = AddressOf Me.OnCodiceAttivazioneGestionaleOperationCompleted
            End If
            Me.InvokeAsync("CodiceAttivazioneGestionale", New Object() {CodiceMacchina, GUID}, Me.CodiceAttivazioneGestionaleOperationCompleted, userState)
        End Sub
        
        Private Sub OnCodiceAttivazioneGestionaleOperationCompleted(ByVal arg As Object)
            If (Not (Me.CodiceAttivazioneGestionaleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CodiceAttivazioneGestionaleCompleted(Me, New CodiceAttivazioneGestionaleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This sends five values: two strings, the GUID, a Date and a Boolean flag. The Integer
        ''' reply is returned without interpretation, so callers must know the codes the service
        ''' uses.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AttivaLicenza", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AttivaLicenza(ByVal CodiceMacchina As String, ByVal CodiceAttivazione As String, ByVal GUID As String, ByVal DataAttivazione As Date, ByVal Attivazione As Boolean) As Integer
            ' Date and Boolean arguments are boxed into the Object array and serialized from their
            ' runtime types when the request is built.
            Dim results() As Object = Me.Invoke("AttivaLicenza", New Object() {CodiceMacchina, CodiceAttivazione, GUID, DataAttivazione, Attivazione})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub AttivaLicenzaAsync(ByVal CodiceMacchina As String, ByVal CodiceAttivazione As String, ByVal GUID As String, ByVal DataAttivazione As Date, ByVal Attivazione As Boolean)
            Me.AttivaLicenzaAsync(CodiceMacchina, CodiceAttivazione, GUID, DataAttivazione, Attivazione, Nothing)
        End Sub
        
        ''' <summary>
        ''' The parameter list mirrors AttivaLicenza exactly, with userState added last for
        ''' correlation and cancellation.
        ''' </summary>
        Public Overloads Sub AttivaLicenzaAsync(ByVal CodiceMacchina As String, ByVal CodiceAttivazione As String, ByVal GUID As String, ByVal DataAttivazione As Date, ByVal Attivazione As Boolean, ByVal userState As Object)
            If (Me.AttivaLicenzaOperationCompleted Is Nothing) Then
                Me.AttivaLicenzaOperationCompleted = AddressOf Me.OnAttivaLicenzaOperationCompleted
            End If
            Me.InvokeAsync("AttivaLicenza", New Object() {CodiceMacchina, CodiceAttivazione, GUID, DataAttivazione, Attivazione}, Me.AttivaLicenzaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This forwards the raw result array. Any conversion to Integer happens in
        ''' AttivaLicenzaCompletedEventArgs, not here.
        ''' </summary>
        Private Sub OnAttivaLicenzaOperationCompleted(ByVal arg As Object)
            If (Not (Me.AttivaLicenzaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AttivaLicenzaCompleted(Me, New AttivaLicenzaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This sends the GUID and the new expiry date and returns the service's Integer code
        ''' unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RinnovaLicenza", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RinnovaLicenza(ByVal GUID As String, ByVal DataNuovaScadenza As Date) As Integer
            Dim results() As Object = Me.Invoke("RinnovaLicenza", New Object() {GUID, DataNuovaScadenza})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub RinnovaLicenzaAsync(ByVal GUID As String, ByVal DataNuovaScadenza As Date)
            Me.RinnovaLicenzaAsync(GUID, DataNuovaScadenza, Nothing)
        End Sub
        
        ''' <summary>
        ''' A caller who starts several renewals at once can tell their completions apart only by
        ''' passing a distinct userState to each.
        ''' </summary>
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
        ''' This sends 17 values describing one client licence, including edition flags, dates and a
        ''' note, and returns the service's Boolean answer. Many of the parameters are Booleans next
        ''' to each other, so a caller who swaps two of them sends wrong flags without any
        ''' compile-time error.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PubblicaGUIDCliente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PubblicaGUIDCliente(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal Express As Boolean, ByVal Standard As Boolean, ByVal Evolution As Boolean, ByVal Professional As Boolean, ByVal ACC30 As Boolean, ByVal ProfessionalPlus As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date) As Boolean
            ' The 17 array entries follow the parameter order one for one. Adding a parameter
            ' means updating this array, both async overloads and the array in the async call
            ' together.
            Dim results() As Object = Me.Invoke("PubblicaGUIDCliente", New Object() {GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, Express, Standard, Evolution, Professional, ACC30, ProfessionalPlus, Disattivato, DataDisattivazione, Annotazione, DataScadenza})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub PubblicaGUIDClienteAsync(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal Express As Boolean, ByVal Standard As Boolean, ByVal Evolution As Boolean, ByVal Professional As Boolean, ByVal ACC30 As Boolean, ByVal ProfessionalPlus As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date)
            Me.PubblicaGUIDClienteAsync(GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, Express, Standard, Evolution, Professional, ACC30, ProfessionalPlus, Disattivato, DataDisattivazione, Annotazione, DataScadenza, Nothing)
        End Sub
        
        ''' <summary>
        ''' This array must stay identical in order to the one in the blocking method, or async and
        ''' blocking calls will send different messages.
        ''' </summary>
        Public Overloads Sub PubblicaGUIDClienteAsync(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal Express As Boolean, ByVal Standard As Boolean, ByVal Evolution As Boolean, ByVal Professional As Boolean, ByVal ACC30 As Boolean, ByVal ProfessionalPlus As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date, ByVal userState As Object)
            If (Me.PubblicaGUIDClienteOperationCompleted Is Nothing) Then
                Me.PubblicaGUIDClienteOperationCompleted = AddressOf Me.OnPubblicaGUIDClienteOperationCompleted
            End If
            Me.InvokeAsync("PubblicaGUIDCliente", New Object() {GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, Express, Standard, Evolution, Professional, ACC30, ProfessionalPlus, Disattivato, DataDisattivazione, Annotazione, DataScadenza}, Me.PubblicaGUIDClienteOperationCompleted, userState)
        End Sub
        
        Private Sub OnPubblicaGUIDClienteOperationCompleted(ByVal arg As Object)
            If (Not (Me.PubblicaGUIDClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PubblicaGUIDClienteCompleted(Me, New PubblicaGUIDClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This has the same shape as PubblicaGUIDCliente plus three more flags, Fatturazione,
        ''' StandardPlus and EvolutionPlus, placed after Professional. That makes 20 values, sent
        ''' under their own SOAP action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PubblicaGUIDClienteGestionale", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PubblicaGUIDClienteGestionale(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal Express As Boolean, ByVal Standard As Boolean, ByVal Evolution As Boolean, ByVal Professional As Boolean, ByVal Fatturazione As Boolean, ByVal StandardPlus As Boolean, ByVal EvolutionPlus As Boolean, ByVal ACC30 As Boolean, ByVal ProfessionalPlus As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date) As Boolean
            ' The three extra flags sit at array positions 12 to 14, counting from 1, between
            ' Professional and ACC30. Their place must match the parameter list.
            Dim results() As Object = Me.Invoke("PubblicaGUIDClienteGestionale", New Object() {GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, Express, Standard, Evolution, Professional, Fatturazione, StandardPlus, EvolutionPlus, ACC30, ProfessionalPlus, Disattivato, DataDisattivazione, Annotazione, DataScadenza})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub PubblicaGUIDClienteGestionaleAsync(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal Express As Boolean, ByVal Standard As Boolean, ByVal Evolution As Boolean, ByVal Professional As Boolean, ByVal Fatturazione As Boolean, ByVal StandardPlus As Boolean, ByVal EvolutionPlus As Boolean, ByVal ACC30 As Boolean, ByVal ProfessionalPlus As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date)
            Me.PubblicaGUIDClienteGestionaleAsync(GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, Express, Standard, Evolution, Professional, Fatturazione, StandardPlus, EvolutionPlus, ACC30, ProfessionalPlus, Disattivato, DataDisattivazione, Annotazione, DataScadenza, Nothing)
        End Sub
        
        ''' <summary>
        ''' This carries the same 20 values in the same order, with userState last.
        ''' </summary>
        Public Overloads Sub PubblicaGUIDClienteGestionaleAsync(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal Express As Boolean, ByVal Standard As Boolean, ByVal Evolution As Boolean, ByVal Professional As Boolean, ByVal Fatturazione As Boolean, ByVal StandardPlus As Boolean, ByVal EvolutionPlus As Boolean, ByVal ACC30 As Boolean, ByVal ProfessionalPlus As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date, ByVal userState As Object)
            If (Me.PubblicaGUIDClienteGestionaleOperationCompleted Is Nothing) Then
                Me.PubblicaGUIDClienteGestionaleOperationCompleted = AddressOf Me.OnPubblicaGUIDClienteGestionaleOperationCompleted
            End If
            Me.InvokeAsync("PubblicaGUIDClienteGestionale", New Object() {GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, Express, Standard, Evolution, Professional, Fatturazione, StandardPlus, EvolutionPlus, ACC30, ProfessionalPlus, Disattivato, DataDisattivazione, Annotazione, DataScadenza}, Me.PubblicaGUIDClienteGestionaleOperationCompleted, userState)
        End Sub
        
        Private Sub OnPubblicaGUIDClienteGestionaleOperationCompleted(ByVal arg As Object)
            If (Not (Me.PubblicaGUIDClienteGestionaleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PubblicaGUIDClienteGestionaleCompleted(Me, New PubblicaGUIDClienteGestionaleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This passes the Qry string to the service as text and returns the DataSet built from the
        ''' XML reply. The cast fails if the service sends something that does not deserialize to a
        ''' DataSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RestituisciDataset", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RestituisciDataset(ByVal Qry As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("RestituisciDataset", New Object() {Qry})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RestituisciDatasetAsync(ByVal Qry As String)
            Me.RestituisciDatasetAsync(Qry, Nothing)
        End Sub
        
        ''' <summary>
        ''' The DataSet reaches handlers only as the first element of the results array inside the
        ''' event arguments.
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
        ''' This is the other variant of the machine-code plus GUID request; it differs from
        ''' CodiceAttivazioneGestionale only in the operation name and SOAP action.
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
        ''' This sends only the GUID and returns the service's Integer code as received.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DisattivazioneLicenza", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DisattivazioneLicenza(ByVal GUID As String) As Integer
            Dim results() As Object = Me.Invoke("DisattivazioneLicenza", New Object() {GUID})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub DisattivazioneLicenzaAsync(ByVal GUID As String)
            Me.DisattivazioneLicenzaAsync(GUID, Nothing)
        End Sub
        
        ''' <summary>
        ''' The completion of this call is reported through DisattivazioneLicenzaCompleted, and only
        ''' if a handler is attached when the reply arrives.
        ''' </summary>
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
        ''' This is read-only from the client's side: only the GUID is sent, and the Integer count
        ''' comes back in results(0).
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
        ''' This sends a GUID and an Integer count to the service and returns its Integer reply. The
        ''' pair NumeroDisattivazioni and ForzaNrDisattivazioni lets a caller read the count and
        ''' then set it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ForzaNrDisattivazioni", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ForzaNrDisattivazioni(ByVal GUID As String, ByVal NRDISATTIVAZIONI As Integer) As Integer
            Dim results() As Object = Me.Invoke("ForzaNrDisattivazioni", New Object() {GUID, NRDISATTIVAZIONI})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub ForzaNrDisattivazioniAsync(ByVal GUID As String, ByVal NRDISATTIVAZIONI As Integer)
            Me.ForzaNrDisattivazioniAsync(GUID, NRDISATTIVAZIONI, Nothing)
        End Sub
        
        ''' <summary>
        ''' The count is boxed into the argument array next to the GUID, in parameter order.
        ''' </summary>
        Public Overloads Sub ForzaNrDisattivazioniAsync(ByVal GUID As String, ByVal NRDISATTIVAZIONI As Integer, ByVal userState As Object)
            If (Me.ForzaNrDisattivazioniOperationCompleted Is Nothing) Then
                Me.ForzaNrDisattivazioniOperationCompleted = AddressOf Me.OnForzaNrDisattivazioniOperationCompleted
            End If
            Me.InvokeAsync("ForzaNrDisattivazioni", New Object() {GUID, NRDISATTIVAZIONI}, Me.ForzaNrDisattivazioniOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This is the last completion handler and follows the same rule: nothing is raised unless
        ''' a handler is attached to ForzaNrDisattivazioniCompleted.
        ''' </summary>
        Private Sub OnForzaNrDisattivazioniOperationCompleted(ByVal arg As Object)
            If (Not (Me.ForzaNrDisattivazioniCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ForzaNrDisattivazioniCompleted(Me, New ForzaNrDisattivazioniCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This cancels the pending async call that was started with this same userState object.
        ''' Calls started through the overloads without userState carry Nothing.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' This decides whether credentials are switched on automatically: it returns True only for
        ''' host localhost, in any letter case, on a port of 1024 or above. A Nothing address counts
        ''' as not local. A relative or malformed address makes the Uri constructor throw, which
        ''' also stops the constructor or the Url setter.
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
    
End Namespace
