''' <summary>
''' Shows how many days are left on the licence, and lets the user either renew it through a web
''' service or open a renewal web page. On load, the licence is checked and its expiry date is
''' turned into a day count for the message label. Renewal fetches an activation code, activates it,
''' then reloads and rechecks the licence. When RestuiscimProfessionalPlus is True, renewal also
''' reads or writes an encoded expiry date in the COSTANTI row with code PPDR. Each of the three
''' button paths sets StoUscendo, Uscita and LicenzaCorretta to True before closing and disposing
''' the form.
''' </summary>
Public Class frmRinnovoLicenza
    Private Sub frmRinnovoLicenza_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim mLic As Licenza.LicenzaFattEl = New Licenza.LicenzaFattEl()
        Dim mTipoLic As Boolean = False
        mLic.ControlloLicenza("")
        Dim vDataScadenza As Date = mLic.RestituiscimDataScadenza()
        Dim vGiorniAlla As Integer
        vGiorniAlla = DateDiff(DateInterval.Day, Now(), vDataScadenza)
        ' Only a count from 1 to 40 gives the countdown text, so an expiry 15 days away shows "15
        ' giorni" and one day away shows "1 giorno". Zero, negative and also counts above 40 all
        ' fall to the expired text.
        If vGiorniAlla > 0 And vGiorniAlla <= 40 Then
            Dim lsGiorni As String
            If vGiorniAlla = 1 Then
                lsGiorni = " giorno"
            Else
                lsGiorni = " giorni"
            End If
            lblMessaggio.Text = "Il tuo abbonamento a ZallaFen Fatturazione Elettronica scade tra " & vGiorniAlla & lsGiorni & ". Rinnovalo subito! Potrai continuare ad utilizzare il programma e ricevere gli aggiornamenti."
        Else
            lblMessaggio.Text = "Il tuo abbonamento a ZallaFen Fatturazione Elettronica  è scaduto. Rinnovalo subito! Potrai continuare ad utilizzare il programma e ricevere gli aggiornamenti."
        End If
        mLic = Nothing
    End Sub

    ''' <summary>
    ''' Leaving without renewing still sets all three flags to True before the form closes.
    ''' </summary>
    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        StoUscendo = True
        Uscita = True
        LicenzaCorretta = True
        Close()
        Dispose()
    End Sub


    Private Sub Rinnova()
        'Rinnovo Abbonamento
        Dim mLic As Licenza.LicenzaFattEl = New Licenza.LicenzaFattEl()
        Cursor.Current = Cursors.WaitCursor
        Dim wsLicenza As WBFE.ServizioFattElettronica = New WBFE.ServizioFattElettronica()
        Dim mCodice As String
        Dim mNuovaLicenza As String
        Dim mCodiceProdotto As String = ""
        Dim mStringConnection As String
        Dim mCN As ADODB.Connection
        Dim mRs As ADODB.Recordset
        Dim vRisposta As Integer
        Dim vDataScadenza As Date = Now()
        'Stato estensione 999 = Fittizio
        'Stato estensione 0 = OK
        'Stato estensione 1 = Impossibilie attivare l'estensione
        'Stato estensione 2 = Non eseguito pagamento
        'Stato estensione 3 = Licenza non valida
        'Stato estensione <0 = Non inserita autenticazione Server
        vRisposta = 999
        ' With an empty GUID only a warning is shown and no server call is made, yet the flags at
        ' the end are still set and the form still closes.
        mCodiceProdotto = mLic.RecuperaGUID()
        If mCodiceProdotto = "" Then
            MsgBox("Codice prodotto non rilevato", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text & " GIUD Sconoscito")
        Else
            'Determino Codice Macchina
            On Error Resume Next
            ' On Error Resume Next stays in force from here until On Error GoTo 0, so a failing
            ' machine-code read, web call or database step just moves to the next statement. If
            ' AttivaLicenza fails, vRisposta keeps 999 and the Case Else message appears.
            mCodice = mLic.CodiceMacchinaRilevato()
            'Attivo licenza e determino il numero della licenza
            On Error Resume Next
            mNuovaLicenza = wsLicenza.CodiceAttivazione(mCodice, mCodiceProdotto)
            On Error Resume Next
            ' The current time is passed as both dates and True as the last argument; the returned
            ' code chooses the branch of the Select Case below.
            vRisposta = wsLicenza.AttivaLicenza(mCodice, mNuovaLicenza, mCodiceProdotto, Now(), Now(), True) 'ForzaAttivazione = True
            ' Reloading and rechecking here makes RestuiscimProfessionalPlus reflect the licence
            ' after the activation attempt.
            mLic.RecuperaLicenza()
            mLic.ControlloLicenza("")
            ' For this licence type a non-zero answer is not final: the PPDR date is decoded and,
            ' if it lies in the future, vRisposta is forced to 0 so the renewal counts as
            ' successful.
            If mLic.RestuiscimProfessionalPlus() And vRisposta <> 0 Then
                'la staffetta non è andata a buon fine e quindi provo a leggere il valore dalla tabella costanti
                mCN = New ADODB.Connection()
                mRs = New ADODB.Recordset()
                mStringConnection = CostruisciConnessione()
                mCN.ConnectionString = mStringConnection
                mCN.Open()
                mCN.CursorLocation = ADODB.CursorLocationEnum.adUseServer
                mRs.Open("SELECT * FROM COSTANTI WHERE CODICE='PPDR'", mCN, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                'da Trimestre a Data
                If Not mRs.EOF Then
                    ' This reverses the encoding written in the success branch by subtracting 1971
                    ' and keeping the result as digit text, e.g. 12053997 - 1971 = 12052026.
                    Dim vDat As String = CInt(mRs.Fields("DESCRIZIONE").Value) - 1971
                    ' Characters 1-2, 3-4 and the last four become a slash-separated date, so
                    ' 12052026 gives "12/05/2026". If IsDate rejects it, vDataScadenza stays at
                    ' Now() and the check below cannot pass.
                    vDat = Microsoft.VisualBasic.Left(vDat, 2) & "/" & Microsoft.VisualBasic.Mid(vDat, 3, 2) & "/" & Microsoft.VisualBasic.Right(vDat, 4)
                    If IsDate(vDat) Then
                        vDataScadenza = vDat
                    End If
                End If
                mRs.Close()
                mRs = Nothing
                mCN.Close()
                mCN = Nothing
                'Controllo Data Scadenza
                If vDataScadenza > Now() Then
                    vRisposta = 0
                End If
            End If
            Select Case vRisposta
                Case 0
                    MsgBox("Rinnovo attivato correttamente.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
                    ' The new code is stored and saved, then the licence is reloaded and rechecked
                    ' so the expiry date written below is the renewed one.
                    mLic.NLicenza = mNuovaLicenza
                    mLic.SalvaLicenza(mNuovaLicenza)
                    mLic.RecuperaLicenza()
                    mLic.ControlloLicenza("")
                    If mLic.RestuiscimProfessionalPlus() Then
                        mCN = New ADODB.Connection()
                        mRs = New ADODB.Recordset()
                        mStringConnection = CostruisciConnessione()
                        mCN.ConnectionString = mStringConnection
                        mCN.Open()
                        mCN.CursorLocation = ADODB.CursorLocationEnum.adUseServer
                        ' An optimistic lock is used here, unlike the read-only fallback read,
                        ' because the row is updated or added.
                        mRs.Open("SELECT * FROM COSTANTI WHERE CODICE='PPDR'", mCN, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                        If Not mRs.EOF Then
                            ' The expiry is stored plus 1971, the same offset the fallback read
                            ' subtracts, so a later failed server call can still recover it.
                            mRs.Fields("DESCRIZIONE").Value = CDbl(mLic.mDataScadenza) + 1971
                            mRs.Update()
                        Else
                            ' A missing PPDR row is created so the fallback can find it next time.
                            mRs.AddNew()
                            mRs.Fields("CODICE").Value = "PPDR"
                            mRs.Fields("DESCRIZIONE").Value = CDbl(mLic.mDataScadenza) + 1971
                            mRs.Update()
                        End If
                        mRs.Close()
                        mRs = Nothing
                        mCN.Close()
                        mCN = Nothing
                    End If
                Case 1
                    MsgBox("Impossibile attivare l'abbonamento", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text & " Stato 1")
                Case 2
                    MsgBox("L'abbonamento non è stato ancora rinnovato", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text & " Stato 2")
                Case 3
                    MsgBox("Licenza non valida", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text & " Stato 3")
                Case Else
                    MsgBox("Si è verificato un errore sconosciuto durante l'attivazione", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text & " Stato sconoscito")
            End Select
            ' Error skipping is switched off only on the branch where a product GUID was found.
            On Error GoTo 0
            Cursor.Current = Cursors.Default
        End If
        ' The flags are set and the form closes whatever the outcome, including the empty-GUID
        ' case.
        LicenzaCorretta = True
        StoUscendo = True
        Uscita = True
        Close()
        Dispose()
    End Sub

    Private Sub cmdRinnova_Click(sender As Object, e As EventArgs) Handles cmdRinnova.Click
        Rinnova()
    End Sub


    Private Sub cmdRichidiRinnovo_Click(sender As Object, e As EventArgs) Handles cmdRichidiRinnovo.Click
        Dim mLic As Licenza.LicenzaFattEl = New Licenza.LicenzaFattEl()
        mLic.RecuperaLicenza()
        mLic.ControlloLicenza("")
        Dim sLink As String = "https://www.zallafen.example"
        ' The page depends on the licence: RestuiscimProfessionalPlus is tested first, then
        ' mLicenzaMultiAz, and otherwise a third page is used. The flags are set before ApriLink,
        ' and the form closes afterwards.
        If mLic.RestuiscimProfessionalPlus() Then
            sLink = "https://www.zallafen.example/prodotti/fatturapa/rinnovo/mafatturapaplu"
        ElseIf mLic.mLicenzaMultiAz Then
            sLink = "https://www.zallafen.example/prodotti/fatturapa/rinnovo/mafatturapamu"
        Else
            sLink = "https://www.zallafen.example/prodotti/fatturapa/rinnovo/mafatturapamo"
        End If
        Cursor.Current = Cursors.WaitCursor
        StoUscendo = True
        Uscita = True
        LicenzaCorretta = True
        ApriLink(sLink)
        Cursor.Current = Cursors.Default
        Close()
        Dispose()
    End Sub
End Class
