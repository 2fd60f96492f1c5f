' Wraps a SOAP web service in a client class. Each remote operation has a blocking method that
' sends its arguments and casts the first returned value, and two Async overloads that start the
' same call in the background and report back through a matching Completed event. The constructor
' takes the endpoint address from application settings. The Url and UseDefaultCredentials
' properties share a private flag, so default credentials are switched on for a localhost endpoint
' on a high port and switched off again when the address moves elsewhere, unless the caller set
' credentials. Background calls go from the Async overload through the base class's InvokeAsync to
' a callback created on first use, which turns the base completion arguments into the operation's
' own event arguments and raises the event. Every operation uses the one base connection, so a
' change to Url, credentials or timeout applies to all later calls.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ScaricaRIcevutaMAJ2
    
    ''' <summary>
    ''' The binding attribute names the SOAP binding the operations below belong to and the XML
    ''' namespace of that binding. DebuggerStepThrough makes the debugger step over these members
    ''' instead of into them, so break inside them explicitly when tracing a call.
    ''' DesignerCategory("code") makes the IDE open the class as code rather than in a component
    ''' designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ScaricaRicevutaMASoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class ScaricaRicevutaMA
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One SendOrPostCallback field per remote operation, each Nothing until the first Async
        ''' call for that operation. The Async overload then binds it to the matching
        ''' On...OperationCompleted method and reuses the same delegate on every later call, so each
        ''' background call does not allocate a new delegate.
        ''' </summary>
        Private ControlloDatiOperationCompleted As System.Threading.SendOrPostCallback
        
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
        
        Private VerificaFattureACQV3OperationCompleted As System.Threading.SendOrPostCallback
        
        Private SpostaFileACQOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaPartitaIVAGuidOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ElencoFattureOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RiapriFattureAcqOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ContaFattureACQOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaRicevuteVenOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ScaricaMTOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether UseDefaultCredentials counts as the caller's own choice. When it is
        ''' False, the Url setter may turn default credentials off again on its own. When it is
        ''' True, the Url setter leaves credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The order of steps matters. The Url assignment runs through the shadowed setter below,
        ''' then the credential property is set, and only then is the flag overwritten.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Goes through the shadowed Url property, so the same local-endpoint check as any
            ' later Url change applies to the configured address.
            Me.Url = My.MySettings.Default.FatturaPA_ScaricaRIcevutaMAJ2_ScaricaRicevutaMA
            ' Worked case: a setting that points at localhost on port 8080 makes this True. A
            ' setting on localhost with the default port 80, or on any other host, makes it False.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This must follow the assignment above, because the UseDefaultCredentials setter
                ' always sets the flag to True. Resetting it here marks the credentials as
                ' automatic, so a later move to a non-local Url can switch them off again.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local starting address the flag is set to True at once. From then on
                ' the Url setter never changes UseDefaultCredentials by itself, even if Url later
                ' points at localhost.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that changing the endpoint can also undo automatically enabled
        ''' default credentials. Code that holds this object through a base-class reference calls
        ''' the base Url directly and skips that logic.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold. The current address is local, default
                ' credentials were enabled by the constructor rather than by the caller, and the
                ' new address is not local. Example: constructed for localhost on port 8080, then
                ' set to a remote host, so the credentials are dropped before the new address is
                ' used.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes to MyBase rather than Me. The shadowed setter would set the flag to
                    ' True, which would mark this automatic change as the caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new address is stored only after the credential decision, because the check
                ' above reads the old address from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property only so that every assignment from outside counts as explicit.
        ''' From then on the Url setter no longer switches credentials automatically.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Set after the base value, even when the value is unchanged. Assigning False
                ' still makes later Url changes leave credentials alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each Completed event is raised only from its On...OperationCompleted method, and only if
        ''' a handler is attached when the call finishes. A call started with no subscriber gives no
        ''' notification, even if it fails.
        ''' </summary>
        Public Event ControlloDatiCompleted As ControlloDatiCompletedEventHandler
        
        Public Event RestituisciRicevutaAlfaCompleted As RestituisciRicevutaAlfaCompletedEventHandler
        
        Public Event ControlloRicevutaCompleted As ControlloRicevutaCompletedEventHandler
        
        Public Event ControlloAutorizzazioniInvioCompleted As ControlloAutorizzazioniInvioCompletedEventHandler
        
        Public Event SalvaLOGCompleted As SalvaLOGCompletedEventHandler
        
        Public Event SalvaLOGXMLCompleted As SalvaLOGXMLCompletedEventHandler
        
        Public Event SalvaLOGXMLNEWCompleted As SalvaLOGXMLNEWCompletedEventHandler
        
        Public Event WLCompleted As WLCompletedEventHandler
        
        Public Event SalvaGUIDPIVACompleted As SalvaGUIDPIVACompletedEventHandler
        
        Public Event LeggiGUIDPIVACompleted As LeggiGUIDPIVACompletedEventHandler
        
        Public Event VerificaFattureACQCompleted As VerificaFattureACQCompletedEventHandler
        
        Public Event VerificaFattureACQV3Completed As VerificaFattureACQV3CompletedEventHandler
        
        Public Event SpostaFileACQCompleted As SpostaFileACQCompletedEventHandler
        
        Public Event VerificaPartitaIVAGuidCompleted As VerificaPartitaIVAGuidCompletedEventHandler
        
        Public Event ElencoFattureCompleted As ElencoFattureCompletedEventHandler
        
        Public Event RiapriFattureAcqCompleted As RiapriFattureAcqCompletedEventHandler
        
        Public Event ContaFattureACQCompleted As ContaFattureACQCompletedEventHandler
        
        Public Event VerificaRicevuteVenCompleted As VerificaRicevuteVenCompletedEventHandler
        
        Public Event ScaricaMTCompleted As ScaricaMTCompletedEventHandler
        
        ''' <summary>
        ''' The document/literal, wrapped settings send the arguments as child elements of one
        ''' element named after the operation, with the first string as the SOAPAction header. The
        ''' element names come from the parameter names, so renaming a parameter (including odd
        ''' spellings such as ProgressivioInvioAlfa) changes the message the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ControlloDati", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ControlloDati(ByVal Credenziali As String, ByVal PIVA As String) As String
            ' Invoke blocks until the response arrives and throws a SoapException for a server
            ' fault or a WebException for transport errors. The array order must match the
            ' parameter order of this method, because the serializer pairs values with parameters
            ' by position.
            Dim results() As Object = Me.Invoke("ControlloDati", New Object() {Credenziali, PIVA})
            ' Element zero of the results array is the operation's return value. CType to String
            ' gives Nothing if the response carries no value.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This short overload passes Nothing as the user state, so the completion event cannot
        ''' tell this call apart from other ControlloDati calls started the same way.
        ''' </summary>
        Public Overloads Sub ControlloDatiAsync(ByVal Credenziali As String, ByVal PIVA As String)
            Me.ControlloDatiAsync(Credenziali, PIVA, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once. The result arrives later through ControlloDatiCompleted. userState is
        ''' handed back unchanged in the event arguments and is the key that CancelAsync uses to
        ''' find the call.
        ''' </summary>
        Public Overloads Sub ControlloDatiAsync(ByVal Credenziali As String, ByVal PIVA As String, ByVal userState As Object)
            ' The delegate is created on first use only, so all ControlloDati calls on this
            ' instance share one callback.
            If (Me.ControlloDatiOperationCompleted Is Nothing) Then
                Me.ControlloDatiOperationCompleted = AddressOf Me.OnControlloDatiOperationCompleted
            End If
            ' InvokeAsync looks the operation up by this name and serializes the arguments using
            ' the attributes of the blocking ControlloDati method. The name and argument order
            ' must therefore match that method exactly.
            Me.InvokeAsync("ControlloDati", New Object() {Credenziali, PIVA}, Me.ControlloDatiOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when a background ControlloDati call finishes, whether it succeeded, failed or was
        ''' cancelled. The base class posts it through the synchronization context captured when the
        ''' call started, so in a UI application it runs on the thread that called the Async
        ''' overload.
        ''' </summary>
        Private Sub OnControlloDatiOperationCompleted(ByVal arg As Object)
            ' ControlloDatiCompletedEvent is the hidden delegate field that Visual Basic creates
            ' for the event. Testing it avoids building event arguments when nobody is listening.
            If (Not (Me.ControlloDatiCompletedEvent) Is Nothing) Then
                ' The callback receives a plain Object. The base class always passes
                ' InvokeCompletedEventArgs here, which carries Results, Error, Cancelled and
                ' UserState.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw results array, the exception, the cancel flag and the user state are all
                ' passed on. The typed arguments class exposes the first result, so a handler
                ' should check Error and Cancelled before reading the result.
                RaiseEvent ControlloDatiCompleted(Me, New ControlloDatiCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A Date argument is sent as an XML dateTime. A value whose Kind is Local is written with
        ''' its UTC offset, while Unspecified is written without one, so the server may read the
        ''' same clock time differently.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RestituisciRicevutaAlfa", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RestituisciRicevutaAlfa(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvioAlfa As String, ByVal SiglaRicevuta As String) As String
            ' The five values must stay in the same order as the parameters above. DataDoc is
            ' boxed into the array, and its Kind is kept for serialization.
            Dim results() As Object = Me.Invoke("RestituisciRicevutaAlfa", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvioAlfa, SiglaRicevuta})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RestituisciRicevutaAlfaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvioAlfa As String, ByVal SiglaRicevuta As String)
            Me.RestituisciRicevutaAlfaAsync(Credenziali, IDCodice, DataDoc, ProgressivioInvioAlfa, SiglaRicevuta, Nothing)
        End Sub
        
        Public Overloads Sub RestituisciRicevutaAlfaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvioAlfa As String, ByVal SiglaRicevuta As String, ByVal userState As Object)
            If (Me.RestituisciRicevutaAlfaOperationCompleted Is Nothing) Then
                Me.RestituisciRicevutaAlfaOperationCompleted = AddressOf Me.OnRestituisciRicevutaAlfaOperationCompleted
            End If
            Me.InvokeAsync("RestituisciRicevutaAlfa", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvioAlfa, SiglaRicevuta}, Me.RestituisciRicevutaAlfaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Same completion path as for ControlloDati. Only the event and the typed arguments class
        ''' differ.
        ''' </summary>
        Private Sub OnRestituisciRicevutaAlfaOperationCompleted(ByVal arg As Object)
            If (Not (Me.RestituisciRicevutaAlfaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RestituisciRicevutaAlfaCompleted(Me, New RestituisciRicevutaAlfaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation returns nothing. The blocking call only reports failure, through an
        ''' exception.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ControlloRicevuta", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub ControlloRicevuta(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvio As Long, ByVal SiglaRicevuta As String, ByVal NomeFile As String)
            ' The results array from Invoke is discarded because the response has no return
            ' element. ProgressivioInvio goes over the wire as an XML long.
            Me.Invoke("ControlloRicevuta", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvio, SiglaRicevuta, NomeFile})
        End Sub
        
        Public Overloads Sub ControlloRicevutaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvio As Long, ByVal SiglaRicevuta As String, ByVal NomeFile As String)
            Me.ControlloRicevutaAsync(Credenziali, IDCodice, DataDoc, ProgressivioInvio, SiglaRicevuta, NomeFile, Nothing)
        End Sub
        
        Public Overloads Sub ControlloRicevutaAsync(ByVal Credenziali As String, ByVal IDCodice As String, ByVal DataDoc As Date, ByVal ProgressivioInvio As Long, ByVal SiglaRicevuta As String, ByVal NomeFile As String, ByVal userState As Object)
            If (Me.ControlloRicevutaOperationCompleted Is Nothing) Then
                Me.ControlloRicevutaOperationCompleted = AddressOf Me.OnControlloRicevutaOperationCompleted
            End If
            Me.InvokeAsync("ControlloRicevuta", New Object() {Credenziali, IDCodice, DataDoc, ProgressivioInvio, SiglaRicevuta, NomeFile}, Me.ControlloRicevutaOperationCompleted, userState)
        End Sub
        
        Private Sub OnControlloRicevutaOperationCompleted(ByVal arg As Object)
            If (Not (Me.ControlloRicevutaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' No typed arguments class is needed because there is no result. The plain
                ' AsyncCompletedEventArgs passes on only the error, the cancel flag and the user
                ' state.
                RaiseEvent ControlloRicevutaCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The parameter order here is LIC first and then Credenziali, unlike most other
        ''' operations, which start with a key or credentials. Callers must follow this order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ControlloAutorizzazioniInvio", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ControlloAutorizzazioniInvio(ByVal LIC As String, ByVal Credenziali As String) As Boolean
            Dim results() As Object = Me.Invoke("ControlloAutorizzazioniInvio", New Object() {LIC, Credenziali})
            ' CType to Boolean turns a missing value into False, so an empty response looks the
            ' same as a negative answer.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub ControlloAutorizzazioniInvioAsync(ByVal LIC As String, ByVal Credenziali As String)
            Me.ControlloAutorizzazioniInvioAsync(LIC, Credenziali, Nothing)
        End Sub
        
        Public Overloads Sub ControlloAutorizzazioniInvioAsync(ByVal LIC As String, ByVal Credenziali As String, ByVal userState As Object)
            If (Me.ControlloAutorizzazioniInvioOperationCompleted Is Nothing) Then
                Me.ControlloAutorizzazioniInvioOperationCompleted = AddressOf Me.OnControlloAutorizzazioniInvioOperationCompleted
            End If
            Me.InvokeAsync("ControlloAutorizzazioniInvio", New Object() {LIC, Credenziali}, Me.ControlloAutorizzazioniInvioOperationCompleted, userState)
        End Sub
        
        Private Sub OnControlloAutorizzazioniInvioOperationCompleted(ByVal arg As Object)
            If (Not (Me.ControlloAutorizzazioniInvioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ControlloAutorizzazioniInvioCompleted(Me, New ControlloAutorizzazioniInvioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A logging call with no return value. DATAORA is affected by the Date Kind rule described
        ''' at RestituisciRicevutaAlfa.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvaLOG", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SalvaLOG(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String)
            Me.Invoke("SalvaLOG", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali})
        End Sub
        
        Public Overloads Sub SalvaLOGAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String)
            Me.SalvaLOGAsync(GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, Nothing)
        End Sub
        
        Public Overloads Sub SalvaLOGAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, ByVal userState As Object)
            If (Me.SalvaLOGOperationCompleted Is Nothing) Then
                Me.SalvaLOGOperationCompleted = AddressOf Me.OnSalvaLOGOperationCompleted
            End If
            Me.InvokeAsync("SalvaLOG", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali}, Me.SalvaLOGOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvaLOGOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvaLOGCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SalvaLOGCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The XmlElement attribute with the base64Binary data type makes the byte array travel as
        ''' base64 text inside one element. A Nothing array leaves the element empty or absent
        ''' rather than sending zero bytes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvaLOGXML", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SalvaLOGXML(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String)
            Me.Invoke("SalvaLOGXML", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario})
        End Sub
        
        ''' <summary>
        ''' This overload has no base64Binary attribute on FileXML, but that has no effect.
        ''' InvokeAsync serializes with the metadata of the blocking SalvaLOGXML method, found by
        ''' the operation name.
        ''' </summary>
        Public Overloads Sub SalvaLOGXMLAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String)
            Me.SalvaLOGXMLAsync(GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario, Nothing)
        End Sub
        
        Public Overloads Sub SalvaLOGXMLAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String, ByVal userState As Object)
            If (Me.SalvaLOGXMLOperationCompleted Is Nothing) Then
                Me.SalvaLOGXMLOperationCompleted = AddressOf Me.OnSalvaLOGXMLOperationCompleted
            End If
            ' FileXML is placed in the argument array by reference and serialized when the request
            ' is written. Changing the array before the call completes may change what is sent.
            Me.InvokeAsync("SalvaLOGXML", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario}, Me.SalvaLOGXMLOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvaLOGXMLOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvaLOGXMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SalvaLOGXMLCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same arguments as SalvaLOGXML plus a trailing Versione string. Because they
        ''' are separate operations on the server, switching between them means calling the other
        ''' method, not adding an argument.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvaLOGXMLNEW", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SalvaLOGXMLNEW(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String, ByVal Versione As String)
            Me.Invoke("SalvaLOGXMLNEW", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario, Versione})
        End Sub
        
        Public Overloads Sub SalvaLOGXMLNEWAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String, ByVal Versione As String)
            Me.SalvaLOGXMLNEWAsync(GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario, Versione, Nothing)
        End Sub
        
        Public Overloads Sub SalvaLOGXMLNEWAsync(ByVal GuidP As String, ByVal DATAORA As Date, ByVal IDENTIFICATIVO As String, ByVal NOMEFILE As String, ByVal Credenziali As String, ByVal FileXML() As Byte, ByVal CodiceDest As String, ByVal PartivaIVACessionario As String, ByVal Versione As String, ByVal userState As Object)
            If (Me.SalvaLOGXMLNEWOperationCompleted Is Nothing) Then
                Me.SalvaLOGXMLNEWOperationCompleted = AddressOf Me.OnSalvaLOGXMLNEWOperationCompleted
            End If
            Me.InvokeAsync("SalvaLOGXMLNEW", New Object() {GuidP, DATAORA, IDENTIFICATIVO, NOMEFILE, Credenziali, FileXML, CodiceDest, PartivaIVACessionario, Versione}, Me.SalvaLOGXMLNEWOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvaLOGXMLNEWOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvaLOGXMLNEWCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SalvaLOGXMLNEWCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' WL takes three arguments. Elimina is sent as an XML boolean, and its meaning is decided
        ''' on the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WL", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub WL(ByVal GuidP As String, ByVal Credenziali As String, ByVal Elimina As Boolean)
            Me.Invoke("WL", New Object() {GuidP, Credenziali, Elimina})
        End Sub
        
        Public Overloads Sub WLAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal Elimina As Boolean)
            Me.WLAsync(GuidP, Credenziali, Elimina, Nothing)
        End Sub
        
        Public Overloads Sub WLAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal Elimina As Boolean, ByVal userState As Object)
            If (Me.WLOperationCompleted Is Nothing) Then
                Me.WLOperationCompleted = AddressOf Me.OnWLOperationCompleted
            End If
            Me.InvokeAsync("WL", New Object() {GuidP, Credenziali, Elimina}, Me.WLOperationCompleted, userState)
        End Sub
        
        Private Sub OnWLOperationCompleted(ByVal arg As Object)
            If (Not (Me.WLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent WLCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' SalvaGUIDPIVA has the same shape as WL with PartitaIVA inserted before Elimina. The
        ''' array below must keep that position.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvaGUIDPIVA", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SalvaGUIDPIVA(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal Elimina As Boolean)
            Me.Invoke("SalvaGUIDPIVA", New Object() {GuidP, Credenziali, PartitaIVA, Elimina})
        End Sub
        
        Public Overloads Sub SalvaGUIDPIVAAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal Elimina As Boolean)
            Me.SalvaGUIDPIVAAsync(GuidP, Credenziali, PartitaIVA, Elimina, Nothing)
        End Sub
        
        Public Overloads Sub SalvaGUIDPIVAAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal Elimina As Boolean, ByVal userState As Object)
            If (Me.SalvaGUIDPIVAOperationCompleted Is Nothing) Then
                Me.SalvaGUIDPIVAOperationCompleted = AddressOf Me.OnSalvaGUIDPIVAOperationCompleted
            End If
            Me.InvokeAsync("SalvaGUIDPIVA", New Object() {GuidP, Credenziali, PartitaIVA, Elimina}, Me.SalvaGUIDPIVAOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvaGUIDPIVAOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvaGUIDPIVACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SalvaGUIDPIVACompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a DataSet. The serializer rebuilds its tables and schema from the response, so
        ''' the tables that come back are decided by the server, not by this class.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LeggiGUIDPIVA", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LeggiGUIDPIVA(ByVal GuidP As String, ByVal Credenziali As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("LeggiGUIDPIVA", New Object() {GuidP, Credenziali})
            ' CType to DataSet gives Nothing if the response holds no DataSet element, so callers
            ' should test for Nothing before reading Tables.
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
                RaiseEvent LeggiGUIDPIVACompleted(Me, New LeggiGUIDPIVACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' VerificaFattureACQ and VerificaFattureACQV3 take identical arguments and both return a
        ''' string. They differ only in the operation name and SOAPAction sent to the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaFattureACQ", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaFattureACQ(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String) As String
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
        ''' Serialized under its own element and action, so the server handles it separately from
        ''' VerificaFattureACQ even with the same argument values.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaFattureACQV3", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaFattureACQV3(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String) As String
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
        ''' ID is a Long and is serialized as an XML long. Passing a value from an Integer variable
        ''' widens it without loss.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SpostaFileACQ", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SpostaFileACQ(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal ID As Long)
            Me.Invoke("SpostaFileACQ", New Object() {GuidP, Credenziali, PartitaIVA, ID})
        End Sub
        
        Public Overloads Sub SpostaFileACQAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal ID As Long)
            Me.SpostaFileACQAsync(GuidP, Credenziali, PartitaIVA, ID, Nothing)
        End Sub
        
        Public Overloads Sub SpostaFileACQAsync(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal ID As Long, ByVal userState As Object)
            If (Me.SpostaFileACQOperationCompleted Is Nothing) Then
                Me.SpostaFileACQOperationCompleted = AddressOf Me.OnSpostaFileACQOperationCompleted
            End If
            Me.InvokeAsync("SpostaFileACQ", New Object() {GuidP, Credenziali, PartitaIVA, ID}, Me.SpostaFileACQOperationCompleted, userState)
        End Sub
        
        Private Sub OnSpostaFileACQOperationCompleted(ByVal arg As Object)
            If (Not (Me.SpostaFileACQCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SpostaFileACQCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The order here is GuidP, PartitaIVA, Credenziali, which differs from VerificaFattureACQ.
        ''' Both strings have the same type, so a swapped call still compiles but sends the wrong
        ''' values.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaPartitaIVAGuid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaPartitaIVAGuid(ByVal GuidP As String, ByVal PartitaIVA As String, ByVal Credenziali As String) As Boolean
            ' The array order must match the signature above, not the more common GuidP,
            ' Credenziali, PartitaIVA order.
            Dim results() As Object = Me.Invoke("VerificaPartitaIVAGuid", New Object() {GuidP, PartitaIVA, Credenziali})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub VerificaPartitaIVAGuidAsync(ByVal GuidP As String, ByVal PartitaIVA As String, ByVal Credenziali As String)
            Me.VerificaPartitaIVAGuidAsync(GuidP, PartitaIVA, Credenziali, Nothing)
        End Sub
        
        Public Overloads Sub VerificaPartitaIVAGuidAsync(ByVal GuidP As String, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal userState As Object)
            If (Me.VerificaPartitaIVAGuidOperationCompleted Is Nothing) Then
                Me.VerificaPartitaIVAGuidOperationCompleted = AddressOf Me.OnVerificaPartitaIVAGuidOperationCompleted
            End If
            Me.InvokeAsync("VerificaPartitaIVAGuid", New Object() {GuidP, PartitaIVA, Credenziali}, Me.VerificaPartitaIVAGuidOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaPartitaIVAGuidOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaPartitaIVAGuidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaPartitaIVAGuidCompleted(Me, New VerificaPartitaIVAGuidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DataI and DataF go as two separate dateTime values. This method applies no order or
        ''' range check to them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ElencoFatture", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ElencoFatture(ByVal DataI As Date, ByVal DataF As Date, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("ElencoFatture", New Object() {DataI, DataF, PartitaIVA, Credenziali, GUID})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub ElencoFattureAsync(ByVal DataI As Date, ByVal DataF As Date, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String)
            Me.ElencoFattureAsync(DataI, DataF, PartitaIVA, Credenziali, GUID, Nothing)
        End Sub
        
        Public Overloads Sub ElencoFattureAsync(ByVal DataI As Date, ByVal DataF As Date, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String, ByVal userState As Object)
            If (Me.ElencoFattureOperationCompleted Is Nothing) Then
                Me.ElencoFattureOperationCompleted = AddressOf Me.OnElencoFattureOperationCompleted
            End If
            Me.InvokeAsync("ElencoFatture", New Object() {DataI, DataF, PartitaIVA, Credenziali, GUID}, Me.ElencoFattureOperationCompleted, userState)
        End Sub
        
        Private Sub OnElencoFattureOperationCompleted(ByVal arg As Object)
            If (Not (Me.ElencoFattureCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ElencoFattureCompleted(Me, New ElencoFattureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A DataTable argument is serialized with its schema and rows. The serializer refuses a
        ''' DataTable whose TableName is empty, so give the table a name before calling.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RiapriFattureAcq", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub RiapriFattureAcq(ByVal Lista As System.Data.DataTable, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String)
            Me.Invoke("RiapriFattureAcq", New Object() {Lista, PartitaIVA, Credenziali, GUID})
        End Sub
        
        Public Overloads Sub RiapriFattureAcqAsync(ByVal Lista As System.Data.DataTable, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String)
            Me.RiapriFattureAcqAsync(Lista, PartitaIVA, Credenziali, GUID, Nothing)
        End Sub
        
        Public Overloads Sub RiapriFattureAcqAsync(ByVal Lista As System.Data.DataTable, ByVal PartitaIVA As String, ByVal Credenziali As String, ByVal GUID As String, ByVal userState As Object)
            If (Me.RiapriFattureAcqOperationCompleted Is Nothing) Then
                Me.RiapriFattureAcqOperationCompleted = AddressOf Me.OnRiapriFattureAcqOperationCompleted
            End If
            Me.InvokeAsync("RiapriFattureAcq", New Object() {Lista, PartitaIVA, Credenziali, GUID}, Me.RiapriFattureAcqOperationCompleted, userState)
        End Sub
        
        Private Sub OnRiapriFattureAcqOperationCompleted(ByVal arg As Object)
            If (Not (Me.RiapriFattureAcqCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RiapriFattureAcqCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The count comes back as an Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ContaFattureACQ", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ContaFattureACQ(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String) As Integer
            Dim results() As Object = Me.Invoke("ContaFattureACQ", New Object() {GuidP, Credenziali, PartitaIVA})
            ' CType to Integer turns a missing value into 0, so an empty response cannot be told
            ' apart from a real count of zero.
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
        
        ''' <summary>
        ''' Credenziali comes first and the year is a String, so ANNO is sent exactly as given, with
        ''' no numeric check here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaRicevuteVen", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaRicevuteVen(ByVal Credenziali As String, ByVal PIVA As String, ByVal GUIDP As String, ByVal ANNO As String) As Integer
            Dim results() As Object = Me.Invoke("VerificaRicevuteVen", New Object() {Credenziali, PIVA, GUIDP, ANNO})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub VerificaRicevuteVenAsync(ByVal Credenziali As String, ByVal PIVA As String, ByVal GUIDP As String, ByVal ANNO As String)
            Me.VerificaRicevuteVenAsync(Credenziali, PIVA, GUIDP, ANNO, Nothing)
        End Sub
        
        Public Overloads Sub VerificaRicevuteVenAsync(ByVal Credenziali As String, ByVal PIVA As String, ByVal GUIDP As String, ByVal ANNO As String, ByVal userState As Object)
            If (Me.VerificaRicevuteVenOperationCompleted Is Nothing) Then
                Me.VerificaRicevuteVenOperationCompleted = AddressOf Me.OnVerificaRicevuteVenOperationCompleted
            End If
            Me.InvokeAsync("VerificaRicevuteVen", New Object() {Credenziali, PIVA, GUIDP, ANNO}, Me.VerificaRicevuteVenOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaRicevuteVenOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaRicevuteVenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaRicevuteVenCompleted(Me, New VerificaRicevuteVenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' IDRIGO is a Long and the result is a String, returned unchanged as the first element of
        ''' the results array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ScaricaMT", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ScaricaMT(ByVal GuidP As String, ByVal Credenziali As String, ByVal PartitaIVA As String, ByVal IDRIGO As Long) As String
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
            Me.InvokeAsync("ScaricaMT", New Object() {GuidP, Credenziali, PartitaIVA, IDRIGO}, Me.ScaricaMTOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Last completion handler. It passes Results on to ScaricaMTCompletedEventArgs so a
        ''' handler can read the string returned by ScaricaMT.
        ''' </summary>
        Private Sub OnScaricaMTOperationCompleted(ByVal arg As Object)
            If (Not (Me.ScaricaMTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ScaricaMTCompleted(Me, New ScaricaMTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which cancels the pending background call started with this
        ''' same userState object. Calls started through the short overloads have Nothing as their
        ''' state, so they cannot be picked out one by one. A cancelled call still raises its
        ''' Completed event, with Cancelled set to True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an endpoint counts as a local development server. The result drives the
        ''' automatic credential switching in the constructor and in the Url setter.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing address, or the String.Empty instance itself, is treated as not local, so
            ' no Uri is built for it.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Any other text must be an absolute URI. A relative or malformed address throws
            ' UriFormatException here, which then escapes from the constructor or from the Url
            ' setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both tests must pass. The port must be 1024 or above and the host must equal
            ' localhost in any letter case. A numeric loopback address does not match, because
            ' only the host name is compared.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Reached for remote hosts and for localhost on ports below 1024, including the scheme
            ' defaults of 80 and 443 that a URI without an explicit port takes.
            Return false
        End Function
    End Class
    
End Namespace
