Imports ADODB

''' <summary>
''' "Manutenzione numeratori": the last number issued by the company in each year (NUMERATORI), which
''' the invoice form continues from; the user corrects it here.
''' </summary>
Public Class frmNumeratori
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows cannot be added or deleted, so only years already in NUMERATORI can be changed here.
    ''' </summary>
    Friend WithEvents GridNumeratori As New DataGridView With {.Name = "GridNumeratori", .Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Friend WithEvents cmdSalva As New Button With {.Name = "cmdSalva", .Text = "Salva", .Dock = DockStyle.Bottom}
    Private ReadOnly Numeratori As New DataTable

    Public Sub New()
        Text = "Numeratori"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(320, 260)
        Controls.Add(GridNumeratori)
        Controls.Add(cmdSalva)
        ' Read-only because the year is the key cmdSalva uses to find each row again.
        Numeratori.Columns.Add("Anno", GetType(String)).ReadOnly = True
        ' A cleared cell holds DBNull, which cmdSalva saves as 0.
        Numeratori.Columns.Add("Ultimo numero emesso", GetType(Long))
    End Sub

    Private Sub frmNumeratori_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            For Each R As DataRow In TabellaParametri("SELECT * FROM NUMERATORI WHERE CODICEAZ=? ORDER BY ANNO DESC", CodAnaAzienda).Rows
                ' Newest year first; a NULL last number shows as 0.
                Numeratori.Rows.Add(R("ANNO"), If(IsDBNull(R("ULTIMONREMESSO")), 0, R("ULTIMONREMESSO")))
            Next
            GridNumeratori.DataSource = Numeratori
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "frmNumeratori_Load", False)
        End Try
    End Sub

    Private Sub cmdSalva_Click(sender As Object, e As EventArgs) Handles cmdSalva.Click
        Try
            ' Commits the cell being edited, so a value still in the editor is saved too.
            GridNumeratori.EndEdit()
            For Each R As DataRow In Numeratori.Rows
                Dim Cmd As New ADODB.Command
                Cmd.ActiveConnection = Base
                Cmd.CommandText = "SELECT * FROM NUMERATORI WHERE CODICEAZ=? AND ANNO=?"
                ' The size is kept at least 1, so an empty company code still gives a sized text
                ' parameter.
                Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(CodAnaAzienda)), CodAnaAzienda))
                Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(CStr(R("Anno")))), CStr(R("Anno"))))
                Dim Rs As New ADODB.Recordset
                Rs.Open(Cmd, , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                ' A year removed from the table in the meantime is skipped without notice.
                If Not Rs.EOF Then
                    ' R(1) is the second column, the last number issued.
                    Rs.Fields("ULTIMONREMESSO").Value = If(IsDBNull(R(1)), 0, CLng(R(1)))
                    Rs.Update()
                End If
                Rs.Close()
            Next
            ' Reached only when every row is saved; an error leaves the earlier rows saved and the
            ' form open.
            Close()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "frmNumeratori_Salva", False)
        End Try
    End Sub
End Class
