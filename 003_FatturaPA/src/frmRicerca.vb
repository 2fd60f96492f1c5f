' Shows a searchable grid for one of four lookups chosen by a key string, and passes the chosen
' row back to the caller. CortruisciRicerca stores the key and binds GridListaControl, either to a
' database query or, for "IPA", to a DataSet the caller supplies. Load clears the shared
' RisultatoRicerca values. OK or a double-click then copies fields from the first selected row
' into those values or, for "IPA", straight into the owning frmFatturadev's text boxes, and closes
' the form. Activated moves the keyboard focus into the grid's find panel.
Imports ADODB
Imports ADODB.OleDb
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraPrinting
Public Class frmRicerca
    ''' <summary>
    ''' cmdOk_Click switches on the same key values, so a new lookup needs a case in both places.
    ''' </summary>
    Dim TabellaRicerca As String
    ''' <summary>Set when the search asks to insert a new item.</summary>
    Private InserisciNuovo As Boolean


    ''' <summary>
    ''' A key that matches no case leaves the title and grid untouched. DataSetIPA is only used by
    ''' "IPA" and must hold a table named T_Cessionario.
    ''' </summary>
    Public Sub CortruisciRicerca(cTabellaRicerca As String, Optional cParametro As String = "", Optional DataSetIPA As DataSet = Nothing)

        Dim rs As New Recordset
        Dim SQL(5) As String

        TabellaRicerca = cTabellaRicerca
        ' Reset here so a reused form starts with no pending insert request.
        InserisciNuovo = False

        Select Case TabellaRicerca
            Case "Stati"
                Me.Text = "Tabella stati"
                Call CaricaStatiDS()
                ' Only the "Stati" branch resets the cursor and re-enables the form.
                Cursor.Current = Cursors.Default
                Me.Enabled = True


            Case "Cessionario"
                Me.Text = "Cessionario"
                Call CaricaCessionarioDS()

            Case "Articoli"
                Me.Text = "Articoli"
                Call CaricaArticoli()

            Case "IPA"
                Me.Text = "Cessionario"
                Call CaricaCessionarioIPA(DataSetIPA)


        End Select

    End Sub
    Private Sub CaricaArticoli()

        Dim cn As OleDb.OleDbConnection = Nothing
        Try

            cn = New OleDb.OleDbConnection(StrConnessione)
            Dim da As New OleDbDataAdapter
            Dim cb As New OleDbCommandBuilder
            Dim ds As New DataSet

            cn.Open()
            Dim cmd As New OleDb.OleDbCommand

            cmd.Connection = cn
            ' Grouping on the only selected column returns each description once for the current
            ' company: three rows with "Consulenza" give one grid row.
            cmd.CommandText = "SELECT Descrizione from R_DatiBeniServizi WHERE CODICEAZ=?" & " GROUP BY Descrizione"
            ' OLE DB binds "?" placeholders by position, so the parameter name is ignored. The ""
            ' & turns a Nothing company code into an empty string.
            cmd.Parameters.AddWithValue("@CODICEAZ", "" & CodAnaAzienda)


            da.SelectCommand = cmd
            cb = New OleDbCommandBuilder(da)
            da.Fill(ds, "R_DatiBeniServizi")

            ' DataMember must match the table name passed to Fill.
            GridListaControl.DataMember = "R_DatiBeniServizi"
            GridListaControl.DataSource = ds

            ' The filled DataSet is disconnected, so closing the connection does not empty the
            ' grid.
            cn.Close()

        Catch ex As Exception

            Call GestioneErroreNet(0, ex.Message, "CaricaArticoli", False)

        Finally
            If cn IsNot Nothing Then cn.Dispose()
        End Try

    End Sub
        Private Sub CaricaCessionarioDS()

        Dim cn As OleDb.OleDbConnection = Nothing
        Try

            cn = New OleDb.OleDbConnection(StrConnessione)
            Dim da As New OleDbDataAdapter
            Dim cb As New OleDbCommandBuilder
            Dim ds As New DataSet


            cn.Open()
            Dim cmd As New OleDb.OleDbCommand

            cmd.Connection = cn
            ' cmdOk_Click reads these columns by position (3 Partita IVA, 4 Codice Fiscale, 5
            ' Codice destinatario, 7 PEC), so their order matters and the aliases only change
            ' headers. Grouping on every column drops duplicate rows.
            cmd.CommandText = "SELECT T_Cessionario.RAGIONESOCIALE as [Ragione sociale], T_Cessionario.Nome, T_Cessionario.Cognome, T_Cessionario.PARTITAIVA as [Partita IVA], T_Cessionario.CODICEFISCALE AS [Codice Fiscale], T_Cessionario.CODICEDESTINATARIOPA AS [Codice destinatario], T_Cessionario.CODICEAZ, T_Cessionario.PEC FROM T_Cessionario WHERE CODICEAZ=?" & " GROUP BY T_Cessionario.RAGIONESOCIALE, T_Cessionario.NOME, T_Cessionario.COGNOME, T_Cessionario.PARTITAIVA, T_Cessionario.CODICEFISCALE, T_Cessionario.CODICEDESTINATARIOPA,  T_Cessionario.CODICEAZ, T_Cessionario.PEC"
            cmd.Parameters.AddWithValue("@CODICEAZ", "" & CodAnaAzienda)

            da.SelectCommand = cmd
            cb = New OleDbCommandBuilder(da)
            da.Fill(ds, "T_Cessionario")

            GridListaControl.DataMember = "T_Cessionario"
            GridListaControl.DataSource = ds
           
            cn.Close()

                ' Layout errors are swallowed here so they are not reported. Hiding column 4 does
                ' not remove it from the row that OK reads.
                Try
                    GridListaView.Columns.Item(0).Width = 400
                    GridListaView.Columns.Item(4).Visible = False
            Catch ex As Exception


                End Try



            Catch ex As Exception

            Call GestioneErroreNet(0, ex.Message, "CaricaCessionarioDS", False)

        Finally
            If cn IsNot Nothing Then cn.Dispose()
        End Try

    End Sub
    Private Sub CaricaCessionarioIPA(DsIpa As DataSet)

        Dim cn As OleDb.OleDbConnection = Nothing
        Try

            cn = New OleDb.OleDbConnection(StrConnessione)
            Dim da As New OleDbDataAdapter
            Dim cb As New OleDbCommandBuilder
            Dim ds As New DataSet

            ' The grid binds directly to the caller's DataSet, so the connection plays no part in
            ' the data shown.
            ds = DsIpa
            cn.Open()
           
            GridListaControl.DataMember = "T_Cessionario"
            GridListaControl.DataSource = ds
       
            cn.Close()

            Try
                ' These column indexes depend on the layout of the caller's table.
                GridListaView.Columns.Item(0).Width = 200
                GridListaView.Columns.Item(6).Width = 30
                GridListaView.Columns.Item(4).Visible = False
                GridListaView.Columns.Item(5).Visible = False
            Catch ex As Exception

            End Try


        Catch ex As Exception

            Call GestioneErroreNet(0, ex.Message, "CaricaDatasetIPA", False)

        Finally
            If cn IsNot Nothing Then cn.Dispose()
        End Try

    End Sub
    Private Sub frmRicerca_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Clearing at load means that closing without a selection leaves the caller with empty
        ' strings.
        RisultatoRicerca = ""
        RisultatoRicerca1 = ""
        RisultatoRicerca2 = ""
        RisultatoRicerca3 = ""

    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        Try
            ' Nothing selected keeps the form open. With several rows selected, only the first is
            ' used.
            Dim IndiciSelezionati() As Integer = GridListaView.GetSelectedRows
            If IndiciSelezionati.Length = 0 Then Exit Sub
            ' GetRow returns the DataRowView behind the grid row, so indexes follow the query's
            ' column order, not the displayed order.
            Dim Riga As DataRowView = CType(GridListaView.GetRow(IndiciSelezionati(0)), DataRowView)
            Select Case TabellaRicerca
                Case "Stati", "Articoli"
                    RisultatoRicerca = Riga.Item(0)

                Case "Cessionario"
                    ' A DBNull leaves the empty string set at Load. Example: a row with no PEC
                    ' sets RisultatoRicerca, 2 and 3 but leaves RisultatoRicerca1 as "".
                    If Not IsDBNull(Riga.Item(5)) Then RisultatoRicerca = Riga.Item(5)
                    If Not IsDBNull(Riga.Item(7)) Then RisultatoRicerca1 = Riga.Item(7)
                    If Not IsDBNull(Riga.Item(3)) Then RisultatoRicerca2 = Riga.Item(3)
                    If Not IsDBNull(Riga.Item(4)) Then RisultatoRicerca3 = Riga.Item(4)

                Case "IPA"
                    ' The owner must be a frmFatturadev. Otherwise the cast throws, the outer
                    ' Catch swallows it, and the form stays open.
                    With CType(Me.Owner, frmFatturadev)
                        .txtCODICEFISCALE.Text = "" & Riga.Item("CODICEFISCALE")
                        .txtPARTITAIVA.Text = "" & Riga.Item("PARTITAIVA")
                        .txtRAGIONESOCIALE.Text = "" & Riga.Item("RAGIONESOCIALE")
                        .txtCodiceUffAmm.Text = "" & Riga.Item("CODICEDESTINATARIOPA")
                        .txtPROVINCIA.Text = "" & Riga.Item("PROVINCIA")
                        .txtCOMUNE.Text = "" & Riga.Item("COMUNE")
                        .txtCAP.Text = "" & Riga.Item("CAP")
                        ' The address is split at the first comma: for "Via Roma, 12", n is 9, so
                        ' the address becomes "Via Roma" and the trimmed rest " 12" becomes "12".
                        Dim n As Int16 = InStr(1, "" & Riga.Item("INDIRIZZO"), ",")
                        If n > 0 Then
                            .txtINDIRIZZO.Text = Mid("" & Riga.Item("INDIRIZZO"), 1, n - 1)
                            .txtNUMEROCIVICO.Text = Trim(Mid("" & Riga.Item("INDIRIZZO"), n + 1, 255))
                        Else
                            .txtINDIRIZZO.Text = "" & Riga.Item("INDIRIZZO")
                            .txtNUMEROCIVICO.Text = ""

                        End If

                        ' The PEC is always cleared for IPA picks.
                        .TXTPec.Text = ""

                    End With

            End Select


            ' The form is disposed here, so callers must read the results from the shared
            ' variables, not from the form.
            Me.Close()
            Me.Dispose()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Only RisultatoRicerca is cleared. The other three keep whatever Load left in them.
        RisultatoRicerca = ""
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdStampa_Click(sender As Object, e As EventArgs) Handles cmdStampa.Click

        ' Page setup comes from the PrintInitialize handler below.
        GridListaView.ShowRibbonPrintPreview()

    End Sub

    Private Sub CaricaStatiDS()


        Dim cn As OleDb.OleDbConnection = Nothing
        Try

            cn = New OleDb.OleDbConnection(StrConnessione)
            Dim da As New OleDbDataAdapter
            Dim cb As New OleDbCommandBuilder
            Dim ds As New DataSet

            cn.Open()
            Dim cmd As New OleDb.OleDbCommand

            cmd.Connection = cn
            cmd.CommandText = "SELECT SiglaStato, DescrizioneStato  FROM [STATIESTERI] ORDER BY DescrizioneStato"

            da.SelectCommand = cmd
            cb = New OleDbCommandBuilder(da)
            da.Fill(ds, "STATIESTERI")

            GridListaControl.DataMember = "STATIESTERI"
            GridListaControl.DataSource = ds

            cn.Close()
          

        Catch ex As Exception

            Call GestioneErroreNet(0, ex.Message, "CaricaStatiDS", False)

        Finally
            If cn IsNot Nothing Then cn.Dispose()
        End Try

    End Sub

    Private Sub GridListaView_PrintInitialize(sender As Object, e As PrintInitializeEventArgs) Handles GridListaView.PrintInitialize
        ' Applies the shared list page settings to every preview or print of this grid.
        ImpostaAnteprimaListe(e.PrintingSystem, True, -1L)

    End Sub

    Private Sub GridListaView_DoubleClick(sender As Object, e As EventArgs) Handles GridListaView.DoubleClick

        ' A double-click behaves exactly like OK, including closing the form.
        cmdOk_Click(Nothing, Nothing)

    End Sub

    Private Sub frmRicerca_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            With GridListaView
                ' If the find panel is already shown, focus goes to its search box. Otherwise it
                ' is opened so typing starts a search. Any error is ignored.
                If .OptionsFind.AlwaysVisible Then
                    For Each ctrl As Control In GridListaControl.Controls
                        If TypeOf ctrl Is DevExpress.XtraGrid.Controls.FindControl Then
                            ctrl.Focus()
                            Exit For
                        End If
                    Next
                Else
                    .Focus()
                    .ShowFindPanel()
                End If
            End With
        Catch ex As Exception

        End Try

    End Sub

End Class
