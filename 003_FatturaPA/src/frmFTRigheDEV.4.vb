' frmFTRigheDEV: lists, checks, total and saving of an invoice line with its supplier codes,
' discounts/surcharges and other management data, and the handlers of its controls.
Imports DevExpress.XtraEditors.Controls

Partial Public Class frmFTRigheDEV
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub RiempiCombo()
        ' The first argument is the text shown and the second is the value Salva stores through
        ' EditValue; the empty item saves an empty string.
        cmbTIPOCESSIONEPRESTAZIONE.Properties.Items.Clear()
        cmbTIPOCESSIONEPRESTAZIONE.Properties.Items.Add("", "", 0)
        cmbTIPOCESSIONEPRESTAZIONE.Properties.Items.Add("SC sconto", "SC", 0)
        cmbTIPOCESSIONEPRESTAZIONE.Properties.Items.Add("PR premio", "PR", 0)
        cmbTIPOCESSIONEPRESTAZIONE.Properties.Items.Add("AB abbuono", "AB", 0)
        cmbTIPOCESSIONEPRESTAZIONE.Properties.Items.Add("AC spesa accessoria", "AC", 0)
        cmbTIPOCESSIONEPRESTAZIONE.SelectedIndex = 0

        cmbNATURA.Properties.Items.Clear()
        cmbNATURA.Properties.Items.Add("", "", 0)
        For Each n In {"N1 escluse ex art.15", "N2.1 non soggette ad IVA ai sensi degli artt. da 7 a 7-septies del DPR 633/72", "N2.2 non soggette altri casi",
                       "N3.1 non imponibili - esportazioni", "N3.2 non imponibili - cessioni intracomunitarie", "N3.3 non imponibili - cessioni verso San Marino",
                       "N3.4 non imponibili - operazioni assimilate alle cessioni all'esportazione", "N3.5 non imponibili - a seguito di dichiarazioni d'intento",
                       "N3.6 non imponibili - altre operazioni che non concorrono alla formazione del plafond", "N4 esenti",
                       "N5 regime del margine / IVA non esposta in fattura", "N6.1 inversione contabile - cessione di rottami e altri materiali di recupero",
                       "N6.2 inversione contabile - cessione di oro e argento puro", "N6.3 inversione contabile - subappalto nel settore edile",
                       "N6.4 inversione contabile - cessione di fabbricati", "N6.5 inversione contabile - cessione di telefoni cellulari",
                       "N6.6 inversione contabile - cessione di prodotti elettronici", "N6.7 inversione contabile - prestazioni comparto edile e settori connessi",
                       "N6.8 inversione contabile - operazioni settore energetico", "N6.9 inversione contabile - altri casi",
                       "N7 IVA assolta in altro stato UE"}
            ' The value is the text before the first space, so "N2.1 non soggette ..." stores
            ' "N2.1" and "N7 IVA ..." stores "N7".
            cmbNATURA.Properties.Items.Add(n, Split(n, " ")(0), 0)
        Next
        cmbNATURA.SelectedIndex = 0

        ' The discount combo holds the whole text, such as "MG maggiorazione". SalvaRighe cuts it
        ' to the code before the space, and CalcolaPrezzoTotale reads its first two characters.
        grScontiCombo0.Items.Clear()
        grScontiCombo0.Items.Add("SC sconto")
        grScontiCombo0.Items.Add("MG maggiorazione")
    End Sub

    ''' <summary>Binds a grid of the line to the rows of Tabella for this line (NRIGOPRINCIPALE).</summary>
    Private Sub CaricaGrigliaRigo(Griglia As DevExpress.XtraGrid.GridControl, Tabella As String, Colonne As String)
        Try
            Dim cn As New ADODB.OleDb.OleDbConnection(StrConnessione)
            ' Tabella and Colonne are joined into the SQL text, so callers pass only fixed names.
            ' The ? markers are positional, so the three parameters must be added in this order.
            Dim cmd As New ADODB.OleDb.OleDbCommand With {.Connection = cn, .CommandText = "SELECT " & Colonne & " FROM " & Tabella & " WHERE NTESTATA=? AND CODICEAZ=? AND NRIGOPRINCIPALE=? ORDER BY NRIGO"}
            cmd.Parameters.AddWithValue("NTESTATA", Ntestata)
            cmd.Parameters.AddWithValue("CODICEAZ", CodAnaAzienda)
            cmd.Parameters.AddWithValue("NRIGOPRINCIPALE", NrigoPrincipale)
            Dim ds As New DataSet
            Dim da As New ADODB.OleDb.OleDbDataAdapter With {.SelectCommand = cmd}
            da.Fill(ds, Tabella)
            ' DataMember is set to the table name so that TabellaGriglia can find the table again
            ' inside the DataSet. On error the grid keeps whatever it showed before.
            Griglia.DataMember = Tabella
            Griglia.DataSource = ds
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "Carica" & Tabella, False)
        End Try
    End Sub

    Private Sub CaricaR_Articolifornitore()
        CaricaGrigliaRigo(grFornitoreControl, "R_ArticoliFornitore", "CODICETIPO, CODICEVALORE")
    End Sub

    Private Sub CaricaR_ScontiMaggiorazione()
        CaricaGrigliaRigo(grScontiControl, "R_ScontiMaggiorazione", "TIPOSCONTO, PERCENTUALESCONTO, IMPORTOSCONTO")
    End Sub

    Private Shared Function TabellaGriglia(Griglia As DevExpress.XtraGrid.GridControl) As DataTable
        ' Returns Nothing while the grid is not bound to a DataSet. SalvaRighe then only deletes
        ' the old rows.
        Dim ds = TryCast(Griglia.DataSource, DataSet)
        Return If(ds Is Nothing, Nothing, ds.Tables(Griglia.DataMember))
    End Function

    Private Function ApriRigo(Sql As String, Scrittura As Boolean, Optional ConNrigo As Boolean = False) As ADODB.Recordset
        ' Parameters are matched by position: NTESTATA, then CODICEAZ, then NRIGO when ConNrigo is
        ' set. The SQL must put its ? markers in that order. A keyset cursor is opened with an
        ' optimistic lock for writing and read-only otherwise.
        Dim cmd As New ADODB.Command With {.ActiveConnection = Base, .CommandText = Sql}
        cmd.Parameters.Append(cmd.CreateParameter("NTESTATA", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, Ntestata))
        cmd.Parameters.Append(cmd.CreateParameter("CODICEAZ", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 6, CodAnaAzienda))
        If ConNrigo Then
            cmd.Parameters.Append(cmd.CreateParameter("NRIGO", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, NrigoPrincipale))
        End If
        Dim rs As New ADODB.Recordset
        rs.Open(cmd, Base, ADODB.CursorTypeEnum.adOpenKeyset, If(Scrittura, ADODB.LockTypeEnum.adLockOptimistic, ADODB.LockTypeEnum.adLockReadOnly))
        Return rs
    End Function

    ''' <summary>Description, price and VAT rate are required; a zero rate needs its nature, any other rate none.</summary>
    Private Function ControllaDati() As Boolean
        ' The checks run in order, and the first failure shows its message and returns False.
        If Len(Trim(txtDESCRIZIONE.Text)) = 0 Then
            MsgBox("Indicare la descrizione", MsgBoxStyle.Information, "Controllo:")
            Return False
        End If
        If Not IsNumeric(txtPREZZOUNITARIO.Text) Then
            MsgBox("Indicare il prezzo unitario", MsgBoxStyle.Information, "Controllo:")
            Return False
        End If
        ' Quantity may be empty; CalcolaPrezzoTotale then counts it as 1.
        If Len(txtQta.Text) > 0 AndAlso Not IsNumeric(txtQta.Text) Then
            MsgBox("Quantità non valida", MsgBoxStyle.Information, "Controllo:")
            Return False
        End If
        If Not IsNumeric(txtALIQUOTAIVA.Text) Then
            MsgBox("Indicare l'aliquota IVA", MsgBoxStyle.Information, "Controllo:")
            Return False
        End If
        If ControlloAliquotaNormativa Then
            If CDec(txtALIQUOTAIVA.Text) = 0 AndAlso Len(cmbNATURA.EditValue & "") = 0 Then
                MsgBox("Con aliquota IVA a 0 deve essere presente il campo natura", MsgBoxStyle.Information, "Controllo:")
                Return False
            End If
            ' TD16 documents are exempt from this rule, so a rate of 22 with nature N6.3 passes
            ' only for TD16.
            If CDec(txtALIQUOTAIVA.Text) <> 0 AndAlso Len(cmbNATURA.EditValue & "") > 0 AndAlso TipoDoc <> "TD16" Then
                MsgBox("Con aliquota IVA diversa da 0 NON deve essere presente il campo natura", MsgBoxStyle.Information, "Controllo:")
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the line (a new line takes the next NRIGO of the invoice) and replaces its supplier
    ''' codes, discounts/surcharges and other management data.
    ''' </summary>
    Public Sub Salva()
        ' Commits the cell being edited in each grid, so the DataTables saved below hold the
        ' latest values.
        For Each v In {grFornitoreView, grScontiView, GrAltriView}
            v.PostEditor()
            v.UpdateCurrentRow()
        Next
        Dim rs As ADODB.Recordset
        If NrigoPrincipale <= 0 Then
            rs = ApriRigo("SELECT MAX(NRIGO) FROM R_DATIBENISERVIZI WHERE NTESTATA=? AND CODICEAZ=?", False)
            NrigoPrincipale = If(IsDBNull(rs.Fields(0).Value), 0, CLng(rs.Fields(0).Value)) + 1
            rs.Close()
        End If
        ' The rate is normalised to two decimals in the current culture's format, so "22" becomes
        ' 22 with two zero decimals.
        If IsNumeric(txtALIQUOTAIVA.Text) Then txtALIQUOTAIVA.Text = FormatNumber(CDec(txtALIQUOTAIVA.Text), 2)
        If Not ForzaTotaleRigo Then CalcolaPrezzoTotale()

        ' Finds the existing line by NRIGO. When none exists, it adds a record and fills the key
        ' fields first.
        rs = ApriRigo("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=? AND CODICEAZ=? AND NRIGO=?", True, True)
        If rs.EOF Then
            rs.AddNew()
            rs.Fields("CODICEAZ").Value = CodAnaAzienda
            rs.Fields("NTESTATA").Value = Ntestata
            rs.Fields("NRIGO").Value = NrigoPrincipale
        End If
        rs.Fields("NUMEROLINEA").Value = txtNumeroLinea.Text
        rs.Fields("TIPOCESSIONEPRESTAZIONE").Value = cmbTIPOCESSIONEPRESTAZIONE.EditValue & ""
        rs.Fields("DESCRIZIONE").Value = txtDESCRIZIONE.Text
        rs.Fields("QTA").Value = txtQta.Text
        rs.Fields("UM").Value = txtUM.Text
        rs.Fields("PREZZOUNITARIO").Value = txtPREZZOUNITARIO.Text
        rs.Fields("PREZZOTOTALE").Value = txtPREZZOTOTALE.Text
        rs.Fields("ALIQUOTAIVA").Value = txtALIQUOTAIVA.Text
        rs.Fields("NATURA").Value = cmbNATURA.EditValue & ""
        ' The withholding flag is stored as "SI" or as an empty string.
        rs.Fields("RITENUTA").Value = If(chkRITENUTA.Checked, "SI", "")
        rs.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = txtRIFERIMENTOAMMINISTRAZIONE.Text
        rs.Fields("DATAINIZIOPERIODO").Value = txtInizioPeriodo.Text
        rs.Fields("DATAFINEPERIODO").Value = txtFinePeriodo.Text
        rs.Update()
        rs.Close()

        ' The child tables are written after the line itself, each one replaced as a whole by
        ' SalvaRighe.
        SalvaRighe("R_ARTICOLIFORNITORE", TabellaGriglia(grFornitoreControl))
        SalvaRighe("R_SCONTIMAGGIORAZIONE", TabellaGriglia(grScontiControl))
        SalvaRighe("R_ALTRIDATIGESTIONALI", TabellaGriglia(GrAltriControl))
    End Sub

    ''' <summary>Replaces the rows of Tabella for this line with the rows of a grid (TIPOSCONTO keeps its code).</summary>
    Private Sub SalvaRighe(Tabella As String, Dati As DataTable)
        ' Deleting first means rows removed in the grid disappear too. If Dati is Nothing, the
        ' table is left with no rows for this line.
        EseguiConParametri("DELETE FROM " & Tabella & " WHERE NTESTATA=? AND CODICEAZ=? AND NRIGOPRINCIPALE=?", CLng(Ntestata), CodAnaAzienda, CLng(NrigoPrincipale))
        If Dati Is Nothing Then Exit Sub
        ' The recordset is only a target for AddNew; the invoice's existing rows are not changed.
        Dim rs = ApriRigo("SELECT * FROM " & Tabella & " WHERE NTESTATA=? AND CODICEAZ=?", True)
        Dim n As Integer = 0
        For Each r As DataRow In Dati.Rows
            ' Deleted rows and rows with an empty first column are skipped. n renumbers the saved
            ' rows, so grid rows A, blank, B are stored as NRIGO 1 and 2.
            If r.RowState = DataRowState.Deleted OrElse Len(r(0) & "") = 0 Then Continue For
            n += 1
            rs.AddNew()
            rs.Fields("CODICEAZ").Value = CodAnaAzienda
            rs.Fields("NTESTATA").Value = Ntestata
            rs.Fields("NRIGO").Value = n
            rs.Fields("NRIGOPRINCIPALE").Value = NrigoPrincipale
            ' Every grid column is written by its name, so each one must exist as a field of
            ' Tabella.
            For Each c As DataColumn In Dati.Columns
                Dim s As String = r(c) & ""
                ' "SC sconto" is stored as "SC"; a value without a space is kept as it is.
                If c.ColumnName.ToUpper = "TIPOSCONTO" AndAlso InStr(s, " ") > 0 Then s = Strings.Left(s, InStr(s, " ") - 1)
                rs.Fields(c.ColumnName).Value = s
            Next
            rs.Update()
        Next
        rs.Close()
    End Sub

    ''' <summary>
    ''' Total of the line: the unit price less the discounts and plus the surcharges in cascade (a
    ''' percentage on the price left by the rows above, or the amount per unit), times the quantity
    ''' (1 when empty), to two decimals.
    ''' </summary>
    Public Sub CalcolaPrezzoTotale()
        Try
            ' A forced total is never overwritten, and a non-numeric price leaves the previous
            ' total in place.
            If ForzaTotaleRigo Then Exit Sub
            If Not IsNumeric(txtPREZZOUNITARIO.Text) Then Exit Sub
            Dim Prezzo As Decimal = CDec(txtPREZZOUNITARIO.Text)
            Dim Qta As Decimal = If(IsNumeric(txtQta.Text), CDec(txtQta.Text), 1D)
            Dim Sconti = TabellaGriglia(grScontiControl)
            If Sconti IsNot Nothing Then
                For Each r As DataRow In Sconti.Rows
                    If r.RowState = DataRowState.Deleted Then Continue For
                    Dim Importo As Decimal = 0
                    ' When both a percentage and an amount are numeric, the percentage wins.
                    ' Example: price 100, SC 10% gives 90; MG amount 5 gives 95; with quantity 2
                    ' the total is 190.00.
                    If IsNumeric(r("PERCENTUALESCONTO") & "") Then
                        Importo = Prezzo * CDec(r("PERCENTUALESCONTO")) / 100
                    ElseIf IsNumeric(r("IMPORTOSCONTO") & "") Then
                        Importo = CDec(r("IMPORTOSCONTO"))
                    End If
                    ' Any type not starting with "MG", including an empty one, subtracts.
                    If Strings.Left(r("TIPOSCONTO") & "", 2) = "MG" Then Prezzo += Importo Else Prezzo -= Importo
                Next
            End If
            ' Rounding is away from zero, so 2.345 becomes 2.35.
            txtPREZZOTOTALE.Text = FormatNumber(Math.Round(Prezzo * Qta, 2, MidpointRounding.AwayFromZero), 2)
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CalcolaPrezzoTotale", False)
        End Try
    End Sub

    Private Sub EliminaRigoFornitore()
        ' Errors are swallowed, so a failed delete changes nothing and shows nothing.
        Try
            grFornitoreView.DeleteSelectedRows()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub EliminaRigoSconti()
        Try
            ' After the delete the total is recalculated, and CalcolaPrezzoTotale skips rows whose
            ' state is Deleted.
            grScontiView.DeleteSelectedRows()
            CalcolaPrezzoTotale()
        Catch ex As Exception
        End Try
    End Sub

    ' --- handlers of the controls ---

    Private Sub GrAltriControl_DoubleClick(sender As Object, e As EventArgs) Handles GrAltriControl.DoubleClick
        ' Double-clicking a grid adds an empty row to edit. In the two grids SalvaRighe saves, a
        ' row left with an empty first column is dropped.
        GrAltriView.AddNewRow()
    End Sub

    Private Sub grFornitoreControl_DoubleClick(sender As Object, e As EventArgs) Handles grFornitoreControl.DoubleClick
        grFornitoreView.AddNewRow()
    End Sub

    Private Sub grFornitoreElimina_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles grFornitoreElimina.ButtonClick
        EliminaRigoFornitore()
    End Sub

    Private Sub grScontiControl_DoubleClick(sender As Object, e As EventArgs) Handles grScontiControl.DoubleClick
        grScontiView.AddNewRow()
    End Sub

    Private Sub grScontiControl_EditorKeyPress(sender As Object, e As KeyPressEventArgs) Handles grScontiControl.EditorKeyPress, txtALIQUOTAIVA.KeyPress, txtQta.KeyPress
        ' One handler serves the discount grid editors, the rate and the quantity: a typed dot
        ' becomes a comma. The unit price is not included.
        If e.KeyChar = "." Then e.KeyChar = ","
    End Sub

    Private Sub grScontiView_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles grScontiView.CellValueChanged
        ' Posting the edit first puts the new value into the DataTable that CalcolaPrezzoTotale
        ' reads.
        grScontiView.PostEditor()
        grScontiView.UpdateCurrentRow()
        CalcolaPrezzoTotale()
    End Sub

    Private Sub grSconticmbElimina_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles grSconticmbElimina.ButtonClick
        EliminaRigoSconti()
    End Sub

    ''' <summary>A zero rate makes the nature required.</summary>
    Private Sub txtALIQUOTAIVA_TextChanged(sender As Object, e As EventArgs) Handles txtALIQUOTAIVA.TextChanged
        ' Val reads only a dot as the decimal separator, hence the Replace. For example, "0,00"
        ' gives 0 and takes the required-field colour sampled from txtOBB.
        cmbNATURA.BackColor = If(IsNumeric(txtALIQUOTAIVA.Text) AndAlso Val(Replace(txtALIQUOTAIVA.Text, ",", ".")) = 0, txtOBB.BackColor, Color.White)
    End Sub

    ''' <summary>Picks the description among those of the company's earlier lines.</summary>
    Private Sub txtDESCRIZIONE_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles txtDESCRIZIONE.ButtonClick
        Dim f As New frmRicerca
        f.CortruisciRicerca("Articoli")
        f.ShowDialog(Me)
        ' RisultatoRicerca is set by the search form; an empty result leaves the description
        ' unchanged.
        If Len(RisultatoRicerca) > 0 Then txtDESCRIZIONE.Text = RisultatoRicerca
    End Sub

    Private Sub txtDESCRIZIONE_EditValueChanged(sender As Object, e As EventArgs) Handles txtDESCRIZIONE.EditValueChanged
        ' An empty description takes the required-field colour sampled from txtOBB.
        txtDESCRIZIONE.BackColor = If(Len(txtDESCRIZIONE.Text) = 0, txtOBB.BackColor, Color.White)
    End Sub

    Private Sub txtPREZZOUNITARIO_TextChanged(sender As Object, e As EventArgs) Handles txtPREZZOUNITARIO.TextChanged, txtQta.TextChanged
        ' Shared by price and quantity. Caricamento suppresses the recalculation while the fields
        ' are being filled.
        If Not Caricamento Then CalcolaPrezzoTotale()
    End Sub

End Class
