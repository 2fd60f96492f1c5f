Imports System.Data.OleDb
Imports System.Xml
Imports System.Xml.XPath
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.Services
Imports DevExpress.XtraRichEdit.Commands
Imports DevExpress.XtraRichEdit.API
Imports DevExpress.XtraRichEdit.API.Native
Imports System.IO
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports Janus.Windows
Imports System.Xml.Serialization
Imports Newtonsoft
Imports DevExpress.XtraPrinting
Imports System.Data.SqlClient
Imports DevExpress.XtraScheduler
Imports DevExpress.Services
Imports System.ServiceModel

Partial Public Class frmElencoFattureContabilita
    Inherits UserControl

#Region "Funzioni e procedure utili al programma"
    ''' <summary>
    ''' Fills rptcLista with received and/or issued invoices for the period and filters: one row per
    ''' invoice body, with lines, VAT summary, payments and attachments as child rows. It then fills
    ''' the supplier and customer filter grids. Does nothing while CARICA is True.
    ''' </summary>
    Public Sub ElencaFatture()
        ' The guard comes before anything is cleared, so while CARICA is True the grids, filter
        ' tables and progress bar keep whatever the previous listing left in them.
        If CARICA = True Then
            Exit Sub
        End If
        ' Under TsPlus the menu is shown only when started externally; otherwise it is always
        ' shown.
        If TsPlus = True Then
            ' MENU is only ever made visible here, never hidden, so under TsPlus without an
            ' external start its current visibility is left unchanged rather than forced off.
            If AvvioEsterno = True Then
                If MENU.Visible = False Then
                    MENU.Visible = True
                End If
            End If
        Else
            MENU.Visible = True
        End If


        ' Starts empty and is reassigned at the top of each pass, so the folder used to build a
        ' file path always matches the kind of invoice being read.
        Dim xmlPath As String = ""
        Dim RecFatture As New ADODB.Recordset
        Dim SottoDs As System.Data.DataRow
        ' Marks whether any summary of the current body has an N6 nature code. It is reset before
        ' each body's summaries are read, so one body's mark never spills onto the next header
        ' row.
        Dim AperturaFattura As Boolean = False
        '
        '
        On Error Resume Next
        ' These focus and progress calls run under Resume Next, so a missing status panel or a
        ' control that cannot take focus is ignored instead of reaching ERR_ElencaFatture. Focus
        ' moves through cmbRE and the status bar and ends on rptcLista.
        UiStatusBar.Panels("pgbTempo").ProgressBarValue = 0
        cmbRE.Focus()
        UiStatusBar.Focus()
        rptcLista.Focus()
        On Error GoTo 0
        '
        On Error GoTo ERR_ElencaFatture
        'CARICO LA TABELLA DEI CEDENTI COL FILTRO
        rptcLista.ClearItems()
        grCedenti.ClearItems()
        grCessionari.ClearItems()
        ' DataTable.Clear removes the rows but keeps the columns, so the CONTA, CEDENTI and
        ' CESSIONARI columns used below are still defined after the clear.
        TabellaCedenti.Clear()
        TabellaCessionari.Clear()

        ' The "all" row is added before any invoice and starts at 0. Its CONTA grows only when a
        ' new name is added, so it counts distinct suppliers, not invoices. Example: invoices from
        ' A, A and B give A=2, B=1 and the all row 2.
        SottoDs = TabellaCedenti.Rows.Add()
        '
        SottoDs.BeginEdit()
        SottoDs("CONTA") = 0
        ' StringaTuttiCedenti is the key that later Select calls use to find this row again. It
        ' goes into the filter expression without quote doubling, so the lookup only works while
        ' that value contains no single quote.
        SottoDs("CEDENTI") = StringaTuttiCedenti
        SottoDs.EndEdit()

        ' Same rule for customers: the all row ends up counting distinct customer names.
        SottoDs = TabellaCessionari.Rows.Add()
        '
        SottoDs.BeginEdit()
        SottoDs("CONTA") = 0
        SottoDs("CESSIONARI") = StringaTuttiCessionari
        SottoDs.EndEdit()
        '
        Me.Cursor = Cursors.WaitCursor
        xmlPath = CartellaDtb & "\FilexmlACQ"
        Dim TROVATO() As System.Data.DataRow
        Dim Rigo, RigoDettLinea As Janus.Windows.GridEX.GridEXRow
        Dim CedentePrestatoreC As String = ""
        Dim CessionarioCommittenteC As String = ""
        Dim TipoAv As String = ""
        Dim DettLinRec As Janus.Windows.GridEX.GridEXRow
        Dim RigoDatiRiepilogo As Janus.Windows.GridEX.GridEXRow

        Dim NomeFile As String = ""
        ' Receives the whole deserialized XML document for one file: one header plus one or more
        ' bodies.
        Dim DatiFat As FatturaElettronicaType
        '
        Dim Reader As StreamReader
        '
        Dim MyXmlSer As XmlSerializer = New XmlSerializer(GetType(FatturaElettronicaType))
        '
        Dim FatturaElettronicaLinee As FatturaElettronicaBodyType
        Dim DettaglioLinea As DettaglioLineeType
        Dim CodiceArticoliLinea As CodiceArticoloType
        ' Drives the outer loop. Pass 0 reads received invoices (TIPOAV 'A', FILECREATIACQ, the
        ' FilexmlACQ folder) and pass 1 reads issued ones (TIPOAV 'V', FILECREATI, the Filexml
        ' folder).
        Dim Indice As Short
        '
        Dim DatiBeniServizi As Janus.Windows.GridEX.GridEXRow
        Dim DatiPagamento As Janus.Windows.GridEX.GridEXRow
        Dim Allegati As Janus.Windows.GridEX.GridEXRow
        '
        Dim DatiRiep As DatiRiepilogoType
        '
        Dim RecR_DatiBeniServizi As New ADODB.Recordset
        '
        Dim DatiPagamentoL As DatiPagamentoType
        '
        Dim DettaglioPagamentoL As DettaglioPagamentoType
        '
        Dim Allegato As AllegatiType
        Dim fltQuery As String = ""
        Dim flgReg As String = ""
        '
        Dim FTS As New clsSemplificataFSM10.clsFatturaSemplificata

        ' Both bounds are inclusive and apply to DATARICEZIONE, the receipt date, not the document
        ' date.
        fltQuery = " AND T_DatiGenerali.DATARICEZIONE>=" & DQ(dtpDa.Value, "MM/dd/yyyy") & " AND T_DatiGenerali.DATARICEZIONE<=" & DQ(dtpA.Value, "MM/dd/yyyy") & " "
        '
        '
        Select Case cmbRegistrate.SelectedValue
            Case "Si"
                ' Under SQL comparison rules a null NTESTATAABACO does not satisfy <> 0, so "Si"
                ' returns only rows with a real nonzero number. "No" lists the null case
                ' explicitly so that those rows are included.
                flgReg = " AND NTESTATAABACO<>0 "
            Case "No"
                flgReg = " AND (NTESTATAABACO=0 OR NTESTATAABACO IS NULL) "
        End Select
        '
        For Indice = 0 To 1 'Emesse e ricevute
            '
            Select Case Indice
                Case 0
                    ' "Emesse" skips this received pass and "Ricevute" skips the issued pass. Any
                    ' other text in cmbRE runs both passes.
                    Select Case cmbRE.Text
                        Case "Emesse"
                            ' Jumps straight to the Next of the outer loop. No recordset was
                            ' opened for this pass, so there is nothing to close.
                            GoTo PROSSIMO
                    End Select

                    RecFatture = New ADODB.Recordset
                    ' Received invoices are joined to their file record on company code and
                    ' NTESTATA. Only this query selects FILECREATIACQ.IDSDI, which is why the
                    ' IDSDI cell is read only when Indice is 0.
                    RecFatture.Open("SELECT T_DatiGenerali.NTESTATA, FILECREATIACQ.NOMEFILE AS NOMEFILE, FILECREATIACQ.IDSDI, T_DatiGenerali.ANNOABACO, T_DatiGenerali.NTESTATAABACO, " &
                    "T_DatiGenerali.DATARICEZIONE, T_DatiGenerali.LETTO, T_DatiGenerali.CONTO, T_DatiGenerali.DETRAIBILE FROM T_DatiGenerali INNER JOIN FILECREATIACQ ON (T_DatiGenerali.CODICEAZ = " &
                    "FILECREATIACQ.CODICEAZ) AND (T_DatiGenerali.NTESTATA = FILECREATIACQ.NTESTATA) " &
                    "WHERE T_DatiGenerali.CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND T_DatiGenerali.TIPOAV='A'" &
                    fltQuery & flgReg, Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    '
                    xmlPath = CartellaDtb & "\FilexmlACQ"
                    ' Copied into every row's TIPORE cell, which tells received rows from issued
                    ' ones in the combined grid.
                    TipoAv = "Ricevute"
                    '
                    Select Case PROGRAMMADIORIGINE
                        Case "GESTIONALE"
                            UiCommandManager1.Commands("Apri in ZallaFen Gestionale").IsEnabled = True
                            UiCommandManager1.Commands("Registra in ZallaFen Gestionale").IsEnabled = True
                        Case "PARCELLAZIONE"
                            UiCommandManager1.Commands("Apri in ZallaFen Parcellazione").IsEnabled = True
                            UiCommandManager1.Commands("Registra in ZallaFen Parcellazione").IsEnabled = True
                    End Select

                Case 1
                    Select Case cmbRE.Text
                        Case "Ricevute"
                            GoTo PROSSIMO
                    End Select

                    RecFatture = New ADODB.Recordset
                    ' Issued invoices are joined on PROGRESSIVOINVIO and company code. NOMEFILEXML
                    ' is aliased to NOMEFILE, so the row-building code below reads the same field
                    ' name in both passes.
                    RecFatture.Open("SELECT T_DatiGenerali.NTESTATA, FILECREATI.NOMEFILEXML AS NOMEFILE, T_DatiGenerali.ANNOABACO, " &
                    "T_DatiGenerali.NTESTATAABACO, T_DatiGenerali.DATARICEZIONE, T_DatiGenerali.LETTO, T_DatiGenerali.CONTO, T_DatiGenerali.DETRAIBILE " &
                    "FROM FILECREATI INNER JOIN T_DatiGenerali ON (T_DatiGenerali.PROGRESSIVOINVIO = FILECREATI.PROGRESSIVOINVIO) AND " &
                    "(FILECREATI.CODICEAZ = T_DatiGenerali.CODICEAZ) " &
                    "WHERE T_DatiGenerali.CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'  AND T_DatiGenerali.TIPOAV='V'" &
                    fltQuery & flgReg, Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    '
                    xmlPath = CartellaDtb & "\Filexml"
                    TipoAv = "Emesse"
                    '
                    UiCommandManager1.Commands("Apri in ZallaFen Gestionale").IsEnabled = False
                    UiCommandManager1.Commands("Registra in ZallaFen Gestionale").IsEnabled = False
                    UiCommandManager1.Commands("Apri in ZallaFen Parcellazione").IsEnabled = False
                    UiCommandManager1.Commands("Registra in ZallaFen Parcellazione").IsEnabled = False
            End Select
            '
            '
            On Error Resume Next
            ' The bar is reset at the start of each pass, so with both kinds loaded it fills
            ' twice, once per recordset.
            UiStatusBar.Panels("pgbTempo").ProgressBarValue = 0
            ' A keyset cursor gives a real RecordCount. The extra 5 keeps the maximum above the
            ' one step per record taken at PROSS, and keeps it positive when no records are found.
            UiStatusBar.Panels("pgbTempo").ProgressBarMaxValue = RecFatture.RecordCount + 5
            On Error GoTo 0
            '
            On Error GoTo ERR_ElencaFatture

            ' If Open failed, the handler resumed at the next statement and left the recordset
            ' closed. This check then skips the pass instead of reading EOF on a closed recordset.
            If RecFatture.State = ADODB.ObjectStateEnum.adStateClosed Then GoTo PROSSIMO
            Do While RecFatture.EOF = False
                ' The stored value is a bare file name and is joined to the folder chosen for the
                ' current pass.
                NomeFile = xmlPath & "\" & RecFatture.Fields("NOMEFILE").Value
                'CONTROLLO SE E' UNA FATTURA SEMPLIFICATA
                If IO.File.Exists(NomeFile) = False Then GoTo PROSS
                ' The result picks which of the two readers below builds the row. Simplified files
                ' are never given to the XmlSerializer.
                Dim FATTURASEMPLIFICATA As Boolean = FatturaSempificata(NomeFile)

                ' Simplified invoices are read through clsFatturaSemplificata by file path, with
                ' FormatoTrasmissione fixed to FSM10. Tax codes, transmission number and total are
                ' left empty for them.
                If FATTURASEMPLIFICATA = True Then
                    ' AddItem with no parent creates a root-level row. Simplified invoices get
                    ' only this header row, with no line, summary, payment or attachment children.
                    Rigo = rptcLista.AddItem()
                    Rigo.BeginEdit()
                    '
                    Rigo.Cells("CHECK").Value = ""
                    Rigo.Cells("TIPO").Value = ""
                    ' TIPO is cleared first so that, if ConvertiTipo or the file read raises an
                    ' error, the handler resumes past this line and the cell is left as an empty
                    ' string rather than unset.
                    Rigo.Cells("TIPO").Value = ConvertiTipo(FTS.TipoDoc(NomeFile))
                    CedentePrestatoreC = FTS.RagioneSocialeCedentePrestatore(NomeFile)
                    '
                    Rigo.Cells("NTESTATA").Value = RecFatture.Fields("NTESTATA").Value
                    ' The grid cell gets the name as read, before the Trim further down, while the
                    ' tally tables are keyed on the trimmed name.
                    Rigo.Cells("CEDENTE").Value = CedentePrestatoreC
                    ' These defaults are written before the recordset values so that a null
                    ' ANNOABACO or NTESTATAABACO still leaves a usable value in the cell.
                    Rigo.Cells("ANNOABACO").Value = ""
                    Rigo.Cells("NTESTATAABACO").Value = "0"
                    Rigo.Cells("Registrata").Value = "No"
                    '
                    If IsDBNull(RecFatture.Fields("ANNOABACO").Value) = False Then
                        Rigo.Cells("ANNOABACO").Value = RecFatture.Fields("ANNOABACO").Value
                    End If
                    If IsDBNull(RecFatture.Fields("NTESTATAABACO").Value) = False Then
                        Rigo.Cells("NTESTATAABACO").Value = RecFatture.Fields("NTESTATAABACO").Value
                    End If
                    ' A record counts as registered when NTESTATAABACO is not zero, the same rule
                    ' the "Si"/"No" filter uses. A null value stays "0" and reads as not
                    ' registered.
                    If CLng(Rigo.Cells("NTESTATAABACO").Value) <> 0 Then
                        Rigo.Cells("Registrata").Value = "Si"
                    End If
                    '
                    CedentePrestatoreC = Trim$(CedentePrestatoreC)
                    '
                    '
                    TROVATO = TabellaCedenti.Select("CEDENTI='" & Replace(CedentePrestatoreC, "'", "''") & "'")
                    If TROVATO.Count = 0 Then
                        'SE NON LO TROVO LO AGGIUNGO NELLA TABELLA QUERY E QUERY2
                        SottoDs = TabellaCedenti.Rows.Add()
                        '
                        SottoDs.BeginEdit()
                        '
                        SottoDs("CONTA") = 1
                        SottoDs("CEDENTI") = CedentePrestatoreC
                        SottoDs.EndEdit()
                        '
                        TROVATO = TabellaCedenti.Select("CEDENTI='" & StringaTuttiCedenti & "'")
                        If TROVATO.Count > 0 Then
                            SottoDs = TROVATO(0)
                            SottoDs.BeginEdit()
                            SottoDs("CONTA") = SottoDs("CONTA") + 1
                            SottoDs.EndEdit()
                        End If
                    Else
                        ' A repeat sighting raises only that supplier's own count. The all row is
                        ' left alone.
                        SottoDs = TROVATO(0)
                        SottoDs.BeginEdit()
                        SottoDs("CONTA") = SottoDs("CONTA") + 1
                        SottoDs.EndEdit()
                    End If

                    ' The simplified reader supplies no tax code for the supplier, so the cell is
                    ' set empty while the VAT number is read from the file.
                    Rigo.Cells("CODICEFISCALECEDENTE").Value = ""
                    Rigo.Cells("PARTITAIVACEDENTE").Value = FTS.PartitaIVACedentePrestatore(NomeFile)


                    CessionarioCommittenteC = FTS.RagioneSocialeCessionarioCommittente(NomeFile)

                    CessionarioCommittenteC = Trim$(CessionarioCommittenteC)

                    '
                    TROVATO = TabellaCessionari.Select("CESSIONARI='" & Replace(CessionarioCommittenteC, "'", "''") & "'")
                    ' The customer tally follows the same add-or-increment rule as the supplier
                    ' tally above, against TabellaCessionari.
                    If TROVATO.Count = 0 Then
                        SottoDs = TabellaCessionari.Rows.Add()
                        '
                        SottoDs.BeginEdit()
                        '
                        SottoDs("CONTA") = 1
                        SottoDs("CESSIONARI") = CessionarioCommittenteC
                        SottoDs.EndEdit()
                        '
                        TROVATO = TabellaCessionari.Select("CESSIONARI='" & StringaTuttiCessionari & "'")
                        If TROVATO.Count > 0 Then
                            SottoDs = TROVATO(0)
                            SottoDs.BeginEdit()
                            SottoDs("CONTA") = SottoDs("CONTA") + 1
                            SottoDs.EndEdit()
                        End If
                    Else
                        SottoDs = TROVATO(0)
                        SottoDs.BeginEdit()
                        SottoDs("CONTA") = SottoDs("CONTA") + 1
                        SottoDs.EndEdit()
                    End If

                    Rigo.Cells("FormatoTrasmissione").Value = "FSM10"

                    Rigo.Cells("TIPORE").Value = TipoAv
                    ' Simplified rows carry no transmission number. The cell is set empty so the
                    ' cleanup loop below has nothing to replace.
                    Rigo.Cells("PROGRESSIVOINVIO").Value = ""
                    Rigo.Cells("CESSIONARIO").Value = CessionarioCommittenteC
                    Rigo.Cells("CODICEFISCALECESSIONARIO").Value = ""
                    Rigo.Cells("PARTITAIVACESSIONARIO").Value = FTS.PartitaIVACessionarioCommittente(NomeFile)
                    '
                    Rigo.Cells("Data").Value = FTS.DataDoc(NomeFile)
                    Rigo.Cells("ANNO").Value = ""
                    Rigo.Cells("MESE").Value = ""
                    ' Year and month are filled only when DataDoc returns text that parses as a
                    ' date. Otherwise ANNO and MESE stay empty. MonthName with False returns the
                    ' full month name in the current culture, so month 3 gives that culture's full
                    ' name for the third month.
                    If Len(Rigo.Cells("Data").Value) > 0 Then
                        If IsDate(Rigo.Cells("Data").Value) Then
                            Rigo.Cells("ANNO").Value = CDate(Rigo.Cells("Data").Value).Year
                            Rigo.Cells("MESE").Value = MonthName(CDate(Rigo.Cells("Data").Value).Month, False)
                        End If
                    End If

                    ' Passing through the short date format drops the time of day, leaving only
                    ' the date.
                    Rigo.Cells("DATARICEZIONE").Value = CDate(FormatDateTime(RecFatture.Fields("DATARICEZIONE").Value, DateFormat.ShortDate))
                    Rigo.Cells("NUMERO").Value = FTS.NumeroDoc(NomeFile)
                    ' The simplified reader supplies no document total, so TOTALEDOC is empty for
                    ' these rows.
                    Rigo.Cells("TOTALEDOC").Value = ""
                    '
                    Rigo.Cells("NOMEFILEXML").Value = NomeFile
                    Rigo.Cells("FULLTEXT").Value = ""
                    Rigo.Cells("VISUALIZZASTAMPA").Value = "Visualizza e stampa"
                    ' LETTO reads "Si" only when the field is non-null and True. Both null and
                    ' False give "No".
                    Rigo.Cells("LETTO").Value = "No"
                    If IsDBNull(RecFatture.Fields("letto").Value) = False Then
                        If RecFatture.Fields("letto").Value = True Then
                            Rigo.Cells("LETTO").Value = "Si"
                        End If
                    End If
                    Rigo.Cells("CONTOTESTATA").Value = ""
                    Rigo.Cells("CONTODESCRIZIONETESTATA").Value = ""
                    If IsDBNull(RecFatture.Fields("CONTO").Value) = False Then
                        Rigo.Cells("CONTOTESTATA").Value = RecFatture.Fields("CONTO").Value
                    End If
                    '
                    Rigo.Cells("DETRAIBILETESTATA").Value = "100"
                    If IsDBNull(RecFatture.Fields("DETRAIBILE").Value) = False Then Rigo.Cells("DETRAIBILETESTATA").Value = RecFatture.Fields("DETRAIBILE").Value
                    '
                    If Indice = 0 Then
                        If IsDBNull(RecFatture.Fields("IDSDI").Value) = False Then Rigo.Cells("IDSDI").Value = RecFatture.Fields("IDSDI").Value
                    Else
                        Rigo.Cells("IDSDI").Value = ""
                    End If
                    '
                    Rigo.Cells("COLORE").Value = ""
                    '
                    For p As Integer = 0 To Rigo.Cells.Count - 1
                        If IsNothing(Rigo.Cells(p).Value) Then Rigo.Cells(p).Value = ""
                    Next
                    '
                    Rigo.EndEdit()
                    '
                Else
                    ' The reader stays open only for the single Deserialize call and is closed
                    ' right after it.
                    Reader = New StreamReader(NomeFile)
                    ' One file may hold several bodies under one header. Each body becomes its own
                    ' grid row with the same NTESTATA, parties and file name, and each body counts
                    ' once more in the supplier and customer tallies.
                    DatiFat = Nothing
                    ' DatiFat is set to Nothing just before this call. If Deserialize raises an
                    ' error, the handler resumes and DatiFat stays Nothing, so the check below
                    ' skips the file instead of reusing the previous file's data.
                    DatiFat = MyXmlSer.Deserialize(Reader)
                    ' A failed Deserialize resumes here as well, so the reader is closed whether
                    ' or not parsing succeeded.
                    Reader.Close()
                    If IsNothing(DatiFat) Then GoTo PROSS
                    '
                    For i As Integer = 0 To DatiFat.FatturaElettronicaBody.Count - 1 'FACCIO UN CICLO COME SE CI FOSSERO PIU TESTATE IN CASO FOSSERO PIU FATTURE NEL FILE XML
                        ' All header-level values below (parties, transmission data) come from
                        ' DatiFat.FatturaElettronicaHeader and repeat on every body's row.
                        ' Document-level values come from this body.
                        FatturaElettronicaLinee = DatiFat.FatturaElettronicaBody(i)
                        '
                        Rigo = rptcLista.AddItem()
                        Rigo.BeginEdit()
                        '
                        Rigo.Cells("CHECK").Value = ""
                        Rigo.Cells("TIPO").Value = ""
                        ' ToString on the document type gives its enumeration member name, such as
                        ' TD04, which ConvertiTipo receives and which the color check further down
                        ' compares against.
                        Rigo.Cells("TIPO").Value = ConvertiTipo(FatturaElettronicaLinee.DatiGenerali.DatiGeneraliDocumento.TipoDocumento.ToString)
                        '
                        If DatiFat.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.Anagrafica.ItemsElementName(0).ToString = "Denominazione" Then
                            CedentePrestatoreC = DatiFat.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.Anagrafica.Items(0).ToString
                        Else
                            CedentePrestatoreC = DatiFat.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.Anagrafica.Items(0).ToString
                            CedentePrestatoreC = CedentePrestatoreC & " " & DatiFat.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.Anagrafica.Items(1).ToString
                        End If
                        '
                        Rigo.Cells("NTESTATA").Value = RecFatture.Fields("NTESTATA").Value
                        Rigo.Cells("CEDENTE").Value = CedentePrestatoreC
                        Rigo.Cells("ANNOABACO").Value = ""
                        Rigo.Cells("NTESTATAABACO").Value = "0"
                        Rigo.Cells("Registrata").Value = "No"
                        '
                        If IsDBNull(RecFatture.Fields("ANNOABACO").Value) = False Then
                            Rigo.Cells("ANNOABACO").Value = RecFatture.Fields("ANNOABACO").Value
                        End If
                        If IsDBNull(RecFatture.Fields("NTESTATAABACO").Value) = False Then
                            Rigo.Cells("NTESTATAABACO").Value = RecFatture.Fields("NTESTATAABACO").Value
                        End If
                        ' CLng on "0" or on a stored number gives the registered flag. A value
                        ' that CLng cannot convert raises an error that is resumed past, and the
                        ' row keeps "No".
                        If CLng(Rigo.Cells("NTESTATAABACO").Value) <> 0 Then
                            Rigo.Cells("Registrata").Value = "Si"
                        End If
                        '
                        CedentePrestatoreC = Trim$(CedentePrestatoreC)
                        '
                        '
                        TROVATO = TabellaCedenti.Select("CEDENTI='" & Replace(CedentePrestatoreC, "'", "''") & "'")
                        If TROVATO.Count = 0 Then
                            'SE NON LO TROVO LO AGGIUNGO NELLA TABELLA QUERY E QUERY2
                            SottoDs = TabellaCedenti.Rows.Add()
                            '
                            SottoDs.BeginEdit()
                            '
                            SottoDs("CONTA") = 1
                            SottoDs("CEDENTI") = CedentePrestatoreC
                            SottoDs.EndEdit()
                            '
                            TROVATO = TabellaCedenti.Select("CEDENTI='" & StringaTuttiCedenti & "'")
                            If TROVATO.Count > 0 Then
                                SottoDs = TROVATO(0)
                                SottoDs.BeginEdit()
                                SottoDs("CONTA") = SottoDs("CONTA") + 1
                                SottoDs.EndEdit()
                            End If
                        Else
                            SottoDs = TROVATO(0)
                            SottoDs.BeginEdit()
                            SottoDs("CONTA") = SottoDs("CONTA") + 1
                            SottoDs.EndEdit()
                        End If
                        '
                        Rigo.Cells("CODICEFISCALECEDENTE").Value = DatiFat.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.CodiceFiscale
                        ' If IdFiscaleIVA is absent, reading IdCodice raises error 91. The handler
                        ' resumes past this line and the cell is later set to an empty string.
                        Rigo.Cells("PARTITAIVACEDENTE").Value = DatiFat.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.IdFiscaleIVA.IdCodice


                        ' For the customer the two name items are joined item 1 first, then item
                        ' 0.
                        If DatiFat.FatturaElettronicaHeader.CessionarioCommittente.DatiAnagrafici.Anagrafica.ItemsElementName(0).ToString = "Denominazione" Then
                            CessionarioCommittenteC = DatiFat.FatturaElettronicaHeader.CessionarioCommittente.DatiAnagrafici.Anagrafica.Items(0).ToString
                        Else
                            CessionarioCommittenteC = DatiFat.FatturaElettronicaHeader.CessionarioCommittente.DatiAnagrafici.Anagrafica.Items(1).ToString
                            CessionarioCommittenteC = CessionarioCommittenteC & " " & DatiFat.FatturaElettronicaHeader.CessionarioCommittente.DatiAnagrafici.Anagrafica.Items(0).ToString
                        End If
                        CessionarioCommittenteC = Trim$(CessionarioCommittenteC)
                        '
                        TROVATO = TabellaCessionari.Select("CESSIONARI='" & Replace(CessionarioCommittenteC, "'", "''") & "'")
                        If TROVATO.Count = 0 Then
                            SottoDs = TabellaCessionari.Rows.Add()
                            '
                            SottoDs.BeginEdit()
                            '
                            SottoDs("CONTA") = 1
                            SottoDs("CESSIONARI") = CessionarioCommittenteC
                            SottoDs.EndEdit()
                            '
                            TROVATO = TabellaCessionari.Select("CESSIONARI='" & StringaTuttiCessionari & "'")
                            If TROVATO.Count > 0 Then
                                SottoDs = TROVATO(0)
                                SottoDs.BeginEdit()
                                SottoDs("CONTA") = SottoDs("CONTA") + 1
                                SottoDs.EndEdit()
                            End If
                        Else
                            SottoDs = TROVATO(0)
                            SottoDs.BeginEdit()
                            SottoDs("CONTA") = SottoDs("CONTA") + 1
                            SottoDs.EndEdit()
                        End If

                        ' ToString on the transmission format gives its enumeration member name,
                        ' so this column shows the format code read from the file.
                        Rigo.Cells("FormatoTrasmissione").Value = DatiFat.FatturaElettronicaHeader.DatiTrasmissione.FormatoTrasmissione.ToString

                        Rigo.Cells("TIPORE").Value = TipoAv
                        Rigo.Cells("PROGRESSIVOINVIO").Value = DatiFat.FatturaElettronicaHeader.DatiTrasmissione.ProgressivoInvio
                        '
                        With DatiFat.FatturaElettronicaHeader.CessionarioCommittente
                            Rigo.Cells("CESSIONARIO").Value = CessionarioCommittenteC
                            Rigo.Cells("CODICEFISCALECESSIONARIO").Value = .DatiAnagrafici.CodiceFiscale
                            Rigo.Cells("PARTITAIVACESSIONARIO").Value = .DatiAnagrafici.IdFiscaleIVA.IdCodice
                        End With
                        '
                        Rigo.Cells("Data").Value = FatturaElettronicaLinee.DatiGenerali.DatiGeneraliDocumento.Data
                        Rigo.Cells("ANNO").Value = FatturaElettronicaLinee.DatiGenerali.DatiGeneraliDocumento.Data.Year

                        Rigo.Cells("DATARICEZIONE").Value = CDate(FormatDateTime(RecFatture.Fields("DATARICEZIONE").Value, DateFormat.ShortDate))
                        ' Full month name in the current culture, computed from the document date,
                        ' not from the receipt date on the line above.
                        Rigo.Cells("MESE").Value = MonthName(FatturaElettronicaLinee.DatiGenerali.DatiGeneraliDocumento.Data.Month, False)

                        Rigo.Cells("NUMERO").Value = FatturaElettronicaLinee.DatiGenerali.DatiGeneraliDocumento.Numero
                        ' The total is read as the document states it and is not recomputed from
                        ' the lines or the summaries.
                        Rigo.Cells("TOTALEDOC").Value = FatturaElettronicaLinee.DatiGenerali.DatiGeneraliDocumento.ImportoTotaleDocumento

                        Rigo.Cells("NOMEFILEXML").Value = NomeFile
                        '
                        Rigo.Cells("FULLTEXT").Value = ""
                        '
                        Rigo.Cells("VISUALIZZASTAMPA").Value = "Visualizza e stampa"

                        Rigo.Cells("LETTO").Value = "No"
                        If IsDBNull(RecFatture.Fields("letto").Value) = False Then
                            If RecFatture.Fields("letto").Value = True Then
                                Rigo.Cells("LETTO").Value = "Si"
                            End If
                        End If
                        '
                        Rigo.Cells("CONTOTESTATA").Value = ""
                        Rigo.Cells("CONTODESCRIZIONETESTATA").Value = ""
                        If IsDBNull(RecFatture.Fields("CONTO").Value) = False Then
                            Rigo.Cells("CONTOTESTATA").Value = RecFatture.Fields("CONTO").Value
                        End If
                        '
                        Rigo.Cells("DETRAIBILETESTATA").Value = "100"
                        If IsDBNull(RecFatture.Fields("DETRAIBILE").Value) = False Then Rigo.Cells("DETRAIBILETESTATA").Value = RecFatture.Fields("DETRAIBILE").Value
                        '
                        If Indice = 0 Then
                            If IsDBNull(RecFatture.Fields("IDSDI").Value) = False Then Rigo.Cells("IDSDI").Value = RecFatture.Fields("IDSDI").Value
                        Else
                            Rigo.Cells("IDSDI").Value = ""
                        End If
                        '
                        Rigo.Cells("COLORE").Value = ""
                        ' TD04 is the FatturaPA credit-note type. The ARANCIONE mark set later for
                        ' an N6 summary overwrites this, so a credit note with an N6 line shows
                        ' orange.
                        If FatturaElettronicaLinee.DatiGenerali.DatiGeneraliDocumento.TipoDocumento.ToString = "TD04" Then Rigo.Cells("COLORE").Value = "AZZURRO"
                        '
                        For p As Integer = 0 To Rigo.Cells.Count - 1
                            If IsNothing(Rigo.Cells(p).Value) Then Rigo.Cells(p).Value = ""
                        Next
                        '
                        Rigo.EndEdit()
                        '
                        'ADESSO CARICO LE RIGHE BENI SERVIZI  secondo di primo livello
                        'PRIMA AGGIUNGO IL DETTAGLIO LINEE
                        DatiBeniServizi = rptcLista.AddItem(Rigo, rptcLista.RootTable.ChildTables("RIGHI"))
                        '
                        DatiBeniServizi.BeginEdit()
                        ' Only the first cell is written; it acts as a caption for the group of
                        ' line rows that follow.
                        DatiBeniServizi.Cells(0).Value = "Dettaglio Linee:"
                        '
                        DatiBeniServizi.EndEdit()
                        '
                        With FatturaElettronicaLinee.DatiBeniServizi.DettaglioLinee
                            '
                            For h As Integer = 0 To .Count - 1
                                '
                                DettaglioLinea = FatturaElettronicaLinee.DatiBeniServizi.DettaglioLinee(h)
                                '
                                DettLinRec = rptcLista.AddItem(DatiBeniServizi, rptcLista.RootTable.ChildTables(0).ChildTables(0))
                                '
                                DettLinRec.BeginEdit()
                                '
                                DettLinRec.Cells("NRLINEA").Value = DettaglioLinea.NumeroLinea
                                DettLinRec.Cells("descrizione").Value = DettaglioLinea.Descrizione
                                ' A line without a description would leave Nothing in the cell, so
                                ' it is replaced with an empty string right away.
                                If IsNothing(DettLinRec.Cells("descrizione").Value) Then DettLinRec.Cells("descrizione").Value = ""
                                DettLinRec.Cells("QTA").Value = DettaglioLinea.Quantita
                                DettLinRec.Cells("PREZZOTOTALE").Value = DettaglioLinea.PrezzoTotale
                                DettLinRec.Cells("ALIQUOTAIVA").Value = DettaglioLinea.AliquotaIVA
                                DettLinRec.Cells("CONTO").Value = ""
                                DettLinRec.Cells("CONTODESCRIZIONE").Value = ""
                                ' Each line opens and closes its own recordset. A header with many
                                ' lines therefore makes one query per line, plus one per article
                                ' code.
                                RecR_DatiBeniServizi = New ADODB.Recordset
                                ' Only the first stored row for this NTESTATA and line number is
                                ' used. With no row, CONTO and CONTODESCRIZIONE stay empty.
                                RecR_DatiBeniServizi.Open("SELECT CONTO, CONTODESCRIZIONE FROM R_DatiBeniServizi WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NTESTATA=" & RecFatture.Fields("NTESTATA").Value & "  AND NUMEROLINEA='" & Replace(DettLinRec.Cells("NRLINEA").Value, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                                If RecR_DatiBeniServizi.EOF = False Then
                                    If IsDBNull(RecR_DatiBeniServizi.Fields("CONTO").Value) = False Then
                                        If Len(RecR_DatiBeniServizi.Fields("CONTO").Value) > 0 Then
                                            DettLinRec.Cells("CONTO").Value = RecR_DatiBeniServizi.Fields("CONTO").Value
                                        End If
                                    End If
                                    If IsDBNull(RecR_DatiBeniServizi.Fields("CONTODESCRIZIONE").Value) = False Then
                                        If Len(RecR_DatiBeniServizi.Fields("CONTODESCRIZIONE").Value) > 0 Then
                                            DettLinRec.Cells("CONTODESCRIZIONE").Value = RecR_DatiBeniServizi.Fields("CONTODESCRIZIONE").Value
                                        End If
                                    End If
                                End If
                                '
                                RecR_DatiBeniServizi.Close()
                                RecR_DatiBeniServizi = Nothing
                                '
                                If Len(Rigo.Cells("CONTODESCRIZIONETESTATA").Value) = 0 Then
                                    Rigo.BeginEdit()
                                    Rigo.Cells("CONTODESCRIZIONETESTATA").Value = DettLinRec.Cells("CONTODESCRIZIONE").Value
                                    Rigo.EndEdit()
                                End If
                                ' The line row is committed only after the header update above,
                                ' because that update reads this row's CONTODESCRIZIONE cell.
                                DettLinRec.EndEdit()
                                '
                                RigoDettLinea = DettLinRec
                                'adesso carico i codici articolo presenti in ogni linea
                                '
                                With DettaglioLinea.CodiceArticolo
                                    ' CodiceArticolo is optional in the XML. Without this check,
                                    ' Count on Nothing would raise error 91.
                                    If Not IsNothing(DettaglioLinea.CodiceArticolo) Then
                                        For ii As Integer = 0 To DettaglioLinea.CodiceArticolo.Count - 1
                                            CodiceArticoliLinea = DettaglioLinea.CodiceArticolo(ii)
                                            ' Article codes form the deepest level: the first
                                            ' child table of the line table, which is itself
                                            ' nested under RIGHI.
                                            DettLinRec = rptcLista.AddItem(RigoDettLinea, rptcLista.RootTable.ChildTables(0).ChildTables(0).ChildTables(0))
                                            DettLinRec.BeginEdit()
                                            DettLinRec.Cells("TIPO").Value = CodiceArticoliLinea.CodiceTipo
                                            DettLinRec.Cells("CODICEARTICOLO").Value = CodiceArticoliLinea.CodiceValore
                                            DettLinRec.Cells("CONTOARTICOLO").Value = ""
                                            RecR_DatiBeniServizi = New ADODB.Recordset
                                            ' Article-code rows are looked up by the parent line
                                            ' number, not by the code, so every code under a line
                                            ' shows that line's account.
                                            RecR_DatiBeniServizi.Open("SELECT CONTO FROM R_DatiBeniServizi WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NTESTATA=" & RecFatture.Fields("NTESTATA").Value & "  AND NUMEROLINEA='" & Replace(RigoDettLinea.Cells("NRLINEA").Value, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                                            If RecR_DatiBeniServizi.EOF = False Then
                                                If IsDBNull(RecR_DatiBeniServizi.Fields("CONTO").Value) = False Then
                                                    If Len(RecR_DatiBeniServizi.Fields("CONTO").Value) > 0 Then
                                                        DettLinRec.Cells("CONTOARTICOLO").Value = RecR_DatiBeniServizi.Fields("CONTO").Value
                                                    End If
                                                End If
                                            End If
                                            '
                                            RecR_DatiBeniServizi.Close()
                                            RecR_DatiBeniServizi = Nothing
                                            '
                                        Next
                                    End If
                                End With
                                '
                            Next
                        End With
                        'FINE DETTAGLIO LINEE primi livello di RIGHI
                        'POI PASSO A DATIRIEPILOGO, secondo livello di RIGHI
                        AperturaFattura = False
                        ' The VAT summary group sits beside the lines under the same header, with
                        ' its own caption row and its detail rows in RIEPILOGODETT.
                        RigoDatiRiepilogo = rptcLista.AddItem(Rigo, rptcLista.RootTable.ChildTables("RIEPILOGO"))
                        '
                        RigoDatiRiepilogo.BeginEdit()
                        RigoDatiRiepilogo.Cells(0).Value = "Riepilogo:"
                        '
                        RigoDatiRiepilogo.EndEdit()
                        '
                        With FatturaElettronicaLinee.DatiBeniServizi.DatiRiepilogo
                            '
                            For h As Integer = 0 To .Count - 1
                                '
                                DatiRiep = FatturaElettronicaLinee.DatiBeniServizi.DatiRiepilogo(h)
                                '
                                DettLinRec = rptcLista.AddItem(RigoDatiRiepilogo, rptcLista.RootTable.ChildTables("RIEPILOGO").ChildTables("RIEPILOGODETT"))
                                '
                                DettLinRec.BeginEdit()
                                '
                                DettLinRec.Cells("IVA").Value = DatiRiep.AliquotaIVA
                                ' Nature is written first as the enumeration's name and cleared
                                ' below when the tax is nonzero.
                                DettLinRec.Cells("NATURA").Value = DatiRiep.Natura.ToString
                                DettLinRec.Cells("IMPONIBILE").Value = DatiRiep.ImponibileImporto
                                DettLinRec.Cells("IMPOSTA").Value = DatiRiep.Imposta
                                DettLinRec.Cells("Normarif").Value = ""
                                If IsNothing(DatiRiep.RiferimentoNormativo) = False Then
                                    ' The legal reference is optional. Without one the cell keeps
                                    ' the empty string set above.
                                    DettLinRec.Cells("Normarif").Value = DatiRiep.RiferimentoNormativo.ToString
                                End If
                                ' A nature code is kept only on zero-tax summaries, so only those
                                ' can trigger the N6 mark below.
                                If DatiRiep.Imposta <> 0 Then
                                    DettLinRec.Cells("NATURA").Value = ""
                                End If
                                DettLinRec.Cells("CONTODETT").Value = ""
                                ' Stays 100 when no stored summary row or no numeric DETRAIBILE is
                                ' found.
                                DettLinRec.Cells("DETRAIBILE").Value = "100"
                                '
                                RecR_DatiBeniServizi = New ADODB.Recordset
                                ' The stored summary is matched by rate and by its 1-based
                                ' position in the XML. Example: the third summary (h = 2) looks up
                                ' NRIGO = 3.
                                RecR_DatiBeniServizi.Open("SELECT CODICEIVA, DETRAIBILE FROM R_DATIRIEPILOGO WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NTESTATA=" &
                                              RecFatture.Fields("NTESTATA").Value & " AND ALIQUOTAIVA='" & DettLinRec.Cells("IVA").Value & "' AND NRIGO=" & (h + 1) & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                                If RecR_DatiBeniServizi.EOF = False Then
                                    If IsDBNull(RecR_DatiBeniServizi.Fields("CODICEIVA").Value) = False Then
                                        If Len(RecR_DatiBeniServizi.Fields("CODICEIVA").Value) > 0 Then
                                            ' The VAT code found in R_DATIRIEPILOGO is shown in
                                            ' CONTODETT. A stored empty string leaves the cell
                                            ' empty.
                                            DettLinRec.Cells("CONTODETT").Value = RecR_DatiBeniServizi.Fields("CODICEIVA").Value
                                        End If
                                        ' DETRAIBILE is read only inside the CODICEIVA check, so
                                        ' when CODICEIVA is null the cell keeps the default 100.
                                        If IsDBNull(RecR_DatiBeniServizi.Fields("DETRAIBILE").Value) = False Then
                                            If IsNumeric(RecR_DatiBeniServizi.Fields("DETRAIBILE").Value) Then
                                                ' CInt rounds to the nearest integer, with halves
                                                ' going to the even number, so a stored 50.5 shows
                                                ' 50 and 49.5 shows 50.
                                                DettLinRec.Cells("DETRAIBILE").Value = CInt(RecR_DatiBeniServizi.Fields("DETRAIBILE").Value)
                                            End If
                                        End If
                                    End If
                                End If
                                '
                                RecR_DatiBeniServizi.Close()
                                RecR_DatiBeniServizi = Nothing
                                ' The row is committed before the N6 check, which reads its NATURA
                                ' cell, already emptied for any summary with tax.
                                DettLinRec.EndEdit()
                                'CONTROLLO SE C'E' UN N6
                                If Len(DettLinRec.Cells("NATURA").Value) > 0 Then
                                    ' Comparing the first two characters also matches sub-codes
                                    ' such as N6.1.
                                    If Mid(DettLinRec.Cells("NATURA").Value, 1, 2) = "N6" Then
                                        AperturaFattura = True
                                    End If
                                End If
                            Next
                            '
                        End With
                        'SEGNALO
                        If AperturaFattura = True Then
                            ' The header was committed earlier, so it is reopened to set the
                            ' color.
                            Rigo.BeginEdit()
                            Rigo.Cells("COLORE").Value = "ARANCIONE"
                            Rigo.EndEdit()
                        End If
                        'FINE DATI RIEPILOGO
                        'INIZIO DATI PAGAMENTO
                        With FatturaElettronicaLinee.DatiPagamento
                            ' Payment data is optional; the "Dati pagamento:" header row is added
                            ' only when at least one block exists.
                            If Not IsNothing(FatturaElettronicaLinee.DatiPagamento) Then
                                If .Count > 0 Then
                                    ' Payment blocks are grouped under a "PAGAMENTO" caption row.
                                    ' Their detail rows use the root's third child table by
                                    ' position, so PAGAMENTO must keep that position.
                                    DatiPagamento = rptcLista.AddItem(Rigo, rptcLista.RootTable.ChildTables("PAGAMENTO"))
                                    '
                                    DatiPagamento.BeginEdit()
                                    DatiPagamento.Cells(0).Value = "Dati pagamento:"
                                    '
                                    DatiPagamento.EndEdit()
                                    '
                                    For h As Integer = 0 To .Count - 1
                                        DatiPagamentoL = FatturaElettronicaLinee.DatiPagamento(h)

                                        ' A block with several instalments gives one grid row per
                                        ' DettaglioPagamento, each repeating the block's
                                        ' conditions.
                                        With DatiPagamentoL.DettaglioPagamento
                                            For j As Integer = 0 To .Count - 1
                                                DettLinRec = rptcLista.AddItem(DatiPagamento, rptcLista.RootTable.ChildTables(2).ChildTables(0))
                                                DettLinRec.BeginEdit()
                                                ' Conditions belong to the whole DatiPagamento
                                                ' block, so they are repeated on each of its detail
                                                ' rows.
                                                DettLinRec.Cells("CONDIZIONI").Value = CompletaCondizioniPagamaneto(DatiPagamentoL.CondizioniPagamento.ToString)
                                                DettaglioPagamentoL = DatiPagamentoL.DettaglioPagamento(j)
                                                ' The payment method's enumeration name is passed to
                                                ' CompletaModalitaPagamaneto, and the cell gets
                                                ' whatever text that call returns.
                                                DettLinRec.Cells("MODALITA").Value = CompletaModalitaPagamaneto(DettaglioPagamentoL.ModalitaPagamento.ToString)
                                                If Len(DettaglioPagamentoL.DataScadenzaPagamento) > 0 Then
                                                    '
                                                    If IsDate(DettaglioPagamentoL.DataScadenzaPagamento) = True Then
                                                        ' A due date is shown only if it parses and its year
                                                        ' is after 1980, so a default or placeholder date
                                                        ' leaves the cell empty.
                                                        If Year(DettaglioPagamentoL.DataScadenzaPagamento) > 1980 Then
                                                            DettLinRec.Cells("SCADENZA").Value = DettaglioPagamentoL.DataScadenzaPagamento
                                                        End If
                                                    End If
                                                End If
                                                ' The amount is written whether or not a due date
                                                ' was shown.
                                                DettLinRec.Cells("IMPORTO").Value = DettaglioPagamentoL.ImportoPagamento
                                                DettLinRec.EndEdit()
                                            Next
                                        End With
                                    Next
                                End If
                            End If
                        End With
                        '
                        'FINE DATI PAGAMENTO
                        With FatturaElettronicaLinee.Allegati
                            ' Attachments are optional too; there is no header row when there are
                            ' none.
                            If Not IsNothing(FatturaElettronicaLinee.Allegati) Then
                                If .Count > 0 Then
                                    ' Attachment rows use the root's fourth child table by
                                    ' position, so ALLEGATI must keep that place among the root's
                                    ' child tables.
                                    Allegati = rptcLista.AddItem(Rigo, rptcLista.RootTable.ChildTables("ALLEGATI"))

                                    Allegati.BeginEdit()
                                    Allegati.Cells(0).Value = "Allegati:"
                                    '
                                    Allegati.EndEdit()
                                    '
                                    For j As Integer = 0 To .Count - 1
                                        Allegato = FatturaElettronicaLinee.Allegati(j)
                                        DettLinRec = rptcLista.AddItem(Allegati, rptcLista.RootTable.ChildTables(3).ChildTables(0))
                                        DettLinRec.BeginEdit()
                                        ' Only the attachment's name is put in the grid. No other
                                        ' part of the attachment is read here.
                                        DettLinRec.Cells("ALLEGATO").Value = Allegato.NomeAttachment
                                        DettLinRec.EndEdit()
                                    Next

                                End If
                            End If
                        End With
                        '

                        Rigo.BeginEdit()
                        ' FULLTEXT is set to an empty string again once all child rows exist.
                        Rigo.Cells("FULLTEXT").Value = ""
                        Rigo.EndEdit()
                        'CONTROLLI
                        VerificaContoTestataDiversi(Rigo)

                        VerificaDetraibileTestataDiversi(Rigo)
                    Next
                End If
' Reached after every record, whether it was processed or skipped.
PROSS:
                On Error Resume Next
                ' One step per record, whether the record was shown or skipped. The +5 headroom
                ' set earlier keeps the value within the maximum.
                UiStatusBar.Panels("pgbTempo").ProgressBarValue += 1
                On Error GoTo 0
                '
                On Error GoTo ERR_ElencaFatture
                '
                RecFatture.MoveNext()
            Loop

            ' Reached only when the recordset was opened. Skipped passes jump past this to
            ' PROSSIMO.
            RecFatture.Close()
            RecFatture = Nothing
' Jump target for skipping a whole pass, either by the cmbRE choice or because the recordset is
' closed.
PROSSIMO:
        Next
        '
        'SALVO LE DUE TABELLE IN DATAGRID
        grCedenti.DataSource = TabellaCedenti
        grCedenti.DataMember = "CEDENTI"
        grCessionari.DataSource = TabellaCessionari
        grCessionari.DataMember = "CESSIONARI"
        FTS = Nothing
        ' The control is enabled here however it arrived, even though nothing in this method
        ' disables it.
        Me.Enabled = True
        Me.Cursor = Cursors.Default
        On Error Resume Next
        ' The bar is pushed to its maximum and then straight back to 0, so it is left empty once
        ' loading ends.
        UiStatusBar.Panels("pgbTempo").ProgressBarValue = UiStatusBar.Panels("pgbTempo").ProgressBarMaxValue
        UiStatusBar.Panels("pgbTempo").ProgressBarValue = 0
        On Error GoTo 0
        '
        On Error GoTo ERR_ElencaFatture
        '
        FIltraCedenti()
        FIltraCessionari()

        ' The description label is emptied so that no text from a previously selected invoice
        ' remains after the reload.
        lblDescFatt.Text = ""
        wbAnteprima.Navigate("")
        ' With at least one row, the first row is selected and passed to StampaRiga; otherwise the
        ' preview stays blank.
        If rptcLista.RowCount > 0 Then
            rptcLista.Row = 0
            StampaRiga(Nothing)
        End If

        ' Keeps the normal path from running into the error handler below it.
        Exit Sub

' Every error ends in Resume Next, so the method never stops on a failure: the failing statement
' is skipped and the next one runs. Type mismatch (13), invalid call (5) and unset object
' references (91) are dropped silently. This is how an optional XML element that came back as
' Nothing just leaves its cell unset. Any other error is passed to GestioneErroreNet before
' resuming.
ERR_ElencaFatture:
        Select Case Err.Number
            Case 13, 5, 91
                Err.Number = 0
                Resume Next
            Case Else
                ' Errors other than 13, 5 and 91 are passed to GestioneErroreNet together with the
                ' "elencafatture" tag. The handler still resumes afterwards, so the listing goes
                ' on with the next statement.
                GestioneErroreNet(Err.Number, Err.Description, "elencafatture", False)
                Err.Number = 0
                Resume Next
        End Select
    End Sub
#End Region
End Class
