' The part of basModulo that the start chain and the hub call and that no file of the project held:
' the start's globals, the licence check at start (PrimoControlloLicenza) and the demo predicates,
' the company globals (CompilaVariabiliAz, TipoNumerazioneAz), the previous-database check and the
' update check.

Partial Module basModulo

    ''' <summary>Demo flag passed by a calling program (InizializzaAmbiente).</summary>
    Public UtenteDemo As Boolean
    ''' <summary>Demo flag of the Paprika brand (remote-desktop hub).</summary>
    Public UtenteDemopaprika As Boolean
    ''' <summary>Paprika brand: logo and import-folder polling in frmInputAziendaV4.</summary>
    Public Paprika As Boolean
    ''' <summary>True when the program was started by an external program.</summary>
    Public AvvioEsterno As Boolean
    ''' <summary>True while a calling program runs the code silently: errors are not shown.</summary>
    Public SilenteAPI As Boolean
    ''' <summary>Server-side permission of GuidWB to send, and of the GuidWB + VAT number pair.</summary>
    Public GuidAutorizzato As Boolean
    Public GuidAutorizzatoPIVA As Boolean

    ''' <summary>Result of the last PrimoControlloLicenza: a full or trial licence, not expired.</summary>
    Private LicenzaInVigore As Boolean

    ''' <summary>
    ''' Moves the database location of an older install (app name "FatturaPA", still used by the
    ''' backup program) into the "FatturaPAUI" settings, when these do
    ''' not hold one yet. Runs first, before the database is opened.
    ''' </summary>
    Public Sub VerificaConnessioneDTBPrecedente()
        Try
            If Len(GetSetting("FatturaPAUI", "Costanti", "Connessione", "")) > 0 Then Exit Sub
            Dim Precedente As String = GetSetting("FatturaPA", "Costanti", "Connessione", "")
            If Len(Precedente) = 0 Then Exit Sub
            SaveSetting("FatturaPAUI", "Costanti", "Connessione", Precedente)
            For Each Chiave As String In New String() {"TipoServer", "NomeServerSQL", "NomeDBSQL", "CartellaLocale"}
                Dim Valore As String = GetSetting("FatturaPA", "Costanti", Chiave, "")
                If Len(Valore) > 0 Then SaveSetting("FatturaPAUI", "Costanti", Chiave, Valore)
            Next
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaConnessioneDTBPrecedente", False)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the local licence (009). A full or 30-day licence that has not expired puts the program
    ''' out of demo mode and, when no calling program gave one, sets GuidWB to the licence GUID. An
    ''' expired licence is told to the user, who can renew it from the notice.
    ''' </summary>
    Public Sub PrimoControlloLicenza()
        If LeggiLicenza() AndAlso Len(PROGRAMMADIORIGINE) = 0 AndAlso Not SilenteAPI Then
            Dim frm As New frmLicenzaDesktop
            frm.TipoMessaggio(True, False)
            frm.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' The licence check of PrimoControlloLicenza without the notice (run again after the
    ''' activation and renewal screens). Returns True when the licence has expired.
    ''' </summary>
    Public Function LeggiLicenza() As Boolean
        Dim Scaduta As Boolean = False
        Dim L As New Licenza.LicenzaFattEl
        L.ControlloLicenza("")
        LicenzaInVigore = L.RestuiscimLicenza() Or L.RestuisciM30GG()
        If LicenzaInVigore Then
            Dim Scadenza As Date
            If Date.TryParseExact(L.RestituiscimDataScadenza(), "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Scadenza) Then
                Scaduta = Scadenza < Today
            End If
            If Scaduta Then LicenzaInVigore = False
        End If
        If LicenzaInVigore AndAlso Len(GuidWB) = 0 Then GuidWB = L.NGUID
        Return Scaduta
    End Function

    ''' <summary>
    ''' True when the program runs as a demo: without a licence in force, or when the calling program
    ''' says so. The user is told that the job is not available; FunzioneInvio picks the message for
    ''' sending to the exchange system.
    ''' </summary>
    Public Function VersioneDemo(ByVal FunzioneInvio As Boolean) As Boolean
        VersioneDemo = VersioneDemoSenzaMess()
        If VersioneDemo AndAlso Not SilenteAPI Then
            If FunzioneInvio Then
                MsgBox("L'invio allo SdI non è disponibile nella versione dimostrativa.", MsgBoxStyle.Information, "Versione demo")
            Else
                MsgBox("Funzione non disponibile nella versione dimostrativa.", MsgBoxStyle.Information, "Versione demo")
            End If
        End If
    End Function

    ''' <summary>The demo check of VersioneDemo, without any message.</summary>
    Public Function VersioneDemoSenzaMess() As Boolean
        If Len(PROGRAMMADIORIGINE) > 0 Then Return UtenteDemo
        Return Not LicenzaInVigore
    End Function

    ''' <summary>Loads the globals of the company CodAnaAzienda from AZIENDE.</summary>
    Public Sub CompilaVariabiliAz()
        Try
            PartitaIVAAz = ""
            If Len(CodAnaAzienda) = 0 Then Exit Sub
            Dim Rs As New ADODB.Recordset
            Rs.Open("SELECT PARTITAIVA, CODICEFISCALE FROM AZIENDE WHERE CODICEAZ='" & FmtSQLPar(CodAnaAzienda) & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                PartitaIVAAz = If(IsDBNull(Rs.Fields("PARTITAIVA").Value), "", Rs.Fields("PARTITAIVA").Value)
                If Len(PartitaIVAAz) = 0 AndAlso Not IsDBNull(Rs.Fields("CODICEFISCALE").Value) Then PartitaIVAAz = Rs.Fields("CODICEFISCALE").Value
            End If
            Rs.Close()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CompilaVariabiliAz", False)
        End Try
    End Sub

    ''' <summary>Numbering mode of the company CodAnaAzienda: "0" yearly, "1" perpetual, "2" manual.</summary>
    Public Function TipoNumerazioneAz() As String
        TipoNumerazioneAz = "0"
        Try
            Dim Rs As New ADODB.Recordset
            Rs.Open("SELECT TIPONUMERAZIONE FROM AZIENDE WHERE CODICEAZ='" & FmtSQLPar(CodAnaAzienda) & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                If Not IsDBNull(Rs.Fields("TIPONUMERAZIONE").Value) AndAlso Len(Rs.Fields("TIPONUMERAZIONE").Value) > 0 Then TipoNumerazioneAz = Rs.Fields("TIPONUMERAZIONE").Value
            End If
            Rs.Close()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "TipoNumerazioneAz", False)
        End Try
    End Function

    ''' <summary>
    ''' Update check. A database already brought to a newer release than this program's shows the
    ''' notice that the program is out of date. Then the update notifier (ElvaRo.exe, beside the
    ''' program) is given the program's name and release and started; Automatico=False (the menu
    ''' command) asks it to answer even when there is no update.
    ''' </summary>
    Public Sub ControlloAggiornamentoSito(ByVal Automatico As Boolean)
        Try
            Dim Versione As String = Format(My.Application.Info.Version.Major, "000") & Format(My.Application.Info.Version.Minor, "000") & Format(My.Application.Info.Version.Revision, "000")
            If Base IsNot Nothing AndAlso Base.State = ADODB.ObjectStateEnum.adStateOpen Then
                Dim Rs As New ADODB.Recordset
                Rs.Open("SELECT * FROM Release", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                If Not Rs.EOF AndAlso IsNumeric(Rs.Fields("Major").Value) AndAlso IsNumeric(Rs.Fields("Minor").Value) AndAlso IsNumeric(Rs.Fields("Revision").Value) Then
                    Dim VersioneDB As String = Format(CInt(Rs.Fields("Major").Value), "000") & Format(CInt(Rs.Fields("Minor").Value), "000") & Format(CInt(Rs.Fields("Revision").Value), "000")
                    If CLng(VersioneDB) > CLng(Versione) Then
                        Rs.Close()
                        Dim frm As New frmAggiornamentoClient
                        frm.ShowDialog()
                        Exit Sub
                    End If
                End If
                Rs.Close()
            End If
            SaveSetting("ElvaRo", "InfoProgramma", "NomeProgramma", "FatturaPA")
            SaveSetting("ElvaRo", "InfoProgramma", "RelProgramma", CLng(Versione).ToString)
            SaveSetting("ElvaRo", "InfoProgramma", "AutoVerAggiornamento", If(Automatico, "Si", "No"))
            Dim Notificatore As String = IO.Path.Combine(Application.StartupPath, "ElvaRo.exe")
            If IO.File.Exists(Notificatore) Then
                Process.Start(Notificatore)
            ElseIf Not Automatico Then
                MsgBox("Programma di verifica aggiornamenti non trovato.", MsgBoxStyle.Information, "Controllo:")
            End If
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ControlloAggiornamentoSito", True)
        End Try
    End Sub

    ''' <summary>Shows the service contract (frmAvvisoPrivacy) when the VAT number is not authorised.</summary>
    Public Sub ApriMascheraPrivacy()
        If SilenteAPI Then Exit Sub
        Dim frm As New frmAvvisoPrivacy
        frm.ShowDialog()
    End Sub

End Module
