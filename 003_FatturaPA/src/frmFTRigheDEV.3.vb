' Handles the sub-grids of an invoice line: it loads the other-management-data rows, deletes rows
' when the delete button in the supplier, discount or other-data grid is clicked, remaps typed
' periods, and closes the form through OK or Cancel. Loading reads the form's connection string
' plus the Ntestata, NrigoPrincipale and CodAnaAzienda values set elsewhere in the class. Each
' mouse-up handler follows the same path: hit-test the click, check the delete column, convert the
' point with GetCellPoint, then test it against the editor's buttons. Both OK and the Yes answer
' to Cancel run ControllaDati before Salva and MemorizzaDatiRiepilogo.
Imports ADODB.OleDb
Imports OleDb = ADODB.OleDb
Imports DevExpress.XtraEditors.Drawing
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Partial Public Class frmFTRigheDEV
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Binds the other-data grid to the R_altriDatiGestionali rows of the current header, main line
    ''' and company. DataMember names the filled table inside the DataSet so the grid shows that
    ''' table. Errors go to GestioneErroreNet and are not rethrown, so the grid may stay unbound.
    ''' </summary>
    Private Sub CaricaR_altriDatiGestionali()
        Dim dbConn As New OleDBConnection
        Try
            Dim dbAdoDA As New OleDbDataAdapter
            Dim dbAdoCB As New OleDbCommandBuilder
            Dim dbAdoDS As New DataSet
            dbConn.ConnectionString = StrConnessione
            dbConn.Open()
            Dim CommSel As New OleDb.OleDbCommand
            CommSel.Connection = dbConn
            CommSel.CommandText = "SELECT TIPODATO, RIFERIMENTOTESTO, RIFERIMENTONUMERO, RIFERIMENTODATA FROM R_altriDatiGestionali WHERE NTESTATA=" & Ntestata & " AND CODICEAZ=? AND NRIGOPRINCIPALE=" & NrigoPrincipale & ""
            ' OleDb parameters are matched by position, so this value fills the single "?"
            ' placeholder whatever name is passed.
            CommSel.Parameters.AddWithValue("?", CodAnaAzienda)
            dbAdoDA.SelectCommand = CommSel
            dbAdoCB = New OleDbCommandBuilder(dbAdoDA)
            ' The connection is already open, so Fill leaves it open. It is closed here and again
            ' in Finally, where closing an already closed connection has no effect.
            dbAdoDA.Fill(dbAdoDS, "R_altriDatiGestionali")
            GrAltriControl.DataMember = "R_altriDatiGestionali"
            GrAltriControl.DataSource = dbAdoDS
            dbConn.Close()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CaricaR_altriDatiGestionali", False)
        Finally
            dbConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The editor's button click and a mouse-up on that button in GrAltriControl both end in
    ''' EliminaAltri.
    ''' </summary>
    Private Sub grAltricmbElimina_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles grAltricmbElimina.ButtonClick
        EliminaAltri()
    End Sub
    Private Sub GrAltriControl_EditorKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GrAltriControl.EditorKeyPress

        Try

            ' A typed period becomes a comma, so the keypad dot enters the decimal separator of
            ' the Italian locale. The free-text columns keep the period.
            If e.KeyChar = "." AndAlso Not {"TIPODATO", "RIFERIMENTOTESTO"}.Contains(GrAltriView.FocusedColumn.FieldName) Then
                e.KeyChar = ","
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Removes the selected rows from the grid's bound data only; nothing is written to the
    ''' database here, and any exception is ignored.
    ''' </summary>
    Private Sub EliminaAltri()
        Try
            GrAltriView.DeleteSelectedRows()
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Deletes a supplier row only when the click lands on a button of the editor in the column at
    ''' absolute index 2. Clicks elsewhere, or any exception, do nothing.
    ''' </summary>
    Private Sub grFornitoreControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grFornitoreControl.MouseUp
        Try
            Dim View As GridViewInfo = TryCast(grFornitoreView.GetViewInfo(), GridViewInfo)
            Dim hi As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = grFornitoreView.CalcHitInfo(e.Location)
            Dim cellInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo = View.GetGridCellInfo(hi)
            If (Not cellInfo Is Nothing) AndAlso (Not cellInfo.Column Is Nothing) Then
                If cellInfo.Column.View Is Nothing Then
                    Return
                End If
                If cellInfo.Column.AbsoluteIndex = 2 Then
                    Dim cellPoint As Point = GetCellPoint(cellInfo, e.Location)
                    Dim vi As ButtonEditViewInfo = TryCast(cellInfo.ViewInfo, ButtonEditViewInfo)
                    ' ButtonInfoByPoint takes coordinates relative to the cell's value area, which
                    ' GetCellPoint supplies. It returns Nothing when the click misses every
                    ' button.
                    Dim args As EditorButtonObjectInfoArgs = vi.ButtonInfoByPoint(cellPoint)
                    If args IsNot Nothing Then
                        EliminaRigoFornitore()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Converts a grid-relative point into coordinates relative to the cell's value rectangle. For
    ''' example, a click at (150, 40) with CellValueRect at (120, 30) gives (30, 10). If the object
    ''' is not a GridCellInfo, the point is returned unchanged.
    ''' </summary>
    Protected Function GetCellPoint(ByVal cellInfo As Object, ByVal point As Point) As Point
        Try
            Dim cellInfoEx As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo = TryCast(cellInfo, DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo)
            If cellInfoEx IsNot Nothing Then
                point.Offset(-cellInfoEx.CellValueRect.X, -cellInfoEx.CellValueRect.Y)
            End If
            Return point
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Same hit-test as the supplier grid, but the delete column is at absolute index 3 and the
    ''' discount row is removed.
    ''' </summary>
    Private Sub grScontiControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grScontiControl.MouseUp
        Try
            Dim View As GridViewInfo = TryCast(grScontiView.GetViewInfo(), GridViewInfo)
            Dim hi As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = grScontiView.CalcHitInfo(e.Location)
            Dim cellInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo = View.GetGridCellInfo(hi)
            If (Not cellInfo Is Nothing) AndAlso (Not cellInfo.Column Is Nothing) Then
                If cellInfo.Column.View Is Nothing Then
                    Return
                End If
                If cellInfo.Column.AbsoluteIndex = 3 Then
                    Dim cellPoint As Point = GetCellPoint(cellInfo, e.Location)
                    Dim vi As ButtonEditViewInfo = TryCast(cellInfo.ViewInfo, ButtonEditViewInfo)
                    Dim args As EditorButtonObjectInfoArgs = vi.ButtonInfoByPoint(cellPoint)
                    If args IsNot Nothing Then
                        EliminaRigoSconti()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same hit-test again, with the delete column at absolute index 4 and the action EliminaAltri.
    ''' </summary>
    Private Sub GrAltriControl_MouseUp(sender As Object, e As MouseEventArgs) Handles GrAltriControl.MouseUp
        Try
            Dim View As GridViewInfo = TryCast(GrAltriView.GetViewInfo(), GridViewInfo)
            Dim hi As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = GrAltriView.CalcHitInfo(e.Location)
            Dim cellInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo = View.GetGridCellInfo(hi)
            If (Not cellInfo Is Nothing) AndAlso (Not cellInfo.Column Is Nothing) Then
                If cellInfo.Column.View Is Nothing Then
                    Return
                End If
                If cellInfo.Column.AbsoluteIndex = 4 Then
                    Dim cellPoint As Point = GetCellPoint(cellInfo, e.Location)
                    Dim vi As ButtonEditViewInfo = TryCast(cellInfo.ViewInfo, ButtonEditViewInfo)
                    Dim args As EditorButtonObjectInfoArgs = vi.ButtonInfoByPoint(cellPoint)
                    If args IsNot Nothing Then
                        EliminaAltri()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        ' When validation fails, nothing is saved and the form stays open so the user can correct
        ' the data.
        If ControllaDati() = True Then
            ' Salva runs before MemorizzaDatiRiepilogo, so the summary is stored after the save.
            Salva()
            MemorizzaDatiRiepilogo()
            Me.Close()
            Me.Dispose()
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click

        ' Yes saves as OK does, No closes without saving, and Cancel or dismissing the box keeps
        ' the edits.
        Select Case MsgBox("Salvare prima di uscire?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, Me.Text)
            Case MsgBoxResult.No
                Me.Close()
                Me.Dispose()
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case MsgBoxResult.Yes
                ' This path saves and updates the summary, as the OK button does.
                If ControllaDati() = True Then
                    Salva()
                    MemorizzaDatiRiepilogo()
                    Me.Close()
                    Me.Dispose()
                End If
            ' Covers Cancel and a dismissed message box: it sets DialogResult to Cancel without
            ' saving or disposing the form.
            Case Else
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End Select
    End Sub
End Class
