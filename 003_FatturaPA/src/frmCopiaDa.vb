Imports ADODB

''' <summary>
''' "Copia da": a new invoice copied from one of the company's issued invoices (all its rows, under a
''' new header number from NumeraTestata, dated today, with no number and no send progressive yet),
''' opened in the invoice form to be completed.
''' </summary>
Public Class frmCopiaDa
    Inherits System.Windows.Forms.Form

    ''' <summary>The tables of an invoice, by header number.</summary>
    Private Shared ReadOnly Tabelle As String() = {"T_DATIGENERALI", "T_CESSIONARIO", "T_DATIPAGAMENTO", "T_TRASPORTO", "R_DATIBENISERVIZI", "R_DATIRIEPILOGO", "R_ALTRIDATIGESTIONALI", "R_ARTICOLIFORNITORE", "R_CASSA_PREVIDENZIALE", "R_CONTRATTI", "R_CONVENZIONI", "R_DDT", "R_FATTURECOLLEGATE", "R_LINEADDT", "R_ORDINI", "R_RICEZIONI", "R_SCONTI", "R_SCONTIMAGGIORAZIONE"}

    ''' <summary>
    ''' Read-only, with single full-row selection, so CurrentRow identifies exactly one invoice to
    ''' copy.
    ''' </summary>
    Friend WithEvents GridFatture As New DataGridView With {.Name = "GridFatture", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Friend WithEvents cmdCopia As New Button With {.Name = "cmdCopia", .Text = "Copia", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Copia da"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(600, 360)
        Controls.Add(GridFatture)
        Controls.Add(cmdCopia)
    End Sub

    Private Sub frmCopiaDa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim Lista As New DataTable
            Lista.Columns.Add("NTESTATA", GetType(Long))
            For Each C In {"Tipo", "Numero", "Data", "Cessionario", "Totale"}
                Lista.Columns.Add(C)
            Next
            ' Only the company's issued invoices (TIPOAV='V'), newest header number first; the
            ' LEFT JOIN keeps invoices without a customer row, shown with an empty name.
            For Each R As DataRow In TabellaParametri("SELECT T_DATIGENERALI.NTESTATA, T_DATIGENERALI.TIPODOC, T_DATIGENERALI.NUMERO, T_DATIGENERALI.DATA, T_CESSIONARIO.RAGIONESOCIALE, T_DATIGENERALI.IMPORTOTOTALEDOCUMENTO FROM T_DATIGENERALI LEFT JOIN T_CESSIONARIO ON T_CESSIONARIO.CODICEAZ=T_DATIGENERALI.CODICEAZ AND T_CESSIONARIO.NTESTATA=T_DATIGENERALI.NTESTATA WHERE T_DATIGENERALI.CODICEAZ=? AND T_DATIGENERALI.TIPOAV='V' ORDER BY T_DATIGENERALI.NTESTATA DESC", CodAnaAzienda).Rows
                Lista.Rows.Add(R(0), R(1), R(2), R(3), R(4), R(5))
            Next
            GridFatture.DataSource = Lista
            ' NTESTATA stays in the data for cmdCopia_Click but is hidden from the user.
            GridFatture.Columns("NTESTATA").Visible = False
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "frmCopiaDa_Load", False)
        End Try
    End Sub

    Private Sub GridFatture_DoubleClick(sender As Object, e As EventArgs) Handles GridFatture.DoubleClick
        ' A double-click copies the selected invoice at once.
        cmdCopia.PerformClick()
    End Sub

    Private Sub cmdCopia_Click(sender As Object, e As EventArgs) Handles cmdCopia.Click
        Try
            If GridFatture.CurrentRow Is Nothing Then
                MsgBox("Nessuna fattura selezionata", MsgBoxStyle.Information, "Controllo:")
                Exit Sub
            End If
            Dim Origine As Long = CLng(GridFatture.CurrentRow.Cells("NTESTATA").Value)
            ' The new header number is obtained once, before any insert, and every copied table
            ' uses it.
            Dim Nuova As Long = NumeraTestata()
            For Each T As String In Tabelle
                Dim Righe As DataTable = TabellaParametri("SELECT * FROM " & T & " WHERE CODICEAZ=? AND NTESTATA=?", CodAnaAzienda, CInt(Origine))
                ' Tables with no rows for the source are skipped: an invoice without DDT adds
                ' nothing to R_DDT.
                If Righe.Rows.Count = 0 Then Continue For
                Dim Rs As New ADODB.Recordset
                ' "WHERE 1=0" opens an empty, updatable recordset with the table's columns, used
                ' only to append.
                Rs.Open(New ADODB.Command With {.ActiveConnection = Base, .CommandText = "SELECT * FROM " & T & " WHERE 1=0"}, , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                For Each R As DataRow In Righe.Rows
                    Rs.AddNew()
                    For Each C As DataColumn In Righe.Columns
                        ' Null source values are not written, so those fields get whatever the new
                        ' record holds by default.
                        If Not IsDBNull(R(C)) Then Rs.Fields(C.ColumnName).Value = R(C)
                    Next
                    ' NTESTATA is overwritten after the column copy, so the source number does not
                    ' survive.
                    Rs.Fields("NTESTATA").Value = Nuova
                    Select Case T
                        ' The header becomes a fresh invoice: an empty number, today's date both
                        ' as dd/MM/yyyy text and as DATAREALE, zero send progressive and
                        ' NTESTATAABACO, and COPIATO stamped with the current time.
                        Case "T_DATIGENERALI"
                            Rs.Fields("NUMERO").Value = ""
                            Rs.Fields("DATA").Value = Today.ToString("dd/MM/yyyy")
                            Rs.Fields("DATAREALE").Value = Today
                            Rs.Fields("PROGRESSIVOINVIO").Value = 0
                            Rs.Fields("NTESTATAABACO").Value = 0
                            Rs.Fields("COPIATO").Value = Now
                        Case "T_CESSIONARIO"
                            Rs.Fields("PROGRESSIVOINVIO").Value = 0
                    End Select
                    Rs.Update()
                Next
                Rs.Close()
            Next
            ' The copy opens in the invoice form under this form's owner; if an error occurs
            ' partway, the tables already copied keep their rows.
            Dim NewForm As New frmFatturadev
            NewForm.NTestata = Nuova
            NewForm.Show(Owner)
            Close()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "frmCopiaDa_Copia", False)
        End Try
    End Sub
End Class
