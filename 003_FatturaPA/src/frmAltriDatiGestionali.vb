' frmAltriDatiGestionali: other management data (AltriDatiGestionali) typed once and added to every
' line of an invoice (R_ALTRIDATIGESTIONALI), opened from the menu of the invoice lines.
Public Class frmAltriDatiGestionali
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents GrAltriControl As New DevExpress.XtraGrid.GridControl With {.Dock = DockStyle.Fill}
    Friend WithEvents GrAltriView As New DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cmdOK As New DevExpress.XtraEditors.SimpleButton With {.Text = "&OK", .Dock = DockStyle.Bottom}
    Friend WithEvents cmdCancel As New DevExpress.XtraEditors.SimpleButton With {.Text = "&Annulla", .Dock = DockStyle.Bottom}

    ''' <summary>
    ''' Header number of the invoice whose lines receive the data; it must be set through
    ''' ImpostaTestata before OK, otherwise it stays 0 and no line matches.
    ''' </summary>
    Private NTestata As Long
    ''' <summary>
    ''' Every column is text and bears the name of the R_ALTRIDATIGESTIONALI field it is copied to
    ''' in cmdOK_Click, so renaming one breaks the copy.
    ''' </summary>
    Private ReadOnly Dati As New DataTable("R_altriDatiGestionali")

    Public Sub New()
        Text = "Altri dati gestionali (doppio click per aggiungere una riga)"
        Size = New Size(700, 300)
        StartPosition = FormStartPosition.CenterParent
        For Each c In {"TIPODATO", "RIFERIMENTOTESTO", "RIFERIMENTONUMERO", "RIFERIMENTODATA"}
            Dati.Columns.Add(c, GetType(String))
        Next
        GrAltriControl.MainView = GrAltriView
        GrAltriView.GridControl = GrAltriControl
        GrAltriControl.DataSource = Dati
        Controls.Add(GrAltriControl)
        Controls.Add(cmdCancel)
        Controls.Add(cmdOK)
    End Sub

    Public Sub ImpostaTestata(ByVal NTestata As Long)
        Me.NTestata = NTestata
    End Sub

    Private Sub GrAltriControl_DoubleClick(sender As Object, e As EventArgs) Handles GrAltriControl.DoubleClick
        GrAltriView.AddNewRow()
    End Sub

    Private Sub GrAltriControl_EditorKeyPress(sender As Object, e As KeyPressEventArgs) Handles GrAltriControl.EditorKeyPress
        ' A typed "." becomes ",", in any column, so "12.5" is entered as "12,5".
        If e.KeyChar = "." Then e.KeyChar = ","
    End Sub

    ''' <summary>Appends the rows typed to the other data of each line of the invoice.</summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Try
            ' These calls push the value still in the cell editor into Dati; without them the last
            ' cell typed before pressing OK would be missing.
            GrAltriView.PostEditor()
            GrAltriView.UpdateCurrentRow()
            ' Collects the NRIGO of every line of the invoice for this company.
            Dim cmd As New ADODB.Command With {.ActiveConnection = Base, .CommandText = "SELECT NRIGO FROM R_DATIBENISERVIZI WHERE NTESTATA=? AND CODICEAZ=?"}
            cmd.Parameters.Append(cmd.CreateParameter("NTESTATA", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, NTestata))
            cmd.Parameters.Append(cmd.CreateParameter("CODICEAZ", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 6, CodAnaAzienda))
            Dim rs As New ADODB.Recordset
            rs.Open(cmd, Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Dim Linee As New List(Of Long)
            Do Until rs.EOF
                Linee.Add(CLng(rs.Fields(0).Value))
                rs.MoveNext()
            Loop
            rs.Close()
            ' The same command and its two parameters are reused for the other-data table.
            cmd.CommandText = "SELECT * FROM R_ALTRIDATIGESTIONALI WHERE NTESTATA=? AND CODICEAZ=?"
            rs = New ADODB.Recordset
            rs.Open(cmd, Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            ' NRigo starts from the highest NRIGO already stored for the invoice, so new rows
            ' continue after it: with rows 1 to 4 present, the first new one is 5.
            Dim NRigo As Long = 0
            Do Until rs.EOF
                If Not IsDBNull(rs.Fields("NRIGO").Value) Then NRigo = Math.Max(NRigo, CLng(rs.Fields("NRIGO").Value))
                rs.MoveNext()
            Loop
            ' Each line gets each valid typed row: 3 lines and 2 rows make 6 records, numbered 5
            ' to 10, each with NRIGOPRINCIPALE set to its line.
            For Each Linea In Linee
                For Each r As DataRow In Dati.Rows
                    ' Deleted grid rows and rows with an empty TIPODATO are skipped and use no
                    ' number.
                    If r.RowState = DataRowState.Deleted OrElse Len(r("TIPODATO") & "") = 0 Then Continue For
                    NRigo += 1
                    rs.AddNew()
                    rs.Fields("CODICEAZ").Value = CodAnaAzienda
                    rs.Fields("NTESTATA").Value = NTestata
                    rs.Fields("NRIGO").Value = NRigo
                    rs.Fields("NRIGOPRINCIPALE").Value = Linea
                    For Each c As DataColumn In Dati.Columns
                        ' Concatenating with "" writes a null cell as an empty string.
                        rs.Fields(c.ColumnName).Value = r(c) & ""
                    Next
                    rs.Update()
                Next
            Next
            rs.Close()
            ' The form closes only when every insert succeeded; after an error it stays open, and
            ' the records already added stay in the table.
            Close()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "frmAltriDatiGestionali", False)
        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Close()
    End Sub
End Class
