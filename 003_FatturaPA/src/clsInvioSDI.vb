' Sends invoice XML files to the SdI exchange system and downloads and records the receipts it
' issues for them. Two send paths exist: a SOAP call made straight to the exchange with a client
' certificate, in test and production variants, and a call to a separate web service picked by
' NumeroWB that answers in JSON. Each send writes its reception time, SdI identifier and error
' code into the company's FILECREATI row, then reports the file to the remote log. Receipt
' download needs the signed or XML file name already stored in that row, so it only works after a
' send. Every call shares program-level values (CodAnaAzienda, Base, NumeroWB, GuidWB,
' FaseScaricamentoSDI) and changes process-wide ServicePointManager settings.
Imports System.ServiceModel
Imports ADODB
Imports FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Only MessaggioRicevuta is held per instance. Everything else a call needs comes from its
''' parameters and from shared program-level values, so one instance can serve any number of sends
''' and downloads in turn.
''' </summary>
Public Class clsInvioSDI
    ''' <summary>
    ''' Result text of the last ScaricaRicevuteSDI call. It is cleared to "" when the download
    ''' starts, ends as the Esito message (the default "Nessuna ricevuta trovata" when no receipt
    ''' arrives), and is left as it was if the call exits early.
    ''' </summary>
    Public MessaggioRicevuta As String
    ''' <summary>
    ''' Sends one invoice file to the exchange's test endpoint and returns True only when the reply
    ''' carries no error code. The checks come first and each one shows its own message and returns
    ''' False: connectivity, demo mode, VAT-number authorization, then licence. The reply's time,
    ''' identifier and error code are saved to FILECREATI and the file is logged remotely, whether
    ''' or not an error code came back.
    ''' </summary>
    Public Function InviaDocumentoASdiTest(NomeFileCompleto As String, ProgressivoInvio As Long, Ntestata As Long) As Boolean
        '-----------------------------------------
        'PER INVIO IN TEST
        'URL: testservizi.fatturapa.it/ricevi_file
        '-----------------------------------------
        InviaDocumentoASdiTest = False
        ' Any exception from here on, such as a missing file, a TLS failure or a SOAP fault, goes
        ' to GestioneErroreNet with False as its last argument, and the function keeps its False
        ' result.
        Try
            ' Connectivity is tested before any other check, so no authorization call is attempted
            ' while offline.
            If ConnessioneInternet() = False Then
                MsgBox("Nessuna connessione a internet, verificare la propria connessione di rete", MsgBoxStyle.Information, "Controllo:")
                Exit Function
            End If
            'Non funziona se è in versione Demo
            If VersioneDemo(True) Then Exit Function

            '---------------------------------------------------------------------------------------------
            'Aggiungere preventivamente uno o più Certification Authority in tutti gli store del dispositivo:
            'GlobalSign Root CA - R3 
            'GlobalSign Root CA 
            'GeoTrust Global CA 
            '---------------------------------------------------------------------------------------------

            If GuidAutorizzatoPIVA = False Then
                ' A missing VAT-number authorization opens the privacy form instead of a message
                ' box, and the send stops with False.
                ApriMascheraPrivacy()
                'Non autorizzata mostra messaggio all'utente                
                Exit Function
            End If
            ' When the licence is not enabled, ServerInLinea tells the two causes apart: an
            ' offline server gets a retry message, while a reachable server means the licence
            ' itself blocks sending.
            If GuidAutorizzato = False Then
                If ServerInLinea() = False Then
                    MsgBox("Server non in linea, riprovare più tardi", MsgBoxStyle.Information, "Controllo:")
                    Exit Function
                Else
                    MsgBox("Licenza non abilitata all'invio, contattare l'assistenza a supporto@wbservice2.example", MsgBoxStyle.Information, "Controllo:")
                    Exit Function
                End If
            End If
            ' Created here but only used after the service call, once for the FILECREATI update
            ' and once for the buyer lookup.
            Dim Rs As New ADODB.Recordset
            Dim Request As New sdiRiceviFileTest.fileSdIBase_Type
            Dim Response As New sdiRiceviFileTest.rispostaSdIRiceviFile_Type

            ' This empty certificate is replaced by the one loaded from resources before the
            ' client opens.
            Dim X As New X509Certificate2()
            ' The whole file is read into memory and sent as a single attachment. A missing path
            ' throws here and ends in the catch block before any network activity.
            Dim byteFile() As Byte = File.ReadAllBytes(NomeFileCompleto)
            Dim DataOraRicezione As DateTime
            Dim IdentificativoSdI As String
            Dim Errore As String
            Dim PartitaIvaCessionario As String = ""
            Dim CodiceDest As String = ""
            ' The exchange receives only the bare file name, without the folder, together with the
            ' bytes.
            Request.NomeFile = Path.GetFileName(NomeFileCompleto)
            Request.File = byteFile
            ' SecurityProtocol is process-wide, so this also affects every later HTTPS call made
            ' in the program, including the receipt and log services.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

            ' Also a process-wide ServicePointManager setting, applied to each connection opened
            ' afterwards.
            System.Net.ServicePointManager.Expect100Continue = True
            ' The setting is joined to the operation name as plain text, so it must end with a
            ' separator; for example a base ending in "/" gives ".../ricevi_file".
            Dim Address As New EndpointAddress(My.Settings.IndirizzoSdITest & "ricevi_file")
            Dim binding As New BasicHttpBinding(BasicHttpSecurityMode.Transport)
            ' A plain http address (the local exchange of a test machine) takes no transport security.
            If Address.Uri.Scheme = "http" Then binding.Security.Mode = BasicHttpSecurityMode.None
            ' The exchange authenticates the caller through the TLS client certificate set below,
            ' so the transport credential type is Certificate and not Basic.
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate
            ' MTOM lets the invoice bytes travel as a binary MIME part instead of base64 text
            ' inside the SOAP body.
            binding.MessageEncoding = WSMessageEncoding.Mtom
            ' The generated proxy is built from the binding and address assembled here, so no
            ' configuration-file endpoint is involved.
            Dim client As New sdiRiceviFileTest.SdIRiceviFileClient(binding, Address)
            ' WCF only accepts endpoint behaviors before the channel opens, so this must stay
            ' ahead of client.Open.
            client.Endpoint.EndpointBehaviors.Add(New BasicAuthenticationBehavior("", ""))
            ' The callback returns True only when sslErrors is None, so a server certificate whose
            ' chain or name fails the normal checks is refused. Being process-wide, it also
            ' replaces any callback set by earlier calls.
            ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(Function(sende, certificate, chain, sslErrors) sslErrors = SslPolicyErrors.None)
            ' The client certificate and its private key are loaded from an embedded resource
            ' protected by a password. DefaultKeySet keeps the key in the default store for the
            ' current context.
            X = New X509Certificate2(My.Resources.sogei_authclient, "<PASSWORD_CERTIFICATO>", X509KeyStorageFlags.DefaultKeySet)
            client.ClientCredentials.ClientCertificate.Certificate = X
            ' Opening explicitly makes connection and TLS handshake failures surface here, before
            ' the request is sent.
            client.Open()
            ' The call is synchronous and waits up to the binding's default send timeout, because
            ' this test path sets no timeouts of its own.
            Response = client.RiceviFile(Request)
            ' The reply fields are copied out before the client closes, because the FILECREATI
            ' update and the remote log both use them afterwards.
            DataOraRicezione = Response.DataOraRicezione
            IdentificativoSdI = Response.IdentificativoSdI
            ' The code counts only when the answer carries one (EI01 is the enum's first value, 0).
            Errore = ""
            If Response.ErroreSpecified Then Errore = Response.Errore.ToString()
            ' Closed before the database work, so a slow update does not keep the channel open.
            client.Close()
            Rs = New ADODB.Recordset
            ' Text values are quoted with any single quote doubled, while ProgressivoInvio is a
            ' Long and goes in unquoted. An optimistic lock is needed because this recordset is
            ' updated.
            Rs.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            ' When no row matches the company and send number, the reply is not stored, yet the
            ' function carries on and can still return True.
            If Not Rs.EOF Then
                Rs.Fields("DataOraRicezione").Value = DataOraRicezione
                Rs.Fields("IdentificativoSdI").Value = IdentificativoSdI
                Rs.Fields("ErroresDI").Value = Errore
                Rs.Update()
            End If
            Rs.Close()
            Rs = Nothing
            Rs = New ADODB.Recordset
            ' Buyer data is only read to go with the remote log entry; with no matching row both
            ' values stay "".
            Rs.Open("SELECT * FROM T_CESSIONARIO WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                PartitaIvaCessionario = Rs.Fields("PARTITAIVA").Value
                CodiceDest = Rs.Fields("CODICEDESTINATARIOPA").Value
            End If
            Rs.Close()
            Rs = Nothing

            ' True by default, turned back to False just below if the reply carried any error
            ' code.
            InviaDocumentoASdiTest = True
            If Len(Errore) > 0 Then
                InviaDocumentoASdiTest = False
                MsgBox("Invio non effettuato, errore: " & Errore, MsgBoxStyle.Information, "Controllo:")
            End If
            ' Called after the result is decided, so the remote log also receives files the
            ' exchange refused; its own failures are reported inside SalvaLogInvio and cannot
            ' change the result.
            SalvaLogInvio(DataOraRicezione, IdentificativoSdI, Path.GetFileName(NomeFileCompleto), byteFile, CodiceDest, PartitaIvaCessionario)
        Catch ex As Exception
            ' False as the last argument matches the main send path's treatment of unclassified
            ' errors.
            GestioneErroreNet(0, ex.Message, "InviaDocumentoASdiTest", False)
        End Try
    End Function
    ''' <summary>
    ''' Production send. It runs the same gates as the test path, then reads the company's WBDIRETTO
    ''' flag: when set, the whole send goes through InviaDocumentoASdiMA and its result is returned.
    ''' Otherwise it calls the exchange directly with three-minute channel timeouts, derives an
    ''' error code from the reply, stores it in FILECREATI, maps known codes to messages, logs the
    ''' file remotely and, on exceptions, tells an unreachable exchange apart from other failures.
    ''' </summary>
    Public Function InviaDocumentoASdi(NomeFileCompleto As String, ProgressivoInvio As Long, Ntestata As Long) As Boolean
        '-----------------------------------------
        'PER INVIO DEFINITIVO
        'URL: servizi.FatturaPA.it/ricevi_file
        '-----------------------------------------
        InviaDocumentoASdi = False
        ' Exceptions caught here are passed to AnalizzaErroreSDI at the end, so an unreachable
        ' endpoint gets its own user message.
        Try
            ' Same gate order as the test send: connectivity, demo mode, VAT authorization,
            ' licence.
            If ConnessioneInternet() = False Then
                MsgBox("Nessuna connessione a internet, verificare la propria connessione di rete", MsgBoxStyle.Information, "Controllo:")
                Exit Function
            End If
            'Non funziona se è in versione Demo
            If VersioneDemo(True) Then Exit Function
            ' A missing VAT-number authorization opens the privacy form and returns False without
            ' a message box.
            If GuidAutorizzatoPIVA = False Then
                ApriMascheraPrivacy()
                'Non autorizzata mostra messaggio all'utente                
                Exit Function
            End If
            ' An offline server and a disabled licence get different messages, as in the test
            ' path.
            If GuidAutorizzato = False Then
                If ServerInLinea() = False Then
                    MsgBox("Server non in linea, riprovare più tardi", MsgBoxStyle.Information, "Controllo:")
                    Exit Function
                Else
                    MsgBox("Licenza non abilitata all'invio, contattare l'assistenza a supporto@wbservice2.example", MsgBoxStyle.Information, "Controllo:")
                    Exit Function
                End If
            End If


            '---------------------------------------------------------------------------------------------
            'Aggiungere preventivamente uno o più Certification Authority in tutti gli store del dispositivo:
            'GlobalSign Root CA - R3 
            'GlobalSign Root CA 
            'GeoTrust Global CA 
            '---------------------------------------------------------------------------------------------
            Dim Rs As New ADODB.Recordset
            ' False unless the company row exists and holds a non-null WBDIRETTO, so a missing row
            ' or a null value keeps the direct SOAP path.
            Dim Wbdiretto As Boolean = False
            Rs = New ADODB.Recordset
            ' Read-only recordset on the shared Base connection, opened just to read the routing
            ' flag.
            Rs.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                If IsDBNull(Rs.Fields("WBDIRETTO").Value) = False Then
                    Wbdiretto = Rs.Fields("WBDIRETTO").Value
                End If
            End If
            Rs.Close()
            Rs = Nothing

            ' The delegated call does its own database update and logging and returns early.
            ' Nothing below runs, including SalvaLogInvio, because that service records the file
            ' itself.
            If Wbdiretto Then
                InviaDocumentoASdi = InviaDocumentoASdiMA(NomeFileCompleto, ProgressivoInvio, Ntestata)
                Exit Function
            End If


            ' Types from the production proxy; they are shaped like the test ones but bound to the
            ' production address setting.
            Dim Request As New SdIRiceviFilePA.fileSdIBase_Type
            Dim Response As New SdIRiceviFilePA.rispostaSdIRiceviFile_Type

            Dim X As New X509Certificate2()
            ' Read only after routing has been decided, so a company routed through the separate
            ' web service never reaches this read.
            Dim byteFile() As Byte = File.ReadAllBytes(NomeFileCompleto)
            Dim DataOraRicezione As DateTime
            Dim IdentificativoSdI As String
            Dim Errore As String
            Dim MessErrore As String = ""
            Request.NomeFile = Path.GetFileName(NomeFileCompleto)
            Request.File = byteFile
            ' Process-wide TLS 1.2, as in the test path.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

            System.Net.ServicePointManager.Expect100Continue = True
            ' The production base address comes from IndirizzoSdI and must end with a separator,
            ' because "ricevi_file" is appended as text.
            Dim Address As New EndpointAddress(My.Settings.IndirizzoSdI & "ricevi_file")
            Dim binding As New BasicHttpBinding(BasicHttpSecurityMode.Transport)
            ' A plain http address (the local exchange of a test machine) takes no transport security.
            If Address.Uri.Scheme = "http" Then binding.Security.Mode = BasicHttpSecurityMode.None
            ' Certificate credentials here as well; the http exception just above only drops
            ' transport security on plain addresses.
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate
            binding.MessageEncoding = WSMessageEncoding.Mtom
            ' The buyer variables are declared here but only filled after the reply is handled.
            Dim client As New SdIRiceviFilePA.SdIRiceviFileClient(binding, Address)
            Dim PartitaIvaCessionario As String = ""
            Dim CodiceDest As String = ""
            ' Behaviors are added before Open, as WCF requires.
            client.Endpoint.EndpointBehaviors.Add(New BasicAuthenticationBehavior("", ""))
            ' The server certificate is accepted only when no SSL policy error is reported.
            ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(Function(sende, certificate, chain, sslErrors) sslErrors = SslPolicyErrors.None)
            ' Same embedded client certificate as the test path; the key is loaded into the
            ' default key set.
            X = New X509Certificate2(My.Resources.sogei_authclient, "<PASSWORD_CERTIFICATO>", X509KeyStorageFlags.DefaultKeySet)
            client.ClientCredentials.ClientCertificate.Certificate = X
            ' TimeSpan(0, 3, 0) is three minutes, applied alike to open, close, send and receive,
            ' so a stalled exchange fails after at most three minutes per phase.
            client.Endpoint.Binding.OpenTimeout = New System.TimeSpan(0, 3, 0)
            client.Endpoint.Binding.CloseTimeout = New System.TimeSpan(0, 3, 0)
            client.Endpoint.Binding.SendTimeout = New System.TimeSpan(0, 3, 0)
            client.Endpoint.Binding.ReceiveTimeout = New System.TimeSpan(0, 3, 0)
            ' A channel whose Open or call has faulted cannot be closed cleanly, so Abort tears it
            ' down and the rethrow sends the original exception to the outer handler for
            ' AnalizzaErroreSDI.
            Try
                client.Open()
                Response = client.RiceviFile(Request)
            Catch
                client.Abort()
                Throw
            End Try
            ' The reply is read after the inner block succeeds, so Response is always the real
            ' reply here.
            DataOraRicezione = Response.DataOraRicezione
            IdentificativoSdI = Response.IdentificativoSdI

            ' Tracing these steps: because ErroreSpecified is cleared before it is tested, Errore
            ' is "" after the next check whatever the enum held. Only the identifier tests below
            ' can set it again: an empty IdentificativoSdI yields the enum's text (EI01 for its
            ' zero value), and an identifier of "0" yields EI02. A reply with identifier "12345"
            ' therefore ends with Errore "".
            Response.ErroreSpecified = False
            Errore = Response.Errore.ToString()
            If Errore = "0" Then
                Errore = ""
            End If
            If Response.ErroreSpecified = False Then
                Errore = ""
            End If
            ' Len treats Nothing as zero, so a missing identifier is caught here as well as an
            ' empty one.
            If Len(IdentificativoSdI) = 0 Then
                Errore = Response.Errore.ToString()
            End If
            ' This test comes last, so an identifier of "0" always ends as EI02, overriding the
            ' value set just above.
            If IdentificativoSdI = "0" Then
                Errore = "EI02"
            End If
            ' Closed only on the successful path; failures took the Abort branch above.
            client.Close()
            Rs = New ADODB.Recordset
            ' The reply is stored before the outcome is shown, so FILECREATI holds the time,
            ' identifier and code even when the send counts as failed.
            Rs.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If Not Rs.EOF Then
                Rs.Fields("DataOraRicezione").Value = DataOraRicezione
                Rs.Fields("IdentificativoSdI").Value = IdentificativoSdI
                Rs.Fields("ErroresDI").Value = Errore
                Rs.Update()
            End If
            Rs.Close()
            Rs = Nothing

            ' EI01 to EI03 get Italian descriptions, "" is the only success, and any other code is
            ' shown as it is. For example Errore "EI03" gives False with "utente non abilitato",
            ' while "EI99" gives False with "EI99" as the message text.
            Select Case Errore
                Case "EI01"
                    InviaDocumentoASdi = False
                    MessErrore = "file allegato vuoto"
                Case "EI02"
                    InviaDocumentoASdi = False
                    MessErrore = "servizio momentaneamente non disponibile"
                Case "EI03"
                    InviaDocumentoASdi = False
                    MessErrore = "utente non abilitato"
                Case ""
                    InviaDocumentoASdi = True
                Case Else
                    InviaDocumentoASdi = False
                    MessErrore = Errore
            End Select
            ' The failure is both shown to the user and passed to GestioneErroreNet with the
            ' reply's time and identifier, so the log entry holds enough to trace the attempt.
            If InviaDocumentoASdi = False Then
                'Non ci devono essere errori, altrimenti l'utente può scegliere di rinviare e quindi i log possono essere salvate fino a 3 volte, SbloccaInvio
                MsgBox("Invio fallito: errore " & Errore & " " & MessErrore, MsgBoxStyle.OkOnly, Nothing)
                ' True as the last argument here differs from the test path's False, which also
                ' applies to exceptions that AnalizzaErroreSDI classifies as type 1.
                GestioneErroreNet(0, "Invio fallito: errore " & Errore & " " & MessErrore & " Dataora " & DataOraRicezione & " identificativo " & IdentificativoSdI, "InviaDocumentoASdi", True)
            End If
            ' Buyer VAT number and destination code go with the remote log entry; when no buyer
            ' row exists they stay "".
            Rs = New ADODB.Recordset
            Rs.Open("SELECT * FROM T_CESSIONARIO WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                PartitaIvaCessionario = Rs.Fields("PARTITAIVA").Value
                CodiceDest = Rs.Fields("CODICEDESTINATARIOPA").Value
            End If
            Rs.Close()
            Rs = Nothing
            ' Runs after failures too, so a refused file still reaches the remote log.
            SalvaLogInvio(DataOraRicezione, IdentificativoSdI, Path.GetFileName(NomeFileCompleto), byteFile, CodiceDest, PartitaIvaCessionario)
        Catch ex As Exception
            ' Only type 1, no endpoint listening, gets the exchange-unavailable message. A timeout
            ' (type 2) and unclassified errors are logged without a user message from here.
            Dim Tipo As Short = AnalizzaErroreSDI(ex.Message)
            If Tipo = 1 Then
                MsgBox("Il sistema di interscambio dell'agenzia delle entrate non è al momento disponibile. Riprovare più tardi.", MsgBoxStyle.Information, "Controllo:")
                GestioneErroreNet(0, ex.Message, "InviaDocumentoASdi", True)
            Else
                GestioneErroreNet(0, ex.Message, "InviaDocumentoASdi", False)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Downloads the SdI receipts for one sent file from the web service chosen by NumeroWB, which
    ''' answers each request type with JSON holding a file name and bytes. By default all seven
    ''' types are requested, RC, NS, SE, ATF, DT, MC and NE in that order; Tipo limits the run to
    ''' one of them. Each receipt found is written under the send's folder, recorded in FILECREATI
    ''' or ALTRERICEVUTE and confirmed back through SpostaFiles. The function result stays False on
    ''' every path; the outcome text is left in MessaggioRicevuta and optionally shown.
    ''' </summary>
    Public Function ScaricaRicevuteSDI(ProgressivoInvio As Long, DataDoc As DateTime, Optional Messaggio As Boolean = True, Optional Tipo As String = "") As Boolean
        ' Nothing below sets the result to True, so callers read MessaggioRicevuta for the
        ' outcome.
        ScaricaRicevuteSDI = False
        '-----------------------------------------
        'Scaricamento Ricevute
        '-----------------------------------------
        If FaseScaricamentoSDI = True Then Exit Function
        If ConnessioneInternet() = False Then
            MsgBox("Nessuna connessione a internet, verificare la propria connessione di rete", MsgBoxStyle.Information, "Controllo:")
            Exit Function
        End If
        ' Called before the flag is set; an exception from it would escape this function, since
        ' the Try only starts further down.
        ImpostaUrlWebService()      'Il primo utilizzo del programma serve a testare la connettività
        ' From here on every exit path must clear the flag again: the no-ID exit and the end of
        ' the function both do.
        FaseScaricamentoSDI = True
        Try
            ' Process-wide settings, shared with the send paths, kept in place for the service
            ' proxies used below.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            System.Net.ServicePointManager.Expect100Continue = True
            Select Case NumeroWB
                Case 0
                    Dim Address0 As New EndpointAddress("https://wbservice.example/ScaricaRicevutaMA.asmx?wsdl")
                Case 1
                    Dim Address1 As New EndpointAddress("https://www.wbservice2.example/scaricaricevutama.asmx?wsdl")
            End Select
            Dim binding As New BasicHttpBinding(BasicHttpSecurityMode.Transport)
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Basic
            binding.MessageEncoding = WSMessageEncoding.Mtom
            ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(Function(sende, certificate, chain, sslErrors) sslErrors = SslPolicyErrors.None)
            ' Cleared first, so an early exit after this point leaves "" instead of the previous
            ' call's message.
            MessaggioRicevuta = ""
            ' Default outcome when no type returns a file; each receipt found overwrites it, so
            ' after a full run it describes the last receipt found, in the order RC, NS, SE, ATF,
            ' DT, MC, NE.
            Dim Esito As String = "Nessuna ricevuta trovata"
            Dim Salvato As Boolean = False
            ' Folder per send number padded to ten digits; for example ProgressivoInvio 42 gives
            ' PathAllegati\RicevuteSDI\0000000042.
            Dim CartellaAll As String = PathAllegati & "\RicevuteSDI\" & Format(ProgressivoInvio, "0000000000")
            Dim Rs As New ADODB.Recordset
            Dim NomeFileFirmato As String = ""
            Dim ID As String = ""
            Dim Posizione As Short
            Dim ProgressivoInvioNew As String = ""
            ' Uses its own connection opened from StrConnessione instead of the shared Base; every
            ' recordset in this function runs on it, and it is closed at each exit reached without
            ' an exception.
            Dim Connessione As Connection = New ADODB.Connection
            ' The seven type switches all start True; the Tipo selection below turns all but one
            ' off.
            Dim RiconferesaFatCons As Boolean = True
            Dim AttestazioneFatture As Boolean = True
            Dim DecorrenzaTermini As Boolean = True
            Dim MancataConsegnaFatt As Boolean = True
            Dim NotificaEsitoFattura As Boolean = True
            Dim NotificaScartoEsito As Boolean = True
            Dim NotificaScartoFattPA As Boolean = True
            Connessione.ConnectionString = StrConnessione
            Connessione.Open()
            Try
                ' The default send-number text is five digits, e.g. 42 gives "00042". A non-null
                ' PINVIONOME in the row replaces it, and that text is what the service receives.
                ProgressivoInvioNew = Format(ProgressivoInvio, "00000")
                Rs.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & "", Connessione, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                If Not Rs.EOF Then
                    ' Null columns are skipped so the defaults remain in place.
                    If IsDBNull(Rs.Fields("PINVIONOME").Value) = False Then
                        ProgressivoInvioNew = Rs.Fields("PINVIONOME").Value
                    End If
                    If IsDBNull(Rs.Fields("NOMEFILEFIRMATO").Value) = False Then
                        NomeFileFirmato = Rs.Fields("NOMEFILEFIRMATO").Value
                    End If
                    ' An empty signed name falls back to the plain XML name, so unsigned sends can
                    ' still be matched.
                    If Len(NomeFileFirmato) = 0 Then
                        NomeFileFirmato = Rs.Fields("NOMEFILEXML").Value
                    End If
                    ' ID is the text before the first underscore of the file name; for example
                    ' "ABC_00042.xml.p7m" gives "ABC". A name with no underscore leaves ID empty
                    ' and ends the download below.
                    Posizione = InStr(1, NomeFileFirmato, "_")
                    If Posizione > 0 Then
                        ID = Mid(NomeFileFirmato, 1, Posizione - 1)
                    End If
                End If
                Rs.Close()
                Rs = Nothing
            Catch ex As Exception

            End Try
            ' The folder is created before the ID check, so even a send with no usable file name
            ' gets an empty folder.
            If Directory.Exists(CartellaAll) = False Then
                Directory.CreateDirectory(CartellaAll)
            End If

            ' Without an ID the service cannot be queried, so the connection is closed, the guard
            ' cleared and the function returns with MessaggioRicevuta "".
            If Len(ID) = 0 Then
                Connessione.Close()
                FaseScaricamentoSDI = False
                Exit Function
            End If
            If True Then
                RiconferesaFatCons = True
                AttestazioneFatture = True
                DecorrenzaTermini = True
                MancataConsegnaFatt = True
                NotificaEsitoFattura = True
                NotificaScartoEsito = True
                NotificaScartoFattPA = True
                ' An empty or unknown Tipo keeps all seven switches on; each listed code turns on
                ' only its own type, e.g. Tipo "DT" requests only the decorrenza termini receipt.
                Select Case Tipo
                    Case "RC"
                        RiconferesaFatCons = True
                        AttestazioneFatture = False
                        DecorrenzaTermini = False
                        MancataConsegnaFatt = False
                        NotificaEsitoFattura = False
                        NotificaScartoEsito = False
                        NotificaScartoFattPA = False
                    Case "NS"
                        RiconferesaFatCons = False
                        AttestazioneFatture = False
                        DecorrenzaTermini = False
                        MancataConsegnaFatt = False
                        NotificaEsitoFattura = False
                        NotificaScartoEsito = True
                        NotificaScartoFattPA = False
                    Case "ATF"
                        RiconferesaFatCons = False
                        AttestazioneFatture = True
                        DecorrenzaTermini = False
                        MancataConsegnaFatt = False
                        NotificaEsitoFattura = False
                        NotificaScartoEsito = False
                        NotificaScartoFattPA = False
                    Case "DT"
                        RiconferesaFatCons = False
                        AttestazioneFatture = False
                        DecorrenzaTermini = True
                        MancataConsegnaFatt = False
                        NotificaEsitoFattura = False
                        NotificaScartoEsito = False
                        NotificaScartoFattPA = False
                    Case "MC"
                        RiconferesaFatCons = False
                        AttestazioneFatture = False
                        DecorrenzaTermini = False
                        MancataConsegnaFatt = True
                        NotificaEsitoFattura = False
                        NotificaScartoEsito = False
                        NotificaScartoFattPA = False
                    Case "NE"
                        RiconferesaFatCons = False
                        AttestazioneFatture = False
                        DecorrenzaTermini = False
                        MancataConsegnaFatt = False
                        NotificaEsitoFattura = True
                        NotificaScartoEsito = False
                        NotificaScartoFattPA = False
                    Case "SE"
                        'SCARTO ESITO FATT DA CONSEGNARE
                        RiconferesaFatCons = False
                        AttestazioneFatture = False
                        DecorrenzaTermini = False
                        MancataConsegnaFatt = False
                        NotificaEsitoFattura = False
                        NotificaScartoEsito = False
                        NotificaScartoFattPA = True
                End Select

                ' One proxy per service; NumeroWB 0, 1 or 2 picks which one each block calls.
                Dim Test As New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA
                Dim Test2 As New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA
                Dim Test3 As New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA
                Dim Risposta As String = ""
                Dim Allegato() As Byte
                Dim NomeFile As String = ""
                ' RC is requested first; the service keys each request by the ID prefix, the
                ' document date, the send-number text and the type code.
                If RiconferesaFatCons Then
                    'Ricevuta della consegna della fattura da parte del destinatario 
                    Select Case NumeroWB
                        Case 0
                            Risposta = Test.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "RC")
                        Case 1
                            Risposta = Test2.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "RC")
                        Case 2
                            Risposta = Test3.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "RC")
                    End Select
                    ' The JSON reply maps onto jRicevuta, with the file bytes arriving as a base64
                    ' string that Json.NET decodes into FileB.
                    Dim IND As New FatturaPA.clsInvioSDI.jRicevuta
                    IND = JsonConvert.DeserializeObject(Of FatturaPA.clsInvioSDI.jRicevuta)(Risposta)
                    NomeFile = IND.NomeFile
                    Allegato = IND.FileB
                    ' An empty or missing NomeFile means no receipt of this type exists yet, so
                    ' nothing is written, recorded or confirmed.
                    If Len(NomeFile) > 0 Then
                        ' PercorsoRicevuta throws if the service's name would resolve outside the
                        ' send folder; that exception ends the whole download in the outer
                        ' handler, skipping the remaining types.
                        File.WriteAllBytes(PercorsoRicevuta(CartellaAll, NomeFile), Allegato)
                        Rs = New ADODB.Recordset
                        Rs.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & "", Connessione, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        If Not Rs.EOF Then
                            ' A delivery receipt stores its name in NOMEFILERICEVUTA and clears
                            ' the four FORZASTATO flags on the same row.
                            Rs.Fields("NOMEFILERICEVUTA").Value = NomeFile
                            Rs.Fields("FORZASTATO1").Value = False
                            Rs.Fields("FORZASTATO2").Value = False
                            Rs.Fields("FORZASTATO3").Value = False
                            Rs.Fields("FORZASTATO4").Value = False
                            Esito = "Ricevuta scaricata correttamente"
                            Rs.Update()
                        End If
                        Rs.Close()
                        Rs = Nothing
                        ' Confirms the received receipt back to the same service, keyed by the
                        ' same ID, date and type code.
                        SpostaFiles(ID, DataDoc, ProgressivoInvio, "RC", NomeFile)
                    End If
                    ' The proxies are released here, which is why each later block creates a fresh
                    ' instance before calling it.
                    Test = Nothing
                    Test2 = Nothing
                    IND = Nothing
                End If
                ' NS writes its name into NOMEFILESCARTO. With no Tipo filter, the SE, ATF and NE
                ' blocks that follow can overwrite that value.
                If NotificaScartoEsito Then
                    Select Case NumeroWB
                        Case 0
                            Test = New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA
                            Risposta = Test.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "NS")
                        Case 1
                            Test2 = New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA
                            Risposta = Test2.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "NS")
                        Case 2
                            Test3 = New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA
                            Risposta = Test3.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "NS")
                    End Select
                    Dim IND As New FatturaPA.clsInvioSDI.jRicevuta
                    IND = JsonConvert.DeserializeObject(Of FatturaPA.clsInvioSDI.jRicevuta)(Risposta)
                    NomeFile = IND.NomeFile
                    Allegato = IND.FileB
                    If Len(NomeFile) > 0 Then
                        File.WriteAllBytes(PercorsoRicevuta(CartellaAll, NomeFile), Allegato)
                        Rs = New ADODB.Recordset
                        Rs.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & "", Connessione, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        If Not Rs.EOF Then
                            ' Overwrites any name already present in NOMEFILESCARTO.
                            Rs.Fields("NOMEFILESCARTO").Value = NomeFile
                            Esito = "Notifica di scarto scaricata correttamente"
                            Rs.Update()
                        End If
                        Rs.Close()
                        Rs = Nothing
                        SpostaFiles(ID, DataDoc, ProgressivoInvio, "NS", NomeFile)
                    End If
                    Test = Nothing
                    Test2 = Nothing
                    IND = Nothing
                End If

                ' SE runs after NS and also writes NOMEFILESCARTO, so when both exist the SE name
                ' is the one kept.
                If NotificaScartoFattPA Then
                    Select Case NumeroWB
                        Case 0
                            Test = New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA
                            Risposta = Test.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "SE")
                        Case 1
                            Test2 = New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA
                            Risposta = Test2.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "SE")
                        Case 2
                            Test3 = New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA
                            Risposta = Test3.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "SE")
                    End Select
                    Dim IND As New FatturaPA.clsInvioSDI.jRicevuta
                    IND = JsonConvert.DeserializeObject(Of FatturaPA.clsInvioSDI.jRicevuta)(Risposta)
                    NomeFile = IND.NomeFile
                    Allegato = IND.FileB
                    If Len(NomeFile) > 0 Then
                        File.WriteAllBytes(PercorsoRicevuta(CartellaAll, NomeFile), Allegato)
                        Rs = New ADODB.Recordset
                        Rs.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & "", Connessione, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        If Not Rs.EOF Then
                            ' The same column as NS, so this value replaces the NS name from the
                            ' previous block.
                            Rs.Fields("NOMEFILESCARTO").Value = NomeFile
                            Esito = "Notifica di scarto esito committente scaricata correttamente"
                            Rs.Update()
                        End If
                        Rs.Close()
                        Rs = Nothing
                        SpostaFiles(ID, DataDoc, ProgressivoInvio, "SE", NomeFile)
                    End If
                    Test = Nothing
                    Test2 = Nothing
                    IND = Nothing
                End If


                ' ATF goes into FILECREATI only when NOMEFILESCARTO is null or non-empty; if the
                ' column holds an empty string, Salvato stays False and the name goes to
                ' ALTRERICEVUTE instead.
                If AttestazioneFatture Then
                    Select Case NumeroWB
                        Case 0
                            Test = New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA
                            Risposta = Test.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "ATF")
                        Case 1
                            Test2 = New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA
                            Risposta = Test2.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "ATF")
                        Case 2
                            Test3 = New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA
                            Risposta = Test3.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "ATF")
                    End Select
                    Dim IND As New FatturaPA.clsInvioSDI.jRicevuta
                    IND = JsonConvert.DeserializeObject(Of FatturaPA.clsInvioSDI.jRicevuta)(Risposta)
                    NomeFile = IND.NomeFile
                    Allegato = IND.FileB
                    If Len(NomeFile) > 0 Then
                        File.WriteAllBytes(PercorsoRicevuta(CartellaAll, NomeFile), Allegato)
                        Rs = New ADODB.Recordset
                        Rs.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & "", Connessione, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        If Not Rs.EOF Then
                            ' A null column takes the new name directly; a non-empty one is
                            ' overwritten, so an earlier NS or SE name is replaced here.
                            If IsDBNull(Rs.Fields("NOMEFILESCARTO").Value) Then
                                Rs.Fields("NOMEFILESCARTO").Value = NomeFile
                                Esito = "Notifica di attestazione fattura scaricata correttamente"
                                Rs.Update()
                                Salvato = True
                            Else
                                If Len(Rs.Fields("NOMEFILESCARTO").Value) <> 0 Then
                                    Rs.Fields("NOMEFILESCARTO").Value = NomeFile
                                    Esito = "Notifica di attestazione fattura scaricata correttamente"
                                    Rs.Update()
                                    Salvato = True
                                End If
                            End If
                        End If
                        Rs.Close()
                        Rs = Nothing
                        ' Salvato is only set in this block and starts False, so it reflects just
                        ' the FILECREATI write above.
                        If Salvato = False Then
                            Rs = New ADODB.Recordset
                            ' Lookup by company, send number and file name, then AddNew only if no
                            ' row was found, so downloading the same receipt again updates the row
                            ' instead of adding a duplicate.
                            Rs.Open("SELECT * FROM ALTRERICEVUTE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & " AND NOMEFILERICEVUTA='" & Replace(NomeFile, "'", "''") & "'", Connessione, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                            If Rs.EOF Then
                                Rs.AddNew()
                            End If
                            Rs.Fields("CODICEAZ").Value = CodAnaAzienda
                            Rs.Fields("PROGRESSIVOINVIO").Value = ProgressivoInvio
                            Rs.Fields("NOMEFILERICEVUTA").Value = NomeFile
                            Esito = "Notifica di attestazione fattura scaricata correttamente"
                            Rs.Update()
                            Rs.Close()
                            Rs = Nothing
                        End If
                        SpostaFiles(ID, DataDoc, ProgressivoInvio, "ATF", NomeFile)
                    End If
                    Test = Nothing
                    Test2 = Nothing
                    IND = Nothing
                End If

                ' DT receipts always go to ALTRERICEVUTE and never touch FILECREATI.
                If DecorrenzaTermini Then
                    Select Case NumeroWB
                        Case 0
                            Test = New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA
                            Risposta = Test.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "DT")
                        Case 1
                            Test2 = New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA
                            Risposta = Test2.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "DT")
                        Case 2
                            Test3 = New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA
                            Risposta = Test3.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "DT")
                    End Select
                    Dim IND As New FatturaPA.clsInvioSDI.jRicevuta
                    IND = JsonConvert.DeserializeObject(Of FatturaPA.clsInvioSDI.jRicevuta)(Risposta)
                    NomeFile = IND.NomeFile
                    Allegato = IND.FileB
                    If Len(NomeFile) > 0 Then
                        File.WriteAllBytes(PercorsoRicevuta(CartellaAll, NomeFile), Allegato)

                        Rs = New ADODB.Recordset
                        ' Same upsert keyed by company, send number and file name as in the ATF
                        ' fallback.
                        Rs.Open("SELECT * FROM ALTRERICEVUTE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & " AND NOMEFILERICEVUTA='" & Replace(NomeFile, "'", "''") & "'", Connessione, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        If Rs.EOF Then
                            Rs.AddNew()
                        End If
                        Rs.Fields("CODICEAZ").Value = CodAnaAzienda
                        Rs.Fields("PROGRESSIVOINVIO").Value = ProgressivoInvio
                        Rs.Fields("NOMEFILERICEVUTA").Value = NomeFile
                        Esito = "Notifica decorrenza termini scaricata correttamente"
                        Rs.Update()
                        Rs.Close()
                        Rs = Nothing


                        SpostaFiles(ID, DataDoc, ProgressivoInvio, "DT", NomeFile)
                    End If
                    Test = Nothing
                    Test2 = Nothing
                    IND = Nothing
                End If

                ' MC is recorded in ALTRERICEVUTE and also sets the MC flag on the FILECREATI row.
                If MancataConsegnaFatt Then
                    Select Case NumeroWB
                        Case 0
                            Test = New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA
                            Risposta = Test.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "MC")
                        Case 1
                            Test2 = New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA
                            Risposta = Test2.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "MC")
                        Case 2
                            Test3 = New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA
                            Risposta = Test3.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "MC")
                    End Select
                    Dim IND As New FatturaPA.clsInvioSDI.jRicevuta
                    IND = JsonConvert.DeserializeObject(Of FatturaPA.clsInvioSDI.jRicevuta)(Risposta)
                    NomeFile = IND.NomeFile
                    Allegato = IND.FileB
                    If Len(NomeFile) > 0 Then
                        File.WriteAllBytes(PercorsoRicevuta(CartellaAll, NomeFile), Allegato)

                        Rs = New ADODB.Recordset
                        Rs.Open("SELECT * FROM ALTRERICEVUTE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & " AND NOMEFILERICEVUTA='" & Replace(NomeFile, "'", "''") & "'", Connessione, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        If Rs.EOF Then
                            Rs.AddNew()
                        End If
                        Rs.Fields("CODICEAZ").Value = CodAnaAzienda
                        Rs.Fields("PROGRESSIVOINVIO").Value = ProgressivoInvio
                        Rs.Fields("NOMEFILERICEVUTA").Value = NomeFile
                        Esito = "Notifica mancata consegna scaricata correttamente"
                        Rs.Update()
                        Rs.Close()
                        Rs = Nothing

                        Rs = New ADODB.Recordset
                        Rs.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & "", Connessione, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        If Not Rs.EOF Then
                            ' The flag is set only if the FILECREATI row still exists; a missing
                            ' row leaves just the ALTRERICEVUTE entry.
                            Rs.Fields("MC").Value = True
                            Rs.Update()
                        End If
                        Rs.Close()
                        Rs = Nothing

                        SpostaFiles(ID, DataDoc, ProgressivoInvio, "MC", NomeFile)
                    End If
                    Test = Nothing
                    IND = Nothing
                End If

                ' NE is routed by its content: a file that mentions EC02 replaces NOMEFILESCARTO
                ' in FILECREATI, while any other outcome is stored in ALTRERICEVUTE.
                If NotificaEsitoFattura Then
                    Select Case NumeroWB
                        Case 0
                            Test = New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA
                            Risposta = Test.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "NE")
                        Case 1
                            Test2 = New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA
                            Risposta = Test2.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "NE")
                        Case 2
                            Test3 = New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA
                            Risposta = Test3.RestituisciRicevutaAlfa("<CHIAVE_SERVIZIO>", ID, DataDoc, ProgressivoInvioNew, "NE")
                    End Select
                    Dim IND As New FatturaPA.clsInvioSDI.jRicevuta
                    IND = JsonConvert.DeserializeObject(Of FatturaPA.clsInvioSDI.jRicevuta)(Risposta)
                    NomeFile = IND.NomeFile
                    Allegato = IND.FileB
                    If Len(NomeFile) > 0 Then
                        File.WriteAllBytes(PercorsoRicevuta(CartellaAll, NomeFile), Allegato)
                        If File.Exists(PercorsoRicevuta(CartellaAll, NomeFile)) Then
                            ' The receipt is read back as text from disk to search for the outcome
                            ' code.
                            Dim Ind2 As String = System.IO.File.ReadAllText(PercorsoRicevuta(CartellaAll, NomeFile))

                            ' InStr returns a 1-based position, or 0 when the text is absent.
                            Dim Ind5 As Integer = InStr(1, Ind2, "<Esito>EC02")
                            If Ind5 = 0 Then
                                ' The fallback matches EC02 anywhere in the text, so it also finds
                                ' the code when the element is written with a prefix or other
                                ' spacing.
                                Ind5 = InStr(1, Ind2, "EC02")
                            End If
                            ' As the last block to write NOMEFILESCARTO, an EC02 outcome replaces
                            ' any name written there by the earlier blocks.
                            If Ind5 > 0 Then
                                Rs = New ADODB.Recordset
                                Rs.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & "", Connessione, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                                If Not Rs.EOF Then
                                    Rs.Fields("NOMEFILESCARTO").Value = NomeFile
                                    Esito = "Notifica esito scaricata correttamente"
                                    Rs.Update()
                                End If
                                Rs.Close()
                                Rs = Nothing
                            Else
                                ' Other outcomes are upserted in ALTRERICEVUTE by company, send
                                ' number and file name.
                                Rs = New ADODB.Recordset
                                Rs.Open("SELECT * FROM ALTRERICEVUTE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & " AND NOMEFILERICEVUTA='" & Replace(NomeFile, "'", "''") & "'", Connessione, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                                If Rs.EOF Then
                                    Rs.AddNew()
                                End If
                                Rs.Fields("CODICEAZ").Value = CodAnaAzienda
                                Rs.Fields("PROGRESSIVOINVIO").Value = ProgressivoInvio
                                Rs.Fields("NOMEFILERICEVUTA").Value = NomeFile
                                Esito = "Notifica esito scaricata correttamente"
                                Rs.Update()
                                Rs.Close()
                                Rs = Nothing
                            End If
                        End If

                        ' Confirmation runs for either branch, once the file has been written.
                        SpostaFiles(ID, DataDoc, ProgressivoInvio, "NE", NomeFile)
                    End If
                    Test = Nothing
                    Test2 = Nothing
                    IND = Nothing
                End If


            End If
            ' Copied before the message box so callers that pass Messaggio False still get the
            ' outcome.
            MessaggioRicevuta = Esito
            ' A failing Close is ignored so it cannot hide the outcome or skip clearing the guard.
            Try
                Connessione.Close()
                Connessione = Nothing
            Catch ex As Exception
            End Try
            ' Messaggio False lets batch callers run silently and read MessaggioRicevuta
            ' afterwards.
            If Messaggio = True Then
                MsgBox(Esito, MsgBoxStyle.Information, "Controllo:")
            End If
        Catch ex As Exception
            ' Errors are logged with True; the guard is still cleared after this handler, so a
            ' failed download does not block the next one.
            GestioneErroreNet(0, ex.Message, "ScaricaRicevuteSDI", True)
        End Try
        FaseScaricamentoSDI = False
    End Function
    ''' <summary>
    ''' Joins the receipt folder and the file name given by the service, and returns the full path
    ''' only if it stays inside that folder; otherwise it throws IOException.
    ''' </summary>
    Private Function PercorsoRicevuta(Cartella As String, NomeFile As String) As String
        ' The root gets exactly one trailing separator, so a sibling folder whose name starts the
        ' same way cannot pass the prefix test; for example root C:\R\0001\ does not match
        ' C:\R\00012\x.xml.
        Dim Radice As String = Path.GetFullPath(Cartella).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        ' GetFullPath resolves "." and ".." segments, so the test below sees where the name really
        ' points.
        Dim Completo As String = Path.GetFullPath(Cartella & "\" & NomeFile)
        ' Compared without regard to case, matching Windows paths; for example folder C:\R\0001
        ' with name "..\x.xml" resolves to C:\R\x.xml, which lacks the prefix and throws.
        If Not Completo.StartsWith(Radice, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("Nome file ricevuta non valido: " & NomeFile)
        End If
        Return Completo
    End Function
    ''' <summary>
    ''' Tells the service chosen by NumeroWB that one receipt has been received, passing the ID
    ''' prefix, document date, send number, type code and receipt file name. Errors are logged here
    ''' and never reach the caller, so a failed confirmation does not stop the download loop.
    ''' </summary>
    Private Sub SpostaFiles(IDCodice As String, DataDoc As DateTime, ProgressivoInvio As Long, Siglia As String, NomeFileSdi As String)
        Try
            ' Called once per confirmation, so a full download run repeats it for each receipt
            ' found.
            ImpostaUrlWebService()      'Il primo utilizzo del programma serve a testare la connettività
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            System.Net.ServicePointManager.Expect100Continue = True
            Dim Address As New EndpointAddress("https://wbservice.example/ScaricaRicevutaMA.asmx?wsdl")
            Dim binding As New BasicHttpBinding(BasicHttpSecurityMode.Transport)
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Basic
            binding.MessageEncoding = WSMessageEncoding.Mtom
            ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(Function(sende, certificate, chain, sslErrors) sslErrors = SslPolicyErrors.None)
            ' NumeroWB values other than 0, 1 and 2 match no case and confirm nothing.
            Select Case NumeroWB
                Case 0
                    Dim Test As New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA
                    ' The send number goes here as the Long itself, not as the padded text used
                    ' for the download requests.
                    Test.ControlloRicevuta("<CHIAVE_SERVIZIO>", IDCodice, DataDoc, ProgressivoInvio, Siglia, NomeFileSdi)
                    Test = Nothing
                Case 1
                    Dim Test2 As New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA
                    Test2.ControlloRicevuta("<CHIAVE_SERVIZIO>", IDCodice, DataDoc, ProgressivoInvio, Siglia, NomeFileSdi)
                    Test2 = Nothing
                Case 2
                    Dim Test3 As New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA
                    Test3.ControlloRicevuta("<CHIAVE_SERVIZIO>", IDCodice, DataDoc, ProgressivoInvio, Siglia, NomeFileSdi)
                    Test3 = Nothing
            End Select
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "SpostaFiles", True)
        End Try
    End Sub
    ''' <summary>
    ''' Records a sent file in the remote log of the service chosen by NumeroWB, with the reception
    ''' time, SdI identifier, file name and bytes, buyer data and a program-version string. Failures
    ''' are logged through GestioneErroreNet and never change the send result.
    ''' </summary>
    Private Sub SalvaLogInvio(Dataorasdi As DateTime, Identificatosdi As String, NomeFile As String, FileXML As Byte(), CodiceDest As String, PIvaCessionario As String)
        Try
            ' Each version part is padded to three digits and joined; for example Major 3, Minor
            ' 12 and Revision 5 give "003012005". Revision is used, not Build.
            Dim Versione As String = Format(My.Application.Info.Version.Major, "000") & Format(My.Application.Info.Version.Minor, "000") & Format(My.Application.Info.Version.Revision, "000")
            ' Runs before every log call, as it does before the receipt requests.
            ImpostaUrlWebService()      'Il primo utilizzo del programma serve a testare la connettività
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            System.Net.ServicePointManager.Expect100Continue = True
            Select Case NumeroWB
                Case 0
                    Dim Address0 As New EndpointAddress("https://wbservice.example/ScaricaRicevutaMA.asmx?wsdl")
                Case 1
                    Dim Address1 As New EndpointAddress("https://www.wbservice2.example/scaricaricevutama.asmx?wsdl")
                Case 2
                    Dim Address As New EndpointAddress("https://wbservice.example/scaricaricevutama.asmx?wsdl")

            End Select
            Dim binding As New BasicHttpBinding(BasicHttpSecurityMode.Transport)
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Basic
            binding.MessageEncoding = WSMessageEncoding.Mtom
            ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(Function(sende, certificate, chain, sslErrors) sslErrors = SslPolicyErrors.None)
            Dim Test As New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA
            Dim Test2 As New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA
            Dim Test3 As New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA

            ' GuidWB goes first, identifying this installation to the log service; values of
            ' NumeroWB other than 0 to 2 log nothing.
            Select Case NumeroWB
                Case 0
                    ' The file bytes are sent in full, so large invoices make this call as large
                    ' as the send itself.
                    Test.SalvaLOGXMLNEW(GuidWB, Dataorasdi, Identificatosdi, NomeFile, "<CHIAVE_SERVIZIO>", FileXML, CodiceDest, PIvaCessionario, Versione)
                Case 1
                    Test2.SalvaLOGXMLNEW(GuidWB, Dataorasdi, Identificatosdi, NomeFile, "<CHIAVE_SERVIZIO>", FileXML, CodiceDest, PIvaCessionario, Versione)
                Case 2
                    Test3.SalvaLOGXMLNEW(GuidWB, Dataorasdi, Identificatosdi, NomeFile, "<CHIAVE_SERVIZIO>", FileXML, CodiceDest, PIvaCessionario, Versione)
            End Select

            Test = Nothing
            Test2 = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "SalvaLogInvio", True)
        End Try
    End Sub
    ''' <summary>
    ''' Sends an outcome notification for a received invoice to the test exchange's ricevi_notifica
    ''' operation, signed in with the same embedded client certificate. Returns True only when the
    ''' exchange answers ES01; ES00 and ES02 show their messages and return False, and any other
    ''' answer returns False with no message.
    ''' </summary>
    Public Function InviaNotificaASDITest(Nomefilexml As String, IdentificativoSDI As String, ProgressivoInvio As Long) As Boolean
        '-----------------------------------------
        'PER INVIO IN TEST
        'URL: testservizi.fatturapa.it/ricevi_notifica
        '-----------------------------------------
        InviaNotificaASDITest = False
        Try
            '---------------------------------------------------------------------------------------------
            'Aggiungere preventivamente uno o più Certification Authority in tutti gli store del dispositivo:
            'GlobalSign Root CA - R3 
            'GlobalSign Root CA 
            'GeoTrust Global CA 
            '---------------------------------------------------------------------------------------------
            Dim X As New X509Certificate2()

            ' The notification file is read whole and passed to NotificaEsito as bytes, with its
            ' bare name.
            Dim byteFile() As Byte = File.ReadAllBytes(Nomefilexml)
            Dim Request As New sdiRicevuteTest.fileSdIBase_Type
            Dim Response As New sdiRicevuteTest.esitoNotifica_Type

            Request.File = byteFile
            Request.NomeFile = System.IO.Path.GetFileName(Nomefilexml)
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            System.Net.ServicePointManager.Expect100Continue = True
            Dim Esito As String
            ' The base address must end with a separator, since "ricevi_notifica" is appended as
            ' text.
            Dim Address As New EndpointAddress(My.Settings.IndirizzoSdITest & "ricevi_notifica")
            Dim binding As New BasicHttpBinding(BasicHttpSecurityMode.Transport)
            ' A plain http address (the local exchange of a test machine) takes no transport security.
            If Address.Uri.Scheme = "http" Then binding.Security.Mode = BasicHttpSecurityMode.None
            ' Certificate authentication, as with the file send.
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate
            binding.MessageEncoding = WSMessageEncoding.Mtom
            ' This proxy's operation takes the identifier, name and bytes as separate arguments
            ' plus an extra request object.
            Dim client As New sdiRicevuteTest.SdIRiceviNotificaClient(binding, Address)
            Dim ResponseError As New sdiRicevuteTest.esitoNotifica_Type
            Dim Request1 As New sdiRicevuteTest.fileSdIBase_Type
            ' Behaviors are added before Open, as WCF requires.
            client.Endpoint.EndpointBehaviors.Add(New BasicAuthenticationBehavior("", ""))
            ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(Function(sende, certificate, chain, sslErrors) sslErrors = SslPolicyErrors.None)
            ' The embedded certificate is reloaded on every call instead of being kept between
            ' calls.
            X = New X509Certificate2(My.Resources.sogei_authclient, "<PASSWORD_CERTIFICATO>", X509KeyStorageFlags.DefaultKeySet)
            client.ClientCredentials.ClientCertificate.Certificate = X
            client.Open()
            ' IdentificativoSDI must be the identifier the exchange assigned to the invoice being
            ' answered.
            ResponseError = client.NotificaEsito(IdentificativoSDI, Path.GetFileName(Nomefilexml), byteFile, Request1)
            ' ToString on the returned enum gives its member name, such as "ES01", which the
            ' Select below compares as text.
            Esito = ResponseError.ToString
            Select Case Esito
                Case "ES01"
                    InviaNotificaASDITest = True
                    MsgBox("Notifica accettata", MsgBoxStyle.Information, "Controllo:")
                Case "ES00"
                    'Messaggio inesitente o non accettabile
                    MsgBox("Notifica non accettata", MsgBoxStyle.Information, "Controllo:")
                Case "ES02"
                    'Servizio non disponibile
                    MsgBox("Servizio non disponibile, riprovare più tardi", MsgBoxStyle.Information, "Controllo:")
            End Select
            ' Reached only when no exception occurred; a failure goes to the catch block, which
            ' logs it with True and returns False.
            client.Close()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "InviaNotificaASDITest", True)
        End Try
    End Function
    ''' <summary>
    ''' Production version of the outcome notification: same flow and result rules as the test one,
    ''' against the address in IndirizzoSdI.
    ''' </summary>
    Public Function InviaNotificaASDI(Nomefilexml As String, IdentificativoSDI As String, ProgressivoInvio As Long) As Boolean
        '-----------------------------------------
        'PER INVIO DEFINITIVO
        'URL: servizi.fatturapa.it/ricevi_notifica
        '-----------------------------------------
        InviaNotificaASDI = False
        Try
            '---------------------------------------------------------------------------------------------
            'Aggiungere preventivamente uno o più Certification Authority in tutti gli store del dispositivo:
            'GlobalSign Root CA - R3 
            'GlobalSign Root CA 
            'GeoTrust Global CA 
            '---------------------------------------------------------------------------------------------
            Dim X As New X509Certificate2()
            ' A missing file throws here and is logged; nothing is sent.
            Dim byteFile() As Byte = File.ReadAllBytes(Nomefilexml)
            Dim Request As New sdiRicevute.fileSdIBase_Type
            Dim Response As New sdiRicevute.esitoNotifica_Type

            Request.File = byteFile
            Request.NomeFile = Path.GetFileName(Nomefilexml)
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            System.Net.ServicePointManager.Expect100Continue = True
            Dim Esito As String
            ' IndirizzoSdI must end with a separator for the appended operation name.
            Dim Address As New EndpointAddress(My.Settings.IndirizzoSdI & "ricevi_notifica")
            Dim binding As New BasicHttpBinding(BasicHttpSecurityMode.Transport)
            ' A plain http address (the local exchange of a test machine) takes no transport security.
            If Address.Uri.Scheme = "http" Then binding.Security.Mode = BasicHttpSecurityMode.None
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate
            binding.MessageEncoding = WSMessageEncoding.Mtom
            ' Production proxy types, matching the test ones in shape.
            Dim client As New sdiRicevute.SdIRiceviNotificaClient(binding, Address)
            Dim ResponseError As New sdiRicevute.esitoNotifica_Type
            Dim Request1 As New sdiRicevute.fileSdIBase_Type

            client.Endpoint.EndpointBehaviors.Add(New BasicAuthenticationBehavior("", ""))
            ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(Function(sende, certificate, chain, sslErrors) sslErrors = SslPolicyErrors.None)

            ' Same embedded client certificate, loaded into the default key set.
            X = New X509Certificate2(My.Resources.sogei_authclient, "<PASSWORD_CERTIFICATO>", X509KeyStorageFlags.DefaultKeySet)
            client.ClientCredentials.ClientCertificate.Certificate = X
            client.Open()
            ' The reply is an enum whose member name is matched below.
            ResponseError = client.NotificaEsito(IdentificativoSDI, Path.GetFileName(Nomefilexml), byteFile, Request1)
            Esito = ResponseError.ToString
            ' ES01 alone returns True; ES00 and ES02 return False with their messages, and any
            ' other member returns False silently.
            Select Case Esito
                Case "ES01"
                    InviaNotificaASDI = True
                    MsgBox("Notifica accettata", MsgBoxStyle.Information, "Controllo:")
                Case "ES00"
                    'Messaggio inesitente o non accettabile
                    MsgBox("Notifica non accettata", MsgBoxStyle.Information, "Controllo:")
                Case "ES02"
                    'Servizio non disponibile
                    MsgBox("Servizio non disponibile, riprovare più tardi", MsgBoxStyle.Information, "Controllo:")
            End Select
            client.Close()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "InviaNotificaASDI", True)
        End Try
    End Function
    ''' <summary>
    ''' Sends the invoice through the separate web service chosen by NumeroWB instead of calling the
    ''' exchange itself. The company's and the buyer's VAT numbers, the destination code, GuidWB and
    ''' the program version go with the file, and the JSON reply is read into jInvio. The returned
    ''' time, identifier and error text are stored in FILECREATI, and known error codes are mapped
    ''' to messages as in the direct path.
    ''' </summary>
    Public Function InviaDocumentoASdiMA(NomeFileCompleto As String, ProgressivoInvio As Long, Ntestata As Long) As Boolean
        '-----------------------------------------
        'PER INVIO DEFINITIVO
        'URL: servizi.FatturaPA.it/ricevi_file
        '-----------------------------------------
        InviaDocumentoASdiMA = False
        Try
            Dim IdentificativoSdI As String
            Dim Errore As String
            Dim MessErrore As String = ""
            Dim PartitaIva As String = ""
            Dim PartitaIvaCessionario As String = ""
            Dim CodiceDest As String = ""
            Dim Rs As New ADODB.Recordset
            ' Same three-digits-per-part version string as the remote log, e.g. 3.12 revision 5
            ' gives "003012005".
            Dim Versione As String = Format(My.Application.Info.Version.Major, "000") & Format(My.Application.Info.Version.Minor, "000") & Format(My.Application.Info.Version.Revision, "000")
            Dim Request As New jInvio
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            System.Net.ServicePointManager.Expect100Continue = True
            Dim Address As EndpointAddress
            Select Case NumeroWB
                Case 0
                    Address = New EndpointAddress("https://wbservice.example/SdIRiceviFileMA.asmx?wsdl")
                Case 1
                    Address = New EndpointAddress("https://www.wbservice2.example/SdIRiceviFileMA.asmx?wsdl")
            End Select
            Rs = New ADODB.Recordset
            ' The sender's VAT number comes from the AZIENDE row; with no row it stays "".
            Rs.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                PartitaIva = Rs.Fields("PARTITAIVA").Value
            End If
            Rs.Close()
            Rs = Nothing
            Rs = New ADODB.Recordset
            ' Buyer data travels with the file; with no T_CESSIONARIO row for the header number
            ' both values stay "".
            Rs.Open("SELECT * FROM T_CESSIONARIO WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                PartitaIvaCessionario = Rs.Fields("PARTITAIVA").Value
                CodiceDest = Rs.Fields("CODICEDESTINATARIOPA").Value
            End If
            Rs.Close()
            Rs = Nothing


            Dim binding As New BasicHttpBinding(BasicHttpSecurityMode.Transport)
            ' Read after the database lookups; a missing file throws here and is logged through
            ' the catch block.
            Dim byteFile() As Byte = File.ReadAllBytes(NomeFileCompleto)
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Basic
            binding.MessageEncoding = WSMessageEncoding.Mtom
            ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(Function(sende, certificate, chain, sslErrors) sslErrors = SslPolicyErrors.None)
            Dim client As New SdIRiceviFileMA.SdIRiceviFileMA
            Dim client2 As New SdIRiceviFileMA2.SdIRiceviFileMA
            Dim ReturnS As String = ""
            ' Only NumeroWB 0 and 1 are served, each by its own proxy; any other value sends
            ' nothing and leaves ReturnS "".
            Select Case NumeroWB
                Case 0
                    ReturnS = client.RiceviFile("<CHIAVE_SERVIZIO_INVIO>", GuidWB, PartitaIva, byteFile, CodiceDest, PartitaIvaCessionario, Versione, Path.GetFileName(NomeFileCompleto))
                Case 1
                    ReturnS = client2.RiceviFile("<CHIAVE_SERVIZIO_INVIO>", GuidWB, PartitaIva, byteFile, CodiceDest, PartitaIvaCessionario, Versione, Path.GetFileName(NomeFileCompleto))
            End Select

            ' The JSON reply holds three text fields; jInvio keeps them as strings, including the
            ' reception time.
            Request = JsonConvert.DeserializeObject(Of jInvio)(ReturnS)
            Dim DataOraRicezione As String = ""
            DataOraRicezione = Request.DataOraRicezione
            IdentificativoSdI = Request.IdentificativoSdI
            ' The service's error field is used as it is, so "" means success, the same as in the
            ' direct path.
            Errore = Request.ErroresDI
            Rs = New ADODB.Recordset
            Rs.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If Not Rs.EOF Then
                ' The reception time is written as the returned text; the database converts it on
                ' assignment.
                Rs.Fields("DataOraRicezione").Value = DataOraRicezione
                Rs.Fields("IdentificativoSdI").Value = IdentificativoSdI
                Rs.Fields("ErroresDI").Value = Errore
                Rs.Update()
            End If
            Rs.Close()
            Rs = Nothing

            ' The same mapping as the direct path: EI01 to EI03 get descriptions, "" is success,
            ' and other text is shown unchanged.
            Select Case Errore
                Case "EI01"
                    InviaDocumentoASdiMA = False
                    MessErrore = "file allegato vuoto"
                Case "EI02"
                    InviaDocumentoASdiMA = False
                    MessErrore = "servizio momentaneamente non disponibile"
                Case "EI03"
                    InviaDocumentoASdiMA = False
                    MessErrore = "utente non abilitato"
                Case ""
                    InviaDocumentoASdiMA = True
                Case Else
                    InviaDocumentoASdiMA = False
                    MessErrore = Errore
            End Select
            If InviaDocumentoASdiMA = False Then
                'Non ci devono essere errori, altrimenti l'utente può scegliere di rinviare e quindi i log possono essere salvate fino a 3 volte, SbloccaInvio
                MsgBox("Invio fallito: errore " & Errore & " " & MessErrore, MsgBoxStyle.OkOnly, Nothing)
                GestioneErroreNet(0, "Invio fallito: errore " & Errore & " " & MessErrore & " Dataora " & DataOraRicezione & " identificativo " & IdentificativoSdI, "InviaDocumentoASdi", True)
            Else
                ' An empty error together with an empty identifier still counts as success, but
                ' the user is warned that the exchange was not reached.
                If Len(IdentificativoSdI) = 0 Then
                    MsgBox("Il sistema di interscambio dell'agenzia delle entrate non è al momento disponibile. Riprovare più tardi.", MsgBoxStyle.Information, "Controllo:")
                End If
            End If
            Rs = Nothing

            client = Nothing
            client2 = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "InviaDocumentoASdiMA", True)
        End Try
    End Function
    ''' <summary>
    ''' Classifies a WCF exception message by searching for known English texts: 1 when no endpoint
    ''' was listening, 2 when the request channel timed out, 0 otherwise. The timeout test runs
    ''' second, so a message with both texts gives 2.
    ''' </summary>
    Public Function AnalizzaErroreSDI(MessErr As String) As Short
        AnalizzaErroreSDI = 0
        Dim I As Short
        Try
            ' InStr returns the 1-based position of the text, or 0 when it is absent.
            I = InStr(1, MessErr, "There was no endpoint listening at")
            If I > 0 Then
                AnalizzaErroreSDI = 1
            End If
            ' These texts are the English wording of the framework's messages; under another
            ' system language they may not match, and the result stays 0.
            I = InStr(1, MessErr, "The request channel timed out while waiting for")
            If I > 0 Then
                AnalizzaErroreSDI = 2
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' JSON reply of the receipt service: the receipt file name and its bytes, which Json.NET
    ''' decodes from a base64 string. An empty name means no receipt of the requested type.
    ''' </summary>
    Public Class jRicevuta
        Public FileB() As Byte
        Public NomeFile As String
    End Class
    ''' <summary>
    ''' JSON shape for an invoice file with its bytes, name, registration date, numeric ID and SdI
    ''' identifier.
    ''' </summary>
    Public Class jFattura
        Public FileB() As Byte
        Public NomeFile As String
        Public DataRegistrazione As Date
        Public ID As Long
        Public IdSDI As String
    End Class
    ''' <summary>
    ''' JSON shape whose only member is a DataTable, which Json.NET reads from an array of row
    ''' objects.
    ''' </summary>
    Public Class jPInvio
        Public PInvio As New DataTable
    End Class
    ''' <summary>
    ''' JSON reply of the separate send service; every field is text, and an empty ErroresDI means
    ''' the file was accepted.
    ''' </summary>
    Public Class jInvio
        Public DataOraRicezione As String
        Public IdentificativoSdI As String
        Public ErroresDI As String
    End Class
    ''' <summary>
    ''' JSON shape of a file name with its bytes, the same layout as jRicevuta.
    ''' </summary>
    Public Class jMT
        Public FileB() As Byte
        Public NomeFile As String
    End Class
End Class
