' ListeCorpoDEV: the list of one kind of document the invoice refers to (orders R_ORDINI, contracts
' R_CONTRATTI, agreements R_CONVENZIONI, receipts R_RICEZIONI, linked invoices R_FATTURECOLLEGATE),
' chosen by the name the invoice form gives the control (LCOrdini ... LCFattureCollegate).
Public Class ListeCorpoDEV
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Bound in Carica to a DataSet with DataMember Tabella. Before Carica runs it has no data
    ''' source, and Righe returns Nothing.
    ''' </summary>
    Friend WithEvents GrigliaControl As New DevExpress.XtraGrid.GridControl With {.Dock = DockStyle.Fill}
    Friend WithEvents GrigliaView As New DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cmdElimina As New DevExpress.XtraEditors.SimpleButton With {.Text = "Elimina riga", .Dock = DockStyle.Bottom}

    ''' <summary>
    ''' Kept as Object because the invoice date may not be a date. ControlloDati compares against it
    ''' only when IsDate accepts it.
    ''' </summary>
    Private DataDocumento As Object
    Private TipoDocumento As String = ""

    Public Sub New()
        GrigliaControl.MainView = GrigliaView
        GrigliaView.GridControl = GrigliaControl
        Controls.Add(GrigliaControl)
        Controls.Add(cmdElimina)
    End Sub

    Private ReadOnly Property Tabella As String
        Get
            ' The control's Name picks the table. Any name not listed, including an unset one,
            ' falls through to R_FATTURECOLLEGATE.
            Select Case Name
                Case "LCOrdini" : Return "R_ORDINI"
                Case "LCContratto" : Return "R_CONTRATTI"
                Case "LCConvenzione" : Return "R_CONVENZIONI"
                Case "LCRicezione" : Return "R_RICEZIONI"
                Case Else : Return "R_FATTURECOLLEGATE"
            End Select
        End Get
    End Property

    Private ReadOnly Property Righe As DataTable
        Get
            ' Nothing until Carica has bound a DataSet. Otherwise this is the table named after
            ' Tabella that Carica filled.
            Dim ds = TryCast(GrigliaControl.DataSource, DataSet)
            Return If(ds Is Nothing, Nothing, ds.Tables(Tabella))
        End Get
    End Property

    ''' <summary>Shows the documents of this kind that invoice NTestata refers to.</summary>
    Public Sub Carica(ByVal NTestata As Long)
        Try
            Dim cn As New ADODB.OleDb.OleDbConnection(StrConnessione)
            ' These columns become the DataTable's columns. Salva copies them back by name, so
            ' every name here must exist in each R_ table.
            Dim cmd As New ADODB.OleDb.OleDbCommand With {.Connection = cn, .CommandText = "SELECT RIFERIMENTONUMEROLINEA, NUMEROORDINE, DATAORDINE, NUMITEM, CODICECOMMESSACONVENZIONE, CODICECUP, CODICECIG FROM " & Tabella & " WHERE NTESTATA=? AND CODICEAZ=? ORDER BY NRIGO"}
            cmd.Parameters.AddWithValue("NTESTATA", NTestata)
            cmd.Parameters.AddWithValue("CODICEAZ", CodAnaAzienda)
            Dim ds As New DataSet
            Dim da As New ADODB.OleDb.OleDbDataAdapter With {.SelectCommand = cmd}
            ' The DataTable is named after Tabella, so Righe and DataMember find it by the same
            ' name.
            da.Fill(ds, Tabella)
            GrigliaControl.DataMember = Tabella
            GrigliaControl.DataSource = ds
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ListeCorpoDEV.Carica", False)
        End Try
    End Sub

    ''' <summary>Writes the rows of the list as the documents of invoice NTestata (numbered from 1).</summary>
    Public Sub Salva(ByVal NTestata As Long)
        ' Commits the cell being edited and the current row into the DataTable, so a value still
        ' in the editor is saved too.
        GrigliaView.PostEditor()
        GrigliaView.UpdateCurrentRow()
        ' Every stored row for the invoice is deleted first and the list is then written again in
        ' full. If Carica never ran, the invoice ends up with no rows in this table.
        EseguiConParametri("DELETE FROM " & Tabella & " WHERE NTESTATA=? AND CODICEAZ=?", NTestata, CodAnaAzienda)
        If Righe Is Nothing Then Exit Sub
        ' The query only gives an updatable recordset on the table for AddNew. Any rows it selects
        ' are not changed.
        Dim cmd As New ADODB.Command With {.ActiveConnection = Base, .CommandText = "SELECT * FROM " & Tabella & " WHERE NTESTATA=? AND CODICEAZ=?"}
        cmd.Parameters.Append(cmd.CreateParameter("NTESTATA", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, NTestata))
        cmd.Parameters.Append(cmd.CreateParameter("CODICEAZ", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 6, CodAnaAzienda))
        Dim rs As New ADODB.Recordset
        rs.Open(cmd, Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Dim n As Integer = 0
        For Each r As DataRow In Righe.Rows
            ' Rows deleted in the grid are skipped, and NRIGO is renumbered densely. For three
            ' rows with the middle one deleted, the stored rows get NRIGO 1 and 2.
            If r.RowState = DataRowState.Deleted Then Continue For
            n += 1
            rs.AddNew()
            rs.Fields("CODICEAZ").Value = CodAnaAzienda
            rs.Fields("NTESTATA").Value = NTestata
            rs.Fields("NRIGO").Value = n
            For Each c As DataColumn In Righe.Columns
                ' Appending "" turns DBNull into an empty string, so every column, DATAORDINE
                ' included, is written as text.
                rs.Fields(c.ColumnName).Value = r(c) & ""
            Next
            rs.Update()
        Next
        rs.Close()
    End Sub

    ''' <summary>The date and type of the invoice, for the checks of the list.</summary>
    Public Sub PrendiDatiDoc(ByVal DataDoc As Object, ByVal TipoDoc As String)
        DataDocumento = DataDoc
        TipoDocumento = TipoDoc
    End Sub

    ''' <summary>Every document needs its number; a date, when given, must be a date not after the invoice's.</summary>
    Public Function ControlloDati() As Boolean
        ' Same commit as in Salva, so the value still in the editor is checked as well.
        GrigliaView.PostEditor()
        GrigliaView.UpdateCurrentRow()
        If Righe Is Nothing Then Return True
        For Each r As DataRow In Righe.Rows
            If r.RowState = DataRowState.Deleted Then Continue For
            If Len(r("NUMEROORDINE") & "") = 0 Then
                MsgBox("Indicare il numero del documento", MsgBoxStyle.Information, "Controllo:")
                Return False
            End If
            Dim d As String = r("DATAORDINE") & ""
            ' An empty date passes. A non-date fails. A date is compared only when the invoice
            ' date is a date: with an invoice dated the 10th, a row dated the 12th of the same
            ' month fails and one dated the 10th passes.
            If Len(d) > 0 AndAlso (Not IsDate(d) OrElse (IsDate(DataDocumento) AndAlso CDate(d) > CDate(DataDocumento))) Then
                MsgBox("Data del documento non valida", MsgBoxStyle.Information, "Controllo:")
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Double-clicking the grid starts a new empty row to fill in.
    ''' </summary>
    Private Sub GrigliaControl_DoubleClick(sender As Object, e As EventArgs) Handles GrigliaControl.DoubleClick
        GrigliaView.AddNewRow()
    End Sub

    Private Sub cmdElimina_Click(sender As Object, e As EventArgs) Handles cmdElimina.Click
        ' Removes the rows from the DataTable only. The table in the database changes on the next
        ' Salva, which rewrites the whole list.
        GrigliaView.DeleteSelectedRows()
    End Sub
End Class
