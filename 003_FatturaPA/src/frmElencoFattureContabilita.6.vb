' The members of the older received-invoice list that its other files call and that stood only in
' frmElencoFattureContabilitaDEV, written here for its GridEX rows, and its events: the timers of the
' download and of the count, the print style, the supplier and customer filter grids and the list.
Partial Public Class frmElencoFattureContabilita
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' These three delegate to the shared functions of frmElencoFattureContabilitaDEV, so both
    ''' lists convert codes in the same way.
    ''' </summary>
    Private Function ConvertiTipo(ByVal TipoD As String) As String
        Return frmElencoFattureContabilitaDEV.ConvertiTipo(TipoD)
    End Function

    Private Function CompletaCondizioniPagamaneto(ByVal CodPag As String) As String
        Return frmElencoFattureContabilitaDEV.CompletaCondizioniPagamaneto(CodPag)
    End Function

    Private Function CompletaModalitaPagamaneto(ByVal CodPag As String) As String
        Return frmElencoFattureContabilitaDEV.CompletaModalitaPagamaneto(CodPag)
    End Function

    ''' <summary>The invoice (top-level) row of a row of the list; Nothing gives the current one.</summary>
    Private Function Testata(ByVal Riga As Janus.Windows.GridEX.GridEXRow) As Janus.Windows.GridEX.GridEXRow
        ' Nothing stands for the grid's current row.
        If Riga Is Nothing Then Riga = rptcLista.GetRow()
        ' The loop climbs Parent until it reaches a row with no parent, so a detail line two
        ' levels down returns its grandparent, the invoice row.
        Do While Riga IsNot Nothing AndAlso Riga.Parent IsNot Nothing
            Riga = Riga.Parent
        Loop
        Return Riga
    End Function

    ''' <summary>The ticked invoice rows.</summary>
    Private Function TestateSpuntate() As Janus.Windows.GridEX.GridEXRow()
        ' Only ticked rows without a parent count; ticked detail lines are ignored.
        Return rptcLista.GetCheckedRows().Where(Function(R) R.Parent Is Nothing).ToArray()
    End Function

    ''' <summary>Shows an invoice in the preview (the current one when Riga is Nothing) and marks the one shown before as read.</summary>
    Private Sub StampaRiga(ByVal Riga As Janus.Windows.GridEX.GridEXRow)
        ' Any error leaves the preview as it was, with no message.
        Try
            Riga = Testata(Riga)
            If Riga Is Nothing Then Exit Sub
            ' Once a file has been shown, Letto("") marks the grid's current invoice as read
            ' before the new file name is stored.
            If Len(NomeFileStampato) > 0 Then Letto("")
            NomeFileStampato = Riga.Cells("NOMEFILEXML").Value & ""
            lblDescFatt.Text = Riga.Cells("TIPO").Value & " nr. " & Riga.Cells("NUMERO").Value & " del " & Riga.Cells("DATA").Value
            If IO.File.Exists(NomeFileStampato) Then
                ' An invoice with an empty TIPO forces a fixed print style before the conversion.
                If Len(Riga.Cells("TIPO").Value & "") = 0 Then cmbModulo.Text = "AssoSoftware"
                ' The XML is converted with its FORMATOTRASMISSIONE and the chosen style, and the
                ' preview navigates to the result.
                wbAnteprima.Navigate(ConvertiFileStampa(NomeFileStampato, Riga.Cells("FORMATOTRASMISSIONE").Value, cmbModulo.Text))
            Else
                MsgBox("Il file " & NomeFileStampato & " è stato rimosso", vbInformation, "Controllo: ")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>"" marks the invoice shown as read; "Si"/"No" mark the ticked ones read or unread.</summary>
    Private Sub Letto(ByVal Operazione As String)
        Try
            Dim Righe() As Janus.Windows.GridEX.GridEXRow
            ' An empty Operazione acts only on the current invoice, and only when it is not
            ' already "Si"; it then proceeds as "Si".
            If Operazione.Length = 0 Then
                Dim R As Janus.Windows.GridEX.GridEXRow = Testata(Nothing)
                If R Is Nothing OrElse R.Cells("LETTO").Value & "" = "Si" Then Exit Sub
                Righe = {R}
                Operazione = "Si"
            Else
                ' "Si" and "No" act on the ticked invoices; with none ticked, a message is shown
                ' and nothing changes.
                Righe = TestateSpuntate()
                If Righe.Length = 0 Then
                    MsgBox("Nessun dato selezionato", MsgBoxStyle.Information, "Controllo:")
                    Exit Sub
                End If
            End If
            For Each R As Janus.Windows.GridEX.GridEXRow In Righe
                Dim Rs As New ADODB.Recordset
                Rs.Open(ComandoRicevute("SELECT LETTO FROM T_DATIGENERALI WHERE CODICEAZ=? AND NTESTATA=?", CodAnaAzienda, R.Cells("NTESTATA").Value), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                Do While Not Rs.EOF
                    ' LETTO is stored as a boolean that is true only for "Si"; any other text
                    ' stores false.
                    Rs.Fields("LETTO").Value = (Operazione = "Si")
                    Rs.Update()
                    Rs.MoveNext()
                Loop
                Rs.Close()
                ' The grid cell gets the same text, so the list matches the database without
                ' reloading.
                R.Cells("LETTO").Value = Operazione
            Next
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "Letto", False)
        End Try
    End Sub

    ''' <summary>Received invoices not yet registered, over at least the period just downloaded or imported.</summary>
    Private Sub SistemaFiltri()
        Try
            cmbRE.Text = "Ricevute"
            cmbRegistrate.Text = "No"
            ' Year 1980 or earlier is the marker for "nothing downloaded". The range is only
            ' widened: a list from 01/03 to 31/03 and a download from 15/02 to 10/03 give 15/02 to
            ' 31/03.
            If Year(DataInizioListaAcq) > 1980 AndAlso DataInizioListaAcq < dtpDa.Value Then dtpDa.Value = DataInizioListaAcq
            If Year(DataFineListaAcq) > 1980 AndAlso DataFineListaAcq > dtpA.Value Then dtpA.Value = DataFineListaAcq
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Starts the download of the received invoices in the background, after the demo and licence checks (as the DEV list).</summary>
    Private Sub EseguiLetturaFattureSDI()
        ' For the demo user the call returns silently.
        If UtenteDemopaprika Then Exit Sub
        Try
            If VersioneDemo(False) Then Exit Sub
            ' Both dates are reset to the 1980 marker, so TimerListaDaSdi keeps waiting until the
            ' download sets a real start date.
            DataInizioListaAcq = "01/01/1980"
            DataFineListaAcq = "01/01/1980"
            ' Without licence authorisation, ServerInLinea tells an offline server apart from a
            ' licence that is not enabled.
            If Not GuidAutorizzato Then
                If Not ServerInLinea() Then
                    MsgBox("Server non in linea, riprovare più tardi", MsgBoxStyle.Information, "Controllo:")
                Else
                    MsgBox("Licenza non abilitata all'invio, contattare l'assistenza a supporto@assistenza.example", MsgBoxStyle.Information, "Controllo:")
                End If
                Exit Sub
            End If
            ' The VAT authorisation is checked anew on every call; when it is missing, the
            ' contract window opens and the download does not start.
            GuidAutorizzatoPIVA = VerificaGiudPartitaIVAAutorizzato()
            If Not GuidAutorizzatoPIVA Then
                ApriMascheraPrivacy()
                Exit Sub
            End If
            ' The download runs on a background STA thread so the window stays responsive; as a
            ' background thread it does not keep the process alive on exit.
            Dim th As New Threading.Thread(New Threading.ThreadStart(AddressOf VerificaFattureSDI)) With {.IsBackground = True, .Name = "VerificaFattureSDI"}
            th.SetApartmentState(Threading.ApartmentState.STA)
            th.Start()
            ' The timer then polls until the download finishes.
            TimerListaDaSdi.Enabled = True
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "EseguiLetturaFattureSDI", False)
        End Try
    End Sub

    Private Sub TimerListaDaSdi_Tick(sender As Object, e As EventArgs) Handles TimerListaDaSdi.Tick
        ' The timer is switched off at once so ticks never overlap; it is switched back on while
        ' the download is running or the start date still holds the 1980 marker.
        TimerListaDaSdi.Enabled = False
        Try
            If FaseScaricamentoFatt OrElse Year(DataInizioListaAcq) <= 1980 Then
                TimerListaDaSdi.Enabled = True
            Else
                ' Once the download is finished, the filters are widened and the list reloaded,
                ' and the timer stays off.
                SistemaFiltri()
                ElencaFatture()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TimerListaDaSdiConteggio_Tick(sender As Object, e As EventArgs) Handles TimerListaDaSdiConteggio.Tick
        Try
            ' The timer stays off while the question is open, so ticks do not pile up.
            TimerListaDaSdiConteggio.Enabled = False
            ' A positive count asks once; whatever the answer, the Exit Sub leaves the timer off.
            If FattureDaScaricare > 0 Then
                If MsgBox("Sono presenti " & FattureDaScaricare & " nuovi documenti ricevuti, vuoi scaricarli adesso?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.Yes Then
                    EseguiLetturaFattureSDI()
                End If
                Exit Sub
            ElseIf FattureDaScaricare < 0 AndAlso Not FaseConteggioFattureDaScaricare Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        TimerListaDaSdiConteggio.Enabled = True
    End Sub

    ''' <summary>A new print style: saved, and the invoice shown again with it.</summary>
    Private Sub cmbModulo_Closed(sender As Object, e As EventArgs) Handles cmbModulo.DropDownClosed
        ' Clearing the name keeps StampaRiga from calling Letto for the previous file.
        NomeFileStampato = ""
        ' The chosen style is saved in the FatturaPA/Costanti/Modulo setting for later sessions.
        SaveSetting("FatturaPA", "Costanti", "Modulo", cmbModulo.Text)
        StampaRiga(Nothing)
    End Sub

    Private Sub rptcLista_Click(sender As Object, e As EventArgs) Handles rptcLista.Click
        ' Clicking any line shows its invoice, through Testata.
        StampaRiga(Nothing)
    End Sub

    Private Sub grCedenti_Click(sender As Object, e As EventArgs) Handles grCedenti.Click
        FIltraCedenti()
    End Sub

    Private Sub grCessionari_Click(sender As Object, e As EventArgs) Handles grCessionari.Click
        FIltraCessionari()
    End Sub

    ''' <summary>The name chosen in a filter grid ("Tutti" when none).</summary>
    Private Shared Function Scelto(ByVal Griglia As Janus.Windows.GridEX.GridEX, ByVal Campo As String, ByVal Tutti As String) As String
        ' With no current row, a bound item that is not a DataRowView, or a null field, the "all"
        ' value is returned.
        Dim R = TryCast(Griglia.CurrentRow?.DataBoundItem, DataRowView)
        If R Is Nothing OrElse IsDBNull(R(Campo)) Then Return Tutti
        Return R(Campo)
    End Function

    ''' <summary>Shows only the invoices of the supplier and of the customer chosen in the two filter grids, with their rows.</summary>
    Private Sub Filtra()
        Dim Cedente As String = Scelto(grCedenti, "CEDENTI", StringaTuttiCedenti)
        Dim Cessionario As String = Scelto(grCessionari, "CESSIONARI", StringaTuttiCessionari)
        ' The current cell is cleared because a DataGridView refuses to hide its current row.
        rptcLista.CurrentCell = Nothing
        For Each V As DataGridViewRow In rptcLista.Rows
            ' Each row's Tag holds its GridEX row, and lines are judged by their invoice, so they
            ' show and hide with it; rows without such a Tag are left as they are.
            Dim R As Janus.Windows.GridEX.GridEXRow = Testata(TryCast(V.Tag, Janus.Windows.GridEX.GridEXRow))
            If R Is Nothing Then Continue For
            ' Names are compared after trimming, and each "all" string switches its filter off;
            ' both filters must pass.
            V.Visible = (Cedente = StringaTuttiCedenti OrElse Trim(R.Cells("CEDENTE").Value & "") = Cedente) AndAlso
                        (Cessionario = StringaTuttiCessionari OrElse Trim(R.Cells("CESSIONARIO").Value & "") = Cessionario)
        Next
    End Sub

    ''' <summary>
    ''' Both filter grids apply both filters together, so a change in either one re-filters on
    ''' supplier and customer.
    ''' </summary>
    Private Sub FIltraCedenti()
        Filtra()
    End Sub

    Private Sub FIltraCessionari()
        Filtra()
    End Sub

    ''' <summary>Sets the header's account: the one the lines share, "Vedi dettaglio", or "Conto non presente" (ROSSO).</summary>
    Private Sub VerificaContoTestataDiversi(ByVal Riga As Janus.Windows.GridEX.GridEXRow)
        Try
            Dim Conto As String = ""
            Dim Vuoto As Boolean = False
            Dim Rs As New ADODB.Recordset
            Rs.Open(ComandoRicevute("SELECT CONTO FROM R_DatiBeniServizi WHERE CODICEAZ=? AND NTESTATA=?", CodAnaAzienda, Riga.Cells("NTESTATA").Value), , 1, 1)
            Dim Righe As Integer = 0
            Do While Not Rs.EOF
                Righe += 1
                ' A null CONTO counts as empty.
                Dim C As String = If(IsDBNull(Rs.Fields("CONTO").Value), "", Rs.Fields("CONTO").Value)
                ' With lines "A","A" the result is "A"; with "A","B" it is "Vedi dettaglio"; one
                ' empty line sets Vuoto, which then overrides either result.
                If Len(C) = 0 Then
                    Vuoto = True
                ElseIf Len(Conto) = 0 Then
                    Conto = C
                ElseIf Conto <> C Then
                    Conto = "Vedi dettaglio"
                End If
                Rs.MoveNext()
            Loop
            Rs.Close()
            ' With no lines at all, Conto stays "" and ROSSO is false.
            If Vuoto OrElse (Righe = 1 AndAlso Len(Conto) = 0) Then Conto = "Conto non presente"
            Riga.Cells("CONTOTESTATA").Value = Conto
            ' ROSSO is true only for the missing-account case.
            Riga.Cells("ROSSO").Value = (Conto = "Conto non presente")
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaContoTestataDiversi", False)
        End Try
    End Sub

    ''' <summary>Sets the header's deductibility: the rate its summaries share, or "Vedi dettaglio".</summary>
    Private Sub VerificaDetraibileTestataDiversi(ByVal Riga As Janus.Windows.GridEX.GridEXRow)
        Try
            Dim Detraibile As String = ""
            Dim Rs As New ADODB.Recordset
            ' Null rates are excluded in SQL, and the comparison is done as decimals, so "50" and
            ' "50,00" count as equal; the first different rate ends the loop.
            Rs.Open(ComandoRicevute("SELECT DETRAIBILE FROM R_DATIRIEPILOGO WHERE CODICEAZ=? AND NTESTATA=? AND DETRAIBILE IS NOT NULL", CodAnaAzienda, Riga.Cells("NTESTATA").Value), , 1, 1)
            Do While Not Rs.EOF
                If Len(Detraibile) = 0 Then
                    Detraibile = Rs.Fields("DETRAIBILE").Value
                ElseIf CDec(Detraibile) <> CDec(Rs.Fields("DETRAIBILE").Value) Then
                    Detraibile = "Vedi dettaglio"
                    Exit Do
                End If
                Rs.MoveNext()
            Loop
            Rs.Close()
            ' An invoice without summaries gets "".
            Riga.Cells("DETRAIBILETESTATA").Value = Detraibile
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaDetraibileTestataDiversi", False)
        End Try
    End Sub

    ''' <summary>Saves the account of a line of the invoice Riga (its description is cleared).</summary>
    Private Sub SalvaConto(ByVal Riga As Janus.Windows.GridEX.GridEXRow, ByVal Conto As String, ByVal NrLinea As Object, ByVal RigaLinea As Janus.Windows.GridEX.GridEXRow)
        Try
            Dim Rs As New ADODB.Recordset
            ' NrLinea is matched against NUMEROLINEA of the invoice's lines; with no match,
            ' nothing is written and no message is shown.
            Rs.Open(ComandoRicevute("SELECT CONTO, CONTODESCRIZIONE FROM R_DatiBeniServizi WHERE CODICEAZ=? AND NTESTATA=? AND NUMEROLINEA=?", CodAnaAzienda, Riga.Cells("NTESTATA").Value, NrLinea), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            If Not Rs.EOF Then
                Rs.Fields("CONTO").Value = Conto
                ' CONTODESCRIZIONE is emptied every time the account is set here.
                Rs.Fields("CONTODESCRIZIONE").Value = ""
                Rs.Update()
            End If
            Rs.Close()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "Salvaconto", False)
        End Try
    End Sub

    Private Sub SalvaContoTestata(ByVal Riga As Janus.Windows.GridEX.GridEXRow, ByVal Conto As String)
        Try
            Dim Rs As New ADODB.Recordset
            Rs.Open(ComandoRicevute("SELECT CONTO FROM T_DATIGENERALI WHERE CODICEAZ=? AND NTESTATA=?", CodAnaAzienda, Riga.Cells("NTESTATA").Value), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            If Not Rs.EOF Then
                ' Only the header's CONTO changes; its lines keep their own accounts.
                Rs.Fields("CONTO").Value = Conto
                Rs.Update()
            End If
            Rs.Close()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "SalvaContoTestata", False)
        End Try
    End Sub

    ''' <summary>Prints the current invoice from its file with the chosen style.</summary>
    Private Sub StampaFacq()
        Dim R As Janus.Windows.GridEX.GridEXRow = Testata(Nothing)
        If R Is Nothing Then Exit Sub
        Dim NomeFile As String = R.Cells("NOMEFILEXML").Value & ""
        ' An empty file name and a missing file get different messages; nothing is printed in
        ' either case.
        If Len(NomeFile) = 0 Then
            MsgBox("Generare il file xml prima di stampare", MsgBoxStyle.Information, "Controllo:")
        ElseIf Not IO.File.Exists(NomeFile) Then
            MsgBox("File " & NomeFile & " non trovato", MsgBoxStyle.Information, "Controllo:")
        Else
            basModulo.StampaXml(ConvertiFileStampa(NomeFile, R.Cells("FORMATOTRASMISSIONE").Value, cmbModulo.Text), cmbModulo.Text, NomeFile)
        End If
    End Sub

    ''' <summary>Deletes the current invoice from every table of the company that holds it, then lists again.</summary>
    Private Sub EliminaFatt()
        Try
            Dim R As Janus.Windows.GridEX.GridEXRow = Testata(Nothing)
            If R Is Nothing Then Exit Sub
            ' The default button is No, so pressing Enter does not delete.
            If MsgBox("Confermi l'eliminazione del documento selezionato?", MsgBoxStyle.YesNo + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton2, "Controllo:") <> MsgBoxResult.Yes Then Exit Sub
            Dim Tabelle As New List(Of String) From {"R_altriDatiGestionali", "R_ArticoliFornitore", "R_Cassa_previdenziale", "R_Contratti", "R_Convenzioni", "R_DatiBeniServizi", "R_DATIRIEPILOGO", "R_DDT", "R_Fatturecollegate",
                "R_LineaDDT", "R_Ordini", "R_Ricezioni", "R_Sconti", "R_ScontiMaggiorazione", "T_Cessionario", "T_DatiGenerali", "T_DatiPagamento", "T_TRASPORTO"}
            ' FILECREATIACQ rows are removed only for received invoices.
            If R.Cells("TIPORE").Value & "" = "Ricevute" Then Tabelle.Add("FILECREATIACQ")
            ' As the DEV list deletes (the stand-in ADODB.Command runs no action query with parameters).
            For Each T As String In Tabelle
                ' Quotes in the company code are doubled and NTESTATA passes through CLng, so only
                ' a number enters the SQL. Each table is a separate DELETE: an error partway
                ' leaves the earlier tables emptied, reports the error and skips the reload.
                Base.Execute(ConvSQL("DELETE * FROM " & T & " WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NTESTATA=" & CLng(R.Cells("NTESTATA").Value), True, False))
            Next
            ElencaFatture()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "EliminaFatt", False)
        End Try
    End Sub

    ''' <summary>True when the ticked invoices are all reverse-charge (coloured) or all not.</summary>
    Private Function ControloTipiDocOmogenei() As Boolean
        ' For these two origins the check is skipped and the result is always True.
        If PROGRAMMADIORIGINE = "GESTIONALE" OrElse PROGRAMMADIORIGINE = "PARCELLAZIONE" Then Return True
        ' Counts the distinct values of "COLORE is not empty": two coloured invoices and one plain
        ' give 2, so False; nothing ticked gives 0, so True.
        Dim Colori = TestateSpuntate().Select(Function(R) Len(R.Cells("COLORE").Value & "") > 0).Distinct().Count()
        Return Colori <= 1
    End Function

    ''' <summary>Copies the files of the ticked invoices (the signed copy when there is one, and the metadata file) to a folder.</summary>
    Private Sub EportaFileXmlAcquisti()
        Try
            Dim Righe = TestateSpuntate()
            If Righe.Length = 0 Then
                MsgBox("Nessun documento selezionato", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Controllo:")
                Exit Sub
            End If
            Dim FBD As New FolderBrowserDialog
            Try
                ' The last export folder is preset, and any error reading the setting is ignored.
                FBD.SelectedPath = GetSetting("FatturaPAUI", "Costanti", "UltimaPath")
            Catch
            End Try
            If FBD.ShowDialog <> DialogResult.OK Then Exit Sub
            For Each R As Janus.Windows.GridEX.GridEXRow In Righe
                Dim NomeFile As String = R.Cells("NOMEFILEXML").Value & ""
                ' Invoices whose XML file is missing are skipped without a message.
                If Not IO.File.Exists(NomeFile) Then Continue For
                ' The signed ".p7m" copy is taken in place of the plain XML when it exists.
                Dim Files As New List(Of String) From {If(IO.File.Exists(NomeFile & ".p7m"), NomeFile & ".p7m", NomeFile)}
                If ScaricaMetaDati Then
                    Dim Rs As New ADODB.Recordset
                    Rs.Open(ComandoRicevute("SELECT NOMEFILEMT FROM FILECREATIACQ WHERE CODICEAZ=? AND NTESTATA=?", CodAnaAzienda, R.Cells("NTESTATA").Value), , 1, 1)
                    ' The metadata file comes from FilexmlACQ under CartellaDtb, only when
                    ' ScaricaMetaDati is set and FILECREATIACQ names one.
                    If Not Rs.EOF AndAlso Len(Rs.Fields("NOMEFILEMT").Value & "") > 0 Then Files.Add(CartellaDtb & "\FilexmlACQ\" & Rs.Fields("NOMEFILEMT").Value)
                    Rs.Close()
                End If
                For Each F As String In Files.Where(Function(X) IO.File.Exists(X))
                    Dim Destinazione As String = FBD.SelectedPath & "\" & IO.Path.GetFileName(F)
                    ' An existing destination is overwritten only after a Yes; a No skips just
                    ' that file.
                    If IO.File.Exists(Destinazione) AndAlso MsgBox("Il file " & Destinazione & " esiste già, vuoi sovrascriverlo?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Yes Then Continue For
                    IO.File.Copy(F, Destinazione, True)
                Next
            Next
            MsgBox("Esportazione terminata in " & FBD.SelectedPath, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Controllo:")
            ' The folder is remembered only after an export that completed without an error.
            SaveSetting("FatturaPAUI", "Costanti", "UltimaPath", FBD.SelectedPath)
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "EportaFileXmlAcquisti")
        End Try
    End Sub

    ''' <summary>Writes the visible columns of the rows shown to a CSV file the user chooses.</summary>
    Private Sub EsportaCSVJanus(ByVal Lista As Janus.Windows.GridEX.GridEX)
        ' Under TsPlus the file goes to this fixed client path, with no dialog.
        Dim NomeFile As String = "\\tsclient\webfile\ElencoFatture.csv"
        If Not TsPlus Then
            Dim Dlg As New SaveFileDialog With {.Filter = "File csv|*.csv", .FileName = "ElencoFatture.csv"}
            If Dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            NomeFile = Dlg.FileName
        End If
        ' Only visible text columns, in their display order.
        Dim Colonne = Lista.Columns.Cast(Of DataGridViewColumn)().Where(Function(C) C.Visible AndAlso TypeOf C Is DataGridViewTextBoxColumn).OrderBy(Function(C) C.DisplayIndex).ToList()
        ' Every value is quoted and inner quotes are doubled: ab"c becomes "ab""c", and null
        ' becomes "".
        Dim Campo As Func(Of Object, String) = Function(V) """" & Replace(V & "", """", """""") & """"
        Dim Testo As New System.Text.StringBuilder
        ' A semicolon-separated header line comes first, then one line per visible row;
        ' Encoding.UTF8 makes WriteAllText start the file with a byte-order mark.
        Testo.AppendLine(String.Join(";", Colonne.Select(Function(C) Campo(C.HeaderText))))
        For Each R As DataGridViewRow In Lista.Rows
            If R.Visible Then Testo.AppendLine(String.Join(";", Colonne.Select(Function(C) Campo(R.Cells(C.Index).Value))))
        Next
        IO.File.WriteAllText(NomeFile, Testo.ToString(), System.Text.Encoding.UTF8)
        MsgBox("Esportazione terminata in " & NomeFile, MsgBoxStyle.Information, "Controllo:")
    End Sub

    ''' <summary>The ticked received invoices, for the accounting packages.</summary>
    Private Function TestateDaRegistrare() As Collection
        Dim Raggruppamento As New Collection
        For Each R As Janus.Windows.GridEX.GridEXRow In TestateSpuntate()
            ' Only rows with TIPORE "Ricevute" are kept, so ticked issued invoices are dropped;
            ' the empty-case message is shown here, and callers simply exit.
            If R.Cells("TIPORE").Value & "" = "Ricevute" Then Raggruppamento.Add(R.Cells("NTESTATA").Value)
        Next
        If Raggruppamento.Count = 0 Then MsgBox("Nessun documento selezionato", MsgBoxStyle.Information, "Controllo:")
        Return Raggruppamento
    End Function

    Private Sub RegistraInZallaFenGestionale()
        Try
            Dim Raggruppamento = TestateDaRegistrare()
            If Raggruppamento.Count = 0 Then Exit Sub
            Dim Registrazione As New clsRaccordoGestionali.RaccordoGestionali
            ' The package link gets the connection strings and the company before registering;
            ' afterwards the database is reopened with RiapriDTB and the list reloaded.
            Registrazione.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
            Registrazione.RegistraInZallaFenGestionale(Raggruppamento, Me)
            RiapriDTB()
            ElencaFatture()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "RegistraInZallaFenGestionale", False)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the procedure above, for the other package.
    ''' </summary>
    Private Sub RegistraInZallaFenParcellazione()
        Try
            Dim Raggruppamento = TestateDaRegistrare()
            If Raggruppamento.Count = 0 Then Exit Sub
            Dim Registrazione As New clsRaccordoGestionali.RaccordoGestionali
            Registrazione.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
            Registrazione.RegistraInZallaFenParcellazione(Raggruppamento, Me)
            RiapriDTB()
            ElencaFatture()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "RegistraInZallaFenParcellazione", False)
        End Try
    End Sub

    ''' <summary>Registers the ticked invoices in the Enterprise package when every line has an account.</summary>
    Private Sub RegistraInJalvevioEnterprise()
        Try
            Dim NumeriTestate = TestateDaRegistrare()
            If NumeriTestate.Count = 0 Then Exit Sub
            ' Autoparcella is True when any ticked invoice, issued ones included, has COLORE
            ' "ARANCIONE".
            Dim Autoparcella As Boolean = TestateSpuntate().Any(Function(R) R.Cells("COLORE").Value & "" = "ARANCIONE")
            For Each N In NumeriTestate
                Dim Rs As New ADODB.Recordset
                ' A single line with a null or empty CONTO in any invoice blocks the whole
                ' registration before anything is passed on.
                Rs.Open(ComandoRicevute("SELECT NTESTATA FROM R_DatiBeniServizi WHERE CODICEAZ=? AND NTESTATA=? AND (CONTO IS NULL OR CONTO='')", CodAnaAzienda, N), , 1, 1)
                Dim Mancante As Boolean = Not Rs.EOF
                Rs.Close()
                If Mancante Then
                    MsgBox("Attenzione, alcuni conti non sono stati valorizzati. Non è possibile procedere alla registrazione.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Controllo:")
                    Exit Sub
                End If
            Next
            Dim Registrazione As New clsRaccordoGestionali.RaccordoGestionali
            Registrazione.InizializzaDll(StrConnessione, StrConnessioneTMP, CodAnaAzienda)
            Dim TuttoOk As Boolean = Registrazione.RegistraInZallaFenEnterprise(NumeriTestate, DBAziendaJalvevio, True, Autoparcella, Me)
            RiapriDTB()
            ' RiapriDTB runs in any case, but the list is reloaded only when the package reports
            ' success.
            If TuttoOk Then ElencaFatture()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "RegistraInJalvevioEnterprise", False)
        End Try
    End Sub
End Class
