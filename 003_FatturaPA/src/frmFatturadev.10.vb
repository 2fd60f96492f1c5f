' Wires the invoice form's grids, tabs and menu to the form's calculation and row-deletion
' routines. Double-clicking an empty grid adds a row. A mouse-up on a grid cell is hit-tested
' against the cell editor's buttons and, on a hit, calls that grid's delete routine. Edits in the
' summary and payment grids, and tab switches, drive CaricaCastelletto,
' CalcolaImportoTotaleDocumento and ControlloPagamento. Most handlers catch and discard every
' exception, so a failure leaves the grid as it was and shows nothing.
Imports System.Web.Services
Imports Chilkat
Imports System.Drawing
Imports Newtonsoft.Json
Imports System.DirectoryServices.AccountManagement
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraBars
Imports DevExpress.Utils
Imports DevExpress.XtraTabControl
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Partial Public Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm

#Region "griglie"
    ''' <summary>
    ''' Dispatches on the clicked item's caption text, so renaming the menu caption silently
    ''' disables the branch. Only the "Aggiungi altri dati gestionali" caption is handled.
    ''' </summary>
    Private Sub BarMenu_ItemClick(sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarMenu.ItemClick
        Try
            Select Case e.Item.Caption
                Case "Aggiungi altri dati gestionali"
                    ' A selection in grLineeView is required, but only NTestata is passed to the
                    ' dialog, not the selected rows themselves.
                    Dim rows As Integer() = grLineeView.GetSelectedRows()
                    If rows.Length = 0 Then Exit Sub
                    Using f As New frmAltriDatiGestionali
                        f.ImpostaTestata(NTestata)
                        f.ShowDialog()
                    End Using
            End Select
        Catch ex As Exception
            ' Unlike most handlers here, failures are reported through GestioneErroreNet with code
            ' 0 and the shown label, not swallowed.
            Call GestioneErroreNet(0, ex.Message, "UiCommandManager1_CommandClick", False)
        End Try
    End Sub
#End Region

#Region "castelletto iva"
    ''' <summary>
    ''' Recomputes the document total after every committed summary cell edit unless Semplificata is
    ''' set. In that case the total is recomputed when the "Dati Generali" tab is selected instead.
    ''' </summary>
    Private Sub grRiepilogobsView_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles grRiepilogobsView.CellValueChanged
        If Not Semplificata Then
            Call CalcolaImportoTotaleDocumento()
        End If
    End Sub

    ''' <summary>
    ''' Only for document types TD07 and TD08, columns 0 and 5 may not both hold a value. Example:
    ''' column 5 already holds "10" and the user types "22" into column 0, so the message appears.
    ''' Typing "0" or clearing the cell skips the check.
    ''' </summary>
    Private Sub grRiepilogobsView_CellValueChanging(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles grRiepilogobsView.CellValueChanging
        Try
            Select Case cmbTipoDoc.EditValue
                Case "TD07", "TD08"
                    ' While the value is still changing, drx holds the committed values, so the
                    ' other column is read before this edit is stored.
                    Dim row As DataRowView = CType(grRiepilogobsView.GetRow(e.RowHandle), DataRowView)
                    Dim drx As DataRow = row.Row
                    Select Case e.Column.AbsoluteIndex
                        Case 0
                            If e.Value <> "0" Then
                                If Len(e.Value) > 0 Then
                                    If Len(drx.Item(5)) > 0 Then
                                        If drx.Item(5) <> "0" Then
                                            MsgBox("Aliquota iva o imposta sono alternativi", vbInformation, "Controllo:")
                                            ' InvalidateRow only repaints the row. The typed value
                                            ' itself is not cancelled by this handler.
                                            grRiepilogobsView.InvalidateRow(e.RowHandle)
                                        End If
                                    End If
                                End If
                            End If
                        ' Mirror of the column 0 case, checking column 0 when column 5 is edited.
                        Case 5
                            If e.Value <> "0" Then
                                If Len(e.Value) > 0 Then
                                    If Len(drx.Item(0)) > 0 Then
                                        If drx.Item(0) <> "0" Then
                                            MsgBox("Aliquota iva o imposta sono alternativi", vbInformation, "Controllo:")
                                            grRiepilogobsView.InvalidateRow(e.RowHandle)
                                        End If
                                    End If
                                End If
                            End If
                    End Select
            End Select
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "pagamento"
    ''' <summary>
    ''' The payment grid's delete button goes through the same EliminaRigoPag call as the mouse-up
    ''' hit test further down.
    ''' </summary>
    Private Sub grPagamentocmbElimina_Click(sender As System.Object, e As System.EventArgs) Handles grPagamentocmbElimina.ButtonClick
        EliminaRigoPag()
    End Sub

    Private Sub gridPagamentoView_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles gridPagamentoView.CellValueChanged
        Try
            ' Posting the editor and updating the current row first pushes the new value into the
            ' DataRow, so the reads of dr below see it.
            gridPagamentoView.PostEditor()
            gridPagamentoView.UpdateCurrentRow()
            Dim Row As DataRowView = CType(gridPagamentoView.GetRow(e.RowHandle), DataRowView)
            ' GetRow yields no DataRowView for a handle without a data row behind it, and the
            ' handler then does nothing.
            If Row Is Nothing Then Exit Sub
            Dim dr As DataRow = Row.Row
            Select Case e.Column.AbsoluteIndex
                Case 0
                    ' Any change in column 0 runs ControlloPagamento with the new value and the
                    ' row handle.
                    Call ControlloPagamento(e.Value, e.RowHandle)
                Case 2
                    ' In column 2, ControlloPagamento runs only while IMPORTOPAG is DBNull or
                    ' empty. Once an amount is present, editing this column leaves the row alone.
                    Dim ImpostaFocus As Boolean = True
                    If Not IsDBNull(dr.Item("IMPORTOPAG")) Then
                        If Len(dr.Item("IMPORTOPAG")) > 0 Then
                            ImpostaFocus = False
                        End If
                    End If
                    If ImpostaFocus Then
                        Call ControlloPagamento(e.Value, e.RowHandle)
                    End If
                ' Column 17's value is subtracted from IMPORTOPAG. A missing, empty or non-numeric
                ' value leaves Val at 0, so nothing is subtracted.
                Case 17
                    Dim Val As Decimal
                    If Not IsNothing(e.Value) Then
                        If Len(e.Value) > 0 Then
                            If IsNumeric(e.Value) Then
                                Val = CDec(e.Value)
                            End If
                        End If
                    End If
                    dr.BeginEdit()
                    ' Example: IMPORTOPAG 1000 and 150 entered gives 850. Changing the cell
                    ' afterwards to 200 subtracts again from the current amount, giving 650. If
                    ' IMPORTOPAG is DBNull, CDec throws and the catch leaves the row unchanged.
                    dr.Item("IMPORTOPAG") = CDec(dr.Item("IMPORTOPAG")) - Val
                    dr.EndEdit()
                Case Else
            End Select
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "pagine"
    ''' <summary>
    ''' Dispatches on the selected tab's caption text, so the cases depend on those exact strings.
    ''' </summary>
    Private Sub tabFattura_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles tabFattura.SelectedIndexChanged
        Dim Tab As String
        Try
            Tab = tabFattura.SelectedTab.Text
            Select Case Tab
                Case "Dati Generali"
                    ' This complements the summary grid handler: with Semplificata set, the total
                    ' is refreshed here rather than on each cell edit.
                    If Semplificata = True Then
                        Call CalcolaImportoTotaleDocumento()
                    End If
                Case "Dati beni e servizi"
                    Call CaricaCastelletto()
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs when the inner UiTabBS changes, but tests the outer tabFattura's index. It acts only
    ''' when the second outer page is showing.
    ''' </summary>
    Private Sub UiTabBS_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles UiTabBS.SelectedIndexChanged
        Select Case tabFattura.SelectedIndex
            Case 1
                ' With chkForzatura checked, both steps are skipped and the current summary and
                ' total stay as they are. Otherwise the summary is reloaded and the total
                ' recomputed, in that order.
                If chkForzatura.Checked Then
                Else
                    Call CaricaCastelletto()
                    Call CalcolaImportoTotaleDocumento()
                End If
        End Select

    End Sub
#End Region

    Private Sub txtRAGIONESOCIALE_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles txtRAGIONESOCIALE.EditValueChanged

    End Sub

#Region "Ritenuta"
    ''' <summary>
    ''' A double-click anywhere on the control appends a new row. The hint text supplied by the
    ''' tooltip handler below describes this gesture.
    ''' </summary>
    Private Sub grRitenuteControl_DoubleClick(sender As Object, e As System.EventArgs) Handles grRitenuteControl.DoubleClick
        Try
            grRitenuteView.AddNewRow()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub grScontiControl_Click(sender As Object, e As System.EventArgs) Handles grScontiControl.Click

    End Sub

    Private Sub grScontiControl_DoubleClick(sender As Object, e As System.EventArgs) Handles grScontiControl.DoubleClick
        Try
            grScontiView.AddNewRow()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps the mouse position to a grid cell. For column 4 only, it converts the position to
    ''' cell-relative coordinates and asks the button editor which button lies under it. Any button
    ''' hit deletes the withholding row, and a click beside the buttons does nothing.
    ''' </summary>
    Private Sub grRitenuteView_MouseUp(sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grRitenuteView.MouseUp
        Try
            Dim viewInfo As GridViewInfo = TryCast(grRitenuteView.GetViewInfo(), GridViewInfo)
            Dim hitInfo As GridHitInfo = grRitenuteView.CalcHitInfo(e.Location)
            Dim cellInfo As GridCellInfo = viewInfo.GetGridCellInfo(hitInfo)
            If cellInfo IsNot Nothing AndAlso cellInfo.Column IsNot Nothing Then
                If cellInfo.Column.View IsNot Nothing Then
                    If cellInfo.Column.AbsoluteIndex = 4 Then
                        Dim buttonPoint As Point = GetCellPoint(cellInfo, e.Location)

                        Dim buttonEditViewInfo As ButtonEditViewInfo = TryCast(cellInfo.ViewInfo, ButtonEditViewInfo)
                        Dim buttonArgs As DevExpress.XtraEditors.Drawing.EditorButtonObjectInfoArgs = buttonEditViewInfo.ButtonInfoByPoint(buttonPoint)
                        If Not buttonArgs Is Nothing Then
                            EliminaRigoRitenuta()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Converts a grid-relative point into coordinates relative to the cell's value area by
    ''' subtracting its origin. Example: a click at (210,45) in a cell whose CellValueRect starts at
    ''' (200,40) becomes (10,5). Point is a structure passed by value, so the caller's point is
    ''' unchanged. An argument that is not a GridCellInfo comes back as given.
    ''' </summary>
    Protected Function GetCellPoint(cellInfo As Object, point As Point) As Point
        Try
            Dim ci As GridCellInfo = TryCast(cellInfo, GridCellInfo)
            If ci IsNot Nothing Then
                point.Offset(-ci.CellValueRect.X, -ci.CellValueRect.Y)
            End If
            Return point
        Catch ex As Exception

        End Try
    End Function
#End Region

#Region "ddt"
    Private Sub grDDTControl_DoubleClick(sender As System.Object, e As System.EventArgs) Handles grDDTControl.DoubleClick
        Try
            grDDTView.AddNewRow()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Castelletto"
    Private Sub grRiepilogobsControl_DoubleClick(sender As System.Object, e As System.EventArgs) Handles grRiepilogobsControl.DoubleClick
        Try
            grRiepilogobsView.AddNewRow()
        Catch ex As Exception
        End Try

    End Sub
#End Region

#Region "pagamento"
    Private Sub GridPagamentoControl_DoubleClick(sender As System.Object, e As System.EventArgs) Handles GridPagamentoControl.DoubleClick
        Try
            gridPagamentoView.AddNewRow()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "cassa"
    Private Sub grCassapControl_Click(sender As Object, e As System.EventArgs) Handles grCassapControl.Click

    End Sub

    ''' <summary>
    ''' Same hit-test pattern as the withholding grid, here on column 8, calling EliminaRigoCassap.
    ''' </summary>
    Private Sub grCassapControl_MouseUp(sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grCassapControl.MouseUp
        Try
            Dim viewInfo As GridViewInfo = TryCast(grCassapView.GetViewInfo(), GridViewInfo)
            Dim hitInfo As GridHitInfo = grCassapView.CalcHitInfo(e.Location)
            Dim cellInfo As GridCellInfo = viewInfo.GetGridCellInfo(hitInfo)
            If cellInfo IsNot Nothing AndAlso cellInfo.Column IsNot Nothing Then
                If cellInfo.Column.View IsNot Nothing Then
                    If cellInfo.Column.AbsoluteIndex = 8 Then
                        Dim buttonPoint As Point = GetCellPoint(cellInfo, e.Location)

                        Dim buttonEditViewInfo As ButtonEditViewInfo = TryCast(cellInfo.ViewInfo, ButtonEditViewInfo)
                        Dim buttonArgs As DevExpress.XtraEditors.Drawing.EditorButtonObjectInfoArgs = buttonEditViewInfo.ButtonInfoByPoint(buttonPoint)
                        If Not buttonArgs Is Nothing Then
                            EliminaRigoCassap()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Same hit-test pattern, but with no column filter. A button hit in any column of the discount
    ''' grid calls EliminaRigoSconti.
    ''' </summary>
    Private Sub grScontiControl_MouseUp(sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grScontiControl.MouseUp
        Try
            Dim viewInfo As GridViewInfo = TryCast(grScontiView.GetViewInfo(), GridViewInfo)
            Dim hitInfo As GridHitInfo = grScontiView.CalcHitInfo(e.Location)
            Dim cellInfo As GridCellInfo = viewInfo.GetGridCellInfo(hitInfo)
            If cellInfo IsNot Nothing AndAlso cellInfo.Column IsNot Nothing Then
                If cellInfo.Column.View IsNot Nothing Then

                    Dim buttonPoint As Point = GetCellPoint(cellInfo, e.Location)

                    Dim buttonEditViewInfo As ButtonEditViewInfo = TryCast(cellInfo.ViewInfo, ButtonEditViewInfo)
                    Dim buttonArgs As DevExpress.XtraEditors.Drawing.EditorButtonObjectInfoArgs = buttonEditViewInfo.ButtonInfoByPoint(buttonPoint)
                    If Not buttonArgs Is Nothing Then
                        EliminaRigoSconti()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub grDDTControl_Click(sender As Object, e As System.EventArgs) Handles grDDTControl.Click

    End Sub

    ''' <summary>
    ''' As with the discount grid, there is no column filter, so any editor button hit in the DDT
    ''' grid calls EliminaRigoDDT.
    ''' </summary>
    Private Sub grDDTControl_MouseUp(sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grDDTControl.MouseUp
        Try
            Dim viewInfo As GridViewInfo = TryCast(grDDTView.GetViewInfo(), GridViewInfo)
            Dim hitInfo As GridHitInfo = grDDTView.CalcHitInfo(e.Location)
            Dim cellInfo As GridCellInfo = viewInfo.GetGridCellInfo(hitInfo)
            If cellInfo IsNot Nothing AndAlso cellInfo.Column IsNot Nothing Then
                If cellInfo.Column.View IsNot Nothing Then

                    Dim buttonPoint As Point = GetCellPoint(cellInfo, e.Location)

                    Dim buttonEditViewInfo As ButtonEditViewInfo = TryCast(cellInfo.ViewInfo, ButtonEditViewInfo)
                    Dim buttonArgs As DevExpress.XtraEditors.Drawing.EditorButtonObjectInfoArgs = buttonEditViewInfo.ButtonInfoByPoint(buttonPoint)
                    If Not buttonArgs Is Nothing Then
                        EliminaRigoDDT()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub GridPagamentoControl_Click(sender As Object, e As System.EventArgs) Handles GridPagamentoControl.Click

    End Sub

    ''' <summary>
    ''' Same hit-test pattern on payment column 22, reaching the same EliminaRigoPag as the
    ''' repository button click handler.
    ''' </summary>
    Private Sub GridPagamentoControl_MouseUp(sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridPagamentoControl.MouseUp
        Try
            Dim viewInfo As GridViewInfo = TryCast(gridPagamentoView.GetViewInfo(), GridViewInfo)
            Dim hitInfo As GridHitInfo = gridPagamentoView.CalcHitInfo(e.Location)
            Dim cellInfo As GridCellInfo = viewInfo.GetGridCellInfo(hitInfo)
            If cellInfo IsNot Nothing AndAlso cellInfo.Column IsNot Nothing Then
                If cellInfo.Column.View IsNot Nothing Then
                    If cellInfo.Column.AbsoluteIndex = 22 Then
                        Dim buttonPoint As Point = GetCellPoint(cellInfo, e.Location)

                        Dim buttonEditViewInfo As ButtonEditViewInfo = TryCast(cellInfo.ViewInfo, ButtonEditViewInfo)
                        Dim buttonArgs As DevExpress.XtraEditors.Drawing.EditorButtonObjectInfoArgs = buttonEditViewInfo.ButtonInfoByPoint(buttonPoint)
                        If Not buttonArgs Is Nothing Then
                            EliminaRigoPag()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Toggling chkForzaturatotdoc recomputes the total at once, without waiting for a tab change
    ''' or cell edit.
    ''' </summary>
    Private Sub chkForzaturatotdoc_Click(sender As System.Object, e As System.EventArgs) Handles chkForzaturatotdoc.Click
        Call CalcolaImportoTotaleDocumento()
    End Sub

    Private Sub grRitenuteControl_Click(sender As Object, e As System.EventArgs) Handles grRitenuteControl.Click

    End Sub

    Private Sub grRitenuteView_FilterPopupExcelPrepareTemplate(sender As Object, e As DevExpress.XtraGrid.Views.Grid.FilterPopupExcelPrepareTemplateEventArgs) Handles grRitenuteView.FilterPopupExcelPrepareTemplate

    End Sub

    ''' <summary>
    ''' Replaces a typed period with a comma before the cell editor receives the key, so a period
    ''' typed as the decimal separator arrives as a comma. The same substitution is repeated for the
    ''' cassa, discount, summary and payment grids below.
    ''' </summary>
    Private Sub grRitenuteControl_EditorKeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles grRitenuteControl.EditorKeyPress
        Try
            If e.KeyChar = "." Then
                e.KeyChar = ","
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same period-to-comma substitution for the cassa grid editors.
    ''' </summary>
    Private Sub grCassapControl_EditorKeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles grCassapControl.EditorKeyPress
        Try
            If e.KeyChar = "." Then
                e.KeyChar = ","
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same period-to-comma substitution for the discount grid editors.
    ''' </summary>
    Private Sub grScontiControl_EditorKeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles grScontiControl.EditorKeyPress
        Try
            If e.KeyChar = "." Then
                e.KeyChar = ","
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub grRiepilogobsControl_Click(sender As Object, e As System.EventArgs) Handles grRiepilogobsControl.Click

    End Sub

    ''' <summary>
    ''' Same period-to-comma substitution for the summary grid editors, whose values feed the column
    ''' 0 and 5 checks above.
    ''' </summary>
    Private Sub grRiepilogobsControl_EditorKeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles grRiepilogobsControl.EditorKeyPress
        Try
            If e.KeyChar = "." Then
                e.KeyChar = ","
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same period-to-comma substitution for the payment grid editors, including the amount columns
    ''' read by the value-changed handler.
    ''' </summary>
    Private Sub GridPagamentoControl_EditorKeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles GridPagamentoControl.EditorKeyPress
        Try
            If e.KeyChar = "." Then
                e.KeyChar = ","
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Supplies the same double-click hint for whichever control the tooltip controller queries,
    ''' with the sender as the tooltip's object key.
    ''' </summary>
    Private Sub ToolTipControllerNuovo_GetActiveObjectInfo(sender As Object, e As ToolTipControllerGetActiveObjectInfoEventArgs)
        Dim info As ToolTipControlInfo = Nothing
        Dim text As String = "Doppio click per aggiungere una nuova linea"
        info = New ToolTipControlInfo(sender, text)
        If info IsNot Nothing Then
            e.Info = info
        End If
    End Sub


End Class
