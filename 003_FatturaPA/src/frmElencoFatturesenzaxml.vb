''' <summary>
''' "Controllo Fatture non generate": the invoices that the calling management program (Gestionale,
''' Parcellazione, Enterprise) passed to FatturaPA (NTESTATAABACO set) and whose XML file was not made.
''' </summary>
Public Class frmElencoFatturesenzaxml
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read-only grid with no new-row line; CaricaLista binds it to a table built in memory rather
    ''' than to a database query.
    ''' </summary>
    Friend WithEvents GridFatture As New DataGridView With {.Name = "GridFatture", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}

    Public Sub New()
        Text = "Fatture senza file xml"
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(600, 320)
        Controls.Add(GridFatture)
    End Sub

    ''' <summary>
    ''' Gestionale, Parcellazione and Enterprise all run the same CaricaLista, so the list does not
    ''' depend on which entry point is called.
    ''' </summary>
    Public Sub CaricaListaGestionale()
        CaricaLista()
    End Sub

    Public Sub CaricaListaParcellazione()
        CaricaLista()
    End Sub

    Public Sub CaricaListaEnterprise()
        CaricaLista()
    End Sub

    ''' <summary>The company's issued invoices linked to the calling program that have no XML in FILECREATI.</summary>
    Private Sub CaricaLista()
        Try
            Dim Lista As New DataTable
            ' Columns added by name alone are String columns, so number and date show as text.
            For Each C In {"Documento gestionale", "Numero", "Data", "Cessionario"}
                Lista.Columns.Add(C)
            Next
            ' PROGRESSIVOINVIO values that have an XML file name; the set ignores duplicates, and
            ' rows with a null value or an empty name do not count as created.
            Dim Creati As New HashSet(Of Long)
            For Each F As DataRow In TabellaParametri("SELECT PROGRESSIVOINVIO, NOMEFILEXML FROM FILECREATI WHERE CODICEAZ=?", CodAnaAzienda).Rows
                If Not IsDBNull(F(0)) AndAlso Not IsDBNull(F(1)) AndAlso Len(F(1)) > 0 Then Creati.Add(CLng(F(0)))
            Next
            For Each R As DataRow In TabellaParametri("SELECT T_DATIGENERALI.NTESTATAABACO, T_DATIGENERALI.PROGRESSIVOINVIO, T_DATIGENERALI.NUMERO, T_DATIGENERALI.DATA, T_CESSIONARIO.RAGIONESOCIALE FROM T_DATIGENERALI LEFT JOIN T_CESSIONARIO ON T_CESSIONARIO.CODICEAZ=T_DATIGENERALI.CODICEAZ AND T_CESSIONARIO.NTESTATA=T_DATIGENERALI.NTESTATA WHERE T_DATIGENERALI.CODICEAZ=? AND T_DATIGENERALI.NTESTATAABACO>0 AND T_DATIGENERALI.TIPOAV='V'", CodAnaAzienda).Rows
                ' Invoices with a null PROGRESSIVOINVIO are always listed. The LEFT JOIN keeps
                ' invoices without a cessionario row, which show an empty name.
                If Not IsDBNull(R(1)) AndAlso Creati.Contains(CLng(R(1))) Then Continue For
                Lista.Rows.Add(R(0), R(2), R(3), R(4))
            Next
            GridFatture.DataSource = Lista
            ' An empty result still binds the empty table and then shows the message.
            If Lista.Rows.Count = 0 Then MsgBox("Nessuna fattura senza file xml", MsgBoxStyle.Information, "Controllo:")
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "frmElencoFatturesenzaxml", False)
        End Try
    End Sub
End Class
