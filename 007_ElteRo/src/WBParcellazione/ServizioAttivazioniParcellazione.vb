Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WBParcellazione
    
    ''' <summary>
    ''' Works as a SOAP client for a remote web service, with eleven operations whose names refer to
    ''' licences, activation codes, client GUID records, deactivation counts and a query that
    ''' returns a DataSet. Each operation has a blocking function that calls Invoke and casts the
    ''' first returned value. Each also has two asynchronous overloads that call InvokeAsync with a
    ''' completion delegate created on first use, and that delegate raises the matching Completed
    ''' event. The endpoint URL is read from application settings when the object is built. The Url
    ''' and UseDefaultCredentials properties share a private flag, so default credentials switched
    ''' on automatically for a localhost endpoint are switched off again when the URL moves
    ''' elsewhere, unless the caller chose the setting.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServizioAttivazioniParcellazioneSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class ServizioAttivazioniParcellazione
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegate for VerificaLicenzaAsync. It stays Nothing until the first
        ''' asynchronous call and is then reused by every later call, so one delegate instance
        ''' serves all calls of this operation. The other OperationCompleted fields below follow the
        ''' same pattern, each for its own operation.
        ''' </summary>
        Private VerificaLicenzaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Same lazily created completion delegate, used only by CodiceAttivazioneGestionaleAsync.
        ''' </summary>
        Private CodiceAttivazioneGestionaleOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Lazily created completion delegate for AttivaLicenzaAsync.
        ''' </summary>
        Private AttivaLicenzaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RinnovaLicenzaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PubblicaGUIDClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PubblicaGUIDClienteGestionaleOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Lazily created completion delegate for RestituisciDatasetAsync.
        ''' </summary>
        Private RestituisciDatasetOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DisattivazioneLicenzaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CodiceAttivazioneOperationCompleted As System.Threading.SendOrPostCallback
        
        Private NumeroDisattivazioniOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Lazily created completion delegate for ForzaNrDisattivazioniAsync.
        ''' </summary>
        Private ForzaNrDisattivazioniOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the credential setting counts as decided: either the caller wrote
        ''' UseDefaultCredentials, or the endpoint was not local at construction. While it is False,
        ''' the Url setter may switch default credentials off when the endpoint leaves localhost.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The endpoint comes from the application settings. Assigning through Me.Url runs the
            ' shadowed setter below, and that setter's local check looks at the base class's
            ' previous URL, not at this new value.
            Me.Url = My.MySettings.Default.ElteRo_WBParcellazione_ServizioAttivazioniParcellazione
            ' For a local endpoint (host localhost and port 1024 or higher), the default
            ' credentials of the current security context are switched on automatically.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This line must come after the assignment above. The shadowed
                ' UseDefaultCredentials setter has just set the flag to True, and resetting it to
                ' False marks the setting as automatic, so a later Url change can undo it. If the
                ' two lines were swapped, the flag would stay True and default credentials would
                ' remain on after the URL moved to a remote host.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local starting endpoint the setting counts as already decided, so
                ' later Url changes leave UseDefaultCredentials alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base property so that changing the endpoint can also adjust credentials.
        ''' Code that holds this object through a SoapHttpClientProtocol reference reaches the base
        ''' Url directly and bypasses this logic, because Shadows does not override.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current URL is local, default credentials
                ' were switched on automatically rather than by the caller, and the new URL is not
                ' local. Example: moving from localhost on port 8080 to a remote host switches
                ' them off, while moving from localhost:8080 to localhost:9090 keeps them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the flag stays False. Going through
                    ' Me.UseDefaultCredentials would mark the choice as explicit and block this
                    ' reset on later URL changes.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The old URL is tested before this assignment, because afterwards MyBase.Url
                ' already holds the new value.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed so that any write through it, True or False, counts as an explicit choice and
        ''' stops the Url setter from changing the value later.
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
        ''' Raised when a call started by VerificaLicenzaAsync ends, whether it succeeded, failed or
        ''' was cancelled. It is raised only if at least one handler is attached. Each event below
        ''' plays the same role for its own operation.
        ''' </summary>
        Public Event VerificaLicenzaCompleted As VerificaLicenzaCompletedEventHandler
        
        Public Event CodiceAttivazioneGestionaleCompleted As CodiceAttivazioneGestionaleCompletedEventHandler
        
        Public Event AttivaLicenzaCompleted As AttivaLicenzaCompletedEventHandler
        
        Public Event RinnovaLicenzaCompleted As RinnovaLicenzaCompletedEventHandler
        
        Public Event PubblicaGUIDClienteCompleted As PubblicaGUIDClienteCompletedEventHandler
        
        Public Event PubblicaGUIDClienteGestionaleCompleted As PubblicaGUIDClienteGestionaleCompletedEventHandler
        
        Public Event RestituisciDatasetCompleted As RestituisciDatasetCompletedEventHandler
        
        Public Event DisattivazioneLicenzaCompleted As DisattivazioneLicenzaCompletedEventHandler
        
        Public Event CodiceAttivazioneCompleted As CodiceAttivazioneCompletedEventHandler
        
        Public Event NumeroDisattivazioniCompleted As NumeroDisattivazioniCompletedEventHandler
        
        Public Event ForzaNrDisattivazioniCompleted As ForzaNrDisattivazioniCompletedEventHandler
        
        ''' <summary>
        ''' Sends VerificaLicenza as a wrapped, literal, document-style SOAP request and blocks
        ''' until the reply arrives. The action and namespaces in this attribute must match the
        ''' service's description, or the server will not recognise the call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaLicenza", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaLicenza(ByVal GUID As String) As Boolean
            ' Invoke finds this method's SOAP settings by name and serializes the array elements
            ' in order as the request's child elements, so the array must keep the parameter
            ' order. A SOAP fault from the server surfaces as an exception here, not as a False
            ' result.
            Dim results() As Object = Me.Invoke("VerificaLicenza", New Object() {GUID})
            ' results(0) already holds the reply deserialized to Boolean, so the cast only unboxes
            ' it.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Starts the call with no user state. The result arrives only through
        ''' VerificaLicenzaCompleted, never as a return value.
        ''' </summary>
        Public Overloads Sub VerificaLicenzaAsync(ByVal GUID As String)
            Me.VerificaLicenzaAsync(GUID, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is handed back in the completed event's arguments, and it is also the key that
        ''' CancelAsync uses to find this pending call.
        ''' </summary>
        Public Overloads Sub VerificaLicenzaAsync(ByVal GUID As String, ByVal userState As Object)
            ' The delegate is created once and reused, so repeated asynchronous calls do not
            ' allocate a new delegate each time.
            If (Me.VerificaLicenzaOperationCompleted Is Nothing) Then
                Me.VerificaLicenzaOperationCompleted = AddressOf Me.OnVerificaLicenzaOperationCompleted
            End If
            ' Returns at once. The base class sends the request in the background and, when it
            ' ends, calls the stored delegate with an InvokeCompletedEventArgs.
            Me.InvokeAsync("VerificaLicenza", New Object() {GUID}, Me.VerificaLicenzaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the base class's untyped completion callback into the typed public event.
        ''' </summary>
        Private Sub OnVerificaLicenzaOperationCompleted(ByVal arg As Object)
            ' VerificaLicenzaCompletedEvent is the hidden backing field that Visual Basic creates
            ' for the event. When no handler is attached, the outcome, including any error, is
            ' dropped.
            If (Not (Me.VerificaLicenzaCompletedEvent) Is Nothing) Then
                ' The argument is the InvokeCompletedEventArgs that the base class built for this
                ' call, so the cast matches what InvokeAsync delivers.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed arguments receive the raw result array together with the error, the
                ' cancellation flag and the caller's user state, so one handler can tell success,
                ' failure and cancellation apart.
                RaiseEvent VerificaLicenzaCompleted(Me, New VerificaLicenzaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a machine code and a GUID and returns the string the service produces. If the
        ''' reply element is empty or absent, the cast yields Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CodiceAttivazioneGestionale", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CodiceAttivazioneGestionale(ByVal CodiceMacchina As String, ByVal GUID As String) As String
            ' The array order is CodiceMacchina then GUID. CodiceAttivazione below takes the same
            ' pair but sends a different SOAP action.
            Dim results() As Object = Me.Invoke("CodiceAttivazioneGestionale", New Object() {CodiceMacchina, GUID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CodiceAttivazioneGestionaleAsync(ByVal CodiceMacchina As String, ByVal GUID As String)
            Me.CodiceAttivazioneGestionaleAsync(CodiceMacchina, GUID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same asynchronous pattern as VerificaLicenzaAsync. The result is read from
        ''' CodiceAttivazioneGestionaleCompleted, and userState identifies the call for CancelAsync.
        ''' </summary>
        Public Overloads Sub CodiceAttivazioneGestionaleAsync(ByVal CodiceMacchina As String, ByVal GUID As String, ByVal userState As Object)
            If (Me.CodiceAttivazioneGestionaleOperationCompleted Is Nothing) Then
                Me.CodiceAttivazioneGestionaleOperationCompleted = AddressOf Me.OnCodiceAttivazioneGestionaleOperationCompleted
            End If
            Me.InvokeAsync("CodiceAttivazioneGestionale", New Object() {CodiceMacchina, GUID}, Me.CodiceAttivazioneGestionaleOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CodiceAttivazioneGestionaleCompleted only when a handler is attached; otherwise
        ''' the reply is discarded.
        ''' </summary>
        Private Sub OnCodiceAttivazioneGestionaleOperationCompleted(ByVal arg As Object)
            If (Not (Me.CodiceAttivazioneGestionaleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CodiceAttivazioneGestionaleCompleted(Me, New CodiceAttivazioneGestionaleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends five values and returns the server's integer reply unchanged. Its meaning is
        ''' decided entirely by the service, and this method does not check it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AttivaLicenza", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AttivaLicenza(ByVal CodiceMacchina As String, ByVal CodiceAttivazione As String, ByVal GUID As String, ByVal DataAttivazione As Date, ByVal Attivazione As Boolean) As Integer
            ' DataAttivazione is sent as an XML dateTime element and Attivazione as a boolean
            ' element, in the same order as the parameters. Because Date is a value type, passing
            ' Nothing sends 1 January of year 1, not an empty element.
            Dim results() As Object = Me.Invoke("AttivaLicenza", New Object() {CodiceMacchina, CodiceAttivazione, GUID, DataAttivazione, Attivazione})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub AttivaLicenzaAsync(ByVal CodiceMacchina As String, ByVal CodiceAttivazione As String, ByVal GUID As String, ByVal DataAttivazione As Date, ByVal Attivazione As Boolean)
            Me.AttivaLicenzaAsync(CodiceMacchina, CodiceAttivazione, GUID, DataAttivazione, Attivazione, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds the same five-element array as the blocking version. Keeping the two arrays
        ''' identical matters, because both must match the single SOAP method description.
        ''' </summary>
        Public Overloads Sub AttivaLicenzaAsync(ByVal CodiceMacchina As String, ByVal CodiceAttivazione As String, ByVal GUID As String, ByVal DataAttivazione As Date, ByVal Attivazione As Boolean, ByVal userState As Object)
            If (Me.AttivaLicenzaOperationCompleted Is Nothing) Then
                Me.AttivaLicenzaOperationCompleted = AddressOf Me.OnAttivaLicenzaOperationCompleted
            End If
            Me.InvokeAsync("AttivaLicenza", New Object() {CodiceMacchina, CodiceAttivazione, GUID, DataAttivazione, Attivazione}, Me.AttivaLicenzaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the AttivaLicenza outcome to AttivaLicenzaCompleted when a handler is attached.
        ''' </summary>
        Private Sub OnAttivaLicenzaOperationCompleted(ByVal arg As Object)
            If (Not (Me.AttivaLicenzaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AttivaLicenzaCompleted(Me, New AttivaLicenzaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a GUID and a new expiry date and returns the server's integer reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RinnovaLicenza", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RinnovaLicenza(ByVal GUID As String, ByVal DataNuovaScadenza As Date) As Integer
            ' Two elements: the GUID first, then DataNuovaScadenza serialized as an XML dateTime.
            Dim results() As Object = Me.Invoke("RinnovaLicenza", New Object() {GUID, DataNuovaScadenza})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub RinnovaLicenzaAsync(ByVal GUID As String, ByVal DataNuovaScadenza As Date)
            Me.RinnovaLicenzaAsync(GUID, DataNuovaScadenza, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of RinnovaLicenza. The integer reply is read from
        ''' RinnovaLicenzaCompleted.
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
        ''' Sends seventeen values in one request and returns the server's Boolean reply. The eight
        ''' Boolean parameters are independent, so nothing here stops several of them being True
        ''' together.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PubblicaGUIDCliente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PubblicaGUIDCliente(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal Express As Boolean, ByVal Standard As Boolean, ByVal Evolution As Boolean, ByVal Professional As Boolean, ByVal ACC30 As Boolean, ByVal ProfessionalPlus As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date) As Boolean
            ' Seventeen elements here. Adding, removing or reordering a parameter means changing
            ' the signature, this array and the asynchronous array together. Otherwise values
            ' would be sent under the wrong element names, with no error on the client.
            Dim results() As Object = Me.Invoke("PubblicaGUIDCliente", New Object() {GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, Express, Standard, Evolution, Professional, ACC30, ProfessionalPlus, Disattivato, DataDisattivazione, Annotazione, DataScadenza})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub PubblicaGUIDClienteAsync(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal Express As Boolean, ByVal Standard As Boolean, ByVal Evolution As Boolean, ByVal Professional As Boolean, ByVal ACC30 As Boolean, ByVal ProfessionalPlus As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date)
            Me.PubblicaGUIDClienteAsync(GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, Express, Standard, Evolution, Professional, ACC30, ProfessionalPlus, Disattivato, DataDisattivazione, Annotazione, DataScadenza, Nothing)
        End Sub
        
        ''' <summary>
        ''' Repeats the seventeen-element array from the blocking version, followed by the caller's
        ''' user state for the completed event and CancelAsync.
        ''' </summary>
        Public Overloads Sub PubblicaGUIDClienteAsync(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal Express As Boolean, ByVal Standard As Boolean, ByVal Evolution As Boolean, ByVal Professional As Boolean, ByVal ACC30 As Boolean, ByVal ProfessionalPlus As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date, ByVal userState As Object)
            If (Me.PubblicaGUIDClienteOperationCompleted Is Nothing) Then
                Me.PubblicaGUIDClienteOperationCompleted = AddressOf Me.OnPubblicaGUIDClienteOperationCompleted
            End If
            Me.InvokeAsync("PubblicaGUIDCliente", New Object() {GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, Express, Standard, Evolution, Professional, ACC30, ProfessionalPlus, Disattivato, DataDisattivazione, Annotazione, DataScadenza}, Me.PubblicaGUIDClienteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Delivers the PubblicaGUIDCliente outcome through PubblicaGUIDClienteCompleted when a
        ''' handler is attached.
        ''' </summary>
        Private Sub OnPubblicaGUIDClienteOperationCompleted(ByVal arg As Object)
            If (Not (Me.PubblicaGUIDClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PubblicaGUIDClienteCompleted(Me, New PubblicaGUIDClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends twenty values and returns the server's Boolean reply. It adds Fatturazione,
        ''' StandardPlus and EvolutionPlus to the parameters of PubblicaGUIDCliente.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PubblicaGUIDClienteGestionale", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PubblicaGUIDClienteGestionale(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal Express As Boolean, ByVal Standard As Boolean, ByVal Evolution As Boolean, ByVal Professional As Boolean, ByVal Fatturazione As Boolean, ByVal StandardPlus As Boolean, ByVal EvolutionPlus As Boolean, ByVal ACC30 As Boolean, ByVal ProfessionalPlus As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date) As Boolean
            ' The three extra flags sit between Professional and ACC30. From ACC30 onward every
            ' value therefore has a different position than in PubblicaGUIDCliente, so the two
            ' arrays cannot be reused for each other.
            Dim results() As Object = Me.Invoke("PubblicaGUIDClienteGestionale", New Object() {GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, Express, Standard, Evolution, Professional, Fatturazione, StandardPlus, EvolutionPlus, ACC30, ProfessionalPlus, Disattivato, DataDisattivazione, Annotazione, DataScadenza})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub PubblicaGUIDClienteGestionaleAsync(ByVal GUID As String, ByVal IDCliente As Integer, ByVal DataRilascioGUID As Date, ByVal DataAttivazione As Date, ByVal Attivato As Boolean, ByVal CodiceMacchina As String, ByVal CodiceLicenza As String, ByVal Express As Boolean, ByVal Standard As Boolean, ByVal Evolution As Boolean, ByVal Professional As Boolean, ByVal Fatturazione As Boolean, ByVal StandardPlus As Boolean, ByVal EvolutionPlus As Boolean, ByVal ACC30 As Boolean, ByVal ProfessionalPlus As Boolean, ByVal Disattivato As Boolean, ByVal DataDisattivazione As Date, ByVal Annotazione As String, ByVal DataScadenza As Date)
            Me.PubblicaGUIDClienteGestionaleAsync(GUID, IDCliente, DataRilascioGUID, DataAttivazione, Attivato, CodiceMacchina, CodiceLicenza, Express, Standard, Evolution, Professional, Fatturazione, StandardPlus, EvolutionPlus, ACC30, ProfessionalPlus, Disattivato, DataDisattivazione, Annotazione, DataScadenza, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form with the same twenty-element array. The Boolean reply is read from
        ''' PubblicaGUIDClienteGestionaleCompleted.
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
        ''' Sends the Qry string as it is and returns a DataSet deserialized from the reply. Both
        ''' the schema and the rows come from the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RestituisciDataset", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RestituisciDataset(ByVal Qry As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("RestituisciDataset", New Object() {Qry})
            ' If the reply carries no dataset, the cast yields Nothing rather than failing, so any
            ' use of its tables must allow for that.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub RestituisciDatasetAsync(ByVal Qry As String)
            Me.RestituisciDatasetAsync(Qry, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of RestituisciDataset. The DataSet arrives inside the
        ''' RestituisciDatasetCompleted arguments.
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
        ''' Sends only a GUID and returns the server's integer reply.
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
        ''' Asynchronous form of DisattivazioneLicenza, reporting through
        ''' DisattivazioneLicenzaCompleted.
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
        ''' Takes the same two inputs as CodiceAttivazioneGestionale, but the server tells the two
        ''' apart only by the SOAP action and method element named here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CodiceAttivazione", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CodiceAttivazione(ByVal CodiceMacchina As String, ByVal GUID As String) As String
            ' The array order is the machine code and then the GUID, as in the signature.
            Dim results() As Object = Me.Invoke("CodiceAttivazione", New Object() {CodiceMacchina, GUID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CodiceAttivazioneAsync(ByVal CodiceMacchina As String, ByVal GUID As String)
            Me.CodiceAttivazioneAsync(CodiceMacchina, GUID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of CodiceAttivazione. The returned string is read from
        ''' CodiceAttivazioneCompleted.
        ''' </summary>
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
        ''' Sends a GUID and returns the server's integer reply for it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/NumeroDisattivazioni", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function NumeroDisattivazioni(ByVal GUID As String) As Integer
            Dim results() As Object = Me.Invoke("NumeroDisattivazioni", New Object() {GUID})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub NumeroDisattivazioniAsync(ByVal GUID As String)
            Me.NumeroDisattivazioniAsync(GUID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of NumeroDisattivazioni, reporting through
        ''' NumeroDisattivazioniCompleted.
        ''' </summary>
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
        ''' Sends a GUID and a count and returns the server's integer reply. The count is passed
        ''' through without any range check, so a zero or negative value reaches the service as it
        ''' is.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ForzaNrDisattivazioni", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ForzaNrDisattivazioni(ByVal GUID As String, ByVal NRDISATTIVAZIONI As Integer) As Integer
            ' The GUID is first and NRDISATTIVAZIONI second, as in the signature.
            Dim results() As Object = Me.Invoke("ForzaNrDisattivazioni", New Object() {GUID, NRDISATTIVAZIONI})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub ForzaNrDisattivazioniAsync(ByVal GUID As String, ByVal NRDISATTIVAZIONI As Integer)
            Me.ForzaNrDisattivazioniAsync(GUID, NRDISATTIVAZIONI, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of ForzaNrDisattivazioni. The integer reply is read from
        ''' ForzaNrDisattivazioniCompleted.
        ''' </summary>
        Public Overloads Sub ForzaNrDisattivazioniAsync(ByVal GUID As String, ByVal NRDISATTIVAZIONI As Integer, ByVal userState As Object)
            If (Me.ForzaNrDisattivazioniOperationCompleted Is Nothing) Then
                Me.ForzaNrDisattivazioniOperationCompleted = AddressOf Me.OnForzaNrDisattivazioniOperationCompleted
            End If
            Me.InvokeAsync("ForzaNrDisattivazioni", New Object() {GUID, NRDISATTIVAZIONI}, Me.ForzaNrDisattivazioniOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the ForzaNrDisattivazioni outcome to ForzaNrDisattivazioniCompleted when a
        ''' handler is attached.
        ''' </summary>
        Private Sub OnForzaNrDisattivazioniOperationCompleted(ByVal arg As Object)
            If (Not (Me.ForzaNrDisattivazioniCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ForzaNrDisattivazioniCompleted(Me, New ForzaNrDisattivazioniCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending asynchronous call whose user state matches userState. That call's
        ''' Completed event then reports it as cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing input returns False before any parsing is attempted.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes this constructor throw UriFormatException. The
            ' exception reaches the caller of the constructor or of the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' When no port is written, Uri.Port returns the scheme's default port, for example 80
            ' for http or 443 for https, so a localhost URL without a port fails this test.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
