' Appends one FatturaElettronicaBody under the shared NodoPadre node of docXMLFatture for each
' T_DatiGenerali header row that matches the batch number and the current company code. Header
' columns fill the single-value elements directly. Child tables keyed by the header's NTESTATA
' (and, for per-line data, by the line's NRIGO) are queried one after another and turned into
' repeated blocks. rsV and rsV1 are reopened for each child query and closed before the next, and
' the order of the AppendChild calls fixes the order of elements in the output. docXMLFatture,
' NodoPadre, Elemento1, Base, CodAnaAzienda and PathAlllegati are module-level state that must be
' set up before CreaCorpo11 runs.
Imports ADODB

Partial Module basCreaXMLFile

    ''' <summary>
    ''' Nrprogressivo selects the batch: only T_DatiGenerali rows whose PROGRESSIVOINVIO equals it
    ''' and whose CODICEAZ equals CodAnaAzienda produce bodies. With no matching rows the outer loop
    ''' never runs and docXMLFatture is left unchanged. The sub returns nothing; its whole output is
    ''' the set of nodes added under NodoPadre, so docXMLFatture and NodoPadre must already exist
    ''' and belong to the same document when it is called.
    ''' </summary>
    Public Sub CreaCorpo11(ByVal Nrprogressivo As Long)
        ' The three recordsets are declared outside the Try so the Catch block can still reach
        ' them and close whichever one is open when an error stops the build. rsF walks the header
        ' rows. rsV walks the first-level child tables of the current header. rsV1 serves both the
        ' nested per-item tables and the later header-level tables (summary, payment,
        ' attachments).
        Dim rsV As New ADODB.Recordset
        Dim rsF As New ADODB.Recordset
        Dim rsV1 As New ADODB.Recordset
        Try
            ' Each of these node variables only holds the most recent block of its kind. Every
            ' loop pass assigns a newly created node, and the earlier node stays in the document
            ' because it has already been appended to its parent.
            Dim XMLDatiGenerali As Xml.XmlNode
            Dim XMLDatiGeneraliDocumento As Xml.XmlNode
            Dim XMLDatiRitenuta As Xml.XmlNode
            Dim XMLDatiBollo As Xml.XmlNode
            Dim XMLDatiCassaPrevidenziale As Xml.XmlNode
            Dim XMLScontoMaggiorazione As Xml.XmlNode
            Dim XMLDatiOrdineMCU As Xml.XmlNode
            Dim XMLDatiContratto As Xml.XmlNode
            Dim XMLDatiConvenzione As Xml.XmlNode
            Dim XMLDatiRicezione As Xml.XmlNode
            Dim XMLDocumento As Xml.XmlNode
            Dim XMLDatiSal As Xml.XmlNode
            Dim XMLDatiDDT As Xml.XmlNode
            Dim XMLDatiTrasporto As Xml.XmlNode
            Dim XMLDatiBeniOservizi As Xml.XmlNode
            Dim XMLDettaglioLinee As Xml.XmlNode
            Dim XMLScontoMaggiorazione1 As Xml.XmlNode
            Dim XMLCodiceArticolo As Xml.XmlNode
            Dim XMLDatiRiepilogo As Xml.XmlNode
            Dim XMLDatiVeicoli As Xml.XmlNode
            Dim XMLDatiPagamento As Xml.XmlNode
            Dim XMLDettaglioPagamento As Xml.XmlNode
            Dim XMLAllegati As Xml.XmlNode
            Dim XMLFatturaPrincipale As Xml.XmlNode
            Dim XMLAltriDatiGestionaliCorpo As Xml.XmlNode
            ' Holds the extension of the current attachment file; it is cleared for every
            ' ALLEGATIDOC row before the file-existence check.
            Dim EstensioneAllegato As String = ""
            ' The company code is placed between single quotes in every query, so each quote
            ' inside it is doubled to keep the SQL literal intact: a code A'B becomes A''B. The
            ' escaped copy is computed once and reused by all the child queries below.
            Dim CodiceAziendaSql As String = Replace(CodAnaAzienda, "'", "''")
            ' Header rows are read in NTESTATA order, which is also the order in which the bodies
            ' are appended to NodoPadre. Each row's NTESTATA is the key that every later child
            ' query filters on. The read-only keyset cursor is only moved forward with MoveNext.
            rsF.Open("SELECT * FROM T_DatiGenerali WHERE PROGRESSIVOINVIO=" & Nrprogressivo & " AND CODICEAZ='" & CodiceAziendaSql & "' ORDER BY NTESTATA", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            ' One pass per header row: every section below is built from this row and its children
            ' before rsF moves on. Only the reused variables carry over from one invoice to the
            ' next.
            Do While Not rsF.EOF
                'corpo
                XMLDocumento = docXMLFatture.CreateNode("element", "FatturaElettronicaBody", "")
                ' A new body element is appended directly under NodoPadre for each header.
                ' DatiGenerali, DatiBeniServizi, DatiVeicoli, DatiPagamento and Allegati are then
                ' added under it in that order.
                NodoPadre.AppendChild(XMLDocumento)
                XMLDatiGenerali = docXMLFatture.CreateNode("element", "DatiGenerali", "")
                XMLDocumento.AppendChild(XMLDatiGenerali)
                ' DatiGeneraliDocumento receives, in append order: the document scalars,
                ' withholding, stamp, pension fund blocks, discount blocks, and then the totals
                ' and text fields.
                XMLDatiGeneraliDocumento = docXMLFatture.CreateElement("DatiGeneraliDocumento")
                XMLDatiGenerali.AppendChild(XMLDatiGeneraliDocumento)
                'DatiDocumento
                Elemento1 = docXMLFatture.CreateElement("TipoDocumento") : If Not IsDBNull(rsF.Fields("TIPODOC").Value) Then Elemento1.InnerText = rsF.Fields("TIPODOC").Value
                ' The pattern used throughout: Elemento1 is created, its text is set only when the
                ' column is not DBNull, and it is appended either way. A null column therefore
                ' produces an empty element rather than a missing one. Plain text columns are
                ' copied as stored.
                XMLDatiGeneraliDocumento.AppendChild(Elemento1)
                ' Currency is copied as stored, with no default applied when the column is null.
                Elemento1 = docXMLFatture.CreateElement("Divisa") : If Not IsDBNull(rsF.Fields("DIVISA").Value) Then Elemento1.InnerText = rsF.Fields("DIVISA").Value
                XMLDatiGeneraliDocumento.AppendChild(Elemento1)
                ' FormattaData gets False here, as it does for every plain date column in this
                ' sub. Only the two transport fields that join a date and a time pass True.
                Elemento1 = docXMLFatture.CreateElement("Data") : If Not IsDBNull(rsF.Fields("DATA").Value) Then Elemento1.InnerText = FormattaData(rsF.Fields("DATA").Value, False)
                XMLDatiGeneraliDocumento.AppendChild(Elemento1)
                ' The document number is copied as stored text, so any prefix or padding kept in
                ' the column reaches the XML unchanged.
                Elemento1 = docXMLFatture.CreateElement("Numero") : If Not IsDBNull(rsF.Fields("Numero").Value) Then Elemento1.InnerText = rsF.Fields("Numero").Value
                XMLDatiGeneraliDocumento.AppendChild(Elemento1)
                ' A DatiRitenuta block is created for every header, whether or not the withholding
                ' columns hold values. With all four columns null it still appears, with four
                ' empty children.
                XMLDatiRitenuta = docXMLFatture.CreateNode("element", "DatiRitenuta", "")
                XMLDatiGeneraliDocumento.AppendChild(XMLDatiRitenuta)
                Elemento1 = docXMLFatture.CreateElement("TipoRitenuta") : If Not IsDBNull(rsF.Fields("TipoRitenuta").Value) Then Elemento1.InnerText = rsF.Fields("TipoRitenuta").Value
                XMLDatiRitenuta.AppendChild(Elemento1)
                ' Amounts and rates go through FormattaNr with False. In this sub True is passed
                ' only for line quantity, unit price and total price.
                Elemento1 = docXMLFatture.CreateElement("ImportoRitenuta") : If Not IsDBNull(rsF.Fields("ImportoRitenuta").Value) Then Elemento1.InnerText = FormattaNr(rsF.Fields("ImportoRitenuta").Value, False)
                XMLDatiRitenuta.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("AliquotaRitenuta") : If Not IsDBNull(rsF.Fields("AliquotaRitenuta").Value) Then Elemento1.InnerText = FormattaNr(rsF.Fields("AliquotaRitenuta").Value, False)
                XMLDatiRitenuta.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CausalePagamento") : If Not IsDBNull(rsF.Fields("CausalePagamento").Value) Then Elemento1.InnerText = rsF.Fields("CausalePagamento").Value
                XMLDatiRitenuta.AppendChild(Elemento1)
                ' DatiBollo, like DatiRitenuta, is appended unconditionally, after the withholding
                ' block.
                XMLDatiBollo = docXMLFatture.CreateNode("element", "DatiBollo", "")
                XMLDatiGeneraliDocumento.AppendChild(XMLDatiBollo)
                ' BolloVirtuale is derived rather than copied: it becomes SI when NUMEROBOLLO is
                ' non-null and non-empty, and otherwise stays as empty text. The stamp number
                ' itself is not written into the XML.
                Elemento1 = docXMLFatture.CreateElement("BolloVirtuale") : Elemento1.InnerText = ""
                If Not IsDBNull(rsF.Fields("NUMEROBOLLO").Value) Then
                    ' Len is applied to the field value, so a stored empty string counts as no
                    ' stamp, just as a null does.
                    If Len(rsF.Fields("NUMEROBOLLO").Value) > 0 Then Elemento1.InnerText = "SI"
                End If
                XMLDatiBollo.AppendChild(Elemento1)
                ' The stamp amount is read independently of NUMEROBOLLO, so an amount can be
                ' written even when BolloVirtuale is empty.
                Elemento1 = docXMLFatture.CreateElement("ImportoBollo") : If Not IsDBNull(rsF.Fields("IMPORTOBOLLO").Value) Then Elemento1.InnerText = FormattaNr(rsF.Fields("IMPORTOBOLLO").Value, False)
                XMLDatiBollo.AppendChild(Elemento1)
                ' Each child table is opened on a fresh recordset and filtered by this header's
                ' NTESTATA and the escaped company code. NTESTATA goes into the SQL without
                ' quotes.
                rsV = New ADODB.Recordset
                rsV.Open("SELECT * FROM R_CASSA_PREVIDENZIALE WHERE NTESTATA=" & rsF.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' One DatiCassaPrevidenziale block is made per R_CASSA_PREVIDENZIALE row, appended
                ' after DatiBollo. Zero rows means no block at all, unlike the withholding and
                ' stamp blocks, which always appear.
                Do While Not rsV.EOF
                    XMLDatiCassaPrevidenziale = docXMLFatture.CreateNode("element", "DatiCassaPrevidenziale", "")
                    XMLDatiGeneraliDocumento.AppendChild(XMLDatiCassaPrevidenziale)
                    Elemento1 = docXMLFatture.CreateElement("TipoCassa") : If Not IsDBNull(rsV.Fields("TIPOCASSA").Value) Then Elemento1.InnerText = rsV.Fields("TIPOCASSA").Value
                    XMLDatiCassaPrevidenziale.AppendChild(Elemento1)
                    ' ALIQUOTA, IMPORTOCASSA, IMPONIBILECASSA and ALIQUOTAIVA all go through
                    ' FormattaNr with False, just like the header amounts.
                    Elemento1 = docXMLFatture.CreateElement("AlCassa") : If Not IsDBNull(rsV.Fields("ALIQUOTA").Value) Then Elemento1.InnerText = FormattaNr(rsV.Fields("ALIQUOTA").Value, False)
                    XMLDatiCassaPrevidenziale.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ImportoContributoCassa") : If Not IsDBNull(rsV.Fields("IMPORTOCASSA").Value) Then Elemento1.InnerText = FormattaNr(rsV.Fields("IMPORTOCASSA").Value, False)
                    XMLDatiCassaPrevidenziale.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ImponibileCassa") : If Not IsDBNull(rsV.Fields("IMPONIBILECASSA").Value) Then Elemento1.InnerText = FormattaNr(rsV.Fields("IMPONIBILECASSA").Value, False)
                    XMLDatiCassaPrevidenziale.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("AliquotaIVA") : If Not IsDBNull(rsV.Fields("ALIQUOTAIVA").Value) Then Elemento1.InnerText = FormattaNr(rsV.Fields("ALIQUOTAIVA").Value, False)
                    XMLDatiCassaPrevidenziale.AppendChild(Elemento1)
                    ' Ritenuta is derived: a stored RITENUTA equal to -1 gives SI, while 0, any
                    ' other value, or null leaves the element empty.
                    Elemento1 = docXMLFatture.CreateElement("Ritenuta") : Elemento1.InnerText = ""
                    If Not IsDBNull(rsV.Fields("RITENUTA").Value) Then
                        If rsV.Fields("RITENUTA").Value = "-1" Then Elemento1.InnerText = "SI"
                    End If
                    XMLDatiCassaPrevidenziale.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Natura") : If Not IsDBNull(rsV.Fields("Natura").Value) Then Elemento1.InnerText = rsV.Fields("Natura").Value
                    XMLDatiCassaPrevidenziale.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoAmministrazione") : If Not IsDBNull(rsV.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) Then Elemento1.InnerText = rsV.Fields("RIFERIMENTOAMMINISTRAZIONE").Value
                    XMLDatiCassaPrevidenziale.AppendChild(Elemento1)
                    rsV.MoveNext()
                Loop
                ' The recordset is closed and released before the next query replaces it, so at
                ' most one rsV cursor is open at a time.
                rsV.Close() : rsV = Nothing
                rsV = New ADODB.Recordset
                rsV.Open("SELECT * FROM R_SCONTI WHERE NTESTATA=" & rsF.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' Document-level discounts or surcharges produce one ScontoMaggiorazione per
                ' R_SCONTI row, placed after any pension fund blocks. Per-line discounts come from
                ' a different table further down.
                Do While Not rsV.EOF
                    XMLScontoMaggiorazione = docXMLFatture.CreateNode("element", "ScontoMaggiorazione", "")
                    XMLDatiGeneraliDocumento.AppendChild(XMLScontoMaggiorazione)
                    ' The type is copied as stored; percentage and amount go through FormattaNr,
                    ' and either may be empty if its column is null.
                    Elemento1 = docXMLFatture.CreateElement("Tipo") : If Not IsDBNull(rsV.Fields("TIPOSCONTO").Value) Then Elemento1.InnerText = rsV.Fields("TIPOSCONTO").Value
                    XMLScontoMaggiorazione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Percentuale") : If Not IsDBNull(rsV.Fields("PERCENTUALESCONTO").Value) Then Elemento1.InnerText = FormattaNr(rsV.Fields("PERCENTUALESCONTO").Value, False)
                    XMLScontoMaggiorazione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Importo") : If Not IsDBNull(rsV.Fields("IMPORTOSCONTO").Value) Then Elemento1.InnerText = FormattaNr(rsV.Fields("IMPORTOSCONTO").Value, False)
                    XMLScontoMaggiorazione.AppendChild(Elemento1)
                    rsV.MoveNext()
                Loop
                rsV.Close() : rsV = Nothing
                ' The totals are appended after the repeated pension fund and discount blocks.
                ' Moving these lines above those loops would change the element order in the
                ' output.
                Elemento1 = docXMLFatture.CreateElement("ImportoTotaleDocumento") : If Not IsDBNull(rsF.Fields("IMPORTOTOTALEDOCUMENTO").Value) Then Elemento1.InnerText = FormattaNr(rsF.Fields("IMPORTOTOTALEDOCUMENTO").Value, False)
                XMLDatiGeneraliDocumento.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Arrotondamento") : If Not IsDBNull(rsF.Fields("Arrotondamento").Value) Then Elemento1.InnerText = FormattaNr(rsF.Fields("Arrotondamento").Value, False)
                XMLDatiGeneraliDocumento.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Causale") : If Not IsDBNull(rsF.Fields("Causale").Value) Then Elemento1.InnerText = rsF.Fields("Causale").Value
                XMLDatiGeneraliDocumento.AppendChild(Elemento1)
                ' Art73 is copied as stored text, with no mapping like the one applied to the
                ' pension fund Ritenuta.
                Elemento1 = docXMLFatture.CreateElement("Art73") : If Not IsDBNull(rsF.Fields("Art73").Value) Then Elemento1.InnerText = rsF.Fields("Art73").Value
                XMLDatiGeneraliDocumento.AppendChild(Elemento1)
                rsV = New ADODB.Recordset
                ' Order references from R_ORDINI become DatiOrdineAcquisto blocks attached to
                ' DatiGenerali, not to DatiGeneraliDocumento. Because DatiGeneraliDocumento was
                ' appended first, all of these reference blocks follow it.
                rsV.Open("SELECT * FROM R_ORDINI WHERE NTESTATA=" & rsF.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not rsV.EOF
                    XMLDatiOrdineMCU = docXMLFatture.CreateNode("element", "DatiOrdineAcquisto", "")
                    XMLDatiGenerali.AppendChild(XMLDatiOrdineMCU)
                    ' A reference without a line number yields an empty RiferimentoNumeroLinea. A
                    ' reference row with several lines would need several rows, since only one
                    ' line element is written per row.
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea") : If Not IsDBNull(rsV.Fields("RIFERIMENTONUMEROLINEA").Value) Then Elemento1.InnerText = rsV.Fields("RIFERIMENTONUMEROLINEA").Value
                    XMLDatiOrdineMCU.AppendChild(Elemento1)
                    ' IdDocumento is read from NUMEROORDINE and Data from DataOrdine. The same
                    ' column names are used by the contract, agreement, receipt and linked invoice
                    ' tables below.
                    Elemento1 = docXMLFatture.CreateElement("IdDocumento") : If Not IsDBNull(rsV.Fields("NUMEROORDINE").Value) Then Elemento1.InnerText = rsV.Fields("NUMEROORDINE").Value
                    XMLDatiOrdineMCU.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Data") : If Not IsDBNull(rsV.Fields("DataOrdine").Value) Then Elemento1.InnerText = FormattaData(rsV.Fields("DataOrdine").Value, False)
                    XMLDatiOrdineMCU.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NumItem") : If Not IsDBNull(rsV.Fields("NUMITEM").Value) Then Elemento1.InnerText = rsV.Fields("NUMITEM").Value
                    XMLDatiOrdineMCU.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione") : If Not IsDBNull(rsV.Fields("CODICECOMMESSACONVENZIONE").Value) Then Elemento1.InnerText = rsV.Fields("CODICECOMMESSACONVENZIONE").Value
                    XMLDatiOrdineMCU.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCUP") : If Not IsDBNull(rsV.Fields("CodiceCUP").Value) Then Elemento1.InnerText = rsV.Fields("CodiceCUP").Value
                    XMLDatiOrdineMCU.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCIG") : If Not IsDBNull(rsV.Fields("CodiceCIG").Value) Then Elemento1.InnerText = rsV.Fields("CodiceCIG").Value
                    XMLDatiOrdineMCU.AppendChild(Elemento1)

                    rsV.MoveNext()
                Loop
                rsV.Close() : rsV = Nothing
                rsV = New ADODB.Recordset
                ' R_CONTRATTI, R_Convenzioni, R_Ricezioni and R_Fatturecollegate are read with the
                ' same seven columns and mapped to the same seven children. Only the wrapper
                ' element name and the source table change, so an edit to one mapping has to be
                ' copied to the others to keep them alike.
                rsV.Open("SELECT * FROM R_CONTRATTI WHERE NTESTATA=" & rsF.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not rsV.EOF
                    XMLDatiContratto = docXMLFatture.CreateNode("element", "DatiContratto", "")
                    XMLDatiGenerali.AppendChild(XMLDatiContratto)
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea") : If Not IsDBNull(rsV.Fields("RIFERIMENTONUMEROLINEA").Value) Then Elemento1.InnerText = rsV.Fields("RIFERIMENTONUMEROLINEA").Value
                    XMLDatiContratto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("IdDocumento") : If Not IsDBNull(rsV.Fields("NUMEROORDINE").Value) Then Elemento1.InnerText = rsV.Fields("NUMEROORDINE").Value
                    XMLDatiContratto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Data") : If Not IsDBNull(rsV.Fields("DataOrdine").Value) Then Elemento1.InnerText = FormattaData(rsV.Fields("DataOrdine").Value, False)
                    XMLDatiContratto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NumItem") : If Not IsDBNull(rsV.Fields("NUMITEM").Value) Then Elemento1.InnerText = rsV.Fields("NUMITEM").Value
                    XMLDatiContratto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione") : If Not IsDBNull(rsV.Fields("CODICECOMMESSACONVENZIONE").Value) Then Elemento1.InnerText = rsV.Fields("CODICECOMMESSACONVENZIONE").Value
                    XMLDatiContratto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCUP") : If Not IsDBNull(rsV.Fields("CodiceCUP").Value) Then Elemento1.InnerText = rsV.Fields("CodiceCUP").Value
                    XMLDatiContratto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCIG") : If Not IsDBNull(rsV.Fields("CodiceCIG").Value) Then Elemento1.InnerText = rsV.Fields("CodiceCIG").Value
                    XMLDatiContratto.AppendChild(Elemento1)

                    rsV.MoveNext()
                Loop
                rsV.Close() : rsV = Nothing
                rsV = New ADODB.Recordset
                ' Same mapping as the contract block, wrapped as DatiConvenzione and appended
                ' after all contract blocks.
                rsV.Open("SELECT * FROM R_Convenzioni WHERE NTESTATA=" & rsF.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not rsV.EOF
                    XMLDatiConvenzione = docXMLFatture.CreateNode("element", "DatiConvenzione", "")
                    XMLDatiGenerali.AppendChild(XMLDatiConvenzione)
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea") : If Not IsDBNull(rsV.Fields("RIFERIMENTONUMEROLINEA").Value) Then Elemento1.InnerText = rsV.Fields("RIFERIMENTONUMEROLINEA").Value
                    XMLDatiConvenzione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("IdDocumento") : If Not IsDBNull(rsV.Fields("NUMEROORDINE").Value) Then Elemento1.InnerText = rsV.Fields("NUMEROORDINE").Value
                    XMLDatiConvenzione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Data") : If Not IsDBNull(rsV.Fields("DataOrdine").Value) Then Elemento1.InnerText = FormattaData(rsV.Fields("DataOrdine").Value, False)
                    XMLDatiConvenzione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NumItem") : If Not IsDBNull(rsV.Fields("NUMITEM").Value) Then Elemento1.InnerText = rsV.Fields("NUMITEM").Value
                    XMLDatiConvenzione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione") : If Not IsDBNull(rsV.Fields("CODICECOMMESSACONVENZIONE").Value) Then Elemento1.InnerText = rsV.Fields("CODICECOMMESSACONVENZIONE").Value
                    XMLDatiConvenzione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCUP") : If Not IsDBNull(rsV.Fields("CodiceCUP").Value) Then Elemento1.InnerText = rsV.Fields("CodiceCUP").Value
                    XMLDatiConvenzione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCIG") : If Not IsDBNull(rsV.Fields("CodiceCIG").Value) Then Elemento1.InnerText = rsV.Fields("CodiceCIG").Value
                    XMLDatiConvenzione.AppendChild(Elemento1)

                    rsV.MoveNext()
                Loop
                rsV.Close() : rsV = Nothing
                rsV = New ADODB.Recordset
                ' Same mapping again, wrapped as DatiRicezione.
                rsV.Open("SELECT * FROM R_Ricezioni WHERE NTESTATA=" & rsF.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not rsV.EOF
                    XMLDatiRicezione = docXMLFatture.CreateNode("element", "DatiRicezione", "")
                    XMLDatiGenerali.AppendChild(XMLDatiRicezione)
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea") : If Not IsDBNull(rsV.Fields("RIFERIMENTONUMEROLINEA").Value) Then Elemento1.InnerText = rsV.Fields("RIFERIMENTONUMEROLINEA").Value
                    XMLDatiRicezione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("IdDocumento") : If Not IsDBNull(rsV.Fields("NUMEROORDINE").Value) Then Elemento1.InnerText = rsV.Fields("NUMEROORDINE").Value
                    XMLDatiRicezione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Data") : If Not IsDBNull(rsV.Fields("DataOrdine").Value) Then Elemento1.InnerText = FormattaData(rsV.Fields("DataOrdine").Value, False)
                    XMLDatiRicezione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NumItem") : If Not IsDBNull(rsV.Fields("NUMITEM").Value) Then Elemento1.InnerText = rsV.Fields("NUMITEM").Value
                    XMLDatiRicezione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione") : If Not IsDBNull(rsV.Fields("CODICECOMMESSACONVENZIONE").Value) Then Elemento1.InnerText = rsV.Fields("CODICECOMMESSACONVENZIONE").Value
                    XMLDatiRicezione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCUP") : If Not IsDBNull(rsV.Fields("CodiceCUP").Value) Then Elemento1.InnerText = rsV.Fields("CodiceCUP").Value
                    XMLDatiRicezione.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCIG") : If Not IsDBNull(rsV.Fields("CodiceCIG").Value) Then Elemento1.InnerText = rsV.Fields("CodiceCIG").Value
                    XMLDatiRicezione.AppendChild(Elemento1)
                    rsV.MoveNext()
                Loop
                rsV.Close() : rsV = Nothing
                rsV = New ADODB.Recordset
                ' Linked invoices from R_Fatturecollegate become DatiFattureCollegate blocks with
                ' the same seven-field mapping as the order references.
                rsV.Open("SELECT * FROM R_Fatturecollegate WHERE NTESTATA=" & rsF.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not rsV.EOF
                    Dim XMLDatiFattureCollegate As Xml.XmlNode
                    XMLDatiFattureCollegate = docXMLFatture.CreateNode("element", "DatiFattureCollegate", "")
                    XMLDatiGenerali.AppendChild(XMLDatiFattureCollegate)
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea") : If Not IsDBNull(rsV.Fields("RIFERIMENTONUMEROLINEA").Value) Then Elemento1.InnerText = rsV.Fields("RIFERIMENTONUMEROLINEA").Value
                    XMLDatiFattureCollegate.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("IdDocumento") : If Not IsDBNull(rsV.Fields("NUMEROORDINE").Value) Then Elemento1.InnerText = rsV.Fields("NUMEROORDINE").Value
                    XMLDatiFattureCollegate.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Data") : If Not IsDBNull(rsV.Fields("DataOrdine").Value) Then Elemento1.InnerText = FormattaData(rsV.Fields("DataOrdine").Value, False)
                    XMLDatiFattureCollegate.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NumItem") : If Not IsDBNull(rsV.Fields("NUMITEM").Value) Then Elemento1.InnerText = rsV.Fields("NUMITEM").Value
                    XMLDatiFattureCollegate.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione") : If Not IsDBNull(rsV.Fields("CODICECOMMESSACONVENZIONE").Value) Then Elemento1.InnerText = rsV.Fields("CODICECOMMESSACONVENZIONE").Value
                    XMLDatiFattureCollegate.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCUP") : If Not IsDBNull(rsV.Fields("CodiceCUP").Value) Then Elemento1.InnerText = rsV.Fields("CodiceCUP").Value
                    XMLDatiFattureCollegate.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodiceCIG") : If Not IsDBNull(rsV.Fields("CodiceCIG").Value) Then Elemento1.InnerText = rsV.Fields("CodiceCIG").Value
                    XMLDatiFattureCollegate.AppendChild(Elemento1)
                    rsV.MoveNext()
                Loop
                rsV.Close() : rsV = Nothing
                ' Six DatiSAL wrappers are appended, one for each of RIFERIMENTOFASE1 to
                ' RIFERIMENTOFASE6, and each wrapper is appended before its column is checked. A
                ' null or empty phase column therefore leaves an empty DatiSAL, while a filled one
                ' gets a single RiferimentoFase child. For example, with only phases 1 and 2
                ' filled, the output holds two populated and four empty DatiSAL elements.
                XMLDatiSal = docXMLFatture.CreateNode("element", "DatiSAL", "")
                XMLDatiGenerali.AppendChild(XMLDatiSal)
                ' Unlike most fields, the child element is not created at all unless the column is
                ' non-null and longer than zero characters.
                If Not IsDBNull(rsF.Fields("RIFERIMENTOFASE1").Value) Then
                    If Len(rsF.Fields("RIFERIMENTOFASE1").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase") : Elemento1.InnerText = rsF.Fields("RIFERIMENTOFASE1").Value
                        XMLDatiSal.AppendChild(Elemento1)
                    End If
                End If
                ' Second phase column, handled by the same rule as the first; the blocks stay in
                ' column order 1 to 6.
                XMLDatiSal = docXMLFatture.CreateNode("element", "DatiSAL", "")
                XMLDatiGenerali.AppendChild(XMLDatiSal)
                If Not IsDBNull(rsF.Fields("RIFERIMENTOFASE2").Value) Then
                    If Len(rsF.Fields("RIFERIMENTOFASE2").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase") : Elemento1.InnerText = rsF.Fields("RIFERIMENTOFASE2").Value
                        XMLDatiSal.AppendChild(Elemento1)
                    End If
                End If
                XMLDatiSal = docXMLFatture.CreateNode("element", "DatiSAL", "")
                XMLDatiGenerali.AppendChild(XMLDatiSal)
                If Not IsDBNull(rsF.Fields("RIFERIMENTOFASE3").Value) Then
                    If Len(rsF.Fields("RIFERIMENTOFASE3").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase") : Elemento1.InnerText = rsF.Fields("RIFERIMENTOFASE3").Value
                        XMLDatiSal.AppendChild(Elemento1)
                    End If
                End If
                XMLDatiSal = docXMLFatture.CreateNode("element", "DatiSAL", "")
                XMLDatiGenerali.AppendChild(XMLDatiSal)
                If Not IsDBNull(rsF.Fields("RIFERIMENTOFASE4").Value) Then
                    If Len(rsF.Fields("RIFERIMENTOFASE4").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase") : Elemento1.InnerText = rsF.Fields("RIFERIMENTOFASE4").Value
                        XMLDatiSal.AppendChild(Elemento1)
                    End If
                End If
                XMLDatiSal = docXMLFatture.CreateNode("element", "DatiSAL", "")
                XMLDatiGenerali.AppendChild(XMLDatiSal)
                If Not IsDBNull(rsF.Fields("RIFERIMENTOFASE5").Value) Then
                    If Len(rsF.Fields("RIFERIMENTOFASE5").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase") : Elemento1.InnerText = rsF.Fields("RIFERIMENTOFASE5").Value
                        XMLDatiSal.AppendChild(Elemento1)
                    End If
                End If
                XMLDatiSal = docXMLFatture.CreateNode("element", "DatiSAL", "")
                XMLDatiGenerali.AppendChild(XMLDatiSal)
                If Not IsDBNull(rsF.Fields("RIFERIMENTOFASE6").Value) Then
                    If Len(rsF.Fields("RIFERIMENTOFASE6").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase") : Elemento1.InnerText = rsF.Fields("RIFERIMENTOFASE6").Value
                        XMLDatiSal.AppendChild(Elemento1)
                    End If
                End If
                rsV = New ADODB.Recordset
                ' Transport documents: each R_DDT row gives a DatiDDT block. For each one, a
                ' nested query on R_LINEADDT, filtered by the same header and by that row's IDDDT,
                ' lists the invoice lines the document refers to.
                rsV.Open("SELECT * FROM R_DDT WHERE NTESTATA=" & rsF.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not rsV.EOF
                    ' CreateElement(name) and CreateNode with the element type and an empty
                    ' namespace both produce an XmlElement with no namespace, so the two forms are
                    ' interchangeable in this sub.
                    XMLDatiDDT = docXMLFatture.CreateElement("DatiDDT")
                    XMLDatiGenerali.AppendChild(XMLDatiDDT)
                    Elemento1 = docXMLFatture.CreateElement("NumeroDDT") : If Not IsDBNull(rsV.Fields("NumeroDDT").Value) Then Elemento1.InnerText = rsV.Fields("NumeroDDT").Value
                    XMLDatiDDT.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataDDT") : If Not IsDBNull(rsV.Fields("DataDDT").Value) Then Elemento1.InnerText = FormattaData(rsV.Fields("DataDDT").Value, False)
                    XMLDatiDDT.AppendChild(Elemento1)
                    rsV1 = New ADODB.Recordset
                    ' rsV1 is opened while rsV is still positioned on the current DDT row, so the
                    ' IDDDT read here belongs to that row. rsV1 is closed before rsV moves on.
                    rsV1.Open("SELECT * FROM R_LINEADDT WHERE NTESTATA=" & rsF.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "' AND IDDDT=" & rsV.Fields("IDDDT").Value & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    Do While Not rsV1.EOF
                        ' Each R_LINEADDT row adds one RiferimentoNumeroLinea after NumeroDDT and
                        ' DataDDT. A DDT with no lines keeps only its number and date.
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea") : If Not IsDBNull(rsV1.Fields("RIFERIMENTONUMEROLINEADDT").Value) Then Elemento1.InnerText = rsV1.Fields("RIFERIMENTONUMEROLINEADDT").Value
                        XMLDatiDDT.AppendChild(Elemento1)
                        rsV1.MoveNext()
                    Loop
                    rsV1.Close() : rsV1 = Nothing
                    rsV.MoveNext()
                Loop
                rsV.Close() : rsV = Nothing

                ' DatiTrasporto is created once per header, before T_TRASPORTO is read, so it
                ' appears even when there are no transport rows. If several rows exist, all their
                ' children are appended into this same wrapper one after another.
                XMLDatiTrasporto = docXMLFatture.CreateNode("element", "DatiTrasporto", "")
                XMLDatiGenerali.AppendChild(XMLDatiTrasporto)
                rsV = New ADODB.Recordset
                rsV.Open("SELECT * FROM T_TRASPORTO WHERE NTESTATA=" & rsF.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not rsV.EOF
                    Dim XMLDatiAnagraficiVettore As Xml.XmlNode
                    Dim XMLIdFiscaleIVA As Xml.XmlNode
                    Dim XMLAnagraficaVettore As Xml.XmlNode
                    Dim XMLIndirizzoResa As Xml.XmlNode
                    ' The carrier block holds IdFiscaleIVA (country and code), then CodiceFiscale,
                    ' Anagrafica and NumeroLicenzaGuida, all as children of DatiAnagraficiVettore.
                    XMLDatiAnagraficiVettore = docXMLFatture.CreateNode("element", "DatiAnagraficiVettore", "")
                    XMLDatiTrasporto.AppendChild(XMLDatiAnagraficiVettore)
                    XMLIdFiscaleIVA = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
                    XMLDatiAnagraficiVettore.AppendChild(XMLIdFiscaleIVA)
                    Elemento1 = docXMLFatture.CreateElement("IdPaese") : If Not IsDBNull(rsV.Fields("NAZIONEVETTORE").Value) Then Elemento1.InnerText = rsV.Fields("NAZIONEVETTORE").Value
                    XMLIdFiscaleIVA.AppendChild(Elemento1)
                    ' IdCodice uses the VAT number when PARTITAIVAVETTORE is non-null and
                    ' non-empty. It falls back to CODICEFISCALEVETTORE only when the VAT column
                    ' holds an empty string, and stays empty when the VAT column is null, because
                    ' the fallback sits inside the non-null branch. Example: VAT null with a tax
                    ' code present gives an empty IdCodice; VAT as an empty string with a tax code
                    ' present gives the tax code.
                    Elemento1 = docXMLFatture.CreateElement("IdCodice") : If Not IsDBNull(rsV.Fields("PARTITAIVAVETTORE").Value) Then
                        If Len(rsV.Fields("PARTITAIVAVETTORE").Value) > 0 Then
                            Elemento1.InnerText = rsV.Fields("PARTITAIVAVETTORE").Value
                        Else
                            If Not IsDBNull(rsV.Fields("CODICEFISCALEVETTORE").Value) Then Elemento1.InnerText = rsV.Fields("CODICEFISCALEVETTORE").Value
                        End If
                    End If
                    XMLIdFiscaleIVA.AppendChild(Elemento1)

                    ' The tax code is written here as well, whether or not it was already used as
                    ' IdCodice above.
                    Elemento1 = docXMLFatture.CreateElement("CodiceFiscale") : If Not IsDBNull(rsV.Fields("CODICEFISCALEVETTORE").Value) Then Elemento1.InnerText = rsV.Fields("CODICEFISCALEVETTORE").Value
                    XMLDatiAnagraficiVettore.AppendChild(Elemento1)

                    ' Anagrafica receives name, surname, title and EORI fields; each one is
                    ' appended even when its column is null.
                    XMLAnagraficaVettore = docXMLFatture.CreateNode("element", "Anagrafica", "")
                    XMLDatiAnagraficiVettore.AppendChild(XMLAnagraficaVettore)
                    Elemento1 = docXMLFatture.CreateElement("Denominazione") : If Not IsDBNull(rsV.Fields("RAGIONEOSCIALEVETTORE").Value) Then Elemento1.InnerText = rsV.Fields("RAGIONEOSCIALEVETTORE").Value
                    XMLAnagraficaVettore.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Nome") : If Not IsDBNull(rsV.Fields("NomeVETTORE").Value) Then Elemento1.InnerText = rsV.Fields("NomeVETTORE").Value
                    XMLAnagraficaVettore.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Cognome") : If Not IsDBNull(rsV.Fields("CognomeVETTORE").Value) Then Elemento1.InnerText = rsV.Fields("CognomeVETTORE").Value
                    XMLAnagraficaVettore.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Titolo") : If Not IsDBNull(rsV.Fields("TitoloVETTORE").Value) Then Elemento1.InnerText = rsV.Fields("TitoloVETTORE").Value
                    XMLAnagraficaVettore.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodEORI") : If Not IsDBNull(rsV.Fields("CodEORIVETTORE").Value) Then Elemento1.InnerText = rsV.Fields("CodEORIVETTORE").Value
                    XMLAnagraficaVettore.AppendChild(Elemento1)
                    ' NumeroLicenzaGuida goes back up to DatiAnagraficiVettore, after Anagrafica,
                    ' not inside it.
                    Elemento1 = docXMLFatture.CreateElement("NumeroLicenzaGuida") : If Not IsDBNull(rsV.Fields("NumeroLicenzaGuida").Value) Then Elemento1.InnerText = rsV.Fields("NumeroLicenzaGuida").Value
                    XMLDatiAnagraficiVettore.AppendChild(Elemento1)
                    ' From here on, the transport fields are siblings of DatiAnagraficiVettore,
                    ' directly under DatiTrasporto.
                    Elemento1 = docXMLFatture.CreateElement("MezzoTrasporto") : If Not IsDBNull(rsV.Fields("MezzoTrasporto").Value) Then Elemento1.InnerText = rsV.Fields("MezzoTrasporto").Value
                    XMLDatiTrasporto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CausaleTrasporto") : If Not IsDBNull(rsV.Fields("CausaleTrasporto").Value) Then Elemento1.InnerText = rsV.Fields("CausaleTrasporto").Value
                    XMLDatiTrasporto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NumeroColli") : If Not IsDBNull(rsV.Fields("NumeroColli").Value) Then Elemento1.InnerText = rsV.Fields("NumeroColli").Value
                    XMLDatiTrasporto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Descrizione") : If Not IsDBNull(rsV.Fields("Descrizione").Value) Then Elemento1.InnerText = rsV.Fields("Descrizione").Value
                    XMLDatiTrasporto.AppendChild(Elemento1)
                    ' The weight unit is copied as text, while the two weights go through
                    ' FormattaNr with False.
                    Elemento1 = docXMLFatture.CreateElement("UnitaMisuraPeso") : If Not IsDBNull(rsV.Fields("UMP").Value) Then Elemento1.InnerText = rsV.Fields("UMP").Value
                    XMLDatiTrasporto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("PesoLordo") : If Not IsDBNull(rsV.Fields("PesoLordo").Value) Then Elemento1.InnerText = FormattaNr(rsV.Fields("PesoLordo").Value, False)
                    XMLDatiTrasporto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("PesoNetto") : If Not IsDBNull(rsV.Fields("PesoNetto").Value) Then Elemento1.InnerText = FormattaNr(rsV.Fields("PesoNetto").Value, False)
                    XMLDatiTrasporto.AppendChild(Elemento1)
                    ' Only DATARITIRO is checked for null. The date and ORARITIRO are joined with
                    ' a space, and FormattaData receives True for this combined value.
                    Elemento1 = docXMLFatture.CreateElement("DataOraRitiro") : If Not IsDBNull(rsV.Fields("DATARITIRO").Value) Then Elemento1.InnerText = FormattaData(rsV.Fields("DATARITIRO").Value & " " & rsV.Fields("ORARITIRO").Value, True)
                    XMLDatiTrasporto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataInizioTrasporto") : If Not IsDBNull(rsV.Fields("DataInizioTrasporto").Value) Then Elemento1.InnerText = FormattaData(rsV.Fields("DataInizioTrasporto").Value, False)
                    XMLDatiTrasporto.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("TipoResa") : If Not IsDBNull(rsV.Fields("TipoResa").Value) Then Elemento1.InnerText = rsV.Fields("TipoResa").Value
                    XMLDatiTrasporto.AppendChild(Elemento1)
                    ' IndirizzoResa is created for every transport row, even when all delivery
                    ' address columns are null, and is placed between TipoResa and
                    ' DataOraConsegna.
                    XMLIndirizzoResa = docXMLFatture.CreateNode("element", "IndirizzoResa", "")
                    XMLDatiTrasporto.AppendChild(XMLIndirizzoResa)
                    Elemento1 = docXMLFatture.CreateElement("Indirizzo") : If Not IsDBNull(rsV.Fields("IndirizzoResa").Value) Then Elemento1.InnerText = rsV.Fields("IndirizzoResa").Value
                    XMLIndirizzoResa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NumeroCivico") : If Not IsDBNull(rsV.Fields("NumeroCivicoRESA").Value) Then Elemento1.InnerText = rsV.Fields("NumeroCivicoRESA").Value
                    XMLIndirizzoResa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CAP") : If Not IsDBNull(rsV.Fields("CAPRESA").Value) Then Elemento1.InnerText = rsV.Fields("CAPRESA").Value
                    XMLIndirizzoResa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Comune") : If Not IsDBNull(rsV.Fields("ComuneRESA").Value) Then Elemento1.InnerText = rsV.Fields("ComuneRESA").Value
                    XMLIndirizzoResa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Provincia") : If Not IsDBNull(rsV.Fields("ProvinciaRESA").Value) Then Elemento1.InnerText = rsV.Fields("ProvinciaRESA").Value
                    XMLIndirizzoResa.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Nazione") : If Not IsDBNull(rsV.Fields("NazioneRESA").Value) Then Elemento1.InnerText = rsV.Fields("NazioneRESA").Value
                    XMLIndirizzoResa.AppendChild(Elemento1)
                    ' Same date-plus-time handling as the pickup field: only DataConsegna is
                    ' checked, and ORAConsegna is appended after a space.
                    Elemento1 = docXMLFatture.CreateElement("DataOraConsegna") : If Not IsDBNull(rsV.Fields("DataConsegna").Value) Then Elemento1.InnerText = FormattaData(rsV.Fields("DataConsegna").Value & " " & rsV.Fields("ORAConsegna").Value, True)
                    XMLDatiTrasporto.AppendChild(Elemento1)
                    rsV.MoveNext()
                Loop
                rsV.Close() : rsV = Nothing
                ' FatturaPrincipale is appended for every header, after the transport block; null
                ' columns leave its two children empty.
                XMLFatturaPrincipale = docXMLFatture.CreateElement("FatturaPrincipale")
                XMLDatiGenerali.AppendChild(XMLFatturaPrincipale)
                Elemento1 = docXMLFatture.CreateElement("NumeroFatturaPrincipale") : If Not IsDBNull(rsF.Fields("NUMEROFATTURAPRINCIPALE").Value) Then Elemento1.InnerText = rsF.Fields("NUMEROFATTURAPRINCIPALE").Value
                XMLFatturaPrincipale.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("DataFatturaPrincipale") : If Not IsDBNull(rsF.Fields("DATAFATTURAPRINCIPALE").Value) Then Elemento1.InnerText = FormattaData(rsF.Fields("DATAFATTURAPRINCIPALE").Value, False)
                XMLFatturaPrincipale.AppendChild(Elemento1)
                ' DatiBeniServizi is a sibling of DatiGenerali under the body. It is created
                ' before the line query so the summary rows further down can also be appended to
                ' it, after all lines.
                XMLDatiBeniOservizi = docXMLFatture.CreateNode("element", "DatiBeniServizi", "")
                XMLDocumento.AppendChild(XMLDatiBeniOservizi)
                rsV = New ADODB.Recordset
                ' Each R_DatiBeniServizi row becomes one DettaglioLinee. The row's NTESTATA and
                ' NRIGO key three nested rsV1 queries (supplier codes, line discounts, other
                ' management data), each matched through NRIGOPRINCIPALE and closed before the
                ' next is opened.
                rsV.Open("SELECT * FROM R_DatiBeniServizi WHERE NTESTATA=" & rsF.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "' ORDER BY NTESTATA", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not rsV.EOF
                    XMLDettaglioLinee = docXMLFatture.CreateNode("element", "DettaglioLinee", "")
                    XMLDatiBeniOservizi.AppendChild(XMLDettaglioLinee)
                    Elemento1 = docXMLFatture.CreateElement("NumeroLinea") : If Not IsDBNull(rsV.Fields("NumeroLinea").Value) Then Elemento1.InnerText = rsV.Fields("NumeroLinea").Value
                    XMLDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("TipoCessionePrestazione") : If Not IsDBNull(rsV.Fields("TIPOCESSIONEPRESTAZIONE").Value) Then Elemento1.InnerText = rsV.Fields("TIPOCESSIONEPRESTAZIONE").Value
                    XMLDettaglioLinee.AppendChild(Elemento1)

                    rsV1 = New ADODB.Recordset
                    ' Supplier article codes fall between TipoCessionePrestazione and Descrizione;
                    ' their position among the single-value appends is what places them there in
                    ' the output. Several codes per line give several CodiceArticolo elements in
                    ' NRIGO order.
                    rsV1.Open("SELECT * FROM R_ArticoliFornitore WHERE NTESTATA=" & rsV.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "' AND NRIGOPRINCIPALE=" & rsV.Fields("NRIGO").Value & " ORDER BY NRIGO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    Do While Not rsV1.EOF
                        XMLCodiceArticolo = docXMLFatture.CreateElement("CodiceArticolo")
                        XMLDettaglioLinee.AppendChild(XMLCodiceArticolo)
                        Elemento1 = docXMLFatture.CreateElement("CodiceTipo") : If Not IsDBNull(rsV1.Fields("CodiceTipo").Value) Then Elemento1.InnerText = rsV1.Fields("CodiceTipo").Value
                        XMLCodiceArticolo.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceValore") : If Not IsDBNull(rsV1.Fields("CodiceValore").Value) Then Elemento1.InnerText = rsV1.Fields("CodiceValore").Value
                        XMLCodiceArticolo.AppendChild(Elemento1)
                        rsV1.MoveNext()
                    Loop
                    ' Closed and released before the line's single-value fields resume, so the
                    ' discount query below can reuse rsV1.
                    rsV1.Close()
                    rsV1 = Nothing
                    Elemento1 = docXMLFatture.CreateElement("Descrizione") : If Not IsDBNull(rsV.Fields("Descrizione").Value) Then Elemento1.InnerText = rsV.Fields("Descrizione").Value
                    XMLDettaglioLinee.AppendChild(Elemento1)
                    ' Quantity goes through FormattaNr with True, as do the unit and total price
                    ' below.
                    Elemento1 = docXMLFatture.CreateElement("Quantita") : If Not IsDBNull(rsV.Fields("QTA").Value) Then Elemento1.InnerText = FormattaNr(rsV.Fields("QTA").Value, True)
                    XMLDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("UnitaMisura") : If Not IsDBNull(rsV.Fields("UM").Value) Then Elemento1.InnerText = rsV.Fields("UM").Value
                    XMLDettaglioLinee.AppendChild(Elemento1)
                    ' Period start and end dates are independent; either may be empty when its
                    ' column is null.
                    Elemento1 = docXMLFatture.CreateElement("DataInizioPeriodo") : If Not IsDBNull(rsV.Fields("DataInizioPeriodo").Value) Then Elemento1.InnerText = FormattaData(rsV.Fields("DataInizioPeriodo").Value, False)
                    XMLDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataFinePeriodo") : If Not IsDBNull(rsV.Fields("DataFinePeriodo").Value) Then Elemento1.InnerText = FormattaData(rsV.Fields("DataFinePeriodo").Value, False)
                    XMLDettaglioLinee.AppendChild(Elemento1)
                    Dim UNpx As String
                    ' Unit price: the stored value is first checked for its number of decimals in
                    ' its text form. posiz starts as the 1-based position of the comma; if a comma
                    ' is found, it becomes Len - posiz - 1, which is one less than the digits
                    ' after the comma. Values with at most two decimals are reformatted with two
                    ' decimals; longer ones are kept as text. Example: 12,5 has Len 4 and the
                    ' comma at 3, giving 0, so it is reformatted; 12,505 gives 6-3-1 = 2 and is
                    ' kept.
                    Elemento1 = docXMLFatture.CreateElement("PrezzoUnitario") : If Not IsDBNull(rsV.Fields("PREZZOUNITARIO").Value) Then
                        UNpx = rsV.Fields("PREZZOUNITARIO").Value
                        Dim posiz As Int16 = InStr(1, rsV.Fields("PREZZOUNITARIO").Value, ",")
                        If posiz > 0 Then
                            posiz = Len(rsV.Fields("PREZZOUNITARIO").Value) - posiz - 1
                            If posiz < 2 Then UNpx = FormatNumber(CDec(rsV.Fields("PREZZOUNITARIO").Value), 2)
                        Else
                            ' With no comma in the text form, the value goes through FormatNumber
                            ' with two decimals, which follows the current regional settings,
                            ' including their default digit grouping.
                            UNpx = FormatNumber(CDec(rsV.Fields("PREZZOUNITARIO").Value), 2)
                        End If
                        ' The chosen text, formatted or raw, is then passed through FormattaNr
                        ' with True, like the quantity.
                        Elemento1.InnerText = FormattaNr(UNpx, True)
                    End If
                    XMLDettaglioLinee.AppendChild(Elemento1)
                    rsV1 = New ADODB.Recordset
                    ' Line-level discounts from R_ScontiMaggiorazione sit between PrezzoUnitario
                    ' and PrezzoTotale; R_SCONTI above holds the document-level ones.
                    rsV1.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & rsV.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "' AND NRIGOPRINCIPALE=" & rsV.Fields("NRIGO").Value & " ORDER BY NRIGO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    Do While Not rsV1.EOF
                        XMLScontoMaggiorazione1 = docXMLFatture.CreateElement("ScontoMaggiorazione")
                        XMLDettaglioLinee.AppendChild(XMLScontoMaggiorazione1)
                        Elemento1 = docXMLFatture.CreateElement("Tipo") : If Not IsDBNull(rsV1.Fields("TIPOSCONTO").Value) Then Elemento1.InnerText = rsV1.Fields("TIPOSCONTO").Value
                        XMLScontoMaggiorazione1.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Percentuale") : If Not IsDBNull(rsV1.Fields("PERCENTUALESCONTO").Value) Then Elemento1.InnerText = FormattaNr(rsV1.Fields("PERCENTUALESCONTO").Value, False)
                        XMLScontoMaggiorazione1.AppendChild(Elemento1)
                        ' This reads ImportoSCONTO where the document-level block reads
                        ' IMPORTOSCONTO; the two differ only in letter case.
                        Elemento1 = docXMLFatture.CreateElement("Importo") : If Not IsDBNull(rsV1.Fields("ImportoSCONTO").Value) Then Elemento1.InnerText = FormattaNr(rsV1.Fields("ImportoSCONTO").Value, False)
                        XMLScontoMaggiorazione1.AppendChild(Elemento1)
                        rsV1.MoveNext()
                    Loop
                    rsV1.Close()
                    rsV1 = Nothing

                    ' The total price is first passed to FormattaPrezzoTotale, and its result then
                    ' to FormattaNr with True; no other field gets this two-step handling.
                    Elemento1 = docXMLFatture.CreateElement("PrezzoTotale") : If Not IsDBNull(rsV.Fields("PREZZOTOTALE").Value) Then Elemento1.InnerText = FormattaNr(FormattaPrezzoTotale(rsV.Fields("PREZZOTOTALE").Value), True)
                    XMLDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("AliquotaIVA") : If Not IsDBNull(rsV.Fields("AliquotaIVA").Value) Then Elemento1.InnerText = FormattaNr(rsV.Fields("AliquotaIVA").Value, False)
                    XMLDettaglioLinee.AppendChild(Elemento1)
                    ' Ritenuta on a line is copied as stored, unlike the pension fund block, which
                    ' maps -1 to SI.
                    Elemento1 = docXMLFatture.CreateElement("Ritenuta") : If Not IsDBNull(rsV.Fields("Ritenuta").Value) Then Elemento1.InnerText = rsV.Fields("Ritenuta").Value
                    XMLDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Natura") : If Not IsDBNull(rsV.Fields("Natura").Value) Then Elemento1.InnerText = rsV.Fields("Natura").Value
                    XMLDettaglioLinee.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoAmministrazione") : If Not IsDBNull(rsV.Fields("RiferimentoAmministrazione").Value) Then Elemento1.InnerText = rsV.Fields("RiferimentoAmministrazione").Value
                    XMLDettaglioLinee.AppendChild(Elemento1)
                    rsV1 = New ADODB.Recordset
                    ' Other management data are the last children of each line, after
                    ' RiferimentoAmministrazione, one AltriDatiGestionali per row in NRIGO order.
                    rsV1.Open("SELECT * FROM R_ALTRIDATIGESTIONALI WHERE NTESTATA=" & rsV.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "' AND NRIGOPRINCIPALE=" & rsV.Fields("NRIGO").Value & " ORDER BY NRIGO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    Do While Not rsV1.EOF
                        XMLAltriDatiGestionaliCorpo = docXMLFatture.CreateElement("AltriDatiGestionali")
                        XMLDettaglioLinee.AppendChild(XMLAltriDatiGestionaliCorpo)
                        Elemento1 = docXMLFatture.CreateElement("TipoDato") : If Not IsDBNull(rsV1.Fields("TIPODATO").Value) Then Elemento1.InnerText = rsV1.Fields("TIPODATO").Value
                        XMLAltriDatiGestionaliCorpo.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoTesto") : If Not IsDBNull(rsV1.Fields("RiferimentoTesto").Value) Then Elemento1.InnerText = rsV1.Fields("RiferimentoTesto").Value
                        XMLAltriDatiGestionaliCorpo.AppendChild(Elemento1)
                        ' RiferimentoNumero is treated as a number and goes through FormattaNr;
                        ' RiferimentoData goes through FormattaData.
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoNumero") : If Not IsDBNull(rsV1.Fields("RiferimentoNumero").Value) Then Elemento1.InnerText = FormattaNr(rsV1.Fields("RiferimentoNumero").Value, False)
                        XMLAltriDatiGestionaliCorpo.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoData") : If Not IsDBNull(rsV1.Fields("RiferimentoData").Value) Then Elemento1.InnerText = FormattaData(rsV1.Fields("RiferimentoData").Value, False)
                        XMLAltriDatiGestionaliCorpo.AppendChild(Elemento1)
                        rsV1.MoveNext()
                    Loop
                    rsV1.Close()
                    rsV1 = Nothing
                    ' rsV moves to the next line only after all three nested rsV1 queries for this
                    ' line are closed.
                    rsV.MoveNext()
                Loop
                ' With every line written, the single rsV for R_DatiBeniServizi is released; the
                ' remaining header-level tables use rsV1.
                rsV.Close() : rsV = Nothing
                rsV1 = New ADODB.Recordset
                ' Summary rows from R_DATIRIEPILOGO are appended to DatiBeniServizi after every
                ' DettaglioLinee, in NRIGO order. A header with no summary rows gets none.
                rsV1.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & rsF.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "'  ORDER BY NRIGO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not rsV1.EOF
                    XMLDatiRiepilogo = docXMLFatture.CreateElement("DatiRiepilogo")
                    XMLDatiBeniOservizi.AppendChild(XMLDatiRiepilogo)

                    ' All money and rate fields of the summary go through FormattaNr with False;
                    ' Natura, EsigibilitaIVA and RiferimentoNormativo are copied as text.
                    Elemento1 = docXMLFatture.CreateElement("AliquotaIVA") : If Not IsDBNull(rsV1.Fields("AliquotaIVA").Value) Then Elemento1.InnerText = FormattaNr(rsV1.Fields("AliquotaIVA").Value, False)
                    XMLDatiRiepilogo.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Natura") : If Not IsDBNull(rsV1.Fields("Natura").Value) Then Elemento1.InnerText = rsV1.Fields("Natura").Value
                    XMLDatiRiepilogo.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("SpeseAccessorie") : If Not IsDBNull(rsV1.Fields("SpeseAccessorie").Value) Then Elemento1.InnerText = FormattaNr(rsV1.Fields("SpeseAccessorie").Value, False)
                    XMLDatiRiepilogo.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Arrotondamento") : If Not IsDBNull(rsV1.Fields("Arrotondamento").Value) Then Elemento1.InnerText = FormattaNr(rsV1.Fields("Arrotondamento").Value, False)
                    XMLDatiRiepilogo.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ImponibileImporto") : If Not IsDBNull(rsV1.Fields("IMPONIBILEIMPORTO").Value) Then Elemento1.InnerText = FormattaNr(rsV1.Fields("IMPONIBILEIMPORTO").Value, False)
                    XMLDatiRiepilogo.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Imposta") : If Not IsDBNull(rsV1.Fields("Imposta").Value) Then Elemento1.InnerText = FormattaNr(rsV1.Fields("Imposta").Value, False)
                    XMLDatiRiepilogo.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("EsigibilitaIVA") : If Not IsDBNull(rsV1.Fields("EsigibilitaIVA").Value) Then Elemento1.InnerText = rsV1.Fields("EsigibilitaIVA").Value
                    XMLDatiRiepilogo.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNormativo") : If Not IsDBNull(rsV1.Fields("RiferimentoNormativo").Value) Then Elemento1.InnerText = rsV1.Fields("RiferimentoNormativo").Value
                    XMLDatiRiepilogo.AppendChild(Elemento1)

                    rsV1.MoveNext()
                Loop
                rsV1.Close() : rsV1 = Nothing
                ' DatiVeicoli is created for every header from two header columns, even when both
                ' are null, and sits after DatiBeniServizi.
                XMLDatiVeicoli = docXMLFatture.CreateNode("element", "DatiVeicoli", "")
                XMLDocumento.AppendChild(XMLDatiVeicoli)
                Elemento1 = docXMLFatture.CreateElement("Data") : If Not IsDBNull(rsF.Fields("veicoloData").Value) Then Elemento1.InnerText = FormattaData(rsF.Fields("veicoloData").Value, False)
                XMLDatiVeicoli.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("TotalePercorso") : If Not IsDBNull(rsF.Fields("veicoloTotalePercorso").Value) Then Elemento1.InnerText = rsF.Fields("veicoloTotalePercorso").Value
                XMLDatiVeicoli.AppendChild(Elemento1)
                rsV1 = New ADODB.Recordset
                ' Each T_DATIPAGAMENTO row makes its own DatiPagamento block with exactly one
                ' DettaglioPagamento. Two instalments stored as two rows therefore give two
                ' DatiPagamento blocks rather than two details inside one.
                rsV1.Open("SELECT * FROM T_DATIPAGAMENTO WHERE NTESTATA=" & rsF.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodiceAziendaSql & "' ORDER BY NTESTATA", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not rsV1.EOF
                    XMLDatiPagamento = docXMLFatture.CreateNode("element", "DatiPagamento", "")
                    XMLDocumento.AppendChild(XMLDatiPagamento)
                    Elemento1 = docXMLFatture.CreateElement("CondizioniPagamento") : If Not IsDBNull(rsV1.Fields("CondizioniPagamento").Value) Then Elemento1.InnerText = rsV1.Fields("CondizioniPagamento").Value
                    XMLDatiPagamento.AppendChild(Elemento1)
                    XMLDettaglioPagamento = docXMLFatture.CreateNode("element", "DettaglioPagamento", "")
                    XMLDatiPagamento.AppendChild(XMLDettaglioPagamento)
                    ' Beneficiary, method and term fields map one to one; the four date columns
                    ' use FormattaData, and the amount, discount and penalty columns use
                    ' FormattaNr with False.
                    Elemento1 = docXMLFatture.CreateElement("Beneficiario") : If Not IsDBNull(rsV1.Fields("Beneficiario").Value) Then Elemento1.InnerText = rsV1.Fields("Beneficiario").Value
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ModalitaPagamento") : If Not IsDBNull(rsV1.Fields("ModalitaPagamento").Value) Then Elemento1.InnerText = rsV1.Fields("ModalitaPagamento").Value
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataRiferimentoTerminiPagamento") : If Not IsDBNull(rsV1.Fields("DATARIFPAGAMENTO").Value) Then Elemento1.InnerText = FormattaData(rsV1.Fields("DATARIFPAGAMENTO").Value, False)
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    ' The number of days is copied as stored, without number formatting.
                    Elemento1 = docXMLFatture.CreateElement("GiorniTerminiPagamento") : If Not IsDBNull(rsV1.Fields("GGTERMINIPAG").Value) Then Elemento1.InnerText = rsV1.Fields("GGTERMINIPAG").Value
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataScadenzaPagamento") : If Not IsDBNull(rsV1.Fields("DATASCADPAGAMENTO").Value) Then Elemento1.InnerText = FormattaData(rsV1.Fields("DATASCADPAGAMENTO").Value, False)
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ImportoPagamento") : If Not IsDBNull(rsV1.Fields("IMPORTOPAG").Value) Then Elemento1.InnerText = FormattaNr(rsV1.Fields("IMPORTOPAG").Value, False)
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodUfficioPostale") : If Not IsDBNull(rsV1.Fields("CODUFFPOSTALE").Value) Then Elemento1.InnerText = rsV1.Fields("CODUFFPOSTALE").Value
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    ' The receipt signer's surname, name, tax code and title are copied as stored
                    ' text.
                    Elemento1 = docXMLFatture.CreateElement("CognomeQuietanzante") : If Not IsDBNull(rsV1.Fields("COGNOMEQ").Value) Then Elemento1.InnerText = rsV1.Fields("COGNOMEQ").Value
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("NomeQuietanzante") : If Not IsDBNull(rsV1.Fields("NOMEQ").Value) Then Elemento1.InnerText = rsV1.Fields("NOMEQ").Value
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CFQuietanzante") : If Not IsDBNull(rsV1.Fields("cfq").Value) Then Elemento1.InnerText = rsV1.Fields("cfq").Value
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("TitoloQuietanzante") : If Not IsDBNull(rsV1.Fields("TITOLOQ").Value) Then Elemento1.InnerText = rsV1.Fields("TITOLOQ").Value
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("IstitutoFinanziario") : If Not IsDBNull(rsV1.Fields("ISTITUTOFINANZIARIO").Value) Then Elemento1.InnerText = rsV1.Fields("ISTITUTOFINANZIARIO").Value
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    ' Bank identifiers are copied as text, with no check of their form here.
                    Elemento1 = docXMLFatture.CreateElement("IBAN") : If Not IsDBNull(rsV1.Fields("IBAN").Value) Then Elemento1.InnerText = rsV1.Fields("IBAN").Value
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ABI") : If Not IsDBNull(rsV1.Fields("ABI").Value) Then Elemento1.InnerText = rsV1.Fields("ABI").Value
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CAB") : If Not IsDBNull(rsV1.Fields("CAB").Value) Then Elemento1.InnerText = rsV1.Fields("CAB").Value
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("BIC") : If Not IsDBNull(rsV1.Fields("BIC").Value) Then Elemento1.InnerText = rsV1.Fields("BIC").Value
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ScontoPagamentoAnticipato") : If Not IsDBNull(rsV1.Fields("SCONTOPAGAMENTOANTICIPATO").Value) Then Elemento1.InnerText = FormattaNr(rsV1.Fields("SCONTOPAGAMENTOANTICIPATO").Value, False)
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataLimitePagamentoAnticipato") : If Not IsDBNull(rsV1.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value) Then Elemento1.InnerText = FormattaData(rsV1.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value, False)
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("PenalitaPagamentiRitardati") : If Not IsDBNull(rsV1.Fields("PENALITA").Value) Then Elemento1.InnerText = FormattaNr(rsV1.Fields("PENALITA").Value, False)
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataDecorrenzaPenale") : If Not IsDBNull(rsV1.Fields("DataDecorrenzaPenale").Value) Then Elemento1.InnerText = FormattaData(rsV1.Fields("DataDecorrenzaPenale").Value, False)
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CodicePagamento") : If Not IsDBNull(rsV1.Fields("CodicePagamento").Value) Then Elemento1.InnerText = rsV1.Fields("CodicePagamento").Value
                    XMLDettaglioPagamento.AppendChild(Elemento1)
                    rsV1.MoveNext()
                Loop
                rsV1.Close() : rsV1 = Nothing
                rsV1 = New ADODB.Recordset
                ' Attachments are looked up by NTESTATA alone; unlike the other child queries,
                ' this one has no CODICEAZ condition.
                rsV1.Open("SELECT * FROM ALLEGATIDOC WHERE NTESTATA=" & rsF.Fields("NTESTATA").Value & " ORDER BY NTESTATA", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not rsV1.EOF
                    ' Cleared per row; the extension is only read inside the existence branch,
                    ' where it has just been set.
                    EstensioneAllegato = ""
                    ' A row produces an Allegati block only when the file exists under
                    ' PathAlllegati, at the path built from the folder, a backslash and NOMEFILE.
                    ' Rows whose file is missing are skipped with no message.
                    If IO.File.Exists(PathAlllegati & "\" & rsV1.Fields("NOMEFILE").Value) Then
                        ' GetExtension keeps the dot: report.pdf gives .pdf, and the Replace below
                        ' strips it to pdf. A file name without an extension gives an empty
                        ' FormatoAttachment.
                        EstensioneAllegato = IO.Path.GetExtension(PathAlllegati & "\" & rsV1.Fields("NOMEFILE").Value)
                        XMLAllegati = docXMLFatture.CreateNode("element", "Allegati", "")
                        XMLDocumento.AppendChild(XMLAllegati)
                        Elemento1 = docXMLFatture.CreateElement("NomeAttachment") : If Not IsDBNull(rsV1.Fields("NOMEFILE").Value) Then Elemento1.InnerText = rsV1.Fields("NOMEFILE").Value
                        XMLAllegati.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("FormatoAttachment")
                        Elemento1.InnerText = Replace(EstensioneAllegato, ".", "")
                        XMLAllegati.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Attachment")
                        ' The Attachment text is whatever ConvertiInFormato2045 returns for the
                        ' full file path.
                        Elemento1.InnerText = ConvertiInFormato2045(PathAlllegati & "\" & rsV1.Fields("NOMEFILE").Value)
                        XMLAllegati.AppendChild(Elemento1)
                    End If
                    rsV1.MoveNext()
                Loop
                rsV1.Close() : rsV1 = Nothing
                ' The next header is read only after every section of this one has been appended.
                rsF.MoveNext()
            Loop
            ' rsF is closed here only on normal completion; on error, the Catch closes it.
            rsF.Close()

        Catch ex As Exception
            ' Errors are reported with the label CreaCorpo and False as the last argument, and the
            ' sub then returns normally, so the caller does not receive an exception. Nodes
            ' appended before the error stay in docXMLFatture, so the body of the failing header
            ' may be incomplete.
            basGestioneErrore.GestioneErroreNet(0, ex.Message, "CreaCorpo", False)
            ' Each recordset is closed only if it exists and is still open. rsV and rsV1 are set
            ' to Nothing between queries, and calling Close on an already closed ADO recordset
            ' raises a further error.
            If rsV1 IsNot Nothing AndAlso rsV1.State = ObjectStateEnum.adStateOpen Then rsV1.Close()
            If rsV IsNot Nothing AndAlso rsV.State = ObjectStateEnum.adStateOpen Then rsV.Close()
            If rsF IsNot Nothing AndAlso rsF.State = ObjectStateEnum.adStateOpen Then rsF.Close()
        End Try
    End Sub

End Module
