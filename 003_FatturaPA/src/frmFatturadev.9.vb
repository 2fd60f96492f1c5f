' Supports the invoice-editing form: it adds line items from code, fills the buyer section from a
' search, and keeps the withholding, pension-fund, discount and transport-document grids
' consistent with the document totals. Grid edits are first committed to the bound rows and then
' passed to the form's recalculation routines: CaricaCastelletto, CalcolaRitenuta,
' CalcolaScontiScalare and CalcolaImportoTotaleDocumento. The methods share form-level state,
' including the header number NTestata, the row counter NRigoP, the flags Caricamento and
' CalcoloAttivo, and the search results RisultatoRicerca, RisultatoRicerca2 and RisultatoRicerca3
' left behind by the search dialog. Exceptions are caught locally and reported through
' GestioneErroreNet, so none reaches the caller.
Imports System.Data.SqlClient
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraRichEdit.Layout
Imports DevExpress.XtraScheduler.Commands
Imports FatturaPA.Registrazione

Partial Public Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Inserts a line without user interaction by driving a line-editor form that is never shown:
    ''' it loads an empty row, writes the passed strings into the editor's fields and saves. The
    ''' values go in as text, so they must already be in a form the editor's own parsing accepts.
    ''' </summary>
    Public Sub InserisciLineaDaFuori(ByVal Descrizione As String, ByVal Quantità As String, ByVal PrezzoUnitario As String, ByVal Aliquota As String, ByVal Natura As String)


        Try
            ' Each call lowers NRigoP before using it, so every line inserted this way gets a
            ' lower row number than the previous one; starting from 0, the first call uses -1 and
            ' the next uses -2.
            NRigoP = NRigoP - 1

            ' Lines need a header to belong to, so NumeraTestata runs only while NTestata is still
            ' 0. If the result is not positive, nothing is inserted and the decrement of NRigoP
            ' above still stands.
            If NTestata = 0 Then
                NTestata = NumeraTestata()
            End If

            If NTestata > 0 Then
                Dim FormLinea As New frmFTRigheDEV
                ' CaricaRigo prepares the editor for this header and row, passing the current
                ' forcing checkbox and ModificaDaJalvevio. The fields are assigned after the load,
                ' so they override whatever the load put in them.
                FormLinea.CaricaRigo(NTestata, NRigoP, chkForzatura.Checked, True, ModificaDaJalvevio, "")

                FormLinea.txtDESCRIZIONE.Text = Descrizione
                FormLinea.txtQta.Text = Quantità
                FormLinea.txtPREZZOUNITARIO.Text = PrezzoUnitario
                FormLinea.txtALIQUOTAIVA.Text = Aliquota
                FormLinea.cmbNATURA.EditValue = Natura

                ' The grids, summary and total are refreshed both before and after Salva; only the
                ' second refresh can include the newly saved row.
                FormLinea.Hide()
                CarcaLinee()
                CaricaCastelletto()
                CalcolaImportoTotaleDocumento()

                FormLinea.Salva()

                ' Closing and disposing on every call frees the hidden editor, so each call works
                ' with a fresh instance.
                FormLinea.Close()
                FormLinea.Dispose()

                CarcaLinee()
                CaricaCastelletto()
                CalcolaImportoTotaleDocumento()
            End If

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "InserisciLineaDaFuori", False)
        End Try

    End Sub

    ''' <summary>
    ''' Both country fields use the same lookup; passing the clicked editor as sender lets one
    ''' routine serve both.
    ''' </summary>
    Private Sub txtNAZIONE_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles txtNAZIONE.ButtonClick

        CercaStato(sender)

    End Sub

    Private Sub txtNAZIONESTABILE_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles txtNAZIONESTABILE.ButtonClick

        CercaStato(sender)

    End Sub

    ''' <summary>
    ''' Each click flips CalcoloAttivo and recalculates right away, so repeated clicks alternate
    ''' between the two modes; a first click from False sets it to True.
    ''' </summary>
    Private Sub txtIMPORTOTOTALEDOCUMENTO_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles txtIMPORTOTOTALEDOCUMENTO.ButtonClick
        If CalcoloAttivo = False Then
            CalcoloAttivo = True
        Else
            CalcoloAttivo = False
        End If
        CalcolaImportoTotaleDocumento()
    End Sub



    ''' <summary>
    ''' Opens the buyer search, then picks a stored buyer record from the shared results.
    ''' RisultatoRicerca is matched against CODICEDESTINATARIOPA, RisultatoRicerca2 against
    ''' PARTITAIVA and RisultatoRicerca3 against CODICEFISCALE.
    ''' </summary>
    Private Sub txtRAGIONESOCIALE_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles txtRAGIONESOCIALE.ButtonClick

        Try
            Dim frmMen As New frmRicerca
            Dim rst As New ADODB.Recordset
            Dim Ris As String
            Dim CodiceCliente As Long

            frmMen.CortruisciRicerca("Cessionario", "", Nothing)
            ' The dialog is modal, so the shared result variables are read only after it has
            ' closed.
            frmMen.ShowDialog()
            frmMen.Dispose()

            Ris = RisultatoRicerca

            ' These two placeholder values are cleared so they do not narrow the query, which then
            ' matches on the VAT number alone.
            If Ris = "0000000" Or Ris = "XXXXXXX" Then
                RisultatoRicerca = ""
            End If


            ' The VAT number comes first, adding the recipient code when there is one, then the
            ' tax code. TOP 1 with ORDER BY NTESTATA DESC takes the row with the highest header
            ' number, and doubling apostrophes keeps the values valid inside the SQL literals.
            If Len(RisultatoRicerca2) > 0 Then
                If Len(RisultatoRicerca) = 0 Then
                    rst.Open("SELECT TOP 1 * FROM T_CESSIONARIO WHERE PARTITAIVA='" & Replace(RisultatoRicerca2, "'", "''") & "' ORDER BY NTESTATA DESC", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                Else
                    rst.Open("SELECT TOP 1 * FROM T_CESSIONARIO WHERE PARTITAIVA='" & Replace(RisultatoRicerca2, "'", "''") & "' AND CODICEDESTINATARIOPA='" & Replace(RisultatoRicerca, "'", "''") & "' ORDER BY NTESTATA DESC", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                End If

            Else

                If Len(RisultatoRicerca3) > 0 Then
                    rst.Open("SELECT TOP 1 * FROM T_CESSIONARIO WHERE CODICEFISCALE='" & Replace(RisultatoRicerca3, "'", "''") & "' ORDER BY NTESTATA DESC", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                Else
                    ' Leaves with every field untouched when the search returned neither
                    ' identifier; the recordset was never opened, so there is nothing to close.
                    Exit Sub
                End If

            End If


            ' Each box is set only when the stored column is not NULL, so a NULL column leaves the
            ' box's current text in place instead of clearing it.
            If rst.EOF = False Then

                If IsDBNull(rst.Fields("RAGIONESOCIALE").Value) = False Then txtRAGIONESOCIALE.Text = rst.Fields("RAGIONESOCIALE").Value
                If IsDBNull(rst.Fields("CODICEFISCALE").Value) = False Then txtCODICEFISCALE.Text = rst.Fields("CODICEFISCALE").Value
                If IsDBNull(rst.Fields("RAGIONESOCIALE").Value) = False Then txtRAGIONESOCIALE.Text = rst.Fields("RAGIONESOCIALE").Value

                If IsDBNull(rst("NOME").Value) = False Then txtNome.Text = rst("NOME").Value
                If IsDBNull(rst("COGNOME").Value) = False Then txtCognome.Text = rst("COGNOME").Value

                If IsDBNull(rst.Fields("PARTITAIVA").Value) = False Then txtPARTITAIVA.Text = rst.Fields("PARTITAIVA").Value

                If IsDBNull(rst.Fields("CODEORI").Value) = False Then txtCODEORI.Text = rst.Fields("CODEORI").Value
                If IsDBNull(rst.Fields("INDIRIZZO").Value) = False Then txtINDIRIZZO.Text = rst.Fields("INDIRIZZO").Value
                If IsDBNull(rst.Fields("NUMEROCIVICO").Value) = False Then txtNUMEROCIVICO.Text = rst.Fields("NUMEROCIVICO").Value
                If IsDBNull(rst.Fields("CAP").Value) = False Then txtCAP.Text = rst.Fields("CAP").Value
                If IsDBNull(rst.Fields("COMUNE").Value) = False Then txtCOMUNE.Text = rst.Fields("COMUNE").Value
                If IsDBNull(rst.Fields("PROVINCIA").Value) = False Then txtPROVINCIA.Text = rst.Fields("PROVINCIA").Value
                If IsDBNull(rst.Fields("NAZIONE").Value) = False Then txtNAZIONE.Text = rst.Fields("NAZIONE").Value

                If IsDBNull(rst.Fields("CODICEDESTINATARIOPA").Value) = False Then txtCodiceUffAmm.Text = rst.Fields("CODICEDESTINATARIOPA").Value

                If IsDBNull(rst.Fields("PEC").Value) = False Then TXTPec.Text = rst.Fields("PEC").Value

                If IsDBNull(rst.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) = False Then txtRIFERIMENTOAMMINISTRAZIONE.Text = rst.Fields("RIFERIMENTOAMMINISTRAZIONE").Value

                If IsDBNull(rst.Fields("INDIRIZZOSTABILE").Value) = False Then txtINDIRIZZOSTABILE.Text = rst.Fields("INDIRIZZOSTABILE").Value
                If IsDBNull(rst.Fields("NUMEROCIVICOSTABILE").Value) = False Then txtNUMEROCIVICOSTABILE.Text = rst.Fields("NUMEROCIVICOSTABILE").Value
                If IsDBNull(rst.Fields("CAPSTABILE").Value) = False Then txtCAPSTABILE.Text = rst.Fields("CAPSTABILE").Value
                If IsDBNull(rst.Fields("COMUNESTABILE").Value) = False Then txtCOMUNESTABILE.Text = rst.Fields("COMUNESTABILE").Value
                If IsDBNull(rst.Fields("PROVINCIASTABILE").Value) = False Then txtPROVINCIASTABILE.Text = rst.Fields("PROVINCIASTABILE").Value
                If IsDBNull(rst.Fields("NAZIONESTABILE").Value) = False Then txtNAZIONESTABILE.Text = rst.Fields("NAZIONESTABILE").Value
                If IsDBNull(rst.Fields("NAZIONERF").Value) = False Then txtNAZIONERF.Text = rst.Fields("NAZIONERF").Value
                If IsDBNull(rst.Fields("PARTITAIVARF").Value) = False Then txtPARTITAIVARF.Text = rst.Fields("PARTITAIVARF").Value

                If IsDBNull(rst.Fields("RAGIONESOCIALERF").Value) = False Then txtRAGIONESOCIALERF.Text = rst.Fields("RAGIONESOCIALERF").Value
                If IsDBNull(rst.Fields("NOMERF").Value) = False Then txtNOMERF.Text = rst.Fields("NOMERF").Value
                If IsDBNull(rst.Fields("COGNOMERF").Value) = False Then txtCOGNOMERF.Text = rst.Fields("COGNOMERF").Value

                ' The header number of the matched record is passed to VerificaSPCLiente as the
                ' customer code.
                CodiceCliente = rst.Fields("NTESTATA").Value

                VerificaSPCLiente(CodiceCliente)

            End If

            ' The close runs only after a query has been opened; if an exception occurs earlier,
            ' control goes straight to the handler.
            rst.Close()
            rst = Nothing

        Catch ex As Exception

            GestioneErroreNet(0, ex.Message, "txtRAGIONESOCIALE_ButtonClick", False)

        End Try

    End Sub
    Private Sub grRitenuteElimina_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles grRitenuteElimina.ButtonClick
        EliminaRigoRitenuta()
    End Sub
    ''' <summary>
    ''' Asks for confirmation with the second button as default, so pressing Enter answers No, then
    ''' removes the rows selected in the withholding grid.
    ''' </summary>
    Private Sub EliminaRigoRitenuta()

        Try
            If MsgBox("Confermi l'eliminazione?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.No Then
                Exit Sub
            End If

            grRitenuteView.DeleteSelectedRows()

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "lblElimina_Click", False)
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same confirm-then-delete steps for the pension-fund grid, with No as the default
    ''' answer.
    ''' </summary>
    Private Sub EliminaRigoCassap()

        Try
            If MsgBox("Confermi l'eliminazione?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.No Then
                Exit Sub
            End If

            grCassapView.DeleteSelectedRows()

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "lblElimina_Click", False)
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same confirm-then-delete steps for the discount grid, then recalculates the
    ''' document total, because discounts change it.
    ''' </summary>
    Private Sub EliminaRigoSconti()

        Try
            If MsgBox("Confermi l'eliminazione?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.No Then
                Exit Sub
            End If

            grScontiView.DeleteSelectedRows()
            CalcolaImportoTotaleDocumento()

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "lblElimina_Click", False)
        End Try

    End Sub


    ''' <summary>
    ''' Follows the same confirm-then-delete steps for the transport-document grid, with no
    ''' recalculation afterwards.
    ''' </summary>
    Private Sub EliminaRigoDDT()

        Try
            If MsgBox("Confermi l'eliminazione?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.No Then
                Exit Sub
            End If

            grDDTView.DeleteSelectedRows()

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "lblElimina_Click", False)
        End Try

    End Sub


    Private Sub grRitenuteView_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles grRitenuteView.CellValueChanged
        Try

            ' An edit in column 0 always triggers a recalculation. An edit in column 1 triggers
            ' one only when the form is not loading and forcing is off, so manually entered values
            ' survive while forcing is checked.
            Select Case e.Column.AbsoluteIndex

                Case 0
                    CalcolaRitenutaRigo(True)

                Case 1
                    If Caricamento Then Exit Sub
                    If chkForzatura.Checked = True Then Exit Sub
                    CalcolaRitenutaRigo(True)

            End Select


        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "grRitenuteView_CellValueChanged", False)
        End Try
    End Sub

    Private Sub grCassapView_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles grCassapView.CellValueChanged
        Try
            ' Commits the open editor and the current row to the data source, so the row read
            ' below already holds the new value.
            grCassapView.PostEditor()

            grCassapView.UpdateCurrentRow()


            Select Case e.Column.AbsoluteIndex

                ' When the rate in column 1 changes and forcing is off, the base is the sum of
                ' PREZZOTOTALE over this header's lines for the company, excluding nature N1. For
                ' example, lines of 1000 and 200 with a rate of 4 give column 3 = 1200 and column
                ' 2 = 48, both formatted to two decimals.
                Case 1

                    If chkForzatura.Checked = True Then Exit Sub

                    Dim ImponibileNoIVA As Decimal = 0
                    Dim TotaleV As Decimal = 0

                    Dim Rs As New ADODB.Recordset
                    Rs.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NATURA<>'N1'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    Do While Not Rs.EOF
                        TotaleV = TotaleV + Rs("PREZZOTOTALE").Value
                        Rs.MoveNext()
                    Loop

                    Rs.Close()
                    Rs = Nothing

                    Dim R As DataRow
                    Dim rView As DataRowView

                    rView = CType(grCassapView.GetRow(e.RowHandle), DataRowView)

                    If rView Is Nothing Then Exit Sub

                    R = rView.Row
                    If R Is Nothing Then Exit Sub

                    R.BeginEdit()
                    ' FormatNumber follows the current regional format, so the cells hold
                    ' formatted text. If the rate is empty, NULL or not numeric, only the base is
                    ' written and column 2 keeps its old value.
                    R(3) = FormatNumber(TotaleV, 2)
                    If IsDBNull(R(1)) = False Then
                        If Len(R(1)) > 0 Then
                            If IsNumeric(R(1)) Then
                                R(2) = FormatNumber(TotaleV * (CDec(R(1)) / 100), 2)
                            End If
                        End If
                    End If
                    R.EndEdit()

            End Select

            ' This runs after an edit in any column, not only column 1: it rebuilds the summary
            ' first, then the withholding, then the total, since each step reads what the previous
            ' one produced.
            CaricaCastelletto()
            CalcolaRitenuta()
            CalcolaImportoTotaleDocumento()

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "grRitenuteView_CellValueChanged", False)

        End Try
    End Sub


    Private Sub cmdEliminagrCassap_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles cmdEliminagrCassap.ButtonClick
        EliminaRigoCassap()
    End Sub

    Private Sub grSconticmbElimina_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles grSconticmbElimina.ButtonClick
        EliminaRigoSconti()
    End Sub


    Private Sub grScontiView_CellValueChanging(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles grScontiView.CellValueChanging


    End Sub
    ''' <summary>
    ''' Columns 1 and 2 of a discount row exclude each other: editing one resets the other to
    ''' "0,00", a literal that uses a comma as the decimal separator. The summary grid is then
    ''' totalled and the result passed to CalcolaScontiScalare.
    ''' </summary>
    Private Sub grScontiView_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles grScontiView.CellValueChanged

        Try
            grScontiView.PostEditor()
            grScontiView.UpdateCurrentRow()

            Select Case e.Column.AbsoluteIndex

                Case 1

                    Dim R As DataRow
                    Dim rView As DataRowView
                    rView = CType(grScontiView.GetRow(e.RowHandle), DataRowView)
                    If Not rView Is Nothing Then
                        R = rView.Row
                        If Not R Is Nothing Then
                            R.BeginEdit()
                            R(2) = "0,00"
                            R.EndEdit()
                        End If
                    End If

                    Dim RigoI As Integer

                    Dim Imponibile, Imposta As Decimal
                    Dim ImponibileTotale As Decimal

                    Imponibile = 0
                    Imposta = 0

                    ' Adds up taxable amounts (column 4) and tax (column 5) across every summary
                    ' row, skipping empty or non-numeric cells; 1000 taxable plus 220 tax gives
                    ' 1220.
                    For RigoI = 0 To grRiepilogobsView.RowCount - 1
                        rView = grRiepilogobsView.GetRow(RigoI)
                        R = rView.Row
                        If Len(R(4)) > 0 Then
                            If IsNumeric(R(4)) Then
                                Imponibile = Imponibile + CDec(R(4))
                            End If
                        End If
                        If Len(R(5)) > 0 Then
                            If IsNumeric(R(5)) Then
                                Imposta = Imposta + CDec(R(5))
                            End If
                        End If

                    Next

                    ImponibileTotale = Imponibile + Imposta

                    CalcolaScontiScalare(ImponibileTotale)

                ' Mirrors the column 1 case: it clears column 1 instead, then applies the same
                ' summary total.
                Case 2

                    Dim R As DataRow
                    Dim rView As DataRowView

                    rView = CType(grScontiView.GetRow(e.RowHandle), DataRowView)
                    If Not rView Is Nothing Then
                        R = rView.Row
                        If Not R Is Nothing Then
                            R.BeginEdit()
                            R(1) = "0,00"
                            R.EndEdit()
                        End If
                    End If

                    Dim RigoI As Integer

                    Dim Imponibile, Imposta As Decimal
                    Dim ImponibileTotale As Decimal

                    Imponibile = 0
                    Imposta = 0

                    For RigoI = 0 To grRiepilogobsView.RowCount - 1
                        rView = grRiepilogobsView.GetRow(RigoI)
                        R = rView.Row
                        If Len(R(4)) > 0 Then
                            If IsNumeric(R(4)) Then
                                Imponibile = Imponibile + CDec(R(4))
                            End If
                        End If

                        If Len(R(5)) > 0 Then
                            If IsNumeric(R(5)) Then
                                Imposta = Imposta + CDec(R(5))
                            End If
                        End If

                    Next
                    ImponibileTotale = Imponibile + Imposta

                    CalcolaScontiScalare(ImponibileTotale)

            End Select

            ' Recalculates the document total after any discount cell change, including columns
            ' with no case of their own.
            CalcolaImportoTotaleDocumento()

        Catch ex As Exception

            GestioneErroreNet(0, ex.Message, "grScontiView_CellValueChanging", False)

        End Try
    End Sub

    Private Sub grDDTcmdElimina_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles grDDTcmdElimina.ButtonClick
        EliminaRigoDDT()
    End Sub


    Private Sub grLineeControl_Click(sender As Object, e As EventArgs) Handles grLineeControl.Click

    End Sub

    ''' <summary>
    ''' Double-clicking the lines grid opens the selected line for editing.
    ''' </summary>
    Private Sub grLineeControl_DoubleClick(sender As Object, e As EventArgs) Handles grLineeControl.DoubleClick
        ModificaLinea()
    End Sub

    ''' <summary>
    ''' Shows the MDESTRO menu only for a right-click on a data cell, so clicks on headers or empty
    ''' space do nothing. The point is converted to screen coordinates through the grid control, so
    ''' the menu opens at the mouse position.
    ''' </summary>
    Private Sub grLineeView_MouseDown(sender As Object, e As MouseEventArgs) Handles grLineeView.MouseDown

        Dim viewgrLinee As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        If e.Button = MouseButtons.Right Then
            If viewgrLinee.CalcHitInfo(e.Location).HitTest = DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitTest.RowCell Then
                MDESTRO.ShowPopup(grLineeControl.PointToScreen(e.Location))
            End If
        End If
    End Sub

End Class
