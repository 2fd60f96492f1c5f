' Licence-activation wizard whose three panels (grp1, grp2, grp3) are shown one at a time, with
' cmdNext and cmdPrev acting on whichever panel is currently visible. On load, the licence and
' GUID stored through LicenzaFattEl decide which first-panel choice is preselected: continue the
' trial, activate, or buy. The trial choice builds and saves a code from a date kept in the
' Dati.mdb database and the detected machine code. The activate choice leads to online activation
' through a web service, which for a ProfessionalPlus licence also records the key in the COSTANTI
' table, or to phone activation, where an operator-supplied code is checked on the third panel.
' Every closing path sets Uscita, and the exit and buy paths also set StoUscendo and clear
' LicenzaCorretta.
Imports Licenza

Public Class frmAttivazioneLicenza
    Private Sub optAttivazione_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAttivazione.CheckedChanged
        AbilitaCampiAttivazione(True)
    End Sub

    ''' <summary>
    ''' Enables or disables the key label and box together and always empties the box, so switching
    ''' among the three first-panel options discards any key already typed.
    ''' </summary>
    Private Sub AbilitaCampiAttivazione(ByVal Abilita As Boolean)
        lblAttivaLicenza.Enabled = Abilita
        txtLicenza.Enabled = Abilita
        txtLicenza.Text = ""
    End Sub

    Private Sub optTipoLicenza30_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optTipoLicenza30.CheckedChanged
        AbilitaCampiAttivazione(False)
    End Sub

    Private Sub optAcquista_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAcquista.CheckedChanged
        AbilitaCampiAttivazione(False)
    End Sub

    ''' <summary>
    ''' Only one branch runs per click, chosen by the first visible panel in the order grp1, grp2,
    ''' grp3; licenza and the connection string are prepared up front although only some branches
    ''' use them.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        Dim licenza As New LicenzaFattEl
        Dim cn As String = CostruisciConnessione()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If grp1.Visible = True Then
            If optTipoLicenza30.Checked = True Then
                ' The code is generated only while the option still has its original label; Load
                ' relabels it when a trial licence already exists, so continuing a trial just
                ' closes the form without regenerating.
                If optTipoLicenza30.Text = "Modalità dimostrativa valida 30 giorni" Then
                    CreaLicenza30GG()
                End If
                Uscita = True
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Me.Close()
                Me.Dispose()
            Else
                If optAttivazione.Checked = True Then
                    ' Moving to the second panel also reveals cmdPrev so the user can step back.
                    grp1.Visible = False
                    cmdPrev.Visible = True
                    grp2.Visible = True
                Else
                    If optAcquista.Checked = True Then
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        ApriLink("https://www.fornitore.example/prodotti/fatturapa/vetrina.aspx")
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        ' After the shop page opens, the flags are set exactly as cmdExit sets
                        ' them, marking an exit with no valid licence.
                        StoUscendo = True
                        Uscita = True
                        LicenzaCorretta = False
                        Me.Close()
                        Me.Dispose()
                    End If
                End If
            End If
        ElseIf grp2.Visible = True Then
            If optAttivazioneOnline.Checked = True Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                Dim SQL01 As New WBFE.ServizioFattElettronica()
                Dim CodiceMacchina As String
                Dim CodiceConferma As String
                ' stato starts at 999 so that, with errors resumed, a failing AttivaLicenza call
                ' leaves it unchanged and the Case Else message is shown.
                Dim stato As Integer = 999
                On Error Resume Next
                CodiceMacchina = licenza.CodiceMacchinaRilevato()
                On Error Resume Next
                CodiceConferma = SQL01.CodiceAttivazione(CodiceMacchina, txtLicenza.Text)
                On Error Resume Next
                Dim data1 As Date
                ' The end date passed to AttivaLicenza is one year after the current moment, and
                ' Now is sent as the start.
                data1 = DateAdd(DateInterval.Year, 1, Now)
                stato = SQL01.AttivaLicenza(CodiceMacchina, CodiceConferma, txtLicenza.Text, Now, data1, True)
                Select Case stato
                    ' The service's confirmation code becomes the stored licence number and the
                    ' typed key is saved as the GUID; ControlloLicenza("") then re-reads the
                    ' licence so the ProfessionalPlus check below reflects it.
                    Case 0
                        MsgBox("Licenza attivata correttamente.", MsgBoxStyle.Information, Me.Text)
                        licenza.NLicenza = CodiceConferma
                        licenza.SalvaGUID(txtLicenza.Text)
                        licenza.SalvaLicenza(CodiceConferma)
                        licenza.ControlloLicenza("")
                        If licenza.RestuiscimProfessionalPlus Then
                            If cn <> "" Then
                                Dim cn1 As ADODB.Connection
                                Dim rtst As ADODB.Recordset
                                cn1 = New ADODB.Connection
                                rtst = New ADODB.Recordset
                                cn1.ConnectionString = cn
                                cn1.Open()
                                cn1.CursorLocation = ADODB.CursorLocationEnum.adUseServer
                                ' Looks for a PP row holding this key; the key is cut to 255
                                ' characters and single quotes are doubled for the SQL literal,
                                ' and the same truncated text is stored so the Case 2 lookup can
                                ' match it.
                                rtst.Open("SELECT * FROM COSTANTI WHERE CODICE='PP' AND DESCRIZIONE='" & Replace(Mid(txtLicenza.Text, 1, 255), "'", "''") & "'", cn1, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                                If rtst.EOF Then
                                    rtst.AddNew()
                                    rtst.Fields("CODICE").Value = "PP"
                                    rtst.Fields("DESCRIZIONE").Value = Mid(txtLicenza.Text, 1, 255)
                                    rtst.Update()
                                End If
                                rtst.Close()
                                rtst = Nothing
                                rtst = New ADODB.Recordset
                                ' PPDR is a single row: it is created when missing, and its
                                ' DESCRIZIONE is overwritten on every activation with the expiry
                                ' value plus the constant as written.
                                rtst.Open("SELECT * FROM COSTANTI WHERE CODICE='PPDR'", cn1, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                                If rtst.EOF Then
                                    rtst.AddNew()
                                    rtst.Fields("CODICE").Value = "PPDR"
                                End If
                                rtst.Fields("DESCRIZIONE").Value = licenza.mDataScadenza + 1971
                                rtst.Update()
                                rtst.Close()
                                rtst = Nothing
                                cn1.Close()
                            End If
                        End If
                        Uscita = True
                        Me.Close()
                        Me.Dispose()
                        Exit Select
                    ' Statuses 1, 3 and any other value switch the choice to phone activation, so
                    ' the next Next click opens the phone panel instead of retrying online.
                    Case 1
                        MsgBox("Impossibile attivare la licenza", MsgBoxStyle.Exclamation, Me.Text & " Stato 1")
                        optAttivazioneOnline.Checked = False
                        optAttivazioneTel.Checked = True
                    Case 2
                        ' Status 2 is reported only for a ProfessionalPlus licence whose key has
                        ' no PP row in this database; when the row exists, or the licence is not
                        ' ProfessionalPlus, nothing is shown and the form stays open.
                        Dim problema As Boolean = False
                        licenza.ControlloLicenza(CodiceConferma)
                        If licenza.mProfessionalPlus = True Then
                            If cn <> "" Then
                                Dim cn1 As ADODB.Connection
                                Dim rtst As ADODB.Recordset
                                cn1 = New ADODB.Connection
                                rtst = New ADODB.Recordset
                                cn1.ConnectionString = cn
                                cn1.Open()
                                cn1.CursorLocation = ADODB.CursorLocationEnum.adUseServer
                                rtst.Open("SELECT * FROM COSTANTI WHERE CODICE='PP' AND DESCRIZIONE='" & Replace(Mid(txtLicenza.Text, 1, 255), "'", "''") & "'", cn1, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                                If rtst.EOF Then
                                    problema = True
                                End If
                                rtst.Close()
                                cn1.Close()
                            Else
                                ' With no connection string, the handler returns at once, skipping
                                ' the message and the cursor reset at the end.
                                Exit Sub
                            End If
                        End If
                        If problema = True Then
                            MsgBox("Licenza già attivata su un altro computer. Disabilitare la licenza sul pc dove è stata attivata oppure richiedere la riattivazione a info@fornitore.example", MsgBoxStyle.Exclamation, Me.Text & " Stato 2")
                            optAttivazioneOnline.Checked = False
                            optAttivazioneTel.Checked = True
                        End If
                    Case 3
                        MsgBox("La licenza non valida", MsgBoxStyle.Exclamation, Me.Text & " Stato 3")
                        optAttivazioneOnline.Checked = False
                        optAttivazioneTel.Checked = True
                    Case Else
                        MsgBox("Si è verificato un errore sconosciuto durante l'attivazione", MsgBoxStyle.Exclamation, Me.Text & " Stato sconoscito")
                        optAttivazioneOnline.Checked = False
                        optAttivazioneTel.Checked = True
                End Select
                ' Restores normal error handling after the online activation steps.
                On Error GoTo 0
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Else
                If optAttivazioneTel.Checked = True Then
                    ' Shows the third panel with the typed key and the detected machine code.
                    cmdPrev.Visible = True
                    grp2.Visible = False
                    grp3.Visible = True
                    lblGUID.Text = txtLicenza.Text
                    lblCM.Text = licenza.CodiceMacchinaRilevato()
                End If
            End If
        ElseIf grp3.Visible = True Then
            ' The operator code is saved and the form closed only when VerificaNumeroLicenza
            ' accepts it; a rejected code leaves the third panel open for another try.
            licenza.NLicenza = txtCodiceLicenzaOperatore.Text
            If licenza.VerificaNumeroLicenza() = False Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                MsgBox("Licenza NON valida.", MsgBoxStyle.Critical, Me.Text)
            Else
                licenza.NLicenza = txtCodiceLicenzaOperatore.Text
                licenza.SalvaLicenza(txtCodiceLicenzaOperatore.Text)
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                MsgBox("Codice licenza attivato.", MsgBoxStyle.Exclamation, Me.Text)
                Uscita = True
                Me.Close()
                Me.Dispose()
            End If
        End If
        ' Resets the cursor for branches that did not already reset it.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' With no stored licence, buy is preselected; with a licence but no GUID, the trial state is
    ''' checked; with a GUID, activation is preselected and the GUID is placed in the key box.
    ''' </summary>
    Private Sub frmAttivazioneLicenza_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim licenza1 As New LicenzaFattEl
        Dim Licenza As String
        Dim GUID As String
        Dim data1 As Date

        StoUscendo = False
        Licenza = licenza1.RecuperaLicenza
        GUID = licenza1.RecuperaGUID
        If Licenza <> "" Then
            If GUID = "" Then
                licenza1.NLicenza = Licenza

                licenza1.ControlloLicenza("")

                If licenza1.RestuisciM30GG = True Then
                    data1 = CDate(licenza1.RestituiscimDataScadenza)
                    Dim durata As Short
                    ' durata is the number of days from now until 30 days after the stored date;
                    ' if that date was 10 days ago, durata is 20 and the label says 21. A negative
                    ' value, or one above 30 when the date lies in the future, is treated as
                    ' expired.
                    durata = DateDiff(DateInterval.Day, Now, DateAdd(DateInterval.Day, 30, data1), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                    If durata < 0 Or durata > 30 Then
                        durata = 0
                        optTipoLicenza30.Enabled = False
                        optTipoLicenza30.Text = "Periodo di valutazione prodotto scaduta."
                    Else
                        optTipoLicenza30.Text = "Continua valutazione prodotto.  Scadenza tra " & (durata + 1) & " giorni."
                    End If
                    optAttivazione.Checked = False
                    optTipoLicenza30.Checked = False
                    optAcquista.Checked = True
                End If
                ' This final choice overrides the selection above: whenever the trial option is
                ' still enabled, including for a licence that is not a trial, trial is
                ' preselected; otherwise buy is.
                If optTipoLicenza30.Enabled = True Then
                    optAttivazione.Checked = False
                    optAcquista.Checked = False
                    optTipoLicenza30.Checked = True
                Else
                    optAttivazione.Checked = False
                    optTipoLicenza30.Checked = False
                    optAcquista.Checked = True
                End If
            Else
                txtLicenza.Text = GUID
                optAcquista.Checked = False
                optTipoLicenza30.Checked = False
                optAttivazione.Checked = True
            End If
        Else
            optAttivazione.Checked = False
            optTipoLicenza30.Checked = False
            optAcquista.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Builds the trial code: the digits "919999" (array elements 1 to 6) are followed by the date
    ''' digits, the machine code is turned into a 14-digit decimal block, and the two are added
    ''' together with a constant before being saved in hex.
    ''' </summary>
    Private Sub CreaLicenza30GG()
        Dim indice As Integer
        Dim RetStr As String = ""
        Dim ValoreHex As String
        Dim ValriferimentoLicenza(15) As String
        Dim valoreunione As String
        Dim stacksetting As String
        Dim licenza As New LicenzaFattEl
        indice = 1
        Do While indice <= 14
            ValriferimentoLicenza(indice) = "9"
            indice = indice + 1
        Loop
        ValriferimentoLicenza(2) = "1"
        Dim ValoreLicenza As String
        Dim ValoreCodiceMacchinaIntero As String
        Dim path As String = My.Application.Info.DirectoryPath & "\"

        ' Today's short date with its slashes removed is the fallback, used only if the database
        ' cannot be opened.
        valoreunione = Replace(FormatDateTime(Now, DateFormat.ShortDate), "/", "")

        Dim cn As New ADODB.Connection
        Dim rtst As New ADODB.Recordset
        Dim filename As String = ""
        Dim cnnstring As String = ""
        Dim cartellabase As String = ""
        ' The database path comes from the saved setting; when it is blank, a default under
        ' CommonApplicationData is saved even before checking that the file exists, and a missing
        ' file ends the method without creating a code.
        cartellabase = GetSetting("FatturaPAUI", "Costanti", "Connessione", "")
        If Trim(cartellabase) = "" Then
            filename = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZallaFen\FatturaPA"
            cartellabase = filename & "\Dati.mdb"
            SaveSetting("FatturaPAUI", "Costanti", "Connessione", cartellabase)
            If System.IO.File.Exists(cartellabase) = True Then
                cnnstring = "Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & cartellabase & ";" & "Mode=ReadWrite|Share Deny None;" & "Persist Security Info=False;" & "Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER;"
            Else
                MsgBox("Imossibile trovare il database Dati.mdb", MsgBoxStyle.Critical, "Controllo:")
                Exit Sub
            End If
        Else
            cnnstring = "Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & cartellabase & ";" & "Mode=ReadWrite|Share Deny None;" & "Persist Security Info=False;" & "Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER;"
        End If
        If cnnstring <> "" Then
            cn.ConnectionString = cnnstring
            cn.Open()
            ' AttivazioneDB keeps the first trial date. When a row exists, its date is used, so
            ' later regenerations produce the same code; otherwise the current moment is inserted
            ' and used.
            rtst.Open("SELECT AttivazioneDB FROM AttivazioneDB", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            If rtst.EOF = False Then
                If IsDBNull(rtst.Fields("AttivazioneDB").Value) = False Then
                    valoreunione = Replace(FormatDateTime(CDate(rtst.Fields("AttivazioneDB").Value), DateFormat.ShortDate), "/", "")
                End If
            Else
                rtst.AddNew()
                rtst.Fields("AttivazioneDB").Value = Now
                rtst.Update()
                valoreunione = Replace(FormatDateTime(CDate(rtst.Fields("AttivazioneDB").Value), DateFormat.ShortDate), "/", "")
            End If
            rtst.Close()
            cn.Close()
            cn = Nothing
            rtst = Nothing
        End If

        ValoreLicenza = ""
        indice = 1
        Do While indice <= 6
            ValoreLicenza = ValoreLicenza & ValriferimentoLicenza(indice)
            indice = indice + 1
        Loop
        ValoreLicenza = ValoreLicenza & valoreunione

        ValoreCodiceMacchinaIntero = licenza.CodiceMacchinaRilevato()
        ' The hex machine code becomes a decimal string; its last 14 digits are kept and padded on
        ' the right with zeros, so "12345" becomes "12345000000000".
        ValoreCodiceMacchinaIntero = Hex2Dec(ValoreCodiceMacchinaIntero)
        ValoreHex = Microsoft.VisualBasic.Right(ValoreCodiceMacchinaIntero, 14)
        Dim jndice As Integer
        jndice = 14 - Len(ValoreHex)
        indice = 1
        Do While indice <= jndice
            ValoreHex = ValoreHex & "0"
            indice = indice + 1
        Loop
        ' Both operands are 14-digit numbers when the date gives eight digits, so the sum stays
        ' within the range where Double holds integers exactly. stacksetting is a String, so the
        ' sum becomes text and Hex converts it back to a number.
        stacksetting = CDbl(ValoreHex) + CDbl(ValoreLicenza) + 12021971
        stacksetting = Hex(stacksetting)
        licenza.NLicenza = stacksetting
        licenza.SalvaLicenza(stacksetting)
    End Sub
    ''' <summary>
    ''' Converts hex text with Horner's rule: each step multiplies by 16 and adds the character's
    ''' position in the digit string minus one, so "1A" gives 1*16+10=26. Any character not in that
    ''' string, lowercase letters included, adds -1.
    ''' </summary>
    Private Function Hex2Dec(ByVal numero) As String
        Dim i, a
        Dim dec As Object = 0
        a = Len(numero)
        For i = 1 To a
            dec = dec * 16
            Dim temp As Object = Mid(numero, i, 1)
            dec = dec + InStr("0123456789ABCDEF", temp) - 1
        Next
        Return dec
    End Function

    ''' <summary>
    ''' Steps back one panel; returning to the first panel hides cmdPrev again, mirroring cmdNext.
    ''' </summary>
    Private Sub cmdPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrev.Click
        If grp3.Visible = True Then
            grp3.Visible = False
            grp1.Visible = False
            grp2.Visible = True
        ElseIf grp2.Visible = True Then
            grp3.Visible = False
            cmdPrev.Visible = False
            grp1.Visible = True
            grp2.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Closing here marks the session as exiting without a valid licence, the same flags the buy
    ''' path sets.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        StoUscendo = True
        Uscita = True
        LicenzaCorretta = False
        Me.Close()
        Me.Dispose()
    End Sub
End Class
