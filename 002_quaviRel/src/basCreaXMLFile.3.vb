Imports ADODB

Partial Module basCreaXMLFile
    ''' <summary>
    ''' Writes one body per header in send batch Nrprogressivo for company CodAnaAzienda. It reads
    ''' the header, then each related table in turn, through the module connection Base.
    ''' </summary>
    Public Sub CreaCorpo10(Nrprogressivo As Long)
        ' As New with several names gives each variable its own Recordset. RsBeni and Rsddt
        ' are then replaced with a fresh instance before every query and closed after it.
        Dim rs, RsBeni, Rsddt As New Recordset
        ' The Try covers the header query and every nested query, so an error anywhere, including
        ' in the first Open, goes to the single Catch below. That Catch closes whatever recordsets
        ' are still open and reports the message. There is no per-block handling, so one bad row
        ' or missing column also stops the remaining headers of the batch.
        Try
            ' These node variables are scratch references. Each one is pointed at a freshly
            ' created node, that node is appended at once, and the variable is then free to be
            ' reassigned. The earlier node stays in the tree because the document holds it, not
            ' the variable. Keeping create and append together is what makes this reuse work.
            Dim Nodo1, NodoDatiGenerali, NodoDatiGeneraliDocumento, NodoDatiRitenuta, NodoDatiBollo, NodoDatiCassa, NodoDatiOrdineAcq, NodoDatiContratto, NodoDatiConvenzione, NodoDatiRicezione, NodoDatiFattureCollegate, NodoDatiSAL, NodoDatiDDT, NodoDatiVettori, NodoAnagraficiVettore, NodoIndirizzoResa, NodoFatturaPrincipale, NodoDatiBeni As Xml.XmlNode
            ' Some of these variables hold a different kind of element from what their name
            ' suggests. NodoScontoMagg later holds AltriDatiGestionali, NodolineeAccessorie holds
            ' DatiRiepilogo and NodoIndirizzoVett holds DatiVeicoli. Read each block's Create call
            ' to know what a variable currently points to.
            Dim NodoDettaglioLinee, NodoCodice, NodoScontoMagg, NodolineeAccessorie, NodoIndirizzoVett, NodoDettaglioPag, NodoIdFiscale, NodoAnagrafica, NodoDatiPagamento, NodoAllegati As Xml.XmlNode
            ' pp receives the extension, dot included, of the attachment being written inside the
            ' attachment loop near the end of the method.
            Dim pp As String = ""
            ' Single quotes are doubled so the company code can sit inside the quoted SQL literals
            ' below. The same escaped value is reused in every child query of the batch.
            Dim CodAziendaSql As String = Replace(CodAnaAzienda, "'", "''")

            ' NTESTATA is concatenated unquoted here and in every child query, so it must be
            ' numeric. Sorting by NTESTATA sets the order of the FatturaElettronicaBody elements
            ' in the output.
            rs.Open("SELECT * FROM T_DatiGenerali WHERE PROGRESSIVOINVIO=" & Nrprogressivo & " AND CODICEAZ='" & CodAziendaSql & "' ORDER BY NTESTATA", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            ' The loop runs once per header row of the batch. With no matching rows it ends at
            ' once, nothing is appended to NodoPadre, and rs is closed normally. Each pass builds
            ' one complete body, opening and closing its own child recordsets, before MoveNext
            ' moves to the next header.
            Do While Not rs.EOF
                ' One FatturaElettronicaBody per header row, appended to NodoPadre. NodoPadre,
                ' docXMLFatture and Elemento1 are module-level, and NodoPadre must already exist
                ' before this call.
                Nodo1 = docXMLFatture.CreateNode("element", "FatturaElettronicaBody", "")
                ' The body is appended before it is filled, so it is already in the document while
                ' its children are added. That is why a failure part way through leaves a partly
                ' built body in place.
                NodoPadre.AppendChild(Nodo1)
                ' Inside each body the children end up in this order: DatiGenerali,
                ' DatiBeniServizi, DatiVeicoli, then zero or more DatiPagamento, then zero or more
                ' Allegati. The order comes only from the order of the AppendChild calls on Nodo1.
                NodoDatiGenerali = docXMLFatture.CreateNode("element", "DatiGenerali", "")
                Nodo1.AppendChild(NodoDatiGenerali)

                ' CreateNode with the "element" type and an empty namespace, and CreateElement
                ' with a plain name, both produce an element with no namespace. The two styles
                ' mixed through the method therefore give the same output.
                NodoDatiGeneraliDocumento = docXMLFatture.CreateElement("DatiGeneraliDocumento")
                NodoDatiGenerali.AppendChild(NodoDatiGeneraliDocumento)

                ' Elemento1 is shared by every leaf in the method. It must be appended to its
                ' parent before the next CreateElement replaces it, because an element that is
                ' created but never appended is simply dropped.
                Elemento1 = docXMLFatture.CreateElement("TipoDocumento")
                ' Each element is created and appended even when its column is NULL, which leaves
                ' it empty. That keeps element positions fixed. InnerText escapes markup
                ' characters, so stored values must not be pre-escaped.
                If Not IsDBNull(rs.Fields("TIPODOC").Value) Then Elemento1.InnerText = rs.Fields("TIPODOC").Value
                ' The children of DatiGeneraliDocumento come out in this order: TipoDocumento,
                ' Divisa, Data, Numero, DatiRitenuta, DatiBollo, any DatiCassaPrevidenziale, any
                ' ScontoMaggiorazione, and finally the totals appended after the discount block.
                NodoDatiGeneraliDocumento.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Divisa")
                ' Text columns such as DIVISA are assigned as they are stored, with no trimming or
                ' case change. Only the payment bank codes further down are trimmed.
                If Not IsDBNull(rs.Fields("DIVISA").Value) Then Elemento1.InnerText = rs.Fields("DIVISA").Value
                NodoDatiGeneraliDocumento.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Data")
                ' Plain dates use FormattaData(..., False). True appears only where a date and a
                ' time are joined.
                If Not IsDBNull(rs.Fields("DATA").Value) Then Elemento1.InnerText = FormattaData(rs.Fields("DATA").Value, False)
                NodoDatiGeneraliDocumento.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Numero")
                ' Numero is written through the default conversion of the field value to text, not
                ' through FormattaNr, so the column's characters reach the XML unchanged.
                If Not IsDBNull(rs.Fields("Numero").Value) Then Elemento1.InnerText = rs.Fields("Numero").Value
                NodoDatiGeneraliDocumento.AppendChild(Elemento1)
                '''TESTATE
                NodoDatiRitenuta = docXMLFatture.CreateNode("element", "DatiRitenuta", "")
                NodoDatiGeneraliDocumento.AppendChild(NodoDatiRitenuta)
                ' The withholding children go in the order TipoRitenuta, ImportoRitenuta,
                ' AliquotaRitenuta, CausalePagamento. Moving an append call moves the element in
                ' the output.
                Elemento1 = docXMLFatture.CreateElement("TipoRitenuta")
                If Not IsDBNull(rs.Fields("TipoRitenuta").Value) Then Elemento1.InnerText = rs.Fields("TipoRitenuta").Value
                NodoDatiRitenuta.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("ImportoRitenuta")
                ' Amount and rate pass through FormattaNr with False, while TipoRitenuta and
                ' CausalePagamento are copied as text. A NULL in one column leaves only that
                ' element empty.
                If Not IsDBNull(rs.Fields("ImportoRitenuta").Value) Then Elemento1.InnerText = FormattaNr(rs.Fields("ImportoRitenuta").Value, False)
                NodoDatiRitenuta.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("AliquotaRitenuta")
                If Not IsDBNull(rs.Fields("AliquotaRitenuta").Value) Then Elemento1.InnerText = FormattaNr(rs.Fields("AliquotaRitenuta").Value, False)
                NodoDatiRitenuta.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CausalePagamento")
                If Not IsDBNull(rs.Fields("CausalePagamento").Value) Then Elemento1.InnerText = rs.Fields("CausalePagamento").Value
                NodoDatiRitenuta.AppendChild(Elemento1)

                ' DatiBollo is always appended, empty when the stamp columns are NULL.
                NodoDatiBollo = docXMLFatture.CreateNode("element", "DatiBollo", "")
                NodoDatiGeneraliDocumento.AppendChild(NodoDatiBollo)
                Elemento1 = docXMLFatture.CreateElement("NumeroBollo")
                If Not IsDBNull(rs.Fields("NUMEROBOLLO").Value) Then Elemento1.InnerText = rs.Fields("NUMEROBOLLO").Value
                NodoDatiBollo.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("ImportoBollo")
                If Not IsDBNull(rs.Fields("IMPORTOBOLLO").Value) Then Elemento1.InnerText = FormattaNr(rs.Fields("IMPORTOBOLLO").Value, False)
                NodoDatiBollo.AppendChild(Elemento1)

                NodoDatiCassa = docXMLFatture.CreateNode("element", "DatiCassaPrevidenziale", "")
                '''DATI CASSA PREVIDENZIALE
                RsBeni = New Recordset
                ' This query runs once per header row and picks up only rows of the current
                ' NTESTATA for the same company, so pension fund data never mixes between invoices
                ' of the batch. Every child query below uses the same pairing of header key and
                ' escaped company code, except the attachment query.
                RsBeni.Open("SELECT * FROM R_CASSA_PREVIDENZIALE WHERE NTESTATA=" & rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not RsBeni.EOF
                    ' A new DatiCassaPrevidenziale is created and appended for each
                    ' R_CASSA_PREVIDENZIALE row. With zero rows none is attached, and no
                    ' DatiCassaPrevidenziale appears for this invoice.
                    NodoDatiCassa = docXMLFatture.CreateNode("element", "DatiCassaPrevidenziale", "")
                    ' Each pension fund block goes into DatiGeneraliDocumento after DatiBollo, one
                    ' per row. The rows follow the order the provider returns, since this query
                    ' has no ORDER BY.
                    NodoDatiGeneraliDocumento.AppendChild(NodoDatiCassa)
                    Elemento1 = docXMLFatture.CreateElement("TipoCassa")
                    If Not IsDBNull(RsBeni.Fields("TIPOCASSA").Value) Then Elemento1.InnerText = RsBeni.Fields("TIPOCASSA").Value
                    NodoDatiCassa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("AlCassa")
                    ' ALIQUOTA and ALIQUOTAIVA are different columns. The first becomes AlCassa
                    ' and the second becomes AliquotaIVA of the same block, and both go through
                    ' FormattaNr with False.
                    If Not IsDBNull(RsBeni.Fields("ALIQUOTA").Value) Then Elemento1.InnerText = FormattaNr(RsBeni.Fields("ALIQUOTA").Value, False)
                    NodoDatiCassa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ImportoContributoCassa")
                    If Not IsDBNull(RsBeni.Fields("IMPORTOCASSA").Value) Then Elemento1.InnerText = FormattaNr(RsBeni.Fields("IMPORTOCASSA").Value, False)
                    NodoDatiCassa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ImponibileCassa")
                    If Not IsDBNull(RsBeni.Fields("IMPONIBILECASSA").Value) Then Elemento1.InnerText = FormattaNr(RsBeni.Fields("IMPONIBILECASSA").Value, False)
                    NodoDatiCassa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("AliquotaIVA")
                    If Not IsDBNull(RsBeni.Fields("ALIQUOTAIVA").Value) Then Elemento1.InnerText = FormattaNr(RsBeni.Fields("ALIQUOTAIVA").Value, False)
                    NodoDatiCassa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Ritenuta")
                    ' Ritenuta is always appended. It reads "SI" only when the column value equals
                    ' "-1". For NULL or any other value it stays empty.
                    Elemento1.InnerText = ""
                    ' The nested If keeps the comparison with "-1" away from NULL values. The
                    ' inner test is reached only when the column holds a value.
                    If Not IsDBNull(RsBeni.Fields("RITENUTA").Value) Then
                        ' For example, a stored -1 matches "-1" and gives "SI", while a stored 0
                        ' or an empty string leaves the element empty.
                        If RsBeni.Fields("RITENUTA").Value = "-1" Then Elemento1.InnerText = "SI"
                    End If
                    NodoDatiCassa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Natura")
                    If Not IsDBNull(RsBeni.Fields("Natura").Value) Then Elemento1.InnerText = RsBeni.Fields("Natura").Value
                    NodoDatiCassa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoAmministrazione")
                    If Not IsDBNull(RsBeni.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) Then Elemento1.InnerText = RsBeni.Fields("RIFERIMENTOAMMINISTRAZIONE").Value
                    NodoDatiCassa.AppendChild(Elemento1)
                    ' MoveNext here advances only the pension fund rows. The header recordset rs
                    ' keeps its position until the end of the outer loop.
                    RsBeni.MoveNext()
                Loop
                ' The child recordset is closed and cleared after each block, before the next New
                ' Recordset. Because the variable is Nothing between blocks, the checks in the
                ' Catch block skip it if an error occurs before the next one is opened.
                RsBeni.Close()
                RsBeni = Nothing

                RsBeni = New Recordset
                ' Header-level discounts come from R_SCONTI, and line-level discounts come from
                ' R_ScontiMaggiorazione further down. Both are written with the same three
                ' children, but under different parents.
                RsBeni.Open("SELECT * FROM R_SCONTI WHERE NTESTATA=" & rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not RsBeni.EOF
                    ' As in the pension fund block, a new ScontoMaggiorazione is created for
                    ' every R_SCONTI row. With no rows, none is written.
                    NodoScontoMagg = docXMLFatture.CreateNode("element", "ScontoMaggiorazione", "")
                    NodoDatiGeneraliDocumento.AppendChild(NodoScontoMagg)
                    Elemento1 = docXMLFatture.CreateElement("Tipo")
                    ' TIPOSCONTO is copied as stored; no mapping between stored codes and output
                    ' values happens here.
                    If Not IsDBNull(RsBeni.Fields("TIPOSCONTO").Value) Then Elemento1.InnerText = RsBeni.Fields("TIPOSCONTO").Value
                    NodoScontoMagg.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Percentuale")
                    ' Percentage and amount are formatted independently. Either can be NULL and
                    ' leave its own element empty while the other is filled.
                    If Not IsDBNull(RsBeni.Fields("PERCENTUALESCONTO").Value) Then Elemento1.InnerText = FormattaNr(RsBeni.Fields("PERCENTUALESCONTO").Value, False)
                    NodoScontoMagg.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Importo")
                    If Not IsDBNull(RsBeni.Fields("IMPORTOSCONTO").Value) Then Elemento1.InnerText = FormattaNr(RsBeni.Fields("IMPORTOSCONTO").Value, False)
                    NodoScontoMagg.AppendChild(Elemento1)
                    RsBeni.MoveNext()
                Loop
                RsBeni.Close()
                RsBeni = Nothing

                ' These header totals are appended after the discount blocks, so they follow any
                ' ScontoMaggiorazione inside DatiGeneraliDocumento.
                Elemento1 = docXMLFatture.CreateElement("ImportoTotaleDocumento")
                ' ImportoTotaleDocumento is copied from the header, not computed from the lines or
                ' the summary rows, so it agrees with them only if the stored data does.
                If Not IsDBNull(rs.Fields("IMPORTOTOTALEDOCUMENTO").Value) Then Elemento1.InnerText = FormattaNr(rs.Fields("IMPORTOTOTALEDOCUMENTO").Value, False)
                NodoDatiGeneraliDocumento.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Arrotondamento")
                If Not IsDBNull(rs.Fields("Arrotondamento").Value) Then Elemento1.InnerText = FormattaNr(rs.Fields("Arrotondamento").Value, False)
                NodoDatiGeneraliDocumento.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Causale")
                If Not IsDBNull(rs.Fields("Causale").Value) Then Elemento1.InnerText = rs.Fields("Causale").Value
                NodoDatiGeneraliDocumento.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Art73")
                ' Art73 is copied from the header without any change or default value.
                If Not IsDBNull(rs.Fields("Art73").Value) Then Elemento1.InnerText = rs.Fields("Art73").Value
                NodoDatiGeneraliDocumento.AppendChild(Elemento1)
                ''''DATI ORDINE ACQUISTO
                NodoDatiOrdineAcq = docXMLFatture.CreateNode("element", "DatiOrdineAcquisto", "")
                ' The container is appended even when R_ORDINI has no rows, so an empty
                ' DatiOrdineAcquisto is always written. Every row's seven fields go one after
                ' another into this single element; rows are not wrapped separately. The same
                ' holds for DatiContratto, DatiConvenzione, DatiRicezione and DatiFattureCollegate
                ' below.
                NodoDatiGenerali.AppendChild(NodoDatiOrdineAcq)

                RsBeni = New Recordset
                ' Each R_ORDINI row adds seven sibling elements to the single DatiOrdineAcquisto.
                ' For example, two order rows give fourteen children in row order:
                ' RiferimentoNumeroLinea through CodiceCIG for the first row, then the same seven
                ' for the second.
                RsBeni.Open("SELECT * FROM R_ORDINI WHERE NTESTATA=" & rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not RsBeni.EOF
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                    If Not IsDBNull(RsBeni.Fields("RIFERIMENTONUMEROLINEA").Value) Then Elemento1.InnerText = RsBeni.Fields("RIFERIMENTONUMEROLINEA").Value
                    NodoDatiOrdineAcq.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("IdDocumento")
                    If Not IsDBNull(RsBeni.Fields("NUMEROORDINE").Value) Then Elemento1.InnerText = RsBeni.Fields("NUMEROORDINE").Value
                    NodoDatiOrdineAcq.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Data")
                    ' The date is read from the DataOrdine column for all five tables that feed
                    ' these reference blocks, contracts, agreements, receipts and linked invoices
                    ' included, and is formatted as a plain date.
                    If Not IsDBNull(RsBeni.Fields("DataOrdine").Value) Then Elemento1.InnerText = FormattaData(RsBeni.Fields("DataOrdine").Value, False)
                    NodoDatiOrdineAcq.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NumItem")
                    ' NumItem is copied as stored, with no numeric formatting.
                    If Not IsDBNull(RsBeni.Fields("NUMITEM").Value) Then Elemento1.InnerText = RsBeni.Fields("NUMITEM").Value
                    NodoDatiOrdineAcq.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione")
                    If Not IsDBNull(RsBeni.Fields("CODICECOMMESSACONVENZIONE").Value) Then Elemento1.InnerText = RsBeni.Fields("CODICECOMMESSACONVENZIONE").Value
                    NodoDatiOrdineAcq.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCUP")
                    If Not IsDBNull(RsBeni.Fields("CodiceCUP").Value) Then Elemento1.InnerText = RsBeni.Fields("CodiceCUP").Value
                    NodoDatiOrdineAcq.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCIG")
                    If Not IsDBNull(RsBeni.Fields("CodiceCIG").Value) Then Elemento1.InnerText = RsBeni.Fields("CodiceCIG").Value
                    NodoDatiOrdineAcq.AppendChild(Elemento1)
                    RsBeni.MoveNext()
                Loop
                RsBeni.Close()
                RsBeni = Nothing
                ''''Dati Contratto
                NodoDatiContratto = docXMLFatture.CreateNode("element", "DatiContratto", "")
                ' The reference containers are appended to DatiGenerali in this order:
                ' DatiOrdineAcquisto, DatiContratto, DatiConvenzione, DatiRicezione,
                ' DatiFattureCollegate. The order comes only from the order of these AppendChild
                ' calls.
                NodoDatiGenerali.AppendChild(NodoDatiContratto)

                RsBeni = New Recordset
                ' R_CONTRATTI is read with the same column names as R_ORDINI (NUMEROORDINE,
                ' DataOrdine and so on). The four reference tables share one layout, and renaming
                ' a column in one needs the matching change here.
                RsBeni.Open("SELECT * FROM R_CONTRATTI WHERE NTESTATA=" & rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' This loop matches the order loop field for field. The output differs only in the
                ' parent container, so a change to one loop usually needs the same change in the
                ' other four.
                Do While Not RsBeni.EOF
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                    If Not IsDBNull(RsBeni.Fields("RIFERIMENTONUMEROLINEA").Value) Then Elemento1.InnerText = RsBeni.Fields("RIFERIMENTONUMEROLINEA").Value
                    NodoDatiContratto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("IdDocumento")
                    If Not IsDBNull(RsBeni.Fields("NUMEROORDINE").Value) Then Elemento1.InnerText = RsBeni.Fields("NUMEROORDINE").Value
                    NodoDatiContratto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Data")
                    If Not IsDBNull(RsBeni.Fields("DataOrdine").Value) Then Elemento1.InnerText = FormattaData(RsBeni.Fields("DataOrdine").Value, False)
                    NodoDatiContratto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NumItem")
                    If Not IsDBNull(RsBeni.Fields("NUMITEM").Value) Then Elemento1.InnerText = RsBeni.Fields("NUMITEM").Value
                    NodoDatiContratto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione")
                    If Not IsDBNull(RsBeni.Fields("CODICECOMMESSACONVENZIONE").Value) Then Elemento1.InnerText = RsBeni.Fields("CODICECOMMESSACONVENZIONE").Value
                    NodoDatiContratto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCUP")
                    If Not IsDBNull(RsBeni.Fields("CodiceCUP").Value) Then Elemento1.InnerText = RsBeni.Fields("CodiceCUP").Value
                    NodoDatiContratto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCIG")
                    If Not IsDBNull(RsBeni.Fields("CodiceCIG").Value) Then Elemento1.InnerText = RsBeni.Fields("CodiceCIG").Value
                    NodoDatiContratto.AppendChild(Elemento1)
                    RsBeni.MoveNext()
                Loop
                RsBeni.Close()
                RsBeni = Nothing
                ''''Dati Convenzione
                NodoDatiConvenzione = docXMLFatture.CreateNode("element", "DatiConvenzione", "")
                NodoDatiGenerali.AppendChild(NodoDatiConvenzione)

                RsBeni = New Recordset
                ' Agreement rows are filtered like the other reference tables, by the current
                ' header key and the escaped company code.
                RsBeni.Open("SELECT * FROM R_Convenzioni WHERE NTESTATA=" & rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not RsBeni.EOF
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                    If Not IsDBNull(RsBeni.Fields("RIFERIMENTONUMEROLINEA").Value) Then Elemento1.InnerText = RsBeni.Fields("RIFERIMENTONUMEROLINEA").Value
                    NodoDatiConvenzione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("IdDocumento")
                    If Not IsDBNull(RsBeni.Fields("NUMEROORDINE").Value) Then Elemento1.InnerText = RsBeni.Fields("NUMEROORDINE").Value
                    NodoDatiConvenzione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Data")
                    If Not IsDBNull(RsBeni.Fields("DataOrdine").Value) Then Elemento1.InnerText = FormattaData(RsBeni.Fields("DataOrdine").Value, False)
                    NodoDatiConvenzione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NumItem")
                    If Not IsDBNull(RsBeni.Fields("NUMITEM").Value) Then Elemento1.InnerText = RsBeni.Fields("NUMITEM").Value
                    NodoDatiConvenzione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione")
                    If Not IsDBNull(RsBeni.Fields("CODICECOMMESSACONVENZIONE").Value) Then Elemento1.InnerText = RsBeni.Fields("CODICECOMMESSACONVENZIONE").Value
                    NodoDatiConvenzione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCUP")
                    If Not IsDBNull(RsBeni.Fields("CodiceCUP").Value) Then Elemento1.InnerText = RsBeni.Fields("CodiceCUP").Value
                    NodoDatiConvenzione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCIG")
                    If Not IsDBNull(RsBeni.Fields("CodiceCIG").Value) Then Elemento1.InnerText = RsBeni.Fields("CodiceCIG").Value
                    NodoDatiConvenzione.AppendChild(Elemento1)
                    RsBeni.MoveNext()
                Loop
                RsBeni.Close()
                RsBeni = Nothing
                ''''Dati Ricezione
                NodoDatiRicezione = docXMLFatture.CreateNode("element", "DatiRicezione", "")
                NodoDatiGenerali.AppendChild(NodoDatiRicezione)

                RsBeni = New Recordset
                RsBeni.Open("SELECT * FROM R_Ricezioni WHERE NTESTATA=" & rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' Receipt rows follow the same seven-field pattern, one after another inside the
                ' single DatiRicezione.
                Do While Not RsBeni.EOF
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                    If Not IsDBNull(RsBeni.Fields("RIFERIMENTONUMEROLINEA").Value) Then Elemento1.InnerText = RsBeni.Fields("RIFERIMENTONUMEROLINEA").Value
                    NodoDatiRicezione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("IdDocumento")
                    If Not IsDBNull(RsBeni.Fields("NUMEROORDINE").Value) Then Elemento1.InnerText = RsBeni.Fields("NUMEROORDINE").Value
                    NodoDatiRicezione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Data")
                    If Not IsDBNull(RsBeni.Fields("DataOrdine").Value) Then Elemento1.InnerText = FormattaData(RsBeni.Fields("DataOrdine").Value, False)
                    NodoDatiRicezione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NumItem")
                    If Not IsDBNull(RsBeni.Fields("NUMITEM").Value) Then Elemento1.InnerText = RsBeni.Fields("NUMITEM").Value
                    NodoDatiRicezione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione")
                    If Not IsDBNull(RsBeni.Fields("CODICECOMMESSACONVENZIONE").Value) Then Elemento1.InnerText = RsBeni.Fields("CODICECOMMESSACONVENZIONE").Value
                    NodoDatiRicezione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCUP")
                    If Not IsDBNull(RsBeni.Fields("CodiceCUP").Value) Then Elemento1.InnerText = RsBeni.Fields("CodiceCUP").Value
                    NodoDatiRicezione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCIG")
                    If Not IsDBNull(RsBeni.Fields("CodiceCIG").Value) Then Elemento1.InnerText = RsBeni.Fields("CodiceCIG").Value
                    NodoDatiRicezione.AppendChild(Elemento1)
                    RsBeni.MoveNext()
                Loop
                RsBeni.Close()
                RsBeni = Nothing
                ''''Fatture Collegate
                NodoDatiFattureCollegate = docXMLFatture.CreateNode("element", "DatiFattureCollegate", "")
                NodoDatiGenerali.AppendChild(NodoDatiFattureCollegate)

                RsBeni = New Recordset
                ' Linked invoices use the same seven columns. The document number is read from
                ' NUMEROORDINE and its date from DataOrdine.
                RsBeni.Open("SELECT * FROM R_Fatturecollegate WHERE NTESTATA=" & rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not RsBeni.EOF
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                    If Not IsDBNull(RsBeni.Fields("RIFERIMENTONUMEROLINEA").Value) Then Elemento1.InnerText = RsBeni.Fields("RIFERIMENTONUMEROLINEA").Value
                    NodoDatiFattureCollegate.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("IdDocumento")
                    If Not IsDBNull(RsBeni.Fields("NUMEROORDINE").Value) Then Elemento1.InnerText = RsBeni.Fields("NUMEROORDINE").Value
                    NodoDatiFattureCollegate.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Data")
                    If Not IsDBNull(RsBeni.Fields("DataOrdine").Value) Then Elemento1.InnerText = FormattaData(RsBeni.Fields("DataOrdine").Value, False)
                    NodoDatiFattureCollegate.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NumItem")
                    If Not IsDBNull(RsBeni.Fields("NUMITEM").Value) Then Elemento1.InnerText = RsBeni.Fields("NUMITEM").Value
                    NodoDatiFattureCollegate.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione")
                    If Not IsDBNull(RsBeni.Fields("CODICECOMMESSACONVENZIONE").Value) Then Elemento1.InnerText = RsBeni.Fields("CODICECOMMESSACONVENZIONE").Value
                    NodoDatiFattureCollegate.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCUP")
                    If Not IsDBNull(RsBeni.Fields("CodiceCUP").Value) Then Elemento1.InnerText = RsBeni.Fields("CodiceCUP").Value
                    NodoDatiFattureCollegate.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCIG")
                    If Not IsDBNull(RsBeni.Fields("CodiceCIG").Value) Then Elemento1.InnerText = RsBeni.Fields("CodiceCIG").Value
                    NodoDatiFattureCollegate.AppendChild(Elemento1)
                    RsBeni.MoveNext()
                Loop
                RsBeni.Close()
                RsBeni = Nothing

                ' Six DatiSAL elements are always appended, one per RIFERIMENTOFASE1..6 column.
                ' Each gets a RiferimentoFase child only when its column is non-NULL and
                ' non-empty. Unused phases therefore leave empty DatiSAL elements.
                NodoDatiSAL = docXMLFatture.CreateNode("element", "DatiSAL", "")
                NodoDatiGenerali.AppendChild(NodoDatiSAL)
                If Not IsDBNull(rs.Fields("RIFERIMENTOFASE1").Value) Then
                    ' Len is reached only after the IsDBNull guard, so a NULL never gets here. An
                    ' empty string fails this test and adds no child.
                    If Len(rs.Fields("RIFERIMENTOFASE1").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                        ' The phase reference is written as stored, without formatting.
                        Elemento1.InnerText = rs.Fields("RIFERIMENTOFASE1").Value
                        NodoDatiSAL.AppendChild(Elemento1)
                    End If
                End If
                ' The second through sixth blocks repeat the first with the next numbered column.
                ' A header with only RIFERIMENTOFASE1 filled still gives one DatiSAL with a child,
                ' followed by five empty ones.
                NodoDatiSAL = docXMLFatture.CreateNode("element", "DatiSAL", "")
                NodoDatiGenerali.AppendChild(NodoDatiSAL)
                If Not IsDBNull(rs.Fields("RIFERIMENTOFASE2").Value) Then
                    If Len(rs.Fields("RIFERIMENTOFASE2").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                        Elemento1.InnerText = rs.Fields("RIFERIMENTOFASE2").Value
                        NodoDatiSAL.AppendChild(Elemento1)
                    End If
                End If
                NodoDatiSAL = docXMLFatture.CreateNode("element", "DatiSAL", "")
                NodoDatiGenerali.AppendChild(NodoDatiSAL)
                If Not IsDBNull(rs.Fields("RIFERIMENTOFASE3").Value) Then
                    If Len(rs.Fields("RIFERIMENTOFASE3").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                        Elemento1.InnerText = rs.Fields("RIFERIMENTOFASE3").Value
                        NodoDatiSAL.AppendChild(Elemento1)
                    End If
                End If
                NodoDatiSAL = docXMLFatture.CreateNode("element", "DatiSAL", "")
                NodoDatiGenerali.AppendChild(NodoDatiSAL)
                If Not IsDBNull(rs.Fields("RIFERIMENTOFASE4").Value) Then
                    If Len(rs.Fields("RIFERIMENTOFASE4").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                        Elemento1.InnerText = rs.Fields("RIFERIMENTOFASE4").Value
                        NodoDatiSAL.AppendChild(Elemento1)
                    End If
                End If
                NodoDatiSAL = docXMLFatture.CreateNode("element", "DatiSAL", "")
                NodoDatiGenerali.AppendChild(NodoDatiSAL)
                If Not IsDBNull(rs.Fields("RIFERIMENTOFASE5").Value) Then
                    If Len(rs.Fields("RIFERIMENTOFASE5").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                        Elemento1.InnerText = rs.Fields("RIFERIMENTOFASE5").Value
                        NodoDatiSAL.AppendChild(Elemento1)
                    End If
                End If
                NodoDatiSAL = docXMLFatture.CreateNode("element", "DatiSAL", "")
                NodoDatiGenerali.AppendChild(NodoDatiSAL)
                If Not IsDBNull(rs.Fields("RIFERIMENTOFASE6").Value) Then
                    If Len(rs.Fields("RIFERIMENTOFASE6").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                        Elemento1.InnerText = rs.Fields("RIFERIMENTOFASE6").Value
                        ' Adding or removing a phase column means adding or removing a whole block
                        ' here, because the six are written out one by one.
                        NodoDatiSAL.AppendChild(Elemento1)
                    End If
                End If
                '''''''DDT
                RsBeni = New Recordset
                ' DDT rows of the header come back in provider order, since this query has no
                ' ORDER BY.
                RsBeni.Open("SELECT * FROM R_DDT WHERE NTESTATA=" & rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not RsBeni.EOF
                    ' Each R_DDT row gets its own DatiDDT. These are appended to DatiGenerali
                    ' after the six DatiSAL elements.
                    NodoDatiDDT = docXMLFatture.CreateElement("DatiDDT")
                    ' Each DatiDDT is appended to DatiGenerali as soon as it is created, so it is
                    ' in place before its number, date and line references are added.
                    NodoDatiGenerali.AppendChild(NodoDatiDDT)
                    Elemento1 = docXMLFatture.CreateElement("NumeroDDT")
                    ' NumeroDDT is copied as stored. DataDDT goes through FormattaData with False,
                    ' like the other plain dates.
                    If Not IsDBNull(RsBeni.Fields("NumeroDDT").Value) Then Elemento1.InnerText = RsBeni.Fields("NumeroDDT").Value
                    NodoDatiDDT.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataDDT")
                    If Not IsDBNull(RsBeni.Fields("DataDDT").Value) Then Elemento1.InnerText = FormattaData(RsBeni.Fields("DataDDT").Value, False)
                    NodoDatiDDT.AppendChild(Elemento1)
                    '''riga ddt
                    Rsddt = New Recordset
                    ' Delivery-note lines are matched on IDDDT of the current R_DDT row, as well
                    ' as on header and company. IDDDT is concatenated unquoted, so it must be
                    ' numeric.
                    Rsddt.Open("SELECT * FROM R_LINEADDT WHERE NTESTATA=" & rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "' AND IDDDT=" & RsBeni.Fields("IDDDT").Value & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    Do While Not Rsddt.EOF
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                        If Not IsDBNull(Rsddt.Fields("RIFERIMENTONUMEROLINEADDT").Value) Then Elemento1.InnerText = Rsddt.Fields("RIFERIMENTONUMEROLINEADDT").Value
                        ' RiferimentoNumeroLinea children are appended after NumeroDDT and
                        ' DataDDT, inside the same DatiDDT. A DDT with no lines keeps only its
                        ' number and date.
                        NodoDatiDDT.AppendChild(Elemento1)
                        Rsddt.MoveNext()
                    Loop
                    ' The line recordset is closed and cleared inside the DDT loop, so each DDT
                    ' opens a fresh one while RsBeni stays open on the current DDT row.
                    Rsddt.Close()
                    Rsddt = Nothing
                    ' The DDT recordset moves on only after its lines are fully written, so the
                    ' IDDDT used in the nested query always belongs to the DatiDDT being filled.
                    RsBeni.MoveNext()
                Loop
                RsBeni.Close()
                RsBeni = Nothing
                ''''DATI TRASPORTI
                NodoDatiVettori = docXMLFatture.CreateNode("element", "DatiTrasporto", "")
                ' DatiTrasporto is added once per invoice, even with no T_TRASPORTO rows. Each
                ' transport row appends its own DatiAnagraficiVettore plus the loose fields and
                ' IndirizzoResa directly into this one container. Two rows therefore interleave
                ' inside a single DatiTrasporto.
                NodoDatiGenerali.AppendChild(NodoDatiVettori)
                RsBeni = New Recordset
                ' Transport rows are read per header in provider order, and each row adds its own
                ' group of elements to the shared DatiTrasporto.
                RsBeni.Open("SELECT * FROM T_TRASPORTO WHERE NTESTATA=" & rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not RsBeni.EOF
                    ' Each transport row writes its carrier's VAT identity, fiscal code and
                    ' registry data under its own DatiAnagraficiVettore.
                    NodoAnagraficiVettore = docXMLFatture.CreateNode("element", "DatiAnagraficiVettore", "")
                    NodoDatiVettori.AppendChild(NodoAnagraficiVettore)
                    ' IdFiscaleIVA is always created inside DatiAnagraficiVettore, and it holds
                    ' IdPaese and IdCodice even when both stay empty.
                    NodoIdFiscale = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
                    NodoAnagraficiVettore.AppendChild(NodoIdFiscale)
                    Elemento1 = docXMLFatture.CreateElement("IdPaese")
                    ' NAZIONEVETTORE is copied into IdPaese without validation or padding.
                    If Not IsDBNull(RsBeni.Fields("NAZIONEVETTORE").Value) Then Elemento1.InnerText = RsBeni.Fields("NAZIONEVETTORE").Value
                    NodoIdFiscale.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("IdCodice")
                    ' IdCodice takes the VAT number when it is present and non-empty. It falls
                    ' back to the fiscal code only when the VAT column is an empty string. When
                    ' the VAT column is NULL, IdCodice stays empty even if a fiscal code exists.
                    If Not IsDBNull(RsBeni.Fields("PARTITAIVAVETTORE").Value) Then
                        ' For example, a PARTITAIVAVETTORE holding an empty string and a
                        ' CODICEFISCALEVETTORE holding a code gives IdCodice that code. A
                        ' non-empty PARTITAIVAVETTORE gives its own value, whatever the fiscal
                        ' code column holds.
                        If Len(RsBeni.Fields("PARTITAIVAVETTORE").Value) > 0 Then
                            Elemento1.InnerText = RsBeni.Fields("PARTITAIVAVETTORE").Value
                        Else
                            If Not IsDBNull(RsBeni.Fields("CODICEFISCALEVETTORE").Value) Then Elemento1.InnerText = RsBeni.Fields("CODICEFISCALEVETTORE").Value
                        End If
                    End If
                    NodoIdFiscale.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                    ' The fiscal code is also written here under CodiceFiscale, whether or not
                    ' IdCodice already used it as the fallback.
                    If Not IsDBNull(RsBeni.Fields("CODICEFISCALEVETTORE").Value) Then Elemento1.InnerText = RsBeni.Fields("CODICEFISCALEVETTORE").Value
                    NodoAnagraficiVettore.AppendChild(Elemento1)
                    NodoAnagrafica = docXMLFatture.CreateNode("element", "Anagrafica", "")
                    NodoAnagraficiVettore.AppendChild(NodoAnagrafica)
                    ' Anagrafica always carries all five children: Denominazione, Nome, Cognome,
                    ' Titolo and CodEORI. Which ones are filled depends only on which columns are
                    ' non-NULL.
                    Elemento1 = docXMLFatture.CreateElement("Denominazione")
                    If Not IsDBNull(RsBeni.Fields("RAGIONEOSCIALEVETTORE").Value) Then Elemento1.InnerText = RsBeni.Fields("RAGIONEOSCIALEVETTORE").Value
                    NodoAnagrafica.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Nome")
                    If Not IsDBNull(RsBeni.Fields("NomeVETTORE").Value) Then Elemento1.InnerText = RsBeni.Fields("NomeVETTORE").Value
                    NodoAnagrafica.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Cognome")
                    If Not IsDBNull(RsBeni.Fields("CognomeVETTORE").Value) Then Elemento1.InnerText = RsBeni.Fields("CognomeVETTORE").Value
                    NodoAnagrafica.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Titolo")
                    If Not IsDBNull(RsBeni.Fields("TitoloVETTORE").Value) Then Elemento1.InnerText = RsBeni.Fields("TitoloVETTORE").Value
                    NodoAnagrafica.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodEORI")
                    If Not IsDBNull(RsBeni.Fields("CodEORIVETTORE").Value) Then Elemento1.InnerText = RsBeni.Fields("CodEORIVETTORE").Value
                    NodoAnagrafica.AppendChild(Elemento1)
                    ' NumeroLicenzaGuida goes to DatiAnagraficiVettore after Anagrafica, not into
                    ' Anagrafica.
                    Elemento1 = docXMLFatture.CreateElement("NumeroLicenzaGuida")
                    If Not IsDBNull(RsBeni.Fields("NumeroLicenzaGuida").Value) Then Elemento1.InnerText = RsBeni.Fields("NumeroLicenzaGuida").Value
                    NodoAnagraficiVettore.AppendChild(Elemento1)
                    ' From here the fields go straight into DatiTrasporto rather than into the
                    ' carrier block, so they sit after the DatiAnagraficiVettore of the same row.
                    Elemento1 = docXMLFatture.CreateElement("MezzoTrasporto")
                    If Not IsDBNull(RsBeni.Fields("MezzoTrasporto").Value) Then Elemento1.InnerText = RsBeni.Fields("MezzoTrasporto").Value
                    NodoDatiVettori.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CausaleTrasporto")
                    If Not IsDBNull(RsBeni.Fields("CausaleTrasporto").Value) Then Elemento1.InnerText = RsBeni.Fields("CausaleTrasporto").Value
                    NodoDatiVettori.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NumeroColli")
                    ' NumeroColli is copied as stored. Only the two weights in this block use
                    ' FormattaNr.
                    If Not IsDBNull(RsBeni.Fields("NumeroColli").Value) Then Elemento1.InnerText = RsBeni.Fields("NumeroColli").Value
                    NodoDatiVettori.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Descrizione")
                    If Not IsDBNull(RsBeni.Fields("Descrizione").Value) Then Elemento1.InnerText = RsBeni.Fields("Descrizione").Value
                    NodoDatiVettori.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("UnitaMisuraPeso")
                    ' UnitaMisuraPeso is filled from the UMP column as stored.
                    If Not IsDBNull(RsBeni.Fields("UMP").Value) Then Elemento1.InnerText = RsBeni.Fields("UMP").Value
                    NodoDatiVettori.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("PesoLordo")
                    ' PesoLordo and PesoNetto are both formatted with FormattaNr and False.
                    If Not IsDBNull(RsBeni.Fields("PesoLordo").Value) Then Elemento1.InnerText = FormattaNr(RsBeni.Fields("PesoLordo").Value, False)
                    NodoDatiVettori.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("PesoNetto")
                    If Not IsDBNull(RsBeni.Fields("PesoNetto").Value) Then Elemento1.InnerText = FormattaNr(RsBeni.Fields("PesoNetto").Value, False)
                    NodoDatiVettori.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataOraRitiro")
                    ' The True form of FormattaData receives the date and the time joined by one
                    ' space. Only DATARITIRO is checked for NULL; ORARITIRO is concatenated as it
                    ' stands.
                    If Not IsDBNull(RsBeni.Fields("DATARITIRO").Value) Then Elemento1.InnerText = FormattaData(RsBeni.Fields("DATARITIRO").Value & " " & RsBeni.Fields("ORARITIRO").Value, True)
                    NodoDatiVettori.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataInizioTrasporto")
                    ' DataInizioTrasporto is a plain date and uses FormattaData with False, unlike
                    ' the pickup and delivery fields, which join a date and a time.
                    If Not IsDBNull(RsBeni.Fields("DataInizioTrasporto").Value) Then Elemento1.InnerText = FormattaData(RsBeni.Fields("DataInizioTrasporto").Value, False)
                    NodoDatiVettori.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("TipoResa")
                    If Not IsDBNull(RsBeni.Fields("TipoResa").Value) Then Elemento1.InnerText = RsBeni.Fields("TipoResa").Value
                    NodoDatiVettori.AppendChild(Elemento1)
                    ' IndirizzoResa is created for every transport row, so it is present with six
                    ' children, empty when no delivery address is stored.
                    NodoIndirizzoResa = docXMLFatture.CreateNode("element", "IndirizzoResa", "")
                    NodoDatiVettori.AppendChild(NodoIndirizzoResa)
                    Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                    If Not IsDBNull(RsBeni.Fields("IndirizzoResa").Value) Then Elemento1.InnerText = RsBeni.Fields("IndirizzoResa").Value
                    NodoIndirizzoResa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                    If Not IsDBNull(RsBeni.Fields("NumeroCivicoRESA").Value) Then Elemento1.InnerText = RsBeni.Fields("NumeroCivicoRESA").Value
                    NodoIndirizzoResa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CAP")
                    If Not IsDBNull(RsBeni.Fields("CAPRESA").Value) Then Elemento1.InnerText = RsBeni.Fields("CAPRESA").Value
                    NodoIndirizzoResa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Comune")
                    If Not IsDBNull(RsBeni.Fields("ComuneRESA").Value) Then Elemento1.InnerText = RsBeni.Fields("ComuneRESA").Value
                    NodoIndirizzoResa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Provincia")
                    If Not IsDBNull(RsBeni.Fields("ProvinciaRESA").Value) Then Elemento1.InnerText = RsBeni.Fields("ProvinciaRESA").Value
                    NodoIndirizzoResa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Nazione")
                    If Not IsDBNull(RsBeni.Fields("NazioneRESA").Value) Then Elemento1.InnerText = RsBeni.Fields("NazioneRESA").Value
                    NodoIndirizzoResa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataOraConsegna")
                    ' Same date-plus-time pattern as DataOraRitiro. Only DataConsegna is guarded.
                    If Not IsDBNull(RsBeni.Fields("DataConsegna").Value) Then Elemento1.InnerText = FormattaData(RsBeni.Fields("DataConsegna").Value & " " & RsBeni.Fields("ORAConsegna").Value, True)
                    ' DataOraConsegna is appended to DatiTrasporto after IndirizzoResa, so it is
                    ' the last element each transport row contributes.
                    NodoDatiVettori.AppendChild(Elemento1)
                    RsBeni.MoveNext()
                Loop
                RsBeni.Close()
                RsBeni = Nothing

                ' NormaDiRiferimento is always written empty.
                Elemento1 = docXMLFatture.CreateElement("NormaDiRiferimento")
                ' No column feeds NormaDiRiferimento. It sits between DatiTrasporto and
                ' FatturaPrincipale within DatiGenerali.
                NodoDatiGenerali.AppendChild(Elemento1)

                ' FatturaPrincipale is always appended, with empty children when the header has no
                ' principal invoice.
                NodoFatturaPrincipale = docXMLFatture.CreateElement("FatturaPrincipale")
                NodoDatiGenerali.AppendChild(NodoFatturaPrincipale)

                Elemento1 = docXMLFatture.CreateElement("NumeroFatturaPrincipale")
                If Not IsDBNull(rs.Fields("NUMEROFATTURAPRINCIPALE").Value) Then Elemento1.InnerText = rs.Fields("NUMEROFATTURAPRINCIPALE").Value
                NodoFatturaPrincipale.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("DataFatturaPrincipale")
                ' The principal invoice date uses FormattaData with False, and the number is
                ' copied as stored.
                If Not IsDBNull(rs.Fields("DATAFATTURAPRINCIPALE").Value) Then Elemento1.InnerText = FormattaData(rs.Fields("DATAFATTURAPRINCIPALE").Value, False)
                NodoFatturaPrincipale.AppendChild(Elemento1)
                '''''DATI BENI SERVIZI
                NodoDatiBeni = docXMLFatture.CreateNode("element", "DatiBeniServizi", "")
                ' DatiBeniServizi is appended to the body only after DatiGenerali is complete,
                ' which makes it the second child of the body.
                Nodo1.AppendChild(NodoDatiBeni)

                RsBeni = New Recordset
                ' The filter already fixes NTESTATA, so sorting by it does not order the lines
                ' among themselves. DettaglioLinee therefore come out in the order the provider
                ' returns the rows.
                RsBeni.Open("SELECT * FROM R_DatiBeniServizi WHERE NTESTATA=" & rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "' ORDER BY NTESTATA", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not RsBeni.EOF
                    ' One DettaglioLinee is written per R_DatiBeniServizi row. Each holds its own
                    ' article codes, discounts and other data, looked up through that row's NRIGO.
                    NodoDettaglioLinee = docXMLFatture.CreateNode("element", "DettaglioLinee", "")
                    NodoDatiBeni.AppendChild(NodoDettaglioLinee)
                    Elemento1 = docXMLFatture.CreateElement("NumeroLinea")
                    ' NumeroLinea is copied as stored and is not renumbered here.
                    If Not IsDBNull(RsBeni.Fields("NumeroLinea").Value) Then Elemento1.InnerText = RsBeni.Fields("NumeroLinea").Value
                    NodoDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("TipoCessionePrestazione")
                    If Not IsDBNull(RsBeni.Fields("TIPOCESSIONEPRESTAZIONE").Value) Then Elemento1.InnerText = RsBeni.Fields("TIPOCESSIONEPRESTAZIONE").Value
                    NodoDettaglioLinee.AppendChild(Elemento1)
                    '''' Codice Articolo
                    Rsddt = New Recordset
                    ' Article codes belong to the current line through NRIGOPRINCIPALE = NRIGO,
                    ' and are written in NRIGO order. RsBeni's NTESTATA equals rs's here, because
                    ' RsBeni was filtered on it.
                    Rsddt.Open("SELECT * FROM R_ArticoliFornitore WHERE NTESTATA=" & RsBeni.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "' AND NRIGOPRINCIPALE=" & RsBeni.Fields("NRIGO").Value & " ORDER BY NRIGO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    Do While Not Rsddt.EOF
                        ' CodiceArticolo blocks go after TipoCessionePrestazione and before
                        ' Descrizione. Append order is output order, so moving this block moves it
                        ' in the XML.
                        NodoCodice = docXMLFatture.CreateElement("CodiceArticolo")
                        ' For example, a line with NRIGO 5 and two article rows whose
                        ' NRIGOPRINCIPALE is 5 gets two CodiceArticolo blocks, each holding
                        ' CodiceTipo and CodiceValore.
                        NodoDettaglioLinee.AppendChild(NodoCodice)
                        Elemento1 = docXMLFatture.CreateElement("CodiceTipo")
                        If Not IsDBNull(Rsddt.Fields("CodiceTipo").Value) Then Elemento1.InnerText = Rsddt.Fields("CodiceTipo").Value
                        NodoCodice.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceValore")
                        If Not IsDBNull(Rsddt.Fields("CodiceValore").Value) Then Elemento1.InnerText = Rsddt.Fields("CodiceValore").Value
                        NodoCodice.AppendChild(Elemento1)
                        Rsddt.MoveNext()
                    Loop
                    ' The article recordset is closed before Descrizione is written, so Rsddt is
                    ' free to be reused for the discount query of the same line.
                    Rsddt.Close()
                    Rsddt = Nothing

                    Elemento1 = docXMLFatture.CreateElement("Descrizione")
                    ' The line description is copied as stored, with no trimming or length change.
                    If Not IsDBNull(RsBeni.Fields("Descrizione").Value) Then Elemento1.InnerText = RsBeni.Fields("Descrizione").Value
                    NodoDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Quantita")
                    ' Quantita and PrezzoUnitario are the only values formatted with
                    ' FormattaNr(..., True). Every other amount in this method passes False.
                    If Not IsDBNull(RsBeni.Fields("QTA").Value) Then Elemento1.InnerText = FormattaNr(RsBeni.Fields("QTA").Value, True)
                    NodoDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("UnitaMisura")
                    ' UnitaMisura takes the UM column as stored.
                    If Not IsDBNull(RsBeni.Fields("UM").Value) Then Elemento1.InnerText = RsBeni.Fields("UM").Value
                    NodoDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataInizioPeriodo")
                    ' The period start and end are both plain dates formatted with FormattaData
                    ' and False, and either can be NULL on its own.
                    If Not IsDBNull(RsBeni.Fields("DataInizioPeriodo").Value) Then Elemento1.InnerText = FormattaData(RsBeni.Fields("DataInizioPeriodo").Value, False)
                    NodoDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataFinePeriodo")
                    If Not IsDBNull(RsBeni.Fields("DataFinePeriodo").Value) Then Elemento1.InnerText = FormattaData(RsBeni.Fields("DataFinePeriodo").Value, False)
                    NodoDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("PrezzoUnitario")
                    ' PrezzoUnitario is placed after the period dates and before any line
                    ' discounts.
                    If Not IsDBNull(RsBeni.Fields("PREZZOUNITARIO").Value) Then Elemento1.InnerText = FormattaNr(RsBeni.Fields("PREZZOUNITARIO").Value, True)
                    NodoDettaglioLinee.AppendChild(Elemento1)
                    '''' sconti
                    Rsddt = New Recordset
                    ' Line discounts are matched to the current line by NRIGOPRINCIPALE. They are
                    ' placed between PrezzoUnitario and PrezzoTotale, and there is one
                    ' ScontoMaggiorazione per row.
                    Rsddt.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & RsBeni.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "' AND NRIGOPRINCIPALE=" & RsBeni.Fields("NRIGO").Value & " ORDER BY NRIGO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    Do While Not Rsddt.EOF
                        ' For example, a line with one discount row gets one ScontoMaggiorazione
                        ' holding Tipo, Percentuale and Importo, placed after PrezzoUnitario and
                        ' before PrezzoTotale.
                        NodoScontoMagg = docXMLFatture.CreateElement("ScontoMaggiorazione")
                        NodoDettaglioLinee.AppendChild(NodoScontoMagg)
                        Elemento1 = docXMLFatture.CreateElement("Tipo")
                        If Not IsDBNull(Rsddt.Fields("TIPOSCONTO").Value) Then Elemento1.InnerText = Rsddt.Fields("TIPOSCONTO").Value
                        NodoScontoMagg.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Percentuale")
                        If Not IsDBNull(Rsddt.Fields("PERCENTUALESCONTO").Value) Then Elemento1.InnerText = FormattaNr(Rsddt.Fields("PERCENTUALESCONTO").Value, False)
                        NodoScontoMagg.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Importo")
                        ' Percentage and amount are formatted the same way as the header-level
                        ' discount fields.
                        If Not IsDBNull(Rsddt.Fields("ImportoSCONTO").Value) Then Elemento1.InnerText = FormattaNr(Rsddt.Fields("ImportoSCONTO").Value, False)
                        NodoScontoMagg.AppendChild(Elemento1)
                        Rsddt.MoveNext()
                    Loop
                    Rsddt.Close()
                    Rsddt = Nothing

                    Elemento1 = docXMLFatture.CreateElement("PrezzoTotale")
                    ' PrezzoTotale is copied from the stored line, not computed from quantity,
                    ' price and discounts.
                    If Not IsDBNull(RsBeni.Fields("PREZZOTOTALE").Value) Then Elemento1.InnerText = FormattaNr(RsBeni.Fields("PREZZOTOTALE").Value, False)
                    NodoDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("AliquotaIVA")
                    If Not IsDBNull(RsBeni.Fields("AliquotaIVA").Value) Then Elemento1.InnerText = FormattaNr(RsBeni.Fields("AliquotaIVA").Value, False)
                    NodoDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Ritenuta")
                    ' The line-level Ritenuta is copied as stored. This differs from the pension
                    ' fund block, where only "-1" becomes "SI".
                    If Not IsDBNull(RsBeni.Fields("Ritenuta").Value) Then Elemento1.InnerText = RsBeni.Fields("Ritenuta").Value
                    NodoDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Natura")
                    If Not IsDBNull(RsBeni.Fields("Natura").Value) Then Elemento1.InnerText = RsBeni.Fields("Natura").Value
                    NodoDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoAmministrazione")
                    ' RiferimentoAmministrazione closes the fixed part of the line. Only
                    ' AltriDatiGestionali rows follow it.
                    If Not IsDBNull(RsBeni.Fields("RiferimentoAmministrazione").Value) Then Elemento1.InnerText = RsBeni.Fields("RiferimentoAmministrazione").Value
                    NodoDettaglioLinee.AppendChild(Elemento1)
                    '''' altri dati gestionali
                    Rsddt = New Recordset
                    ' Other management data rows are matched by NRIGOPRINCIPALE and written last
                    ' in the line. NodoScontoMagg is reused here and holds AltriDatiGestionali,
                    ' not a discount.
                    Rsddt.Open("SELECT * FROM R_ALTRIDATIGESTIONALI WHERE NTESTATA=" & RsBeni.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "' AND NRIGOPRINCIPALE=" & RsBeni.Fields("NRIGO").Value & " ORDER BY NRIGO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    Do While Not Rsddt.EOF
                        ' For example, two other-data rows for a line give two AltriDatiGestionali
                        ' blocks at the end of that DettaglioLinee.
                        NodoScontoMagg = docXMLFatture.CreateElement("AltriDatiGestionali")
                        NodoDettaglioLinee.AppendChild(NodoScontoMagg)
                        Elemento1 = docXMLFatture.CreateElement("TipoDato")
                        If Not IsDBNull(Rsddt.Fields("TIPODATO").Value) Then Elemento1.InnerText = Rsddt.Fields("TIPODATO").Value
                        NodoScontoMagg.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoTesto")
                        If Not IsDBNull(Rsddt.Fields("RiferimentoTesto").Value) Then Elemento1.InnerText = Rsddt.Fields("RiferimentoTesto").Value
                        NodoScontoMagg.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoNumero")
                        ' RiferimentoNumero goes through FormattaNr with False, RiferimentoTesto
                        ' is copied as text, and RiferimentoData is a plain date.
                        If Not IsDBNull(Rsddt.Fields("RiferimentoNumero").Value) Then Elemento1.InnerText = FormattaNr(Rsddt.Fields("RiferimentoNumero").Value, False)
                        NodoScontoMagg.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoData")
                        If Not IsDBNull(Rsddt.Fields("RiferimentoData").Value) Then Elemento1.InnerText = FormattaData(Rsddt.Fields("RiferimentoData").Value, False)
                        NodoScontoMagg.AppendChild(Elemento1)
                        Rsddt.MoveNext()
                    Loop
                    Rsddt.Close()
                    Rsddt = Nothing
                    ' The line recordset moves on only after all three nested queries of the line
                    ' are closed.
                    RsBeni.MoveNext()
                Loop
                ' After the line loop, RsBeni is closed and cleared. The remaining blocks of this
                ' header use rs and Rsddt only.
                RsBeni.Close()
                RsBeni = Nothing
                ''''''dati riepilogo

                Rsddt = New Recordset
                ' Summary rows are appended to DatiBeniServizi after all DettaglioLinee, ordered
                ' by NRIGO. NodolineeAccessorie holds DatiRiepilogo here.
                Rsddt.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'  ORDER BY NRIGO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not Rsddt.EOF
                    NodolineeAccessorie = docXMLFatture.CreateElement("DatiRiepilogo")
                    ' Each summary row becomes a separate DatiRiepilogo under DatiBeniServizi,
                    ' after every DettaglioLinee. With no rows, none is written.
                    NodoDatiBeni.AppendChild(NodolineeAccessorie)
                    Elemento1 = docXMLFatture.CreateElement("AliquotaIVA")
                    If Not IsDBNull(Rsddt.Fields("AliquotaIVA").Value) Then Elemento1.InnerText = FormattaNr(Rsddt.Fields("AliquotaIVA").Value, False)
                    NodolineeAccessorie.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Natura")
                    If Not IsDBNull(Rsddt.Fields("Natura").Value) Then Elemento1.InnerText = Rsddt.Fields("Natura").Value
                    NodolineeAccessorie.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("SpeseAccessorie")
                    If Not IsDBNull(Rsddt.Fields("SpeseAccessorie").Value) Then Elemento1.InnerText = FormattaNr(Rsddt.Fields("SpeseAccessorie").Value, False)
                    NodolineeAccessorie.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Arrotondamento")
                    If Not IsDBNull(Rsddt.Fields("Arrotondamento").Value) Then Elemento1.InnerText = FormattaNr(Rsddt.Fields("Arrotondamento").Value, False)
                    NodolineeAccessorie.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ImponibileImporto")
                    ' IMPONIBILEIMPORTO and Imposta are taken as stored, not recomputed from the
                    ' lines.
                    If Not IsDBNull(Rsddt.Fields("IMPONIBILEIMPORTO").Value) Then Elemento1.InnerText = FormattaNr(Rsddt.Fields("IMPONIBILEIMPORTO").Value, False)
                    NodolineeAccessorie.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Imposta")
                    If Not IsDBNull(Rsddt.Fields("Imposta").Value) Then Elemento1.InnerText = FormattaNr(Rsddt.Fields("Imposta").Value, False)
                    NodolineeAccessorie.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("EsigibilitaIVA")
                    If Not IsDBNull(Rsddt.Fields("EsigibilitaIVA").Value) Then Elemento1.InnerText = Rsddt.Fields("EsigibilitaIVA").Value
                    NodolineeAccessorie.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNormativo")
                    If Not IsDBNull(Rsddt.Fields("RiferimentoNormativo").Value) Then Elemento1.InnerText = Rsddt.Fields("RiferimentoNormativo").Value
                    NodolineeAccessorie.AppendChild(Elemento1)
                    Rsddt.MoveNext()
                Loop
                Rsddt.Close()
                Rsddt = Nothing

                ' DatiVeicoli is appended to every body, with empty Data and TotalePercorso when
                ' the veicolo columns are NULL.
                NodoIndirizzoVett = docXMLFatture.CreateNode("element", "DatiVeicoli", "")
                ' DatiVeicoli is the third child of the body, after DatiBeniServizi.
                Nodo1.AppendChild(NodoIndirizzoVett)
                Elemento1 = docXMLFatture.CreateElement("Data")
                If Not IsDBNull(rs.Fields("veicoloData").Value) Then Elemento1.InnerText = FormattaData(rs.Fields("veicoloData").Value, False)
                NodoIndirizzoVett.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("TotalePercorso")
                ' TotalePercorso is copied as stored, without FormattaNr.
                If Not IsDBNull(rs.Fields("veicoloTotalePercorso").Value) Then Elemento1.InnerText = rs.Fields("veicoloTotalePercorso").Value
                NodoIndirizzoVett.AppendChild(Elemento1)
                '''''              DATI PAGAMENTO
                Rsddt = New Recordset
                ' As with the lines, ORDER BY NTESTATA does not order rows within one header, so
                ' payment blocks follow provider order.
                Rsddt.Open("SELECT * FROM T_DATIPAGAMENTO WHERE NTESTATA=" & rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "' ORDER BY NTESTATA", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not Rsddt.EOF
                    ' Each T_DATIPAGAMENTO row produces its own DatiPagamento, holding exactly one
                    ' DettaglioPagamento. Several instalments stored in one row cannot be split
                    ' here.
                    NodoDatiPagamento = docXMLFatture.CreateNode("element", "DatiPagamento", "")
                    ' Payment blocks come after DatiVeicoli. With no T_DATIPAGAMENTO rows, the
                    ' body has none.
                    Nodo1.AppendChild(NodoDatiPagamento)
                    Elemento1 = docXMLFatture.CreateElement("CondizioniPagamento")
                    If Not IsDBNull(Rsddt.Fields("CondizioniPagamento").Value) Then Elemento1.InnerText = Rsddt.Fields("CondizioniPagamento").Value
                    NodoDatiPagamento.AppendChild(Elemento1)
                    NodoDettaglioPag = docXMLFatture.CreateNode("element", "DettaglioPagamento", "")
                    NodoDatiPagamento.AppendChild(NodoDettaglioPag)
                    Elemento1 = docXMLFatture.CreateElement("Beneficiario")
                    If Not IsDBNull(Rsddt.Fields("Beneficiario").Value) Then Elemento1.InnerText = Rsddt.Fields("Beneficiario").Value
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ModalitaPagamento")
                    If Not IsDBNull(Rsddt.Fields("ModalitaPagamento").Value) Then Elemento1.InnerText = Rsddt.Fields("ModalitaPagamento").Value
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataRiferimentoTerminiPagamento")
                    ' The reference date, due date, early-payment limit date and penalty start
                    ' date all use FormattaData with False.
                    If Not IsDBNull(Rsddt.Fields("DATARIFPAGAMENTO").Value) Then Elemento1.InnerText = FormattaData(Rsddt.Fields("DATARIFPAGAMENTO").Value, False)
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("GiorniTerminiPagamento")
                    ' GGTERMINIPAG is copied as stored, with no numeric formatting.
                    If Not IsDBNull(Rsddt.Fields("GGTERMINIPAG").Value) Then Elemento1.InnerText = Rsddt.Fields("GGTERMINIPAG").Value
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataScadenzaPagamento")
                    If Not IsDBNull(Rsddt.Fields("DATASCADPAGAMENTO").Value) Then Elemento1.InnerText = FormattaData(Rsddt.Fields("DATASCADPAGAMENTO").Value, False)
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ImportoPagamento")
                    ' The payment amount, the early-payment discount and the penalty all use
                    ' FormattaNr with False.
                    If Not IsDBNull(Rsddt.Fields("IMPORTOPAG").Value) Then Elemento1.InnerText = FormattaNr(Rsddt.Fields("IMPORTOPAG").Value, False)
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodUfficioPostale")
                    If Not IsDBNull(Rsddt.Fields("CODUFFPOSTALE").Value) Then Elemento1.InnerText = Rsddt.Fields("CODUFFPOSTALE").Value
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CognomeQuietanzante")
                    If Not IsDBNull(Rsddt.Fields("COGNOMEQ").Value) Then Elemento1.InnerText = Rsddt.Fields("COGNOMEQ").Value
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NomeQuietanzante")
                    If Not IsDBNull(Rsddt.Fields("NOMEQ").Value) Then Elemento1.InnerText = Rsddt.Fields("NOMEQ").Value
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CFQuietanzante")
                    ' The fiscal code of the person receiving payment comes from the cfq column.
                    If Not IsDBNull(Rsddt.Fields("cfq").Value) Then Elemento1.InnerText = Rsddt.Fields("cfq").Value
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("TitoloQuietanzante")
                    If Not IsDBNull(Rsddt.Fields("TITOLOQ").Value) Then Elemento1.InnerText = Rsddt.Fields("TITOLOQ").Value
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("IstitutoFinanziario")
                    If Not IsDBNull(Rsddt.Fields("ISTITUTOFINANZIARIO").Value) Then Elemento1.InnerText = Rsddt.Fields("ISTITUTOFINANZIARIO").Value
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("IBAN")
                    ' IBAN, ABI, CAB and BIC are trimmed, so leading and trailing spaces in the
                    ' stored value do not reach the XML.
                    If Not IsDBNull(Rsddt.Fields("IBAN").Value) Then Elemento1.InnerText = Trim(Rsddt.Fields("IBAN").Value)
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ABI")
                    If Not IsDBNull(Rsddt.Fields("ABI").Value) Then Elemento1.InnerText = Trim(Rsddt.Fields("ABI").Value)
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CAB")
                    If Not IsDBNull(Rsddt.Fields("CAB").Value) Then Elemento1.InnerText = Trim(Rsddt.Fields("CAB").Value)
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("BIC")
                    If Not IsDBNull(Rsddt.Fields("BIC").Value) Then Elemento1.InnerText = Trim(Rsddt.Fields("BIC").Value)
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ScontoPagamentoAnticipato")
                    If Not IsDBNull(Rsddt.Fields("SCONTOPAGAMENTOANTICIPATO").Value) Then Elemento1.InnerText = FormattaNr(Rsddt.Fields("SCONTOPAGAMENTOANTICIPATO").Value, False)
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataLimitePagamentoAnticipato")
                    If Not IsDBNull(Rsddt.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value) Then Elemento1.InnerText = FormattaData(Rsddt.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value, False)
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("PenalitaPagamentiRitardati")
                    If Not IsDBNull(Rsddt.Fields("PENALITA").Value) Then Elemento1.InnerText = FormattaNr(Rsddt.Fields("PENALITA").Value, False)
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataDecorrenzaPenale")
                    If Not IsDBNull(Rsddt.Fields("DataDecorrenzaPenale").Value) Then Elemento1.InnerText = FormattaData(Rsddt.Fields("DataDecorrenzaPenale").Value, False)
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodicePagamento")
                    If Not IsDBNull(Rsddt.Fields("CodicePagamento").Value) Then Elemento1.InnerText = Rsddt.Fields("CodicePagamento").Value
                    ' CodicePagamento is the last child of DettaglioPagamento because it is
                    ' appended last.
                    NodoDettaglioPag.AppendChild(Elemento1)
                    Rsddt.MoveNext()
                Loop
                Rsddt.Close()
                Rsddt = Nothing
                '''''''        allegati
                Rsddt = New Recordset
                ' Attachments are selected by NTESTATA alone, without the CODICEAZ filter used by
                ' every other query in this method.
                Rsddt.Open("SELECT * FROM ALLEGATIDOC WHERE NTESTATA=" & rs.Fields("NTESTATA").Value & " ORDER BY NTESTATA", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' Attachment rows are read in provider order, and each row is checked against the
                ' file system before anything is written for it.
                Do While Not Rsddt.EOF
                    ' pp is cleared for each row and set only when the file exists. It is read
                    ' only inside that branch.
                    pp = ""
                    ' A row whose file is not under PathAlllegati is skipped without any message,
                    ' and no Allegati element is written for it. The existence check runs before
                    ' anything is appended, so a body never gets an Allegati element without
                    ' content.
                    If System.IO.File.Exists(PathAlllegati & "\" & Rsddt.Fields("NOMEFILE").Value) Then
                        ' PathAlllegati and NOMEFILE are joined with a backslash in the same way
                        ' for the existence check, the extension read and the content conversion,
                        ' so all three refer to the same file.
                        pp = System.IO.Path.GetExtension(PathAlllegati & "\" & Rsddt.Fields("NOMEFILE").Value)
                        NodoAllegati = docXMLFatture.CreateNode("element", "Allegati", "")
                        ' Allegati blocks go after all DatiPagamento, one per existing file, in
                        ' the order the attachment rows come back.
                        Nodo1.AppendChild(NodoAllegati)

                        Elemento1 = docXMLFatture.CreateElement("NomeAttachment")
                        ' NomeAttachment holds the stored file name as it is, without the folder
                        ' part.
                        If Not IsDBNull(Rsddt.Fields("NOMEFILE").Value) Then Elemento1.InnerText = Rsddt.Fields("NOMEFILE").Value
                        NodoAllegati.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("FormatoAttachment")
                        ' GetExtension returns the last extension with its leading dot, for
                        ' example ".pdf" for "report.v2.pdf". Removing the dot writes "pdf" as the
                        ' format.
                        Elemento1.InnerText = Replace(pp, ".", "")
                        NodoAllegati.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Attachment")

                        ' ConvertiInFormato2045 receives the full path, and the text it returns
                        ' becomes the Attachment content.
                        Elemento1.InnerText = ConvertiInFormato2045(PathAlllegati & "\" & Rsddt.Fields("NOMEFILE").Value)
                        NodoAllegati.AppendChild(Elemento1)
                    End If
                    Rsddt.MoveNext()
                Loop
                Rsddt.Close()
                Rsddt = Nothing

                ' The header recordset moves on only after every child recordset of this header is
                ' closed, so each new header starts with all child variables closed and set to
                ' Nothing.
                rs.MoveNext()
            Loop
            ' rs is closed here when the loop completes without an error, else in the Catch block.
            rs.Close()
        Catch ex As Exception
            ' Any exception ends the whole batch at the failing field. Bodies already appended to
            ' NodoPadre stay in the document, and the partial body being built stays as well.
            ' Nothing is rethrown here, so the caller learns of the failure only through
            ' GestioneErroreNet. The open recordsets are closed on this path.
            If rs IsNot Nothing AndAlso rs.State <> ObjectStateEnum.adStateClosed Then rs.Close()
            If RsBeni IsNot Nothing AndAlso RsBeni.State <> ObjectStateEnum.adStateClosed Then RsBeni.Close()
            If Rsddt IsNot Nothing AndAlso Rsddt.State <> ObjectStateEnum.adStateClosed Then Rsddt.Close()
            ' Only ex.Message is passed to GestioneErroreNet, so the exception type and stack
            ' trace do not reach it from here.
            GestioneErroreNet(0, ex.Message, "CreaCorpo", False)
        End Try
    End Sub



End Module
