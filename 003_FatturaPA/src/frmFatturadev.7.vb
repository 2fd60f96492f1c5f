' Keeps an electronic-invoice edit form's amounts and field states consistent as the user edits.
' CalcolaImportoTotaleDocumento sums the summary grid, cassa amounts, discounts, surcharges and
' rounding into the document total. Writing that total triggers CalcolaRitenuta, which builds the
' withholding base from stored line rows and flagged cassa rows, then applies the rate. The flags
' Caricamento, chkForzatura, ModificaDaJalvevio and chkForzaturatotdoc decide whether a
' recalculation runs at all. The other handlers save the invoice or run a formal check after
' ControllaDati, highlight missing issuer fields, look up country names and IPA offices, enable
' recipient sections from the office code, and lock fields for DisabilitaCampiDaJalvevio.
Partial Public Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Rebuilds the document total from the summary grid, the cassa amounts, discounts and
    ''' surcharges, and rounding. It leaves the field alone while loading, when forcing is on, after
    ''' DisabilitaCampiDaJalvevio, or when the total itself is forced. Writing the field fires its
    ''' TextChanged, which recalculates the withholding.
    ''' </summary>
    Private Sub CalcolaImportoTotaleDocumento()

        Dim Riga As DataRowView
        Dim ImportoTot As Decimal
        Dim ADDCassa As Decimal

        Try

            ' While the form is being filled, handlers such as txtARROTONDAMENTO_TextChanged call
            ' this method, so it returns at once and leaves the loaded total as it is.
            If Caricamento = True Then Exit Sub

            If chkForzatura.Checked = True Then
                'NON TOCCARE IL CAMPO PERCHE 'E' STATO FORZATO
                Exit Sub
            End If

            If ModificaDaJalvevio = True Then Exit Sub


            If chkForzaturatotdoc.Checked = True Then
                Exit Sub
            End If

            ' The field is cleared before the CalcoloAttivo check. When calculation is inactive
            ' the total is left empty instead of stale, and clearing it still fires the
            ' withholding recalculation.
            txtIMPORTOTOTALEDOCUMENTO.Text = ""

            If CalcoloAttivo = False Then Exit Sub

            ImportoTot = 0
            ADDCassa = 0

            ' Columns 4 and 5 of each summary row are summed separately, and blank or non-numeric
            ' cells are skipped. For example, rows with 100 and 50 in column 4 and 4 in column 5
            ' give ImportoTot 150 and ADDCassa 4.
            For i As Integer = 0 To grRiepilogobsView.RowCount - 1
                Riga = grRiepilogobsView.GetRow(i)
                If Len(Riga(4)) > 0 Then
                    If IsNumeric(Riga(4)) = True Then
                        ImportoTot += CDec(Riga(4))
                    End If
                End If
                If Len(Riga(5)) > 0 Then
                    If IsNumeric(Riga(5)) = True Then
                        ADDCassa += CDec(Riga(5))
                    End If
                End If

            Next

            ' For TD07, TD08 and TD09 the column-5 amounts are not added. These are the codes that
            ' set Semplificata in cmbTIPODOC_SelectedIndexChanged. For any other type they are
            ' added, so the example reaches 154.
            Select Case cmbTipoDoc.EditValue
                Case "TD07", "TD08", "TD09"

                Case Else
                    ImportoTot += ADDCassa
            End Select

            ' Column 0 chooses the sign of the column-2 amount. Either the long or the short
            ' discount code subtracts, a surcharge adds, and any other value is ignored. With 154,
            ' a discount of 10 and a surcharge of 5, the total becomes 149.
            For i As Integer = 0 To grScontiView.RowCount - 1
                Riga = grScontiView.GetRow(i)
                If Len(Riga(2)) > 0 Then
                    If IsNumeric(Riga(2)) = True Then
                        Select Case Riga(0)
                            Case "SC sconto", "SC"
                                ImportoTot -= CDec(Riga(2))
                            Case "MG maggiorazione", "MG"
                                ImportoTot += CDec(Riga(2))
                        End Select
                    End If
                End If
            Next

            ' Rounding is added with its own sign, so 149 with -0.40 gives 148.60.
            If Len(txtARROTONDAMENTO.Text) > 0 Then
                If IsNumeric(txtARROTONDAMENTO.Text) = True Then
                    ImportoTot += CDec(txtARROTONDAMENTO.Text)
                End If
            End If

            ' FormatNumber rounds to two decimals and uses the current culture's separators, so
            ' the field always shows two decimal places.
            txtIMPORTOTOTALEDOCUMENTO.Text = FormatNumber(ImportoTot, 2)

        Catch EX As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The form closes only when ControllaDati passes and Salva does not throw. On an error the
    ''' message is reported and the form stays open with ControllaUscita unchanged.
    ''' </summary>
    Private Sub cmdSalva_Click(sender As Object, e As EventArgs) Handles cmdSalva.Click
        Try

            If ControllaDati() = False Then Exit Sub

            Call Salva()
            ControllaUscita = False
            Me.Close()

        Catch EX As Exception

            GestioneErroreNet(0, EX.Message, "cmdSalva_Click", False)

        End Try


    End Sub

    Private Sub cmdControlla_Click(sender As Object, e As EventArgs) Handles cmdControlla.Click

        Dim RV As MsgBoxResult

        ' The formal check runs on the stored invoice, so the user must first agree to save.
        ' DefaultButton2 makes No the default answer.
        RV = MsgBox("Per effettuare il controllo formale, bisogna salvare la fattura, confermi il salvataggio?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2)

        If RV = MsgBoxResult.No Then Exit Sub

        Try


            If ControllaDati() = False Then
                Exit Sub
            Else
                Call Salva()
            End If

            ' If NTestata is still 0 after Salva, there is no header number to check, so
            ' ControlloFormale is not called.
            If NTestata = 0 Then
                MsgBox("Salvare prima di continuare", MsgBoxStyle.Information, "Controllo:")
                Exit Sub
            End If

            Call ControlloFormale(NTestata, False, True, True)


        Catch EX As Exception
            GestioneErroreNet(0, EX.Message, "cmdControlla_Click", False)
        End Try

    End Sub

    ''' <summary>
    ''' Both the overall and the per-line withholding are recomputed on every change of the total,
    ''' including when CalcolaImportoTotaleDocumento clears it.
    ''' </summary>
    Private Sub txtIMPORTOTOTALEDOCUMENTO_TextChanged(sender As Object, e As EventArgs) Handles txtIMPORTOTOTALEDOCUMENTO.TextChanged
        Call CalcolaRitenuta()

        CalcolaRitenutaRigo(False)

    End Sub

    ''' <summary>
    ''' One handler serves four amount boxes. A typed dot is turned into a comma, so decimals are
    ''' always entered with a comma whichever key is pressed.
    ''' </summary>
    Private Sub txtIMPORTORITENUTA_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtIMPORTORITENUTA.KeyPress, txtIMPORTOBOLLO.KeyPress, txtARROTONDAMENTO.KeyPress, txtALIQUOTARITENUTA.KeyPress
        Try
            If e.KeyChar = "." Then e.KeyChar = ","
        Catch EX As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Computes the withholding amount as a percentage of a base built from database line rows and
    ''' grid cassa rows. It honours the same loading and forcing guards as the total.
    ''' </summary>
    Private Sub CalcolaRitenuta()
        Dim Imp As Decimal
        Try

            If Caricamento = True Then
                Exit Sub
            End If

            If chkForzatura.Checked = True Then
                'NON TOCCARE IL CAMPO PERCHE 'E' STATO FORZATO
                Exit Sub
            End If

            ' The amount is cleared first, so it stays empty when the rate is blank or not
            ' numeric.
            txtIMPORTORITENUTA.Text = ""

            Dim Imponibile As Decimal
            Imponibile = 0

            Dim RWR As New ADODB.Recordset
            Dim TipoRitenuta As String
            TipoRitenuta = cmbTipoRitenuta.EditValue
            Dim MSG As String = ""

            ' The base comes from the rows stored for this NTestata and company code. Quotes in
            ' the code are doubled for the SQL literal.
            RWR.Open("SELECT PREZZOTOTALE, RITENUTA FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            Do While RWR.EOF = False

                If IsDBNull(RWR.Fields(0).Value) = False Then
                    If IsNumeric(RWR.Fields(0).Value) = True Then

                        ' For RT01 and RT02, a line counts only if its RITENUTA field is non-null
                        ' and non-empty. For any other type, including none selected, every
                        ' numeric line counts and MSG is set. Lines of 100 (flagged) and 40
                        ' (unflagged) give 100 under RT01 but 140 otherwise.
                        Select Case TipoRitenuta
                            Case "RT01", "RT02"

                                If IsDBNull(RWR.Fields("RITENUTA").Value) = False Then
                                    If Len(RWR.Fields("RITENUTA").Value) > 0 Then Imponibile += CDec(RWR.Fields(0).Value)
                                End If

                            Case Else
                                MSG = "ZO titolo diverso dai precedenti."
                                Imponibile += CDec(RWR.Fields(0).Value)

                        End Select

                    End If
                End If
                RWR.MoveNext()
            Loop

            RWR.Close()
            RWR = Nothing

            Dim RiRIgoRitenuta As DataRowView

            ' A cassa row joins the base only when its column 5 converts to True, and its amount
            ' is taken from column 2. A flagged row of 4 raises the base from 100 to 104.
            For i As Integer = 0 To grCassapView.RowCount - 1
                RiRIgoRitenuta = grCassapView.GetRow(i)


                If IsDBNull(RiRIgoRitenuta(5)) = False Then
                    If Len(RiRIgoRitenuta(5)) > 0 Then
                        If CBool(RiRIgoRitenuta(5)) Then
                            If Len(RiRIgoRitenuta(2)) > 0 Then
                                If IsNumeric(RiRIgoRitenuta(2)) = True Then
                                    Imponibile += CDec(RiRIgoRitenuta(2))
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' The rate is a percentage, so a base of 104 at 20 gives 20.80.
            If Len(txtALIQUOTARITENUTA.Text) > 0 Then
                If IsNumeric(txtALIQUOTARITENUTA.Text) = True Then
                    Imp = (Imponibile * CDec(txtALIQUOTARITENUTA.Text)) / 100
                    txtIMPORTORITENUTA.Text = FormatNumber(Imp, 2)
                End If
            End If

            ' The ZO payment reason is proposed only when three things hold: some line fell into
            ' the non-RT01/RT02 branch, a withholding type is shown, and the reason box is empty.
            ' A reason the user already chose is kept.
            If Len(MSG) > 0 Then
                If Len(cmbTipoRitenuta.Text) > 0 Then
                    If Len(cmbCAUSALEPAGAMENTO.Text) = 0 Then
                        cmbCAUSALEPAGAMENTO.Text = MSG
                        cmbCAUSALEPAGAMENTO.EditValue = "ZO"
                    End If
                End If
            End If

        Catch EX As Exception
            GestioneErroreNet(0, EX.Message, "CalcolaRitenuta", True)
        End Try
    End Sub

    ''' <summary>
    ''' The total is recomputed whether forcing is switched on or off. When forcing is on,
    ''' CalcolaImportoTotaleDocumento returns at once, so the figures on screen stay as they are.
    ''' </summary>
    Private Sub chkForzatura_Click(sender As Object, e As EventArgs) Handles chkForzatura.Click
        If chkForzatura.Checked = True Then
            MsgBox("Attenzione, abilitando la forzatura tutti i calcoli diventano manuali e vengono svincolati i controlli.", MsgBoxStyle.Information, "Controllo")
        Else
            MsgBox("Attenzione, disabilitando la forzatura è necessario comunque riconfermare gli eventuali campi precedentemente forzati.", MsgBoxStyle.Information, "Controllo:")
        End If

        Call CalcolaImportoTotaleDocumento()
    End Sub
    ''' <summary>
    ''' A new rate recomputes only the withholding amount; the document total is not touched.
    ''' </summary>
    Private Sub txtALIQUOTARITENUTA_TextChanged(sender As Object, e As EventArgs) Handles txtALIQUOTARITENUTA.TextChanged
        Call CalcolaRitenuta()
    End Sub

    ''' <summary>
    ''' Rounding is part of the total, so any edit to it recomputes the total.
    ''' </summary>
    Private Sub txtARROTONDAMENTO_TextChanged(sender As Object, e As EventArgs) Handles txtARROTONDAMENTO.TextChanged

        Call CalcolaImportoTotaleDocumento()

    End Sub

    ''' <summary>
    ''' Ticking the stamp fills txtNUMEROBOLLO with a fixed reference and unticking clears it. The
    ''' total is then recomputed, although txtIMPORTOBOLLO is not one of the amounts
    ''' CalcolaImportoTotaleDocumento adds.
    ''' </summary>
    Private Sub chkBollo_CheckedChanged(sender As Object, e As EventArgs) Handles chkBollo.CheckedChanged

        If chkBollo.Checked = True Then
            txtNUMEROBOLLO.Text = "DM-17-GIU-2014"
        Else
            txtNUMEROBOLLO.Text = ""
        End If

        Call CalcolaImportoTotaleDocumento()

    End Sub

    ''' <summary>
    ''' Marks missing issuer fields with txtOBB's colour. This happens only once at least one of the
    ''' seven fields has text, so an untouched issuer section stays white.
    ''' </summary>
    Private Sub VerificaCampiSoggEmittente()
        Try

            Dim Abilita As Boolean = False

            ' All seven fields are reset to white first, so a field filled since the last call
            ' loses its highlight.
            txtRAGIONESOCIALESE.BackColor = Color.White
            txtCODICEFISCALESE.BackColor = Color.White
            txtPARTITAIVASE.BackColor = Color.White
            txtNAZIONESE.BackColor = Color.White
            txtTITOLOSE.BackColor = Color.White
            txtNOMESE.BackColor = Color.White
            txtCOGNOMESE.BackColor = Color.White

            If Len(txtRAGIONESOCIALESE.Text) > 0 Then Abilita = True
            If Len(txtCODICEFISCALESE.Text) > 0 Then Abilita = True
            If Len(txtPARTITAIVASE.Text) > 0 Then Abilita = True
            If Len(txtNAZIONESE.Text) > 0 Then Abilita = True
            If Len(txtTITOLOSE.Text) > 0 Then Abilita = True
            If Len(txtNOMESE.Text) > 0 Then Abilita = True
            If Len(txtCOGNOMESE.Text) > 0 Then Abilita = True

            If Abilita = True Then
                If Len(txtRAGIONESOCIALESE.Text) = 0 And txtRAGIONESOCIALESE.Enabled = True Then
                    txtRAGIONESOCIALESE.BackColor = txtOBB.BackColor
                End If
                ' Tax code and VAT number stand in for each other: if either is filled, neither is
                ' highlighted. A disabled field is never highlighted.
                If Len(txtCODICEFISCALESE.Text) = 0 And txtCODICEFISCALESE.Enabled = True And Len(txtPARTITAIVASE.Text) = 0 Then
                    txtCODICEFISCALESE.BackColor = txtOBB.BackColor
                End If
                If Len(txtPARTITAIVASE.Text) = 0 And txtPARTITAIVASE.Enabled = True And Len(txtCODICEFISCALESE.Text) = 0 Then
                    txtPARTITAIVASE.BackColor = txtOBB.BackColor
                End If
                If Len(txtNAZIONESE.Text) = 0 And txtNAZIONESE.Enabled = True Then
                    txtNAZIONESE.BackColor = txtOBB.BackColor
                End If
                If Len(txtTITOLOSE.Text) = 0 And txtTITOLOSE.Enabled = True Then
                    txtTITOLOSE.BackColor = txtOBB.BackColor
                End If
                If Len(txtNOMESE.Text) = 0 And txtNOMESE.Enabled = True Then
                    txtNOMESE.BackColor = txtOBB.BackColor
                End If
                If Len(txtCOGNOMESE.Text) = 0 And txtCOGNOMESE.Enabled = True Then
                    txtCOGNOMESE.BackColor = txtOBB.BackColor
                End If

            End If

        Catch EX As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Every edit in the issuer block re-runs the check, so the highlights follow the typing.
    ''' </summary>
    Private Sub txtRAGIONESOCIALESE_TextChanged(sender As Object, e As EventArgs) Handles txtRAGIONESOCIALESE.TextChanged, txtTITOLOSE.TextChanged, txtNOMESE.TextChanged, txtNAZIONESE.TextChanged, txtPARTITAIVASE.TextChanged, txtCODICEFISCALESE.TextChanged, txtCOGNOMESE.TextChanged
        Call VerificaCampiSoggEmittente()
    End Sub

    ''' <summary>
    ''' Changing the date recomputes the free number and passes the document data to linked items,
    ''' exactly as a type change does.
    ''' </summary>
    Private Sub cmbDataFattura_ValueChanged(sender As Object, e As EventArgs) Handles cmbDataFattura.ValueChanged
        TrovaUltimoNrLibero()
        AssegnaDatiDocAiCollegati()
    End Sub
    Private Sub cmbTIPODOC_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTipoDoc.SelectedIndexChanged

        TrovaUltimoNrLibero()
        AssegnaDatiDocAiCollegati()

        ' Semplificata is updated before ControlloFatturaSempilifcata is called. The three codes
        ' match those that skip the cassa sum in the total.
        Select Case cmbTipoDoc.EditValue
            Case "TD07", "TD08", "TD09"
                Semplificata = True
            Case Else
                Semplificata = False
        End Select
        Call ControlloFatturaSempilifcata()

    End Sub

    Private Sub chkART73_CheckedChanged(sender As Object, e As EventArgs) Handles chkART73.CheckedChanged

    End Sub

    ''' <summary>
    ''' On leaving the stamp box, a numeric value is reformatted to two decimals; any other text is
    ''' left as typed.
    ''' </summary>
    Private Sub txtIMPORTOBOLLO_LostFocus(sender As Object, e As EventArgs) Handles txtIMPORTOBOLLO.LostFocus
        Try
            If Len(txtIMPORTOBOLLO.Text) > 0 Then
                If IsNumeric(txtIMPORTOBOLLO.Text) = True Then
                    txtIMPORTOBOLLO.Text = FormatNumber(CDec(txtIMPORTOBOLLO.Text), 2)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtIMPORTOBOLLO_TextChanged(sender As Object, e As EventArgs) Handles txtIMPORTOBOLLO.TextChanged

    End Sub

    Private Sub txtCodiceUffAmm_ButtonClick(sender As Object, e As EventArgs) Handles txtCodiceUffAmm.ButtonClick
        MsgBox("Per le fatture verso la PA: codice, di 6 caratteri, dell'ufficio dell'amministrazione dello stato destinatario della fattura, definito dall'amministrazione di appartenenza come riportato nella rubrica 'Indice PA' (IPA)." & Environment.NewLine & _
               "Per le fatture verso privati: codice, di 7 caratteri, assegnato dal Sdi ai soggetti che hanno accreditato un canale; qualora il destinatario non abbia accreditato un canale presso Sdi e riceva via PEC le fatture, l'elemento deve essere valorizzato con tutti zeri (0000000).", MsgBoxStyle.Question, "Controllo:")
    End Sub

    ''' <summary>
    ''' Seven zeros enables TXTPec and marks it required; any other value disables it and resets its
    ''' colour.
    ''' </summary>
    Private Sub txtCodiceUffAmm_TextChanged(sender As Object, e As EventArgs) Handles txtCodiceUffAmm.TextChanged
        Try
            If txtCodiceUffAmm.Text = "0000000" Then

                TXTPec.BackColor = txtOBB.BackColor
                TXTPec.Enabled = True

            Else

                TXTPec.BackColor = Color.White
                TXTPec.Enabled = False

            End If


            ' A seven-character code enables UiTabStabileCess and uiRFCess and clears an S in
            ' cmbSP. Any other length, including the six-character PA code, disables both tabs.
            If Len(txtCodiceUffAmm.Text) = 7 Then
                UiTabStabileCess.Enabled = True
                uiRFCess.Enabled = True
                If cmbSP.EditValue = "S" Then cmbSP.EditValue = ""
            Else
                UiTabStabileCess.Enabled = False
                uiRFCess.Enabled = False
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' IT is answered without a query. Other codes are looked up in STATIESTERI, and an unknown
    ''' code leaves the description empty because it was cleared first.
    ''' </summary>
    Private Sub txtNAZIONESTABILE_TextChanged(sender As Object, e As EventArgs) Handles txtNAZIONESTABILE.TextChanged
        Try
            txtDescNazioneSTABILE.Text = ""

            If Len(txtNAZIONESTABILE.Text) = 0 Then Exit Sub

            If txtNAZIONESTABILE.Text = "IT" Then
                txtDescNazioneSTABILE.Text = "ITALIA"
                Exit Sub
            End If

            Dim RS As New ADODB.Recordset
            RS.Open("SELECT * FROM STATIESTERI WHERE SIGLASTATO='" & Replace(txtNAZIONESTABILE.Text, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If RS.EOF = False Then
                txtDescNazioneSTABILE.Text = RS.Fields("DescrizioneStato").Value
            End If

            RS.Close()
            RS = Nothing

        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtNAZIONERF_ButtonClick(sender As Object, e As EventArgs) Handles txtNAZIONERF.ButtonClick
        Call CercaStato(sender)
    End Sub

    ''' <summary>
    ''' Same lookup as txtNAZIONESTABILE_TextChanged, applied to the RF country box.
    ''' </summary>
    Private Sub txtNAZIONERF_TextChanged(sender As Object, e As EventArgs) Handles txtNAZIONERF.TextChanged
        Try
            txtDescNazioneRF.Text = ""

            If Len(txtNAZIONERF.Text) = 0 Then Exit Sub

            If txtNAZIONERF.Text = "IT" Then
                txtDescNazioneRF.Text = "ITALIA"
                Exit Sub
            End If

            Dim RS As New ADODB.Recordset
            RS.Open("SELECT * FROM STATIESTERI WHERE SIGLASTATO='" & Replace(txtNAZIONERF.Text, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If RS.EOF = False Then
                txtDescNazioneRF.Text = RS.Fields("DescrizioneStato").Value
            End If

            RS.Close()
            RS = Nothing

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The form is disabled while the tax-code search runs and the result dialog is open. Results
    ''' are shown only when RestituisciDataset returns a dataset.
    ''' </summary>
    Private Sub txtCODICEFISCALE_ButtonClick(sender As Object, e As EventArgs) Handles txtCODICEFISCALE.ButtonClick
        Me.Enabled = False
        Dim WBI As New clsWBIPA.ServiziIPA
        Dim DsIPA As DataSet
        DsIPA = New DataSet
        Call WBI.CercaPerCodiceFiscale(txtCODICEFISCALE.Text, CodAnaAzienda, True, "")
        DsIPA = WBI.RestituisciDataset
        If IsNothing(DsIPA) = False Then
            Dim frmRIC As New frmRicerca
            frmRIC.CortruisciRicerca("IPA", "", DsIPA)
            frmRIC.WindowState = FormWindowState.Maximized
            frmRIC.ShowDialog(Me)
        End If
        WBI = Nothing
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Same flow as txtCODICEFISCALE_ButtonClick, but searching by the office code in
    ''' txtCodiceUffAmm.
    ''' </summary>
    Private Sub cmdIPA_Click(sender As Object, e As EventArgs) Handles cmdIPA.Click
        Me.Enabled = False
        Dim WBI As New clsWBIPA.ServiziIPA
        Dim DsIPA As DataSet
        DsIPA = New DataSet
        Call WBI.CercaPerCodiceAmm(txtCodiceUffAmm.Text, True, CodAnaAzienda, False)
        DsIPA = WBI.RestituisciDataset
        If IsNothing(DsIPA) = False Then
            Dim frmRIC As New frmRicerca
            frmRIC.CortruisciRicerca("IPA", "", DsIPA)
            frmRIC.WindowState = FormWindowState.Maximized
            frmRIC.ShowDialog(Me)
        End If
        WBI = Nothing
        Me.Enabled = True
    End Sub
    ''' <summary>
    ''' Setting ModificaDaJalvevio makes CalcolaImportoTotaleDocumento stop recalculating. Abilita is
    ''' always False, so every field listed is locked. Nothing in this form turns ModificaDaJalvevio
    ''' back off.
    ''' </summary>
    Public Sub DisabilitaCampiDaJalvevio()


        Dim Abilita As Boolean

        Abilita = False

        ModificaDaJalvevio = True

        ' The name box stays enabled but becomes read-only, unlike the fields below, which are
        ' disabled outright.
        txtRAGIONESOCIALE.ReadOnly = True
        txtRAGIONESOCIALE.Properties.ButtonsStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default


        txtCODICEFISCALE.Enabled = Abilita
        txtPARTITAIVA.Enabled = Abilita
        txtINDIRIZZO.Enabled = Abilita
        txtNUMEROCIVICO.Enabled = Abilita
        txtCAP.Enabled = Abilita
        txtCOMUNE.Enabled = Abilita
        txtPROVINCIA.Enabled = Abilita
        txtNAZIONE.Enabled = Abilita
        txtDescNazione.Enabled = Abilita

        cmbDivisa.Enabled = Abilita
        cmbDataFattura.Enabled = Abilita
        txtNUMERO.Enabled = Abilita

        grScontiControl.Enabled = Abilita

        txtALIQUOTARITENUTA.Enabled = Abilita
        txtIMPORTORITENUTA.Enabled = Abilita

        txtARROTONDAMENTO.Enabled = Abilita


        cmdInserisciL.Enabled = Abilita
        cmdEliminaL.Enabled = Abilita
        cmdInserisciDR.Enabled = Abilita
        cmdEliminaDR.Enabled = Abilita

        ' chkForzaturatotdoc is disabled with a literal False instead of Abilita, so its checked
        ' state stays as it was but can no longer change.
        chkForzaturatotdoc.Enabled = False

        cmbTipoDoc.Enabled = Abilita
        cmbTIPODOC2.Enabled = Abilita
    End Sub

End Class
