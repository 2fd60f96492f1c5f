' Loads the invoices of the current company within a reception-date range into the dataset DS and
' shows them in the grid, one header row per invoice body. It makes up to two passes: received
' invoices are read from the FilexmlACQ folder and issued ones from the Filexml folder. Each
' database record names an XML file. Simplified-format files are read field by field through
' clsFatturaSemplificata. All other files are deserialized into FatturaElettronicaType, which also
' fills the line, VAT summary, payment and attachment tables. All detail tables join to TESTATE
' through NTESTATA, and account and deductibility data are looked up again per line in the
' database.
Imports System.Xml.Serialization
Imports System.IO

Partial Public Class frmElencoFattureContabilitaDEV
    Inherits DevExpress.XtraEditors.XtraUserControl

    ''' <summary>
    ''' Rebuilds every table of DS from scratch on each call. Errors jump to errlocal, which always
    ''' resumes at the next statement. A failing assignment therefore leaves its field at the
    ''' default set just before it, instead of stopping the load.
    ''' </summary>
    Sub ElencaFatture()
        Dim i As Long
        ' While CARICA is set the call returns at once, and grid, dataset and focus rows stay as
        ' they were.
        If CARICA Then
            Exit Sub
        End If
        ' Clears the remembered focused header and detail rows, because the rows they point at are
        ' about to be removed from DS.
        RigoFocus = Nothing
        DettaglioFocus = Nothing
        Dim NomeFileLetto As String = ""
        Dim RsApp As New ADODB.Recordset
        Dim riga As DataRow
        Dim RigaTestata As DataRow
        Dim Natura As String
        Dim ColoreArancione As Boolean = False
        Dim RsDettagli As ADODB.Recordset
        Dim StringaWait As String = "Caricamento in corso..."

' Splash and focus calls run under Resume Next, so a failure in the UI does not reach errlocal or
' stop the load.
On Error Resume Next
SplashScreenManager1.ShowWaitForm()
SplashScreenManager1.SetWaitFormCaption(Me.Text)
SplashScreenManager1.SetWaitFormDescription("Caricamento in corso...")
wbAnteprima.Focus()
GridListaControl.Focus()
On Error GoTo 0

On Error GoTo errlocal
        ' Detaches the grid while the tables are emptied and refilled. It is bound again to
        ' TESTATE once both passes finish.
        GridListaControl.DataSource = Nothing
        Me.Cursor = Cursors.WaitCursor
        Dim Cartella As String = CartellaDtb & "\FilexmlACQ"
        Dim ModuloFatturaElettroncai As FatturaElettronicaType
        Dim fileLetto As StreamReader
        Dim RagioneSocialeCedente As String = ""
        Dim RagioneSocialeCessionario As String = ""
        Dim RegistroDocumenti As String = ""
        Dim RegistroProtocolloRegistrate As String = ""
        Dim serializzatore As XmlSerializer
        Dim SerializzataFattura As Boolean
        Dim NumeroFile As Short
        Dim TipoArq As String = ""

        Dim rsGestRegFatture As New ADODB.Recordset
        Dim ValoreJalvevioRE As String = ""
        Dim SerachRegistrate As Boolean = False
        Dim Obj As New clsSemplificataFSM10.clsFatturaSemplificata

        ' Empties every table, last to first, so repeated calls replace rows rather than add to
        ' them.
        For t As Integer = DS.Tables.Count - 1 To 0 Step -1
            DS.Tables(t).Clear()
        Next
        ' Shared date filter with both ends inclusive. DQ formats the From and To editor values as
        ' MM/dd/yyyy for the SQL text.
        TipoArq = " AND T_DatiGenerali.DATARICEZIONE>=" & DQ(BarEditItemDa.EditValue, "MM/dd/yyyy", "") & " AND T_DatiGenerali.DATARICEZIONE<=" & DQ(BarEditItemA.EditValue, "MM/dd/yyyy", "") & " "

        ' Any value other than the two listed leaves ValoreJalvevioRE empty, so registered and
        ' unregistered invoices are both listed. A NULL NTESTATAABACO counts as not registered.
        Select Case BarEditItemRegistrate.EditValue
            Case "Registrate"
                ValoreJalvevioRE = " AND NTESTATAABACO<>0 "

            Case "Non registrate"
                ValoreJalvevioRE = " AND (NTESTATAABACO=0 OR NTESTATAABACO IS NULL) "
        End Select
        ' Pass 0 reads received invoices (TIPOAV 'A') and pass 1 reads issued ones (TIPOAV 'V').
        ' Choosing "Emesse" skips pass 0 and "Ricevute" skips pass 1. Any other choice runs both
        ' passes and adds to the same tables.
        For NumeroFile = 0 To 1
            Select Case NumeroFile
                Case 0
                    Select Case BarEditItemRE.EditValue
                        Case "Emesse"
                            GoTo ProssimoRegistro
                        Case Else
                            RsApp = New ADODB.Recordset
                            ' Only this query returns IDSDI, which is why IDSDI is later read only
                            ' when NumeroFile is 0. Both queries alias their file-name column as
                            ' NOMEFILE so the loop below can read either one.
                            RsApp.Open("SELECT T_DatiGenerali.NTESTATA, FILECREATIACQ.NOMEFILE AS NOMEFILE, FILECREATIACQ.IDSDI, T_DatiGenerali.ANNOABACO, T_DatiGenerali.NTESTATAABACO, T_DatiGenerali.DATARICEZIONE, T_DatiGenerali.LETTO, T_DatiGenerali.CONTO, T_DatiGenerali.DETRAIBILE FROM T_DatiGenerali INNER JOIN FILECREATIACQ ON (T_DatiGenerali.CODICEAZ = FILECREATIACQ.CODICEAZ) AND (T_DatiGenerali.NTESTATA = FILECREATIACQ.NTESTATA) WHERE T_DatiGenerali.CODICEAZ='" & CodAnaAzienda & "' AND T_DatiGenerali.TIPOAV='A'" & TipoArq & ValoreJalvevioRE, Base, 1, 1)
                            Cartella = CartellaDtb & "\FilexmlACQ"
                            ' RegistroDocumenti is copied into every header's TIPORE, so rows from
                            ' both passes can be told apart in the shared table.
                            RegistroDocumenti = "Ricevute"
                    End Select
                Case Else
                    Select Case BarEditItemRE.EditValue
                        Case "Ricevute"
                            GoTo ProssimoRegistro
                        Case Else
                            RsApp = New ADODB.Recordset
                            RsApp.Open("SELECT T_DatiGenerali.NTESTATA, FILECREATI.NOMEFILEXML AS NOMEFILE, T_DatiGenerali.ANNOABACO, T_DatiGenerali.NTESTATAABACO, T_DatiGenerali.DATARICEZIONE, T_DatiGenerali.LETTO, T_DatiGenerali.CONTO, T_DatiGenerali.DETRAIBILE FROM FILECREATI INNER JOIN T_DatiGenerali ON (T_DatiGenerali.PROGRESSIVOINVIO = FILECREATI.PROGRESSIVOINVIO) AND (FILECREATI.CODICEAZ = T_DatiGenerali.CODICEAZ) WHERE T_DatiGenerali.CODICEAZ='" & CodAnaAzienda & "'  AND T_DatiGenerali.TIPOAV='V'" & TipoArq & ValoreJalvevioRE, Base, 1, 1)
                            Cartella = CartellaDtb & "\Filexml"
                            RegistroDocumenti = "Emesse"
                    End Select
            End Select
            ' RecordCount is read under Resume Next because reading it can fail when the recordset
            ' did not open.
            On Error Resume Next
            StringaWait = "Caricamento in corso... " & RsApp.RecordCount & "-"
            On Error GoTo 0
            On Error GoTo errlocal
            ' If Open raised an error, errlocal resumes with a closed recordset, and the whole
            ' pass is skipped instead of looping on it.
            If RsApp.State = ADODB.ObjectStateEnum.adStateClosed Then GoTo ProssimoRegistro
            Do While Not RsApp.EOF
                NomeFileLetto = Cartella & "\" & RsApp.Fields("NOMEFILE").Value

                ' A record whose XML file is no longer in the folder adds no row. It still counts
                ' toward the progress counter.
                If File.Exists(NomeFileLetto) = False Then
                    GoTo Successivo
                End If

                ' FatturaSempificata decides the format. True means the simplified model, where
                ' only a header row is built and TOTALEDOC, the tax codes and PROGRESSIVOINVIO
                ' stay empty.
                SerializzataFattura = FatturaSempificata(NomeFileLetto)
                If SerializzataFattura Then
                    riga = DS.Tables("TESTATE").NewRow
                    riga.BeginEdit()
                    riga("TIPO") = ""
                    ' For this format every field is read by passing the file path to a method of
                    ' Obj; no object graph is deserialized.
                    riga("TIPO") = ConvertiTipo(Obj.TipoDoc(NomeFileLetto))
                    RagioneSocialeCedente = Obj.RagioneSocialeCedentePrestatore(NomeFileLetto)
                    riga("NTESTATA") = RsApp.Fields("NTESTATA").Value
                    riga("CEDENTE") = RagioneSocialeCedente
                    riga("ANNOABACO") = ""
                    riga("NTESTATAABACO") = "0"
                    riga("Registrata") = False

                    ' Database values override the defaults only when they are not NULL. The
                    ' defaults "" and "0" keep the following CLng from failing on a missing value.
                    If Not IsDBNull(RsApp.Fields("ANNOABACO").Value) Then riga("ANNOABACO") = RsApp.Fields("ANNOABACO").Value
                    If Not IsDBNull(RsApp.Fields("NTESTATAABACO").Value) Then riga("NTESTATAABACO") = RsApp.Fields("NTESTATAABACO").Value
                    ' Registrata depends only on the accounting header number. For example, NULL
                    ' leaves "0" and gives False, while 1234 gives True.
                    If CLng(riga("NTESTATAABACO")) <> 0 Then riga("Registrata") = True
                    RagioneSocialeCedente = Trim(RagioneSocialeCedente)

                    riga("CODICEFISCALECEDENTE") = ""

                    riga("PARTITAIVACEDENTE") = Obj.PartitaIVACedentePrestatore(NomeFileLetto)

                    RagioneSocialeCessionario = Obj.RagioneSocialeCessionarioCommittente(NomeFileLetto)
                    RagioneSocialeCessionario = Trim(RagioneSocialeCessionario)

                    ' Every simplified invoice is tagged with the fixed transmission format
                    ' "FSM10" rather than one read from the file.
                    riga("FormatoTrasmissione") = "FSM10"
                    riga("TIPORE") = RegistroDocumenti
                    riga("PROGRESSIVOINVIO") = ""
                    riga("CESSIONARIO") = RagioneSocialeCessionario

                    riga("CODICEFISCALECESSIONARIO") = ""
                    riga("PARTITAIVACESSIONARIO") = Obj.PartitaIVACessionarioCommittente(NomeFileLetto)
                    riga("Data") = Obj.DataDoc(NomeFileLetto)
                    riga("ANNO") = ""
                    riga("MESE") = ""
                    ' ANNO and MESE stay empty unless the date text from the file is non-empty and
                    ' parses as a date. MonthName then gives the month name in the current
                    ' culture.
                    If Len(riga("Data")) > 0 Then
                        If IsDate(riga("Data")) Then
                            riga("ANNO") = CDate(riga("Data")).Year
                            riga("MESE") = MonthName(CDate(riga("Data")).Month)
                        End If
                    End If
                    ' Formatting to a short date and parsing it back drops the time of day, so a
                    ' reception timestamp becomes midnight of the same day.
                    riga("DATARICEZIONE") = CDate(FormatDateTime(RsApp.Fields("DATARICEZIONE").Value, DateFormat.ShortDate))
                    riga("NUMERO") = Obj.NumeroDoc(NomeFileLetto)
                    riga("TOTALEDOC") = ""
                    riga("NOMEFILEXML") = NomeFileLetto
                    riga("FULLTEXT") = ""
                    riga("VISUALIZZASTAMPA") = "Visualizza e stampa"
                    riga("LETTO") = False
                    ' LETTO stays False for a NULL database value as well as for False.
                    If Not IsDBNull(RsApp.Fields("letto").Value) Then
                        If RsApp.Fields("letto").Value = True Then
                            riga("LETTO") = True
                        End If
                    End If

                    riga("CONTOTESTATA") = ""
                    riga("CONTODESCRIZIONETESTATA") = ""
                    If Not IsDBNull(RsApp.Fields("CONTO").Value) Then riga("CONTOTESTATA") = RsApp.Fields("CONTO").Value
                    ' Deductibility defaults to "100" and is replaced only when the header's
                    ' DETRAIBILE is not NULL.
                    riga("DETRAIBILETESTATA") = "100"
                    If Not IsDBNull(RsApp.Fields("DETRAIBILE").Value) Then riga("DETRAIBILETESTATA") = RsApp.Fields("DETRAIBILE").Value

                    ' Pass 1's query has no IDSDI column, so issued invoices always get an empty
                    ' IDSDI.
                    If NumeroFile = 0 Then
                        If Not IsDBNull(RsApp.Fields("IDSDI").Value) Then riga("IDSDI") = RsApp.Fields("IDSDI").Value
                    Else
                        riga("IDSDI") = ""
                    End If
                    riga("COLORE") = ""
                    riga.EndEdit()
                    DS.Tables("TESTATE").Rows.Add(riga)
                    ' Kept as RigaTestata for consistency with the full-format branch, where later
                    ' detail rows write back into the header.
                    RigaTestata = riga
                Else
                    ' The reader is closed right after deserializing, so the file is not held open
                    ' while rows are built.
                    fileLetto = New System.IO.StreamReader(NomeFileLetto)
                    serializzatore = New XmlSerializer(GetType(FatturaElettronicaType))
                    ' Cleared first so that, if Deserialize fails and errlocal resumes past it,
                    ' the object from the previous file is not reused. The Nothing check then
                    ' skips the file.
                    ModuloFatturaElettroncai = Nothing
                    ModuloFatturaElettroncai = CType(serializzatore.Deserialize(fileLetto), FatturaElettronicaType)
                    fileLetto.Close()
                    If ModuloFatturaElettroncai Is Nothing Then
                        GoTo Successivo
                    End If
                    ' An electronic invoice can carry several bodies. Each body becomes its own
                    ' header row sharing the same NTESTATA, file name and database fields.
                    For c As Integer = 0 To ModuloFatturaElettroncai.FatturaElettronicaBody.Count - 1
                        With ModuloFatturaElettroncai.FatturaElettronicaBody(c)
                            riga = DS.Tables("TESTATE").NewRow
                            riga.BeginEdit()
                            riga("TIPO") = ""
                            riga("TIPO") = ConvertiTipo(.DatiGenerali.DatiGeneraliDocumento.TipoDocumento.ToString)
                            ' When the first Anagrafica element is Denominazione, Items(0) is the
                            ' whole name. Otherwise Items(0), a space and Items(1) are joined.
                            If ModuloFatturaElettroncai.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.Anagrafica.ItemsElementName(0).ToString = "Denominazione" Then
                                RagioneSocialeCedente = ModuloFatturaElettroncai.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.Anagrafica.Items(0).ToString
                            Else
                                RagioneSocialeCedente = ModuloFatturaElettroncai.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.Anagrafica.Items(0).ToString
                                RagioneSocialeCedente = RagioneSocialeCedente & " " & ModuloFatturaElettroncai.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.Anagrafica.Items(1).ToString
                            End If
                            riga("NTESTATA") = RsApp.Fields("NTESTATA").Value
                            riga("CEDENTE") = RagioneSocialeCedente
                            riga("ANNOABACO") = ""
                            riga("NTESTATAABACO") = "0"
                            riga("Registrata") = False

                            If Not IsDBNull(RsApp.Fields("ANNOABACO").Value) Then riga("ANNOABACO") = RsApp.Fields("ANNOABACO").Value
                            If Not IsDBNull(RsApp.Fields("NTESTATAABACO").Value) Then riga("NTESTATAABACO") = RsApp.Fields("NTESTATAABACO").Value
                            If CLng(riga("NTESTATAABACO")) <> 0 Then riga("Registrata") = True
                            RagioneSocialeCedente = Trim(RagioneSocialeCedente)

                            riga("CODICEFISCALECEDENTE") = ModuloFatturaElettroncai.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.CodiceFiscale
                            riga("PARTITAIVACEDENTE") = ModuloFatturaElettroncai.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.IdFiscaleIVA.IdCodice

                            ' For the buyer, the non-Denominazione case joins Items(1), a space,
                            ' then Items(0).
                            If ModuloFatturaElettroncai.FatturaElettronicaHeader.CessionarioCommittente.DatiAnagrafici.Anagrafica.ItemsElementName(0).ToString = "Denominazione" Then
                                RagioneSocialeCessionario = ModuloFatturaElettroncai.FatturaElettronicaHeader.CessionarioCommittente.DatiAnagrafici.Anagrafica.Items(0).ToString
                            Else
                                RagioneSocialeCessionario = ModuloFatturaElettroncai.FatturaElettronicaHeader.CessionarioCommittente.DatiAnagrafici.Anagrafica.Items(1).ToString
                                RagioneSocialeCessionario = RagioneSocialeCessionario & " " & ModuloFatturaElettroncai.FatturaElettronicaHeader.CessionarioCommittente.DatiAnagrafici.Anagrafica.Items(0).ToString
                            End If
                            RagioneSocialeCessionario = Trim(RagioneSocialeCessionario)

                            riga("FormatoTrasmissione") = ModuloFatturaElettroncai.FatturaElettronicaHeader.DatiTrasmissione.FormatoTrasmissione.ToString
                            riga("TIPORE") = RegistroDocumenti
                            riga("PROGRESSIVOINVIO") = ModuloFatturaElettroncai.FatturaElettronicaHeader.DatiTrasmissione.ProgressivoInvio
                            Dim Cessionario As CessionarioCommittenteType = ModuloFatturaElettroncai.FatturaElettronicaHeader.CessionarioCommittente
                            riga("CESSIONARIO") = RagioneSocialeCessionario

                            riga("CODICEFISCALECESSIONARIO") = Cessionario.DatiAnagrafici.CodiceFiscale
                            riga("PARTITAIVACESSIONARIO") = Cessionario.DatiAnagrafici.IdFiscaleIVA.IdCodice

                            ' Here the date is typed, so ANNO and MESE come straight from it
                            ' without the text checks of the simplified branch.
                            riga("Data") = .DatiGenerali.DatiGeneraliDocumento.Data
                            riga("ANNO") = .DatiGenerali.DatiGeneraliDocumento.Data.Year
                            riga("DATARICEZIONE") = CDate(FormatDateTime(RsApp.Fields("DATARICEZIONE").Value, DateFormat.ShortDate))
                            riga("MESE") = MonthName(.DatiGenerali.DatiGeneraliDocumento.Data.Month)

                            riga("NUMERO") = .DatiGenerali.DatiGeneraliDocumento.Numero
                            riga("TOTALEDOC") = .DatiGenerali.DatiGeneraliDocumento.ImportoTotaleDocumento

                            riga("NOMEFILEXML") = NomeFileLetto

                            riga("VISUALIZZASTAMPA") = "Visualizza e stampa"
                            riga("LETTO") = False
                            If Not IsDBNull(RsApp.Fields("letto").Value) Then
                                If RsApp.Fields("letto").Value = True Then
                                    riga("LETTO") = True
                                End If
                            End If

                            riga("CONTOTESTATA") = ""
                            riga("CONTODESCRIZIONETESTATA") = ""
                            If Not IsDBNull(RsApp.Fields("CONTO").Value) Then riga("CONTOTESTATA") = RsApp.Fields("CONTO").Value
                            riga("DETRAIBILETESTATA") = "100"
                            If Not IsDBNull(RsApp.Fields("DETRAIBILE").Value) Then riga("DETRAIBILETESTATA") = RsApp.Fields("DETRAIBILE").Value

                            If NumeroFile = 0 Then
                                If Not IsDBNull(RsApp.Fields("IDSDI").Value) Then riga("IDSDI") = RsApp.Fields("IDSDI").Value
                            Else
                                riga("IDSDI") = ""
                            End If

                            riga("COLORE") = ""

                            ' Credit-note type TD04 marks the header AZZURRO. An N6 summary found
                            ' below overwrites this with ARANCIONE.
                            If .DatiGenerali.DatiGeneraliDocumento.TipoDocumento.ToString = "TD04" Then
                                riga("COLORE") = "AZZURRO"
                            End If
                            riga.EndEdit()
                            DS.Tables("TESTATE").Rows.Add(riga)
                            RigaTestata = riga
                            Dim ElencoLinee() As DettaglioLineeType
                            Dim ElencoRiepiloghi() As DatiRiepilogoType
                            Dim ElencoPagamenti() As DatiPagamentoType
                            Dim ElencoDettaglioPagamenti() As DettaglioPagamentoType
                            Dim ElencoAllegati() As AllegatiType
                            Dim Linea As DettaglioLineeType
                            Dim Riepilogo As DatiRiepilogoType
                            Dim Pagamenti As DatiPagamentoType
                            Dim DettaglioPagamento As DettaglioPagamentoType
                            Dim Allegato As AllegatiType
                            ' Each DettaglioLinee entry becomes one RIGHI row. Its account is
                            ' looked up in R_DatiBeniServizi by NTESTATA and the line number, with
                            ' quotes in the number doubled.
                            ElencoLinee = .DatiBeniServizi.DettaglioLinee
                            For j As Integer = 0 To ElencoLinee.Count - 1
                                Linea = ElencoLinee(j)
                                riga = DS.Tables("RIGHI").NewRow
                                riga.BeginEdit()
                                riga("NRLINEA") = Linea.NumeroLinea
                                riga("descrizione") = Linea.Descrizione
                                If IsNothing(riga("descrizione")) Then
                                    riga("descrizione") = ""
                                End If
                                riga("QTA") = Linea.Quantita
                                riga("PREZZOTOTALE") = Linea.PrezzoTotale
                                riga("ALIQUOTAIVA") = Linea.AliquotaIVA
                                riga("CONTO") = ""
                                riga("CONTODESCRIZIONE") = ""
                                RsDettagli = New ADODB.Recordset
                                ' The recordset is opened with ADO keyset cursor and optimistic
                                ' lock constants, and it is closed and released for every line.
                                RsDettagli.Open("SELECT CONTO, CONTODESCRIZIONE FROM R_DatiBeniServizi WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & RsApp.Fields("NTESTATA").Value & "  AND NUMEROLINEA='" & Replace(riga("NRLINEA") & "", "'", "''") & "'", Base, 1, 3)
                                If RsDettagli.EOF = False Then
                                    If Not IsDBNull(RsDettagli.Fields("CONTO").Value) Then
                                        ' Account fields are replaced only by non-NULL, non-empty
                                        ' values, so a missing lookup row leaves both as "".
                                        If Len(RsDettagli.Fields("CONTO").Value) > 0 Then riga("CONTO") = RsDettagli.Fields("CONTO").Value
                                    End If
                                    If Not IsDBNull(RsDettagli.Fields("CONTODESCRIZIONE").Value) Then
                                        If Len(RsDettagli.Fields("CONTODESCRIZIONE").Value) > 0 Then riga("CONTODESCRIZIONE") = RsDettagli.Fields("CONTODESCRIZIONE").Value
                                    End If

                                End If
                                RsDettagli.Close()
                                RsDettagli = Nothing
                                ' The header takes the account description of the first line that
                                ' supplies a non-empty one. An empty description leaves the header
                                ' empty, so the next line gets a chance to fill it.
                                If Len(RigaTestata("CONTODESCRIZIONETESTATA")) = 0 Then
                                    RigaTestata.BeginEdit()
                                    RigaTestata("CONTODESCRIZIONETESTATA") = riga("CONTODESCRIZIONE")
                                    RigaTestata.EndEdit()
                                End If

                                riga("NTESTATA") = RsApp.Fields("NTESTATA").Value
                                riga.EndEdit()
                                DS.Tables("RIGHI").Rows.Add(riga)
                            Next
                            ' Reset for each body so that an N6 summary in one body does not
                            ' colour the header of the next.
                            ColoreArancione = False
                            ElencoRiepiloghi = .DatiBeniServizi.DatiRiepilogo
                            For j = 0 To ElencoRiepiloghi.Count - 1
                                Riepilogo = ElencoRiepiloghi(j)
                                riga = DS.Tables("RIEPILOGO").NewRow
                                riga.BeginEdit()
                                riga("IVA") = Riepilogo.AliquotaIVA
                                riga("NATURA") = Riepilogo.Natura.ToString
                                riga("IMPONIBILE") = Riepilogo.ImponibileImporto
                                riga("IMPOSTA") = Riepilogo.Imposta
                                riga("Normarif") = ""
                                If Not IsNothing(Riepilogo.RiferimentoNormativo) Then
                                    riga("Normarif") = Riepilogo.RiferimentoNormativo.ToString
                                End If
                                ' Any summary with non-zero tax drops its Natura code, so only
                                ' zero-tax summaries keep one.
                                If Riepilogo.Imposta <> 0 Then
                                    riga("NATURA") = ""
                                End If
                                riga("CONTODETT") = ""
                                riga("DETRAIBILE") = "100"
                                RsDettagli = New ADODB.Recordset
                                ' The lookup key uses the rate and the 1-based position NRIGO = j
                                ' + 1, while RIGO stores the 0-based j. For example, the second
                                ' summary queries NRIGO=2 and is stored with RIGO=1.
                                RsDettagli.Open("SELECT CODICEIVA, DETRAIBILE FROM R_DATIRIEPILOGO WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & RsApp.Fields("NTESTATA").Value & " AND ALIQUOTAIVA='" & riga("IVA") & "' AND NRIGO=" & j + 1 & "", Base, 1, 3)
                                If RsDettagli.EOF = False Then
                                    If Not IsDBNull(RsDettagli.Fields("CODICEIVA").Value) Then
                                        If Len(RsDettagli.Fields("CODICEIVA").Value) > 0 Then
                                            riga("CONTODETT") = RsDettagli.Fields("CODICEIVA").Value
                                        End If
                                        ' DETRAIBILE is read only when CODICEIVA is not NULL, and
                                        ' it replaces "100" only when it is numeric. CInt rounds
                                        ' any decimal value.
                                        If Not IsDBNull(RsDettagli.Fields("DETRAIBILE").Value) Then
                                            If IsNumeric(RsDettagli.Fields("DETRAIBILE").Value) Then
                                                riga("DETRAIBILE") = CInt(RsDettagli.Fields("DETRAIBILE").Value)
                                            End If
                                        End If
                                    End If
                                End If
                                RsDettagli.Close()
                                RsDettagli = Nothing
                                riga("NTESTATA") = RsApp.Fields("NTESTATA").Value
                                riga("RIGO") = j
                                riga.EndEdit()
                                DS.Tables("RIEPILOGO").Rows.Add(riga)

                                ' A Natura starting with "N6" marks the body. One match is enough
                                ' to colour the header orange after the loop.
                                If Len(riga("NATURA")) > 0 Then
                                    If Mid(riga("NATURA"), 1, 2) = "N6" Then
                                        ColoreArancione = True
                                    End If
                                End If

                            Next

                            If ColoreArancione Then
                                RigaTestata.BeginEdit()
                                RigaTestata("COLORE") = "ARANCIONE"

                                RigaTestata.EndEdit()
                            End If

                            ' Payments are optional in the model, so Nothing and an empty array
                            ' both add no rows.
                            ElencoPagamenti = .DatiPagamento
                            If Not ElencoPagamenti Is Nothing Then
                                If ElencoPagamenti.Count > 0 Then
                                    For j = 0 To ElencoPagamenti.Count - 1
                                        Pagamenti = ElencoPagamenti(j)
                                        ElencoDettaglioPagamenti = Pagamenti.DettaglioPagamento
                                        ' One PAGAMENTI row is added per payment detail, with the
                                        ' parent's conditions repeated. RIGO holds the parent
                                        ' index j, so details under the same DatiPagamento share a
                                        ' RIGO.
                                        For k = 0 To ElencoDettaglioPagamenti.Count - 1
                                            riga = DS.Tables("PAGAMENTI").NewRow
                                            riga.BeginEdit()
                                            riga("CONDIZIONI") = CompletaCondizioniPagamaneto(Pagamenti.CondizioniPagamento.ToString)

                                            DettaglioPagamento = ElencoDettaglioPagamenti(k)

                                            riga("MODALITA") = CompletaModalitaPagamaneto(DettaglioPagamento.ModalitaPagamento.ToString)

                                            ' SCADENZA is set only for a parseable date after
                                            ' 1980. A default or empty due date therefore leaves
                                            ' the column unset.
                                            If Len(DettaglioPagamento.DataScadenzaPagamento) > 0 Then
                                                If IsDate(DettaglioPagamento.DataScadenzaPagamento) Then
                                                    If (Year(DettaglioPagamento.DataScadenzaPagamento) > 1980) Then
                                                        riga("SCADENZA") = DettaglioPagamento.DataScadenzaPagamento
                                                    End If
                                                End If
                                            End If
                                            riga("IMPORTO") = DettaglioPagamento.ImportoPagamento
                                            riga("NTESTATA") = RsApp.Fields("NTESTATA").Value
                                            riga("RIGO") = j
                                            riga.EndEdit()
                                            DS.Tables("PAGAMENTI").Rows.Add(riga)
                                        Next
                                    Next

                                End If
                            End If
                            'Allegati
                            ElencoAllegati = .Allegati
                            If Not ElencoAllegati Is Nothing Then
                                If ElencoAllegati.Count > 0 Then
                                    For j = 0 To ElencoAllegati.Count - 1
                                        Allegato = ElencoAllegati(j)
                                        riga = DS.Tables("ALLEGATI").NewRow
                                        riga.BeginEdit()
                                        riga("ALLEGATO") = Allegato.NomeAttachment
                                        riga("NTESTATA") = RsApp.Fields("NTESTATA").Value
                                        riga("RIGO") = j
                                        riga.EndEdit()
                                        DS.Tables("ALLEGATI").Rows.Add(riga)
                                    Next
                                End If
                            End If


                            ' riga is the last detail row added, or the header row when there were
                            ' none. Every one of them carries this invoice's NTESTATA, so either
                            ' gives the same key.
                            VerificaContoTestataDiversi(riga("NTESTATA"))
                            VerificaDetraibileTestataDiversi(RigaTestata)

                        End With
                    Next
                End If

' Reached by GoTo Successivo, since labels ignore case, as well as by falling through. It is the
' common step to the next record.
successivo:
                On Error Resume Next

                ' i is never reset between passes, so the progress text keeps counting across
                ' both. For example, after 12 received records, the first issued record shows 13
                ' against the issued record count.
                i = i + 1
                SplashScreenManager1.SetWaitFormDescription("Caricamento in corso... " & i & "-" & RsApp.RecordCount)
                On Error GoTo 0
On Error GoTo errlocal
                RsApp.MoveNext()
            Loop
            ' Only reached for an open recordset; closed ones jump past it to ProssimoRegistro.
            RsApp.Close()
            RsApp = Nothing
ProssimoRegistro:
        Next
        ' Rebinding after both passes shows all headers at once. Detail tables stay in DS for the
        ' other views.
        GridListaControl.DataSource = DS
        GridListaControl.DataMember = "TESTATE"

        Obj = Nothing
        Enabled = True
        Me.Cursor = Cursors.Default

        ' The wait form is closed only if still visible, because the error handler may already
        ' have closed it.
        If SplashScreenManager1.IsSplashFormVisible Then
            SplashScreenManager1.CloseWaitForm()
        End If
        ' Clears the preview browser so it does not show a document from the previous load.
        wbAnteprima.Navigate("")

        ' StampaRiga is called only when the grid shows at least one header.
        If GridListaView.RowCount > 0 Then
            StampaRiga(-1, True)
        End If
        Exit Sub
errlocal:
        ' Runtime errors 5, 91 and 13 (invalid procedure call, unset object reference, type
        ' mismatch) are dropped silently, and the statement after the failing one runs next.
        Select Case Err.Number
            Case 5, 91, 13
                Err.Number = 0
                Resume Next
            Case Else
                ' Any other error closes the wait form, reports through GestioneErroreNet and then
                ' also resumes. Loading goes on with the wait form already gone.
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                GestioneErroreNet(Err.Number,
                                Err.Description, "elencafatture", False)
                Err.Number = 0
                Resume Next
        End Select
    End Sub

End Class
