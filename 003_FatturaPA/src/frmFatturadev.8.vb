' Handles several parts of the invoice form: simplified-invoice layout, filling the counterparty
' from a QR code, keeping company and person names apart, syncing the two document-type combos,
' and withholding-tax rows. The withholding rows move from the grid through SalvaRitenute into
' R_DatiRitenuta, come back through Caricaritenute ordered by NRIGO, and get their amounts from
' CalcolaRitenutaRigo, which reads line totals from R_DATIBENISERVIZI. ImportoRitenutaRighe then
' sums those amounts. Every query is keyed on the shared NTestata and CodAnaAzienda values. Most
' reads and writes go through the shared ADODB connection Base, while loading uses a separate
' OleDb connection built from StrConnessione.
Imports ADODB.OleDb
Imports OleDb = ADODB.OleDb
Imports quaviRel

Imports System.Threading 'Delay

Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns

Imports DevExpress.XtraGrid.Views
Imports DevExpress.Export
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraGrid
Imports DevExpress.Data
Imports DevExpress.Utils

Imports System.IO.Path

Imports FatturaPA.BasConvSQL
Imports FatturaPA.GestioneErrorePA
Imports FatturaPA.clsAnteprimaStampa
Imports FatturaPA.basVarie
Imports FatturaPA.basModulo
Imports FatturaPA.basGestioneFE
Imports FatturaPA.basGestioneFile
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json
Imports FatturaPA.clsQRCode

Partial Public Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' The Semplificata flag decides the layout. For a simplified invoice the Rett tab, the
    ''' editable summary grid with column 8, and the insert/delete row buttons are enabled, and the
    ''' detail-lines tab is disabled. A full invoice gets the reverse.
    ''' </summary>
    Private Sub ControlloFatturaSempilifcata()
        UiTabPageRett.Enabled = Semplificata
        UiTabPageCorpo.Enabled = Not Semplificata
        grRiepilogobsView.OptionsBehavior.Editable = Semplificata
        grRiepilogobsView.Columns(8).Visible = Semplificata
        ' The caption is set for the full-invoice case first and is then overwritten in the Else
        ' branch, so the caption always matches the current flag.
        grRiepilogobsView.Columns(4).Caption = "Imponibile/importo"
        cmdInserisciDR.Enabled = Semplificata
        cmdEliminaDR.Enabled = Semplificata
        ' A full invoice marks the customer identity and address fields as required by copying
        ' txtOBB's colour. A simplified invoice paints them white.
        If Semplificata = False Then
            txtRAGIONESOCIALE.BackColor = txtOBB.BackColor
            txtCODICEFISCALE.BackColor = txtOBB.BackColor
            txtINDIRIZZO.BackColor = txtOBB.BackColor
            txtCAP.BackColor = txtOBB.BackColor
            txtCOMUNE.BackColor = txtOBB.BackColor
        Else
            grRiepilogobsView.Columns(4).Caption = "Importo lordo IVA"
            txtRAGIONESOCIALE.BackColor = System.Drawing.Color.White
            txtCODICEFISCALE.BackColor = System.Drawing.Color.White
            txtINDIRIZZO.BackColor = System.Drawing.Color.White
            txtCAP.BackColor = System.Drawing.Color.White
            txtCOMUNE.BackColor = System.Drawing.Color.White
        End If
    End Sub
    ''' <summary>
    ''' Reading the code comes first and fetching the parsed object second. If nothing is returned,
    ''' every field keeps its current value. Any exception, including one from a missing nested
    ''' section of the result, is only reported through GestioneErroreNet.
    ''' </summary>
    Private Sub cmdQRCode_Click(sender As Object, e As EventArgs) Handles cmdQRCode.Click
        Try
            Dim oleggi As New clsQRCode.leggiQRCode
            oleggi.LeggiQRCode()
            Dim dritorno As clsQRCode.RootObject = oleggi.RestiutisciQRCode()
            If IsNothing(dritorno) = False Then
                txtPARTITAIVA.Text = dritorno.anag.piva
                txtCODICEFISCALE.Text = dritorno.anag.cf
                txtRAGIONESOCIALE.Text = dritorno.anag.denom
                txtNAZIONE.Text = dritorno.anag.naz
                txtPROVINCIA.Text = dritorno.anag.domFisc.prov
                txtCAP.Text = dritorno.anag.domFisc.cap
                txtCOMUNE.Text = dritorno.anag.domFisc.com
                txtINDIRIZZO.Text = dritorno.anag.domFisc.ind
                txtCodiceUffAmm.Text = dritorno.SDI.cod
                TXTPec.Text = dritorno.SDI.pec
            End If
            oleggi = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "cmdQRCode_Click", False)
        End Try
    End Sub
    ''' <summary>
    ''' Both KeyUp handlers pass True, so typing a name or surname never wipes itself out through
    ''' the company-name branch.
    ''' </summary>
    Private Sub ControlloNCR(Optional DaNome As Boolean = False)
        ' Company name and person name are mutually exclusive: the field being typed in wins. A
        ' name or surname typed clears the company name, a company name typed clears both.
        If Len(txtRAGIONESOCIALE.Text) > 0 And Not DaNome Then
            txtNome.Text = ""
            txtCognome.Text = ""
        End If
        ' This check and the next run whatever DaNome is, so any non-empty name or surname clears
        ' the company name.
        If Len(txtNome.Text) > 0 Then
            txtRAGIONESOCIALE.Text = ""
        End If
        If Len(txtCognome.Text) > 0 Then
            txtRAGIONESOCIALE.Text = ""
        End If
    End Sub
    Private Sub txtCognome_KeyUp(sender As Object, e As KeyEventArgs) Handles txtCognome.KeyUp
        ControlloNCR(True)
    End Sub
    Private Sub txtNome_KeyUp(sender As Object, e As KeyEventArgs) Handles txtNome.KeyUp
        ControlloNCR(True)
    End Sub
    ''' <summary>
    ''' One handler serves all three fields. The company name is marked required by default. As soon
    ''' as a name or surname has text, those two take the required colour instead and the company
    ''' name turns white.
    ''' </summary>
    Private Sub txtCognome_TextChanged(sender As Object, e As EventArgs) Handles txtCognome.TextChanged, txtNome.TextChanged, txtRAGIONESOCIALE.TextChanged
        txtRAGIONESOCIALE.BackColor = txtOBB.BackColor
        txtNome.BackColor = System.Drawing.Color.White
        txtCognome.BackColor = System.Drawing.Color.White

        If Len(txtNome.Text) > 0 Then
            txtRAGIONESOCIALE.BackColor = System.Drawing.Color.White
            txtNome.BackColor = txtOBB.BackColor
            txtCognome.BackColor = txtOBB.BackColor
        End If
        If Len(txtCognome.Text) > 0 Then
            txtRAGIONESOCIALE.BackColor = System.Drawing.Color.White
            txtNome.BackColor = txtOBB.BackColor
            txtCognome.BackColor = txtOBB.BackColor
        End If
    End Sub
    ''' <summary>
    ''' Only an informational message is shown for a non-EUR currency, and only when the combo is
    ''' enabled. The value itself is never changed, and any error is silently ignored.
    ''' </summary>
    Private Sub cmbDivisa_LostFocus(sender As Object, e As EventArgs) Handles cmbDivisa.LostFocus
        Try
            If cmbDivisa.Enabled = True Then
                If cmbDivisa.Text <> "EUR" Then
                    MsgBox("Gli importi dell'imponibile e dell'IVA delle singole righe e dei dati di riepilogo sono in Euro e solo l'importo totale della fattura si intende in valuta estera (AdE Faq n.64 del 19/07/2019)", MsgBoxStyle.Information, "Controllo:")
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Checking the box lets the user type the total by hand. Unchecking it locks the field again
    ''' and recomputes the total, so a manual figure does not survive.
    ''' </summary>
    Private Sub chkForzaturatotdoc_MouseClick(sender As Object, e As MouseEventArgs) Handles chkForzaturatotdoc.MouseClick
        If chkForzaturatotdoc.Checked = True Then
            txtIMPORTOTOTALEDOCUMENTO.Enabled = True
        Else
            txtIMPORTOTOTALEDOCUMENTO.Enabled = False
            CalcolaImportoTotaleDocumento()
        End If
    End Sub
    ''' <summary>
    ''' The two document-type combos mirror each other. Both Text and EditValue are copied so that
    ''' code reading either property on the other combo sees the same choice.
    ''' </summary>
    Private Sub cmbTIPODOC2_LostFocus(sender As Object, e As EventArgs) Handles cmbTIPODOC2.LostFocus
        cmbTipoDoc.Text = cmbTIPODOC2.Text
        cmbTipoDoc.EditValue = cmbTIPODOC2.EditValue
    End Sub
    Private Sub cmbTIPODOC_LostFocus(sender As Object, e As EventArgs) Handles cmbTipoDoc.LostFocus
        cmbTIPODOC2.Text = cmbTipoDoc.Text
        cmbTIPODOC2.EditValue = cmbTipoDoc.EditValue
    End Sub
    ''' <summary>
    ''' Each call first resets both tab captions to "Cessionario". Only the listed codes change them
    ''' to "Cedente" and clear the counterparty fields. TD21 instead fills the counterparty with the
    ''' user's own company record. Any other code leaves the fields as they were.
    ''' </summary>
    Private Sub ControlloTD()
        Try
            Dim rs As New ADODB.Recordset
            UiTabPage1.Text = "Cessionario"
            UiTabPage6.Text = "Cessionario"
            Select Case cmbTipoDoc.EditValue
                Case "TD16", "TD17", "TD18", "TD19", "TD20", "TD22", "TD23", "TD29"
                    MsgBox("In caso di " & cmbTipoDoc.Text & " indicare i dati del fornitore ed inserire il proprio codice destinatario", MsgBoxStyle.Information, "Controllo:")
                    ' A failure to switch tabs is ignored so that the fields below are still
                    ' cleared.
                    Try
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 0
                    Catch ex As Exception
                    End Try
                    UiTabPage1.Text = "Cedente"
                    UiTabPage6.Text = "Cedente"
                    txtRAGIONESOCIALE.Text = ""
                    txtNome.Text = ""
                    txtCognome.Text = ""
                    txtCODICEFISCALE.Text = ""
                    txtPARTITAIVA.Text = ""
                    txtCODEORI.Text = ""
                    txtINDIRIZZO.Text = ""
                    txtNUMEROCIVICO.Text = ""
                    txtCAP.Text = ""
                    txtCOMUNE.Text = ""
                    txtPROVINCIA.Text = ""
                    txtCodiceUffAmm.Text = ""
                    TXTPec.Text = ""
                Case "TD21"
                    MsgBox("In caso di TD21 indicare nel cessionario i dati di colui che emette l'autofattura", MsgBoxStyle.Information, "Controllo:")
                    rs = New ADODB.Recordset
                    ' Single quotes in the company code are doubled so the value can be embedded
                    ' in the SQL literal.
                    rs.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If rs.EOF = False Then
                        ' A null column is shown as an empty field.
                        txtRAGIONESOCIALE.Text = "" & rs.Fields("RagioneSociale").Value
                        txtNome.Text = ""
                        txtCognome.Text = ""
                        txtCODICEFISCALE.Text = "" & rs.Fields("CodiceFiscale").Value
                        txtPARTITAIVA.Text = "" & rs.Fields("PartitaIVA").Value
                        txtCODEORI.Text = ""
                        txtINDIRIZZO.Text = "" & rs.Fields("Indirizzo").Value
                        txtNUMEROCIVICO.Text = "" & rs.Fields("NumeroCivico").Value
                        txtCAP.Text = "" & rs.Fields("CAP").Value
                        txtCOMUNE.Text = "" & rs.Fields("Comune").Value
                        txtPROVINCIA.Text = "" & rs.Fields("Provincia").Value
                        txtCodiceUffAmm.Text = ""
                        TXTPec.Text = ""
                    End If
                    ' The recordset is closed whether or not a company row was found.
                    rs.Close()
                    rs = Nothing
                Case "TD28"
                    MsgBox("In caso di " & cmbTipoDoc.Text & " indicare i dati del fornitore residente nella Repubblica di San Marino", MsgBoxStyle.Information, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 0
                    Catch ex As Exception
                    End Try
                    UiTabPage1.Text = "Cedente"
                    UiTabPage6.Text = "Cedente"
                    txtRAGIONESOCIALE.Text = ""
                    txtNome.Text = ""
                    txtCognome.Text = ""
                    txtCODICEFISCALE.Text = ""
                    txtPARTITAIVA.Text = ""
                    txtCODEORI.Text = ""
                    txtINDIRIZZO.Text = ""
                    txtNUMEROCIVICO.Text = ""
                    txtCAP.Text = ""
                    txtCOMUNE.Text = ""
                    txtPROVINCIA.Text = ""
                    txtCodiceUffAmm.Text = ""
                    TXTPec.Text = ""
            End Select
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ControlloTD", False)
        End Try
    End Sub
    Private Sub cmbTIPODOC_CLosed(sender As Object, e As EventArgs) Handles cmbTipoDoc.Closed
        cmbTIPODOC2.Text = cmbTipoDoc.Text
        cmbTIPODOC2.EditValue = cmbTipoDoc.EditValue
        ' The other combo is updated before ControlloTD runs, because ControlloTD reads
        ' cmbTipoDoc.EditValue.
        ControlloTD()
    End Sub
    Private Sub cmbTIPODOC2_CLosed(sender As Object, e As EventArgs) Handles cmbTIPODOC2.Closed
        cmbTipoDoc.Text = cmbTIPODOC2.Text
        ' cmbTipoDoc has to receive the value before ControlloTD, otherwise the check would act on
        ' the previous document type.
        cmbTipoDoc.EditValue = cmbTIPODOC2.EditValue
        ControlloTD()
    End Sub
    ''' <summary>
    ''' Saving is delete-then-reinsert: all rows for this invoice and company are removed, and one
    ''' row is written per grid row. NRIGO is the zero-based grid index, which Caricaritenute orders
    ''' by, so the grid order is restored on reload.
    ''' </summary>
    Private Sub SalvaRitenute()
        Try
            Dim I As Integer
            Dim rs As New ADODB.Recordset
            Dim Num As Short
            Dim ar As String, ar1 As String
            Dim CampoAr As System.Data.DataRowView

            Base.Execute(ConvSQL("DELETE * FROM R_DatiRitenuta WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", True, False))
            Base.Close()
            Base.Open()
            ' The key has just been emptied, so this keyset recordset starts with no rows and is
            ' used only to append the new ones.
            rs.Open("SELECT * FROM R_DatiRitenuta WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            For I = 0 To grRitenuteView.RowCount - 1
                CampoAr = grRitenuteView.GetRow(I)
                rs.AddNew()
                rs.Fields("CODICEAZ").Value = CodAnaAzienda
                rs.Fields("NTestata").Value = NTestata
                rs.Fields("NRIGO").Value = I

                ar = ""
                ' Only the text before the first space is stored. For example, "RT01 descrizione"
                ' becomes "RT01". A value with no space is stored whole, and a null becomes empty
                ' text.
                Num = InStr(1, "" & CampoAr(0), " ")
                If Num > 0 Then
                    ar = Trim(Mid(CampoAr(0), 1, Num - 1))
                Else
                    ar = "" & CampoAr(0)
                End If
                rs.Fields("TIPORITENUTA").Value = ar
                rs.Fields("ALIQUOTARITENUTA").Value = CampoAr(1)

                rs.Fields("IMPORTORITENUTA").Value = CampoAr(2)

                ' The payment reason column is cut at the first space in the same way as the
                ' withholding type.
                ar1 = ""
                Num = InStr(1, "" & CampoAr(3), " ")
                If Num > 0 Then
                    ar1 = Trim(Mid(CampoAr(3), 1, Num - 1))
                Else
                    ar1 = "" & CampoAr(3)
                End If
                rs.Fields("CAUSALEPAGAMENTO").Value = ar1

                rs.Update()
            Next
            rs.Close()
            rs = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "SalvaRitenute", False)
        End Try
    End Sub
    ''' <summary>
    ''' Loading uses its own OleDb connection. The company code is passed as a parameter, while
    ''' NTestata is concatenated into the SQL text. The grid is bound to the filled, disconnected
    ''' DataSet, so closing the connection afterwards does not empty the grid.
    ''' </summary>
    Private Sub Caricaritenute()
        Try
            Dim dbA As New OleDb.OleDbConnection
            Dim DAdapt As New OleDb.OleDbDataAdapter
            Dim DBuilder As New OleDbCommandBuilder
            Dim dSet As New DataSet

            dbA.ConnectionString = StrConnessione
            dbA.Open()

            Dim sql As New OleDbCommand
            sql.Connection = dbA
            sql.CommandText = "SELECT TIPORITENUTA, ALIQUOTARITENUTA, IMPORTORITENUTA, CAUSALEPAGAMENTO FROM R_DatiRitenuta " &
                              "WHERE NTESTATA=" & NTestata & " AND CODICEAZ=? ORDER BY NRIGO"
            sql.Parameters.AddWithValue("CODICEAZ", CodAnaAzienda)
            DAdapt.SelectCommand = sql
            DBuilder = New OleDbCommandBuilder(DAdapt)
            DAdapt.Fill(dSet, "R_DatiRitenuta")
            ' The DataMember names the table inside the DataSet that the grid shows.
            grRitenuteControl.DataMember = "R_DatiRitenuta"
            grRitenuteControl.DataSource = dSet
            dbA.Close()
            grRitenuteControl.Refresh()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "caricaritenute", False)
        End Try
    End Sub
    ''' <summary>
    ''' For each grid row with a type, all line totals of the invoice are re-read and summed into
    ''' the taxable base. RT01 and RT02 count only lines whose RITENUTA is non-empty, and every
    ''' other type counts all lines. The amount is base × rate / 100, rounded to 2 decimals.
    ''' Example: lines of 100 (flagged) and 50 (not flagged) at rate 20 give 20.00 for RT01 and
    ''' 30.00 for any other type.
    ''' </summary>
    Private Sub CalcolaRitenutaRigo(Optional rigoMod As Boolean = False)
        'ritenuta sull'importo (PREZZO TOTALE)
        Try
            Dim Imponibile As Decimal = 0
            Dim ImportoRitenuta As Decimal = 0
            Dim CampoAr As System.Data.DataRowView
            Dim rs As New ADODB.Recordset
            Dim Tipo As String = ""
            Dim ActRt As String = ""
            Dim ActAl As String = "0"

            ' Commits any cell still being edited so that GetRow returns the rate just typed.
            grRitenuteView.PostEditor()
            grRitenuteView.UpdateCurrentRow()
            For I As Integer = 0 To grRitenuteView.RowCount - 1
                CampoAr = grRitenuteView.GetRow(I)
                If IsDBNull(CampoAr(0)) = False Then
                    Tipo = CampoAr(0)
                    If Len(Tipo) > 0 Then
                        Try
                            ' Only the first four characters are compared, so a grid value like
                            ' "RT01 descrizione" matches the code.
                            Tipo = Mid$(Tipo, 1, 4)
                        Catch ex As Exception
                        End Try
                    End If
                    ActRt = ""
                    ' The base is reset for every grid row, because each row sums the same invoice
                    ' lines again under its own type rule.
                    Imponibile = 0
                    rs = New ADODB.Recordset
                    rs.Open("Select PREZZOTOTALE, RITENUTA FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestata & " And CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    While rs.EOF = False
                        ' Lines with a null or non-numeric total are skipped and add nothing to
                        ' the base.
                        If IsDBNull(rs.Fields(0).Value) = False Then
                            If IsNumeric(rs.Fields(0).Value) = True Then
                                Select Case Tipo
                                    Case "RT01", "RT02"
                                        If IsDBNull(rs.Fields("RITENUTA").Value) = False Then
                                            If Len(rs.Fields("RITENUTA").Value) > 0 Then
                                                Imponibile = Imponibile + CDec(rs.Fields(0).Value)
                                            End If
                                        End If
                                    Case Else
                                        ' Only when rigoMod is set does a type other than RT01 or
                                        ' RT02 prepare a default payment-reason text.
                                        If rigoMod Then
                                            ActRt = "ZO titolo diverso dai precedenti."
                                        End If
                                        Imponibile += CDec(rs.Fields(0).Value)
                                End Select
                            End If
                        End If
                        rs.MoveNext()
                    End While
                    rs.Close()
                    rs = Nothing

                    ' A row whose rate is null or non-numeric is left unchanged, keeping its
                    ' previous amount.
                    If IsDBNull(CampoAr(1)) = False Then
                        If IsNumeric(CampoAr(1)) = True Then
                            ActAl = CampoAr(1)
                            If Len(ActAl) > 0 Then
                                If IsNumeric(ActAl) = True Then
                                    ImportoRitenuta = Imponibile * CDec(ActAl) / 100
                                Else
                                    ImportoRitenuta = 0
                                End If
                            Else
                                ImportoRitenuta = 0
                            End If
                            CampoAr.BeginEdit()
                            CampoAr(2) = FormatNumber(ImportoRitenuta, 2)
                            ' The default reason is written only when column 3 is empty, so a
                            ' reason the user entered is never overwritten.
                            If Len(ActRt) > 0 Then
                                If Len(CampoAr(3)) = 0 Then
                                    CampoAr(3) = ActRt
                                End If
                            End If
                            CampoAr.EndEdit()
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CalcolaRitenutaRigo", False)
        End Try
    End Sub
    ''' <summary>
    ''' Sums the amount column of the withholding grid and skips null, empty or non-numeric cells.
    ''' An empty grid gives 0. If an exception occurs, it is reported and the sum built up to that
    ''' point is returned.
    ''' </summary>
    Private Function ImportoRitenutaRighe() As Decimal
        ImportoRitenutaRighe = 0
        Try
            Dim CampoAr As System.Data.DataRowView

            For I As Integer = 0 To grRitenuteView.RowCount - 1
                CampoAr = grRitenuteView.GetRow(I)
                If IsDBNull(CampoAr(2)) = False Then
                    If Len(CampoAr(2)) <> 0 Then
                        If IsNumeric(CampoAr(2)) = True Then
                            ImportoRitenutaRighe += CDec(CampoAr(2))
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ImportoRitenutaRighe", False)
        End Try
    End Function
    ''' <summary>
    ''' The Closed event fires when a choice from the drop-down list is committed, so the
    ''' recalculation runs on every selection.
    ''' </summary>
    Private Sub cmbTipoRitenuta_Closed(sender As Object, e As EventArgs) Handles cmbTipoRitenuta.Closed
        CalcolaRitenuta()
    End Sub
End Class
