Imports ADODB

Partial Module basCreaXMLFile

''' <summary>
''' Builds one FatturaElettronicaBody under NodoPadre for each T_DatiGenerali row of the given send
''' number and the current company, in NTESTATA order. Elements are appended in the order they must
''' appear, because AppendChild order is the element order in the output.
''' </summary>
Sub CreaCorpo12(ByVal Nrprogressivo As Long)
    ' rX and rT are reused by every section, and each section opens and closes its own query
    ' before the next one starts.
    Dim rX As New Recordset
    ' rT is the second working recordset, used for the nested per-DDT and per-line queries and for
    ' the summary, payment and attachment queries. Each of those uses assigns a fresh Recordset
    ' before Open, and each section sets rT back to Nothing when it finishes.
    Dim rT As New Recordset
    ' Rs starts as Nothing so that the Finally block can tell whether it was ever created. It
    ' first holds the company row and then the T_DatiGenerali rows that drive the outer loop, and
    ' every section below reads the current document's NTESTATA from it.
    Dim Rs As Recordset = Nothing
    ' Everything after this point runs under one Try. An exception in any section ends the whole
    ' run, and Finally closes whichever of the three recordsets is still open at that moment.
    Try
        ' AppoggioNodo is the DatiGenerali element of the current body. DatiGeneraliDocumento
        ' comes first under it, followed on the full path by order, contract, convention, receipt
        ' and linked-invoice blocks, the six DatiSAL, DatiDDT, DatiTrasporto and
        ' FatturaPrincipale. On the simplified path DatiFatturaRettificata follows instead.
        Dim AppoggioNodo As Xml.XmlNode

        ' NODOPRINCIPALE is the FatturaElettronicaBody of the current document. DatiGenerali, then
        ' one or more DatiBeniServizi, then DatiVeicoli, DatiPagamento and Allegati are appended
        ' to it directly, and their append order is their order in the output.
        Dim NODOPRINCIPALE As Xml.XmlNode

        ' This variable is reassigned for each fund row. Reassigning it does not detach the
        ' element already appended, so every earlier fund block stays in the tree.
        Dim RepartoRitCassaPrev As Xml.XmlNode

        ' This variable is set once per full-path document. Its four children are always created,
        ' so the element never comes out childless.
        Dim RepartoDatiRitenuta As Xml.XmlNode
        ' This holds the current document-level discount row. Line-level discounts use the
        ' separate ScontoMaggiorazione variable, so the two loops never share a node.
        Dim RepartoScontoMaggiorazione As Xml.XmlNode
        ' This holds the current order-reference row. It is appended to DatiGenerali, so it sits
        ' after the whole DatiGeneraliDocumento element.
        Dim DatiOrdineAcquisto As Xml.XmlNode
        Dim DatiContratto As Xml.XmlNode
        Dim DatiConvenzione As Xml.XmlNode
        Dim DatiRicezione As Xml.XmlNode
        Dim DatiFattureCollegate As Xml.XmlNode
        Dim RepartoDatiSAL As Xml.XmlNode
        ' This is created with CreateElement rather than CreateNode. Both calls produce an element
        ' with no namespace, so the output is the same.
        Dim RepartoDDT As Xml.XmlNode
        ' This variable is created once per full-path document, before the transport query runs.
        ' Every transport row then adds its children to this single element.
        Dim RepartoTrasporto As Xml.XmlNode
        Dim DatiAnagraficiVettore As Xml.XmlNode
        Dim idfiscaleIVA As Xml.XmlNode
        Dim Anagraficatras As Xml.XmlNode
        Dim IndirizzoResa As Xml.XmlNode
        Dim FatturaPrincipale As Xml.XmlNode
        Dim RepartoDatiAdFattRett As Xml.XmlNode
        ' NODOAppoggio holds DatiGeneraliDocumento. The withholding, stamp, fund, discount, total,
        ' rounding, causal and Art73 elements are all appended to it, in that order.
        Dim NODOAppoggio As Xml.XmlNode
        Dim DatiVeicoli As Xml.XmlNode
        ' On the simplified path a separate DatiBeniServizi is created for each summary row. On
        ' the full path there is exactly one, and it holds every DettaglioLinee followed by every
        ' DatiRiepilogo.
        Dim DatiBeniServizi As Xml.XmlNode
        Dim DettaglioLinee As Xml.XmlNode
        Dim CodiceArticolo As Xml.XmlNode
        Dim AltriDatiGestionali As Xml.XmlNode
        Dim ScontoMaggiorazione As Xml.XmlNode
        Dim DatiRiepilogo As Xml.XmlNode
        ' This holds DatiBollo, which is created for every full-path document whether or not a
        ' stamp number is stored.
        Dim RepartoDatiBolloElettronico As Xml.XmlNode
        Dim DatiPagamento As Xml.XmlNode
        Dim DettaglioPagamento As Xml.XmlNode
        Dim Allegati As Xml.XmlNode
        ' DatiIVA is used only on the simplified path. It groups Imposta and Aliquota inside each
        ' DatiBeniServizi.
        Dim DatiIVA As Xml.XmlNode

        ' This receives the extension of the current attachment file. It is cleared at the start
        ' of every attachment row, so a value from one file is never reused for the next.
        Dim strFormatoAttachment As String
        ' This is the text handed to FormattaNr for PrezzoUnitario. It is either the stored value
        ' unchanged or that value reformatted to two decimals by FormatNumber.
        Dim Prezzo_Unitario As String
        ' PosInd is used twice. It first holds the position of the comma in the price text, and
        ' then the count derived from that position.
        Dim PosInd As Short
        ' FatturaTD7 is set per document from TIPODOC. It chooses between the simplified branch
        ' and the full branch, both in DatiGenerali and in the body sections after it.
        Dim FatturaTD7 As Boolean
        ' This holds the company's stamp description. It is read once and reused for every
        ' document in the run.
        Dim DescBolloVirtuale As String
        ' This flag links the DatiBollo section to the causal section further down. It is set only
        ' when NUMEROBOLLO holds text.
        Dim ConBollovirtuale As Boolean
        ' When True, BloccoPrezzoTotale suppresses the Importo child of the current line discount.
        ' It has no effect on the PrezzoTotale element.
        Dim BloccoPrezzoTotale As Boolean

        ' The first use of Rs reads the company row. It is closed before the same variable is
        ' reused for the document query.
        Rs = New Recordset
        ' The flag is also reset at the top of every document loop. This initial value only
        ' matters before the first row.
        ConBollovirtuale = False
        ' Read once before the loop because the stamp description belongs to the company, not to
        ' one document. A null column becomes an empty string, which turns off the extra causal.
        Rs.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
        ' Only the first row returned for the company code is read. The stamp description is then
        ' fixed for the whole run.
        If Not IsDBNull(Rs.Fields("DESCRIZIONEBOLLO").Value) Then
            DescBolloVirtuale = Rs.Fields("DESCRIZIONEBOLLO").Value
        Else
            DescBolloVirtuale = ""
        End If
        ' The company recordset is closed before Rs is pointed at a new Recordset. The document
        ' query below does not depend on it.
        Rs.Close()
        Rs = Nothing

        ' This recordset stays open for the whole outer loop. Every nested query takes its
        ' NTESTATA from the current row here, so it must not be moved until the current body is
        ' finished.
        Rs = New Recordset
        ' Single quotes in the company code are doubled so the value stays one SQL string literal.
        ' NTESTATA and the send number are concatenated as bare numbers.
        Rs.Open("SELECT * FROM T_DatiGenerali WHERE PROGRESSIVOINVIO=" & Nrprogressivo & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' ORDER BY NTESTATA", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
        ' Each document row produces exactly one FatturaElettronicaBody. With no matching rows,
        ' nothing is appended under NodoPadre and the method just closes Rs.
        Do While Not Rs.EOF

            ' Reset for each document so a stamp number on one row does not add the stamp
            ' description to the causals of the next document.
            ConBollovirtuale = False

            ' CreateNode with an empty namespace URI creates an element without a namespace, the
            ' same as the CreateElement calls used elsewhere in this method.
            NODOPRINCIPALE = docXMLFatture.CreateNode("element", "FatturaElettronicaBody", "")
            ' The body is attached to NodoPadre before it is filled. Bodies therefore appear in
            ' NTESTATA order, and a failure part-way leaves the partial body in the tree.
            NodoPadre.AppendChild(NODOPRINCIPALE)

            ' DatiGenerali is the parent of DatiGeneraliDocumento and of the order, contract, SAL,
            ' DDT, transport and main-invoice blocks added later on AppoggioNodo.
            AppoggioNodo = docXMLFatture.CreateNode("element", "DatiGenerali", "")
            ' DatiGenerali is the first child of the body on both paths.
            NODOPRINCIPALE.AppendChild(AppoggioNodo)

            ' DatiGeneraliDocumento is attached before its children are built, so every later
            ' AppendChild on NODOAppoggio adds to the end of it.
            NODOAppoggio = docXMLFatture.CreateElement("DatiGeneraliDocumento")
            AppoggioNodo.AppendChild(NODOAppoggio)

            Elemento1 = docXMLFatture.CreateElement("TipoDocumento")
            ' Every element in this method follows this same pattern. The element is created and
            ' appended whatever the value, and only its text depends on the field not being null,
            ' so a null column yields an empty element rather than a missing one.
            If Not IsDBNull(Rs.Fields("TIPODOC").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("TIPODOC").Value, False)
            NODOAppoggio.AppendChild(Elemento1)

            Elemento1 = docXMLFatture.CreateElement("Divisa")
            ' Divisa is copied as stored after character filtering. No default currency is
            ' applied.
            If Not IsDBNull(Rs.Fields("DIVISA").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("DIVISA").Value, False)
            NODOAppoggio.AppendChild(Elemento1)

            ' FormattaData with False gives a date without time, and with True it gives the
            ' date-time form used for transport pickup and delivery.
            Elemento1 = docXMLFatture.CreateElement("Data")
            ' The document date is formatted as a date only.
            If Not IsDBNull(Rs.Fields("DATA").Value) Then Elemento1.InnerText = FormattaData(Rs.Fields("DATA").Value, False)
            NODOAppoggio.AppendChild(Elemento1)

            Elemento1 = docXMLFatture.CreateElement("Numero")
            ' Numero is written as filtered text, not number-formatted. Any leading zeros or
            ' separators in the stored value go through ControlloCaratteri unchanged by
            ' FormattaNr.
            If Not IsDBNull(Rs.Fields("Numero").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("Numero").Value, False)
            NODOAppoggio.AppendChild(Elemento1)

            ' TD07, TD08 and TD09 take the simplified path. It has no withholding, stamp, fund,
            ' discount, linked-document, SAL, DDT, transport or main-invoice blocks, builds
            ' DatiBeniServizi from summary rows, and writes no vehicle or payment data. Every
            ' other type takes the full path.
            FatturaTD7 = False
            ' The test uses the raw TIPODOC field, not the filtered text written into
            ' TipoDocumento. The stored value must equal one of these three codes exactly for the
            ' simplified path to be taken.
            Select Case Rs.Fields("TIPODOC").Value
                Case "TD07", "TD08", "TD09"
                    FatturaTD7 = True
            End Select

            ' From here to the Else, everything belongs to the full path. All of these elements
            ' are appended to either NODOAppoggio or AppoggioNodo.
            If FatturaTD7 = False Then


                ' DatiRitenuta is appended for every full-path document, with empty children when
                ' the fields are null.
                RepartoDatiRitenuta = docXMLFatture.CreateNode("element", "DatiRitenuta", "")
                ' DatiRitenuta is placed directly after Numero inside DatiGeneraliDocumento, which
                ' puts it ahead of DatiBollo and the fund blocks.
                NODOAppoggio.AppendChild(RepartoDatiRitenuta)

                Elemento1 = docXMLFatture.CreateElement("TipoRitenuta")
                ' TipoRitenuta is filtered text, while the two numeric siblings below go through
                ' FormattaNr first.
                If Not IsDBNull(Rs.Fields("TipoRitenuta").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("TipoRitenuta").Value, False)
                RepartoDatiRitenuta.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("ImportoRitenuta")
                ' The amount is number-formatted first and then character-filtered.
                If Not IsDBNull(Rs.Fields("ImportoRitenuta").Value) Then Elemento1.InnerText = ControlloCaratteri(FormattaNr(Rs.Fields("ImportoRitenuta").Value, False), False)
                RepartoDatiRitenuta.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("AliquotaRitenuta")
                ' The rate is handled like the amount: FormattaNr with False first, then
                ' ControlloCaratteri.
                If Not IsDBNull(Rs.Fields("AliquotaRitenuta").Value) Then Elemento1.InnerText = ControlloCaratteri(FormattaNr(Rs.Fields("AliquotaRitenuta").Value, False), False)
                RepartoDatiRitenuta.AppendChild(Elemento1)

        '        <CausalePagamento>A</CausalePagamento>
                Elemento1 = docXMLFatture.CreateElement("CausalePagamento")
                ' The element is always appended, and it stays empty when the field is null or
                ' blank. Only the first character of the filtered value is kept, so a
                ' two-character value is cut to its first character.
                Elemento1.InnerText = ""
                ' Both checks are needed. A null field fails the first check, and an empty string
                ' fails the second, so Mid never runs on an empty value.
                If Not IsDBNull(Rs.Fields("CausalePagamento").Value) Then
                    If Len(Rs.Fields("CausalePagamento").Value) > 0 Then
                        Elemento1.InnerText = Mid(ControlloCaratteri(Rs.Fields("CausalePagamento").Value, False), 1, 1)
                    End If
                End If
                RepartoDatiRitenuta.AppendChild(Elemento1)

                ' DatiBollo follows DatiRitenuta and is appended for every full-path document. A
                ' document without a stamp still gets an empty BolloVirtuale and an ImportoBollo
                ' that is filled only from IMPORTOBOLLO.
                RepartoDatiBolloElettronico = docXMLFatture.CreateNode("element", "DatiBollo", "")
                NODOAppoggio.AppendChild(RepartoDatiBolloElettronico)

                'elemento nuovo aggiunto
                Elemento1 = docXMLFatture.CreateElement("BolloVirtuale")
                ' "SI" is written only when NUMEROBOLLO holds text, and that same test flags the
                ' document for the stamp description causal further down. DatiBollo is appended
                ' even when there is no stamp.
                Elemento1.InnerText = ""
                ' The flag set here is read at the causal block further down. That is why the
                ' stamp section must stay ahead of the causal section.
                If Not IsDBNull(Rs.Fields("NUMEROBOLLO").Value) Then
                    If Len(Rs.Fields("NUMEROBOLLO").Value) > 0 Then
                        Elemento1.InnerText = "SI"
                        ConBollovirtuale = True
                    End If
                End If
                RepartoDatiBolloElettronico.AppendChild(Elemento1)



                Elemento1 = docXMLFatture.CreateElement("ImportoBollo")
                ' ImportoBollo is formatted by FormattaNr but not passed through
                ' ControlloCaratteri, unlike ImportoRitenuta above.
                If Not IsDBNull(Rs.Fields("IMPORTOBOLLO").Value) Then Elemento1.InnerText = FormattaNr(Rs.Fields("IMPORTOBOLLO").Value, False)
                RepartoDatiBolloElettronico.AppendChild(Elemento1)


                '*********************************************************************************

                '<DatiCassaPrevidenziale>
                '    <TipoCassa>TC01</TipoCassa>
                '    <AlCassa>1.00</AlCassa>
                '    <ImportoContributoCassa>207.32</ImportoContributoCassa>
                '    <ImponibileCassa>7000.00</ImponibileCassa>
                '    <AliquotaIVA>22.00</AliquotaIVA>
                '    <Ritenuta>SI</Ritenuta>
                '    <Natura>N2.2</Natura>
                '    <RiferimentoAmministrazione>12345</RiferimentoAmministrazione>
                '</DatiCassaPrevidenziale>

                rX = New Recordset
                ' One DatiCassaPrevidenziale per fund row, written after DatiBollo. There is no
                ' ORDER BY, so row order is the provider's.
                rX.Open("SELECT * FROM R_CASSA_PREVIDENZIALE WHERE NTESTATA=" & Rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' With no fund rows, no DatiCassaPrevidenziale is written at all. This differs
                ' from DatiRitenuta and DatiBollo, which are always present on the full path.
                Do While Not rX.EOF

                    ' Each fund block is appended to DatiGeneraliDocumento, so all of them sit
                    ' between DatiBollo and the document-level discounts.
                    RepartoRitCassaPrev = docXMLFatture.CreateNode("element", "DatiCassaPrevidenziale", "")
                    NODOAppoggio.AppendChild(RepartoRitCassaPrev)

                    Elemento1 = docXMLFatture.CreateElement("TipoCassa")
                    If Not IsDBNull(rX.Fields("TIPOCASSA").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("TIPOCASSA").Value, False)
                    RepartoRitCassaPrev.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("AlCassa")
                    ' AlCassa is filled from the ALIQUOTA column. The fund's VAT rate comes from
                    ' ALIQUOTAIVA below.
                    If Not IsDBNull(rX.Fields("ALIQUOTA").Value) Then Elemento1.InnerText = FormattaNr(rX.Fields("ALIQUOTA").Value, False)
                    RepartoRitCassaPrev.AppendChild(Elemento1)

                    '               <ImportoContributoCassa>207.32</ImportoContributoCassa>
                    Elemento1 = docXMLFatture.CreateElement("ImportoContributoCassa")
                    ' Contribution amount, taxable base and VAT rate are all formatted with
                    ' FormattaNr and False and are not character-filtered.
                    If Not IsDBNull(rX.Fields("IMPORTOCASSA").Value) Then Elemento1.InnerText = FormattaNr(rX.Fields("IMPORTOCASSA").Value, False)
                    RepartoRitCassaPrev.AppendChild(Elemento1)

                   '               <ImponibileCassa>7000.00</ImponibileCassa>
                    Elemento1 = docXMLFatture.CreateElement("ImponibileCassa")
                    If Not IsDBNull(rX.Fields("IMPONIBILECASSA").Value) Then Elemento1.InnerText = FormattaNr(rX.Fields("IMPONIBILECASSA").Value, False)
                    RepartoRitCassaPrev.AppendChild(Elemento1)

                   '               <AliquotaIVA>22.00</AliquotaIVA>
                    Elemento1 = docXMLFatture.CreateElement("AliquotaIVA")
                    If Not IsDBNull(rX.Fields("ALIQUOTAIVA").Value) Then Elemento1.InnerText = FormattaNr(rX.Fields("ALIQUOTAIVA").Value, False)
                    RepartoRitCassaPrev.AppendChild(Elemento1)

                    '               <Ritenuta>SI</Ritenuta>
                    Elemento1 = docXMLFatture.CreateElement("Ritenuta")
                    Elemento1.InnerText = ""
                    If Not IsDBNull(rX.Fields("RITENUTA").Value) Then
                        ' Only the exact value "-1" yields "SI". Any other value, null included,
                        ' leaves Ritenuta empty but still appended.
                        If rX.Fields("RITENUTA").Value = "-1" Then
                            Elemento1.InnerText = "SI"
                        End If
                    End If
                    RepartoRitCassaPrev.AppendChild(Elemento1)

                    '               <Natura>N2.2</Natura>
                    Elemento1 = docXMLFatture.CreateElement("Natura")
                    ' Natura and RiferimentoAmministrazione are copied as filtered text. Each is
                    ' written as an empty element when the column is null.
                    If Not IsDBNull(rX.Fields("Natura").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("Natura").Value, False)
                    RepartoRitCassaPrev.AppendChild(Elemento1)

                    '                <RiferimentoAmministrazione>12345</RiferimentoAmministrazione>
                    Elemento1 = docXMLFatture.CreateElement("RiferimentoAmministrazione")
                    If Not IsDBNull(rX.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("RIFERIMENTOAMMINISTRAZIONE").Value, False)
                    RepartoRitCassaPrev.AppendChild(Elemento1)

                    ' The cursor advances only after all eight children of the current fund block
                    ' have been appended.
                    rX.MoveNext()
                Loop
                ' Each section closes its recordset and sets the variable to Nothing. The next
                ' section then starts from a fresh Recordset, and Finally only ever sees the one
                ' currently in use.
                rX.Close()
                rX = Nothing

                '**************************************************************************
        '           <ScontoMaggiorazione>
        '                <Tipo>SC</Tipo>
        '                <Percentuale>5.00</Percentuale>
        '                <Importo>15.00</Importo>
        '            </ScontoMaggiorazione>

                rX = New Recordset
                ' Document-level discounts follow the fund blocks and precede
                ' ImportoTotaleDocumento. Unlike line discounts, Percentuale and Importo are both
                ' always written here.
                rX.Open("SELECT * FROM R_SCONTI WHERE NTESTATA=" & Rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' Each R_SCONTI row adds one ScontoMaggiorazione directly under
                ' DatiGeneraliDocumento. With no rows, nothing is written here.
                Do While Not rX.EOF
                    RepartoScontoMaggiorazione = docXMLFatture.CreateNode("element", "ScontoMaggiorazione", "")
                    NODOAppoggio.AppendChild(RepartoScontoMaggiorazione)

                    Elemento1 = docXMLFatture.CreateElement("Tipo")
                    ' The discount type comes from TIPOSCONTO as filtered text. No check ties it
                    ' to the sign of the amount.
                    If Not IsDBNull(rX.Fields("TIPOSCONTO").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("TIPOSCONTO").Value, False)
                    RepartoScontoMaggiorazione.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Percentuale")
                    If Not IsDBNull(rX.Fields("PERCENTUALESCONTO").Value) Then Elemento1.InnerText = FormattaNr(rX.Fields("PERCENTUALESCONTO").Value, False)
                    RepartoScontoMaggiorazione.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Importo")
                    If Not IsDBNull(rX.Fields("IMPORTOSCONTO").Value) Then Elemento1.InnerText = FormattaNr(rX.Fields("IMPORTOSCONTO").Value, False)
                    RepartoScontoMaggiorazione.AppendChild(Elemento1)
                    rX.MoveNext()
                Loop
                rX.Close()
                rX = Nothing



        '            <ImportoTotaleDocumento>18326.00</ImportoTotaleDocumento>
                Elemento1 = docXMLFatture.CreateElement("ImportoTotaleDocumento")
                ' The document total is taken from the stored header value. It is not computed
                ' from the lines or summaries built later in this method.
                If Not IsDBNull(Rs.Fields("IMPORTOTOTALEDOCUMENTO").Value) Then Elemento1.InnerText = FormattaNr(Rs.Fields("IMPORTOTOTALEDOCUMENTO").Value, False)
                NODOAppoggio.AppendChild(Elemento1)

        '        <Causale1>LEGGE 190/2014 SOGGETTA A SPLIT PAYMNENT
                Elemento1 = docXMLFatture.CreateElement("Arrotondamento")
                ' Arrotondamento is appended after the total and before the first Causale. It is
                ' written as an empty element when the column is null.
                If Not IsDBNull(Rs.Fields("Arrotondamento").Value) Then Elemento1.InnerText = FormattaNr(Rs.Fields("Arrotondamento").Value, False)
                NODOAppoggio.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Causale")
                ' This is the first of the Causale elements, ten of which are always written. The
                ' header fields Causale and Causale1 through Causale9 each give one, and the stamp
                ' description can add an eleventh right after this one.
                If Not IsDBNull(Rs.Fields("Causale").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("Causale").Value, False)
                NODOAppoggio.AppendChild(Elemento1)

                '**************************************************************************************
                'Richiesta per aggiungere la descrizione della marca da bollo

                If Len(DescBolloVirtuale) > 0 Then
                    ' Example: with a company description stored and NUMEROBOLLO holding text, the
                    ' extra Causale lands between the Causale field and Causale1. With either part
                    ' missing, the sequence goes straight from Causale to Causale1.
                    If ConBollovirtuale = True Then
                        Elemento1 = docXMLFatture.CreateElement("Causale")
                        ' The description is passed through ControlloCaratteri each time it is
                        ' written. The stored company value itself is not changed.
                        Elemento1.InnerText = ControlloCaratteri(DescBolloVirtuale, False)
                        NODOAppoggio.AppendChild(Elemento1)
                    End If
                End If


                '**************************************************************************************

                Elemento1 = docXMLFatture.CreateElement("Causale")
                ' Causale1 through Causale9 are each appended even when null, so a header with
                ' only Causale set still produces nine empty Causale elements after it.
                If Not IsDBNull(Rs.Fields("Causale1").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("Causale1").Value, False)
                NODOAppoggio.AppendChild(Elemento1)

        '        <Causale2>RIFERIMENTO CONTRATTO 24 DEL 12/10/2015</Causale2>
                Elemento1 = docXMLFatture.CreateElement("Causale")
                If Not IsDBNull(Rs.Fields("Causale2").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("Causale2").Value, False)
                NODOAppoggio.AppendChild(Elemento1)

        '        <Causale3>CON INDICAZIONE DELLA CONVENZIONE ED IL RIFERIMENTO</Causale3>
                Elemento1 = docXMLFatture.CreateElement("Causale")
                If Not IsDBNull(Rs.Fields("Causale3").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("Causale3").Value, False)
                NODOAppoggio.AppendChild(Elemento1)


                Elemento1 = docXMLFatture.CreateElement("Causale")
                If Not IsDBNull(Rs.Fields("Causale4").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("Causale4").Value, False)
                NODOAppoggio.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Causale")
                If Not IsDBNull(Rs.Fields("Causale5").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("Causale5").Value, False)
                NODOAppoggio.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Causale")
                If Not IsDBNull(Rs.Fields("Causale6").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("Causale6").Value, False)
                NODOAppoggio.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Causale")
                If Not IsDBNull(Rs.Fields("Causale7").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("Causale7").Value, False)
                NODOAppoggio.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Causale")
                If Not IsDBNull(Rs.Fields("Causale8").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("Causale8").Value, False)
                NODOAppoggio.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Causale")
                If Not IsDBNull(Rs.Fields("Causale9").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("Causale9").Value, False)
                NODOAppoggio.AppendChild(Elemento1)

                ' Art73 is the last child of DatiGeneraliDocumento.
                Elemento1 = docXMLFatture.CreateElement("Art73")
                ' Art73 is appended as filtered text, or empty when null.
                If Not IsDBNull(Rs.Fields("Art73").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("Art73").Value, False)
                NODOAppoggio.AppendChild(Elemento1)

                '********************************************************************************************
                '<DatiOrdineAcquisto> RICHIESTA ANOMALIA "ISTR10.11.2016.04 PARE CHE NUOVI CAMPI NON VENGANO PASSATI"
        '                <RiferimentoNumeroLinea>1</RiferimentoNumeroLinea>
        '                <IdDocumento>4500004249</IdDocumento>
        '                <Data>2017-01-01</Data>
        '                <NumItem>0001</NumItem>
        '                <CodiceCommessaConvenzione>CODICE CONVENZIONE</CodiceCommessaConvenzione>
        '                <CodiceCUP>TE1430760F3B</CodiceCUP>
        '                <CodiceCIG>R20020470L</CodiceCIG>
                rX = New Recordset
                ' Order references are siblings of DatiGeneraliDocumento under DatiGenerali, not
                ' its children.
                rX.Open("SELECT * FROM R_ORDINI WHERE NTESTATA=" & Rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' Each order row becomes one DatiOrdineAcquisto under DatiGenerali. With no rows,
                ' the section adds nothing.
                Do While Not rX.EOF

                    DatiOrdineAcquisto = docXMLFatture.CreateNode("element", "DatiOrdineAcquisto", "")
                    ' Appending to AppoggioNodo rather than NODOAppoggio places the order
                    ' references after DatiGeneraliDocumento has been closed off.
                    AppoggioNodo.AppendChild(DatiOrdineAcquisto)

                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                    ' The line reference is copied as filtered text. It is not checked against the
                    ' NumeroLinea values written later in DettaglioLinee.
                    If Not IsDBNull(rX.Fields("RIFERIMENTONUMEROLINEA").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("RIFERIMENTONUMEROLINEA").Value, False)
                    DatiOrdineAcquisto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("IdDocumento")
                    If Not IsDBNull(rX.Fields("NUMEROORDINE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NUMEROORDINE").Value, False)
                    DatiOrdineAcquisto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Data")
                    ' The order date is formatted as a date only, the same as every other Data in
                    ' these reference blocks.
                    If Not IsDBNull(rX.Fields("DataOrdine").Value) Then Elemento1.InnerText = FormattaData(rX.Fields("DataOrdine").Value, False)
                    DatiOrdineAcquisto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("NumItem")
                    ' NUMITEM is copied as stored, while the same field in the blocks below passes
                    ' through ControlloCaratteri.
                    If Not IsDBNull(rX.Fields("NUMITEM").Value) Then Elemento1.InnerText = rX.Fields("NUMITEM").Value
                    DatiOrdineAcquisto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione")
                    If Not IsDBNull(rX.Fields("CODICECOMMESSACONVENZIONE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CODICECOMMESSACONVENZIONE").Value, False)
                    DatiOrdineAcquisto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceCUP")
                    If Not IsDBNull(rX.Fields("CodiceCUP").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CodiceCUP").Value, False)
                    DatiOrdineAcquisto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceCIG")
                    If Not IsDBNull(rX.Fields("CodiceCIG").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CodiceCIG").Value, False)
                    DatiOrdineAcquisto.AppendChild(Elemento1)

                    rX.MoveNext()
                Loop
                rX.Close()
                rX = Nothing

              '********************************************************************
                rX = New Recordset
                ' Contracts, conventions, receipts and linked invoices read the same columns as
                ' orders, NUMEROORDINE and DataOrdine, into IdDocumento and Data.
                rX.Open("SELECT * FROM R_CONTRATTI WHERE NTESTATA=" & Rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' The contract block repeats the order block's seven children in the same order,
                ' using the same column names in R_CONTRATTI.
                Do While Not rX.EOF
        '                <RiferimentoNumeroLinea>1</RiferimentoNumeroLinea>
        '                <IdDocumento>4500004249</IdDocumento>
        '                <Data>2017-01-01</Data>
        '                <NumItem>0001</NumItem>
        '                <CodiceCommessaConvenzione>CODICE CONVENZIONE</CodiceCommessaConvenzione>
        '                <CodiceCUP>TE1430760F3B</CodiceCUP>
        '                <CodiceCIG>R20020470L</CodiceCIG>

                    DatiContratto = docXMLFatture.CreateNode("element", "DatiContratto", "")
                    ' Contracts follow all order references because this section runs after the
                    ' order recordset has been closed.
                    AppoggioNodo.AppendChild(DatiContratto)

                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                    If Not IsDBNull(rX.Fields("RIFERIMENTONUMEROLINEA").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("RIFERIMENTONUMEROLINEA").Value, False)
                    DatiContratto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("IdDocumento")
                    If Not IsDBNull(rX.Fields("NUMEROORDINE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NUMEROORDINE").Value, False)
                    DatiContratto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Data")
                    If Not IsDBNull(rX.Fields("DataOrdine").Value) Then Elemento1.InnerText = FormattaData(rX.Fields("DataOrdine").Value, False)
                    DatiContratto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("NumItem")
                    If Not IsDBNull(rX.Fields("NUMITEM").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NUMITEM").Value, False)
                    DatiContratto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione")
                    If Not IsDBNull(rX.Fields("CODICECOMMESSACONVENZIONE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CODICECOMMESSACONVENZIONE").Value, False)
                    DatiContratto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceCUP")
                    If Not IsDBNull(rX.Fields("CodiceCUP").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CodiceCUP").Value, False)
                    DatiContratto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceCIG")
                    If Not IsDBNull(rX.Fields("CodiceCIG").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CodiceCIG").Value, False)
                    DatiContratto.AppendChild(Elemento1)
                    rX.MoveNext()
                Loop
                rX.Close()
                rX = Nothing

        '                <RiferimentoNumeroLinea>1</RiferimentoNumeroLinea>
        '                <IdDocumento>4500004249</IdDocumento>
        '                <Data>2017-01-01</Data>
        '                <NumItem>0001</NumItem>
        '                <CodiceCommessaConvenzione>CODICE CONVENZIONE</CodiceCommessaConvenzione>
        '                <CodiceCUP>TE1430760F3B</CodiceCUP>
        '                <CodiceCIG>R20020470L</CodiceCIG>


                rX = New Recordset
                rX.Open("SELECT * FROM R_Convenzioni WHERE NTESTATA=" & Rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' Conventions follow contracts under DatiGenerali, with the same seven children.
                Do While Not rX.EOF
                    DatiConvenzione = docXMLFatture.CreateNode("element", "DatiConvenzione", "")
                    AppoggioNodo.AppendChild(DatiConvenzione)

                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                    If Not IsDBNull(rX.Fields("RIFERIMENTONUMEROLINEA").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("RIFERIMENTONUMEROLINEA").Value, False)
                    DatiConvenzione.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("IdDocumento")
                    If Not IsDBNull(rX.Fields("NUMEROORDINE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NUMEROORDINE").Value, False)
                    DatiConvenzione.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Data")
                    If Not IsDBNull(rX.Fields("DataOrdine").Value) Then Elemento1.InnerText = FormattaData(rX.Fields("DataOrdine").Value, False)
                    DatiConvenzione.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("NumItem")
                    If Not IsDBNull(rX.Fields("NUMITEM").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NUMITEM").Value, False)
                    DatiConvenzione.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione")
                    If Not IsDBNull(rX.Fields("CODICECOMMESSACONVENZIONE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CODICECOMMESSACONVENZIONE").Value, False)
                    DatiConvenzione.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceCUP")
                    If Not IsDBNull(rX.Fields("CodiceCUP").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CodiceCUP").Value, False)
                    DatiConvenzione.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceCIG")
                    If Not IsDBNull(rX.Fields("CodiceCIG").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CodiceCIG").Value, False)
                    DatiConvenzione.AppendChild(Elemento1)
                    rX.MoveNext()
                Loop
                rX.Close()
                rX = Nothing



        '                                <RiferimentoNumeroLinea>1</RiferimentoNumeroLinea>
        '                <IdDocumento>4500004249</IdDocumento>
        '                <Data>2017-01-01</Data>
        '                <NumItem>0001</NumItem>
        '                <CodiceCommessaConvenzione>CODICE CONVENZIONE</CodiceCommessaConvenzione>
        '                <CodiceCUP>TE1430760F3B</CodiceCUP>
        '                <CodiceCIG>R20020470L</CodiceCIG>

                rX = New Recordset
                rX.Open("SELECT * FROM R_Ricezioni WHERE NTESTATA=" & Rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' Receipts follow conventions under DatiGenerali, with the same seven children and
                ' the same source columns.
                Do While Not rX.EOF
                    DatiRicezione = docXMLFatture.CreateNode("element", "DatiRicezione", "")
                    AppoggioNodo.AppendChild(DatiRicezione)

                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                    If Not IsDBNull(rX.Fields("RIFERIMENTONUMEROLINEA").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("RIFERIMENTONUMEROLINEA").Value, False)
                    DatiRicezione.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("IdDocumento")
                    If Not IsDBNull(rX.Fields("NUMEROORDINE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NUMEROORDINE").Value, False)
                    DatiRicezione.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Data")
                    If Not IsDBNull(rX.Fields("DataOrdine").Value) Then Elemento1.InnerText = FormattaData(rX.Fields("DataOrdine").Value, False)
                    DatiRicezione.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("NumItem")
                    If Not IsDBNull(rX.Fields("NUMITEM").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NUMITEM").Value, False)
                    DatiRicezione.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione")
                    If Not IsDBNull(rX.Fields("CODICECOMMESSACONVENZIONE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CODICECOMMESSACONVENZIONE").Value, False)
                    DatiRicezione.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceCUP")
                    If Not IsDBNull(rX.Fields("CodiceCUP").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CodiceCUP").Value, False)
                    DatiRicezione.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceCIG")
                    If Not IsDBNull(rX.Fields("CodiceCIG").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CodiceCIG").Value, False)
                    DatiRicezione.AppendChild(Elemento1)

                    rX.MoveNext()
                Loop
                rX.Close()
                rX = Nothing

        '                <RiferimentoNumeroLinea>1</RiferimentoNumeroLinea>
        '                <IdDocumento>4500004249</IdDocumento>
        '                <Data>2017-01-01</Data>
        '                <NumItem>0001</NumItem>
        '                <CodiceCommessaConvenzione>CODICE CONVENZIONE</CodiceCommessaConvenzione>
        '                <CodiceCUP>TE1430760F3B</CodiceCUP>
        '                <CodiceCIG>R20020470L</CodiceCIG>

                '**************************
                rX = New Recordset
                rX.Open("SELECT * FROM R_Fatturecollegate WHERE NTESTATA=" & Rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' Linked invoices are the last of the five reference sections, placed after
                ' receipts and before the DatiSAL elements.
                Do While Not rX.EOF
                    DatiFattureCollegate = docXMLFatture.CreateNode("element", "DatiFattureCollegate", "")
                    AppoggioNodo.AppendChild(DatiFattureCollegate)

                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                    If Not IsDBNull(rX.Fields("RIFERIMENTONUMEROLINEA").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("RIFERIMENTONUMEROLINEA").Value, False)
                    DatiFattureCollegate.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("IdDocumento")
                    If Not IsDBNull(rX.Fields("NUMEROORDINE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NUMEROORDINE").Value, False)
                    DatiFattureCollegate.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Data")
                    If Not IsDBNull(rX.Fields("DataOrdine").Value) Then Elemento1.InnerText = FormattaData(rX.Fields("DataOrdine").Value, False)
                    DatiFattureCollegate.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("NumItem")
                    If Not IsDBNull(rX.Fields("NUMITEM").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NUMITEM").Value, False)
                    DatiFattureCollegate.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione")
                    If Not IsDBNull(rX.Fields("CODICECOMMESSACONVENZIONE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CODICECOMMESSACONVENZIONE").Value, False)
                    DatiFattureCollegate.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceCUP")
                    If Not IsDBNull(rX.Fields("CodiceCUP").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CodiceCUP").Value, False)
                    DatiFattureCollegate.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceCIG")
                    If Not IsDBNull(rX.Fields("CodiceCIG").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CodiceCIG").Value, False)
                    DatiFattureCollegate.AppendChild(Elemento1)

                    rX.MoveNext()
                Loop
                rX.Close()
                rX = Nothing
        '                            <DatiSAL>
                                        '<RiferimentoFase>1</RiferimentoFase>
        '                            </DatiSAL>
                RepartoDatiSAL = docXMLFatture.CreateNode("element", "DatiSAL", "")
                ' Six DatiSAL elements are always appended on the full path, one per
                ' RIFERIMENTOFASE column. Each gets a RiferimentoFase child only when its column
                ' holds text.
                AppoggioNodo.AppendChild(RepartoDatiSAL)
                ' Example: with RIFERIMENTOFASE1 holding "1" and the other five null, the output
                ' has one DatiSAL with RiferimentoFase 1 followed by five empty DatiSAL elements.
                If Not IsDBNull(Rs.Fields("RIFERIMENTOFASE1").Value) Then
                    If Len(Rs.Fields("RIFERIMENTOFASE1").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                        Elemento1.InnerText = ControlloCaratteri(Rs.Fields("RIFERIMENTOFASE1").Value, False)
                        RepartoDatiSAL.AppendChild(Elemento1)
                    End If
                End If

                RepartoDatiSAL = docXMLFatture.CreateNode("element", "DatiSAL", "")
                ' The variable is reassigned to a new element before each append, so the six
                ' DatiSAL elements are separate siblings rather than one reused node.
                AppoggioNodo.AppendChild(RepartoDatiSAL)
                If Not IsDBNull(Rs.Fields("RIFERIMENTOFASE2").Value) Then
                    If Len(Rs.Fields("RIFERIMENTOFASE2").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                        Elemento1.InnerText = ControlloCaratteri(Rs.Fields("RIFERIMENTOFASE2").Value, False)
                        RepartoDatiSAL.AppendChild(Elemento1)
                    End If
                End If

                RepartoDatiSAL = docXMLFatture.CreateNode("element", "DatiSAL", "")
                AppoggioNodo.AppendChild(RepartoDatiSAL)
                If Not IsDBNull(Rs.Fields("RIFERIMENTOFASE3").Value) Then
                    If Len(Rs.Fields("RIFERIMENTOFASE3").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                        Elemento1.InnerText = ControlloCaratteri(Rs.Fields("RIFERIMENTOFASE3").Value, False)
                        RepartoDatiSAL.AppendChild(Elemento1)
                    End If
                End If

                RepartoDatiSAL = docXMLFatture.CreateNode("element", "DatiSAL", "")
                AppoggioNodo.AppendChild(RepartoDatiSAL)
                If Not IsDBNull(Rs.Fields("RIFERIMENTOFASE4").Value) Then
                    If Len(Rs.Fields("RIFERIMENTOFASE4").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                        Elemento1.InnerText = ControlloCaratteri(Rs.Fields("RIFERIMENTOFASE4").Value, False)
                        RepartoDatiSAL.AppendChild(Elemento1)
                    End If
                End If

                RepartoDatiSAL = docXMLFatture.CreateNode("element", "DatiSAL", "")
                AppoggioNodo.AppendChild(RepartoDatiSAL)
                If Not IsDBNull(Rs.Fields("RIFERIMENTOFASE5").Value) Then
                    If Len(Rs.Fields("RIFERIMENTOFASE5").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                        Elemento1.InnerText = ControlloCaratteri(Rs.Fields("RIFERIMENTOFASE5").Value, False)
                        RepartoDatiSAL.AppendChild(Elemento1)
                    End If
                End If

                RepartoDatiSAL = docXMLFatture.CreateNode("element", "DatiSAL", "")
                AppoggioNodo.AppendChild(RepartoDatiSAL)
                If Not IsDBNull(Rs.Fields("RIFERIMENTOFASE6").Value) Then
                    If Len(Rs.Fields("RIFERIMENTOFASE6").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                        Elemento1.InnerText = ControlloCaratteri(Rs.Fields("RIFERIMENTOFASE6").Value, False)
                        RepartoDatiSAL.AppendChild(Elemento1)
                    End If
                End If

        '                            <DatiDDT>
        '                                <NumeroDDT>1234</NumeroDDT>
        '                                <DataDDT>2015-12-02</DataDDT>
        '                                <RiferimentoNumeroLinea>1</RiferimentoNumeroLinea>
        '                                <RiferimentoNumeroLinea>2</RiferimentoNumeroLinea>
        '                                <RiferimentoNumeroLinea>3</RiferimentoNumeroLinea>
        '                            </DatiDDT>
                '****************************************************************************

                rX = New Recordset
                rX.Open("SELECT * FROM R_DDT WHERE NTESTATA=" & Rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                ' With no DDT rows, no DatiDDT is written. The nested line query therefore runs
                ' once per DDT row.
                Do While Not rX.EOF
                    ' One DatiDDT per DDT row, written after the six DatiSAL elements and before
                    ' DatiTrasporto.
                    RepartoDDT = docXMLFatture.CreateElement("DatiDDT")
                    AppoggioNodo.AppendChild(RepartoDDT)

                    Elemento1 = docXMLFatture.CreateElement("NumeroDDT")
                    ' NumeroDDT is filtered text and DataDDT a date-only value. Both are written
                    ' before any RiferimentoNumeroLinea, which keeps the number and date first
                    ' inside each DatiDDT.
                    If Not IsDBNull(rX.Fields("NumeroDDT").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NumeroDDT").Value, False)
                    RepartoDDT.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("DataDDT")
                    If Not IsDBNull(rX.Fields("DataDDT").Value) Then Elemento1.InnerText = FormattaData(rX.Fields("DataDDT").Value, False)
                    RepartoDDT.AppendChild(Elemento1)

                    ' rT holds the inner query because rX must stay on the current DDT until its
                    ' lines are written.
                    rT = New Recordset
                    ' Line references are filtered by the current DDT's IDDDT as well as by the
                    ' document, so each DatiDDT lists only its own lines, one
                    ' RiferimentoNumeroLinea per row.
                    rT.Open("SELECT * FROM R_LINEADDT WHERE NTESTATA=" & Rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND IDDDT=" & rX.Fields("IDDDT").Value & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    ' A DDT with no matching line rows still gets its DatiDDT, holding just
                    ' NumeroDDT and DataDDT.
                    Do While Not rT.EOF
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                        If Not IsDBNull(rT.Fields("RIFERIMENTONUMEROLINEADDT").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("RIFERIMENTONUMEROLINEADDT").Value, False)
                        RepartoDDT.AppendChild(Elemento1)

                        rT.MoveNext()
                    Loop
                    ' The inner recordset is closed and cleared before rX advances, so the next
                    ' DDT opens a fresh query for its own IDDDT.
                    rT.Close()
                    rT = Nothing

                    rX.MoveNext()
                Loop
                rX.Close()
                rX = Nothing

                '****************************************************************************
                '                        <DatiTrasporto>

                RepartoTrasporto = docXMLFatture.CreateNode("element", "DatiTrasporto", "")
                ' DatiTrasporto is appended once per full-path document even when T_TRASPORTO has
                ' no rows, in which case it stays empty. Each transport row appends its own
                ' carrier, goods and delivery children to this same element.
                AppoggioNodo.AppendChild(RepartoTrasporto)

                '**********************************************************************************
                '                                <DatiAnagraficiVettore>
                '                                    <IdFiscaleIVA>
                '                                        <IdPaese>IT</IdPaese>
                '                                    </IdFiscaleIVA>
                '                                    <Anagrafica>
                '                                    </Anagrafica>
                rX = New Recordset
                rX.Open("SELECT * FROM T_TRASPORTO WHERE NTESTATA=" & Rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not rX.EOF

                    DatiAnagraficiVettore = docXMLFatture.CreateNode("element", "DatiAnagraficiVettore", "")
                    ' The carrier block is appended first inside DatiTrasporto for each row.
                    ' MezzoTrasporto and the fields after it follow on the transport element
                    ' itself.
                    RepartoTrasporto.AppendChild(DatiAnagraficiVettore)

                    '                                        <IdPaese>IT</IdPaese>
                    idfiscaleIVA = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
                    DatiAnagraficiVettore.AppendChild(idfiscaleIVA)

                    Elemento1 = docXMLFatture.CreateElement("IdPaese")
                    ' IdPaese is taken from NAZIONEVETTORE, the carrier's country column.
                    If Not IsDBNull(rX.Fields("NAZIONEVETTORE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NAZIONEVETTORE").Value, False)
                    idfiscaleIVA.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("IdCodice")
                    ' The tax code fallback applies only when the VAT field holds an empty string.
                    ' A null VAT field leaves IdCodice empty even if a tax code is stored.
                    If Not IsDBNull(rX.Fields("PARTITAIVAVETTORE").Value) Then
                        ' The VAT number is used as stored when non-empty. Otherwise the trimmed
                        ' tax code is used, e.g. an empty VAT column with tax code " X1 " gives
                        ' IdCodice "X1" after filtering.
                        If Len(rX.Fields("PARTITAIVAVETTORE").Value) > 0 Then
                            Elemento1.InnerText = ControlloCaratteri(rX.Fields("PARTITAIVAVETTORE").Value, False)
                        Else
                            If Not IsDBNull(rX.Fields("CODICEFISCALEVETTORE").Value) Then Elemento1.InnerText = ControlloCaratteri(Trim(rX.Fields("CODICEFISCALEVETTORE").Value), False)
                        End If
                    End If
                    idfiscaleIVA.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                    ' CodiceFiscale is written independently of IdCodice. A carrier with only a
                    ' tax code therefore has that value in both elements.
                    If Not IsDBNull(rX.Fields("CODICEFISCALEVETTORE").Value) Then Elemento1.InnerText = ControlloCaratteri(Trim(rX.Fields("CODICEFISCALEVETTORE").Value), False)
                    DatiAnagraficiVettore.AppendChild(Elemento1)

                    Anagraficatras = docXMLFatture.CreateNode("element", "Anagrafica", "")
                    DatiAnagraficiVettore.AppendChild(Anagraficatras)

                    Elemento1 = docXMLFatture.CreateElement("Denominazione")
                    ' Denominazione, Nome, Cognome, Titolo and CodEORI are all appended under
                    ' Anagrafica, each empty when its column is null. Nothing here chooses between
                    ' company name and person name.
                    If Not IsDBNull(rX.Fields("RAGIONEOSCIALEVETTORE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("RAGIONEOSCIALEVETTORE").Value, False)
                    Anagraficatras.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Nome")
                    If Not IsDBNull(rX.Fields("NomeVETTORE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NomeVETTORE").Value, False)
                    Anagraficatras.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Cognome")
                    If Not IsDBNull(rX.Fields("CognomeVETTORE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CognomeVETTORE").Value, False)
                    Anagraficatras.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Titolo")
                    If Not IsDBNull(rX.Fields("TitoloVETTORE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("TitoloVETTORE").Value, False)
                    Anagraficatras.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodEORI")
                    If Not IsDBNull(rX.Fields("CodEORIVETTORE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CodEORIVETTORE").Value, False)
                    Anagraficatras.AppendChild(Elemento1)
                    '                                    </Anagrafica>

                    '                                    <NumeroLicenzaGuida>GENERALE</NumeroLicenzaGuida>

                    '                                </DatiAnagraficiVettore>
                    Elemento1 = docXMLFatture.CreateElement("NumeroLicenzaGuida")
                    ' NumeroLicenzaGuida closes the carrier block, after Anagrafica.
                    If Not IsDBNull(rX.Fields("NumeroLicenzaGuida").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NumeroLicenzaGuida").Value, False)
                    DatiAnagraficiVettore.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("MezzoTrasporto")
                    If Not IsDBNull(rX.Fields("MezzoTrasporto").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("MezzoTrasporto").Value, False)
                    ' From here on, the elements go on DatiTrasporto itself rather than on the
                    ' carrier block.
                    RepartoTrasporto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CausaleTrasporto")
                    If Not IsDBNull(rX.Fields("CausaleTrasporto").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CausaleTrasporto").Value, False)
                    RepartoTrasporto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("NumeroColli")
                    If Not IsDBNull(rX.Fields("NumeroColli").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NumeroColli").Value, False)
                    ' NumeroColli is filtered text and is not number-formatted.
                    RepartoTrasporto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Descrizione")
                    If Not IsDBNull(rX.Fields("Descrizione").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("Descrizione").Value, False)
                    RepartoTrasporto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("UnitaMisuraPeso")
                    If Not IsDBNull(rX.Fields("UMP").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("UMP").Value, False)
                    RepartoTrasporto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("PesoLordo")
                    ' The weights are number-formatted with FormattaNr and False and then
                    ' filtered, the same as the withholding amounts.
                    If Not IsDBNull(rX.Fields("PesoLordo").Value) Then Elemento1.InnerText = ControlloCaratteri(FormattaNr(rX.Fields("PesoLordo").Value, False), False)
                    RepartoTrasporto.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("PesoNetto")
                    If Not IsDBNull(rX.Fields("PesoNetto").Value) Then Elemento1.InnerText = ControlloCaratteri(FormattaNr(rX.Fields("PesoNetto").Value, False), False)
                    RepartoTrasporto.AppendChild(Elemento1)


                    Elemento1 = docXMLFatture.CreateElement("DataOraRitiro")
                    ' Date and time are joined with a space and formatted as a date-time (True).
                    ' Only the date column is tested for null.
                    If Not IsDBNull(rX.Fields("DATARITIRO").Value) Then Elemento1.InnerText = FormattaData(rX.Fields("DATARITIRO").Value & " " & rX.Fields("ORARITIRO").Value, True)
                    RepartoTrasporto.AppendChild(Elemento1)

                '            - <DataOraInizioTrasporto>2017-02-20T16:39:53+00:00</DataOraInizioTrasporto>
                '           Data di inizio del trasporto, vale: <xs:pattern value="([0-9]{4})-([0-9]{2})-([0-9]{2})[T]([0-9]{2}):([0-9]{2}):([0-9]{2})(\.[0-9]{2})?([+\-][0-9]{2}:[0-9]{2}|[Z])"/>

                    Elemento1 = docXMLFatture.CreateElement("DataInizioTrasporto")
                    ' Unlike pickup and delivery, the start of transport is formatted as a date
                    ' only.
                    If Not IsDBNull(rX.Fields("DataInizioTrasporto").Value) Then Elemento1.InnerText = FormattaData(rX.Fields("DataInizioTrasporto").Value, False)
                    RepartoTrasporto.AppendChild(Elemento1)


                    Elemento1 = docXMLFatture.CreateElement("TipoResa")
                    If Not IsDBNull(rX.Fields("TipoResa").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("TipoResa").Value, False)
                    RepartoTrasporto.AppendChild(Elemento1)


                    IndirizzoResa = docXMLFatture.CreateNode("element", "IndirizzoResa", "")
                    ' The delivery address is appended between TipoResa and DataOraConsegna, with
                    ' its six children always present.
                    RepartoTrasporto.AppendChild(IndirizzoResa)

                    Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                    If Not IsDBNull(rX.Fields("IndirizzoResa").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("IndirizzoResa").Value, False)
                    IndirizzoResa.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                    If Not IsDBNull(rX.Fields("NumeroCivicoRESA").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NumeroCivicoRESA").Value, False)
                    IndirizzoResa.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CAP")
                    If Not IsDBNull(rX.Fields("CAPRESA").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("CAPRESA").Value, False)
                    IndirizzoResa.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Comune")
                    If Not IsDBNull(rX.Fields("ComuneRESA").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("ComuneRESA").Value, False)
                    IndirizzoResa.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Provincia")
                    ' The province code is upper-cased before filtering.
                    If Not IsDBNull(rX.Fields("ProvinciaRESA").Value) Then Elemento1.InnerText = ControlloCaratteri(UCase(rX.Fields("ProvinciaRESA").Value), False)
                    IndirizzoResa.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Nazione")
                    If Not IsDBNull(rX.Fields("NazioneRESA").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NazioneRESA").Value, False)
                    ' Nazione is copied as filtered text. Unlike Provincia above it, it is not
                    ' upper-cased.
                    IndirizzoResa.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("DataOraConsegna")
                    ' Same date plus time join as the pickup field, and the formatted result is
                    ' also passed through ControlloCaratteri.
                    If Not IsDBNull(rX.Fields("DataConsegna").Value) Then Elemento1.InnerText = ControlloCaratteri(FormattaData(rX.Fields("DataConsegna").Value & " " & rX.Fields("ORAConsegna").Value, True), False)
                    RepartoTrasporto.AppendChild(Elemento1)
                    ' Moving to the next transport row appends another full set of transport
                    ' children to the same DatiTrasporto.
                    rX.MoveNext()
                Loop
                rX.Close()
                rX = Nothing

                '                            <FatturaPrincipale>

        '                                <NumeroFatturaPrincipale>35/2015</NumeroFatturaPrincipale>

        '                                <DataFatturaPrincipale>2014-12-04</DataFatturaPrincipale>

        '                            </FatturaPrincipale>
                FatturaPrincipale = docXMLFatture.CreateElement("FatturaPrincipale")
                ' FatturaPrincipale is the last block under DatiGenerali on the full path. It is
                ' appended even when both of its fields are null.
                AppoggioNodo.AppendChild(FatturaPrincipale)

                Elemento1 = docXMLFatture.CreateElement("NumeroFatturaPrincipale")
                If Not IsDBNull(Rs.Fields("NUMEROFATTURAPRINCIPALE").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("NUMEROFATTURAPRINCIPALE").Value, False)
                FatturaPrincipale.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("DataFatturaPrincipale")
                ' The main invoice date is formatted as a date only.
                If Not IsDBNull(Rs.Fields("DATAFATTURAPRINCIPALE").Value) Then Elemento1.InnerText = FormattaData(Rs.Fields("DATAFATTURAPRINCIPALE").Value, False)
                FatturaPrincipale.AppendChild(Elemento1)

            Else

                ' On the simplified path the corrected-invoice data is read only when NumeroFR
                ' holds text.
                If Not IsDBNull(Rs.Fields("NumeroFR").Value) Then
                    If Len(Rs.Fields("NumeroFR").Value) > 0 Then
                        RepartoDatiAdFattRett = docXMLFatture.CreateElement("DatiFatturaRettificata")
                        ' DatiFatturaRettificata is appended to DatiGenerali, after
                        ' DatiGeneraliDocumento.
                        AppoggioNodo.AppendChild(RepartoDatiAdFattRett)

                        Elemento1 = docXMLFatture.CreateElement("NumeroFR")
                        If Not IsDBNull(Rs.Fields("NumeroFR").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("NumeroFR").Value, False)
                        RepartoDatiAdFattRett.AppendChild(Elemento1)


                        Elemento1 = docXMLFatture.CreateElement("DataFR")
                        ' DataFR is formatted as a date only. ElementiRettificati is copied as
                        ' filtered text.
                        If Not IsDBNull(Rs.Fields("DataFR").Value) Then Elemento1.InnerText = FormattaData(Rs.Fields("DataFR").Value, False)
                        RepartoDatiAdFattRett.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("ElementiRettificati")
                        If Not IsDBNull(Rs.Fields("ElementiRettificati").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("ElementiRettificati").Value, False)
                        RepartoDatiAdFattRett.AppendChild(Elemento1)
                    End If
                End If



            End If


            'FINE TD07




            'inizio sezione Dati_Beni_Servizi se non è la td7 altrimenti si crea il campo DatiRiepilogo

            If FatturaTD7 = True Then

                ' One DatiBeniServizi is written per summary row, in NRIGO order. Each holds
                ' Descrizione, Importo, DatiIVA, Natura and RiferimentoNormativo in place of line
                ' details.
                rT = New Recordset
                ' The simplified path reads the same R_DATIRIEPILOGO rows that the full path uses
                ' for DatiRiepilogo, but turns each into a separate DatiBeniServizi.
                rT.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & Rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'  ORDER BY NRIGO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not rT.EOF
                    '                            <DatiBeniServizi>

                    DatiBeniServizi = docXMLFatture.CreateNode("element", "DatiBeniServizi", "")
                    ' Each DatiBeniServizi is appended directly to the body, so several sibling
                    ' DatiBeniServizi elements follow DatiGenerali, one per summary row.
                    NODOPRINCIPALE.AppendChild(DatiBeniServizi)

                    Elemento1 = docXMLFatture.CreateElement("Descrizione")
                    If Not IsDBNull(rT.Fields("Descrizione").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("Descrizione").Value, False)
                    DatiBeniServizi.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Importo")
                    ' Importo is filled from IMPONIBILEIMPORTO, the same column the full path
                    ' writes as ImponibileImporto.
                    If Not IsDBNull(rT.Fields("IMPONIBILEIMPORTO").Value) Then Elemento1.InnerText = FormattaNr(rT.Fields("IMPONIBILEIMPORTO").Value, False)
                    DatiBeniServizi.AppendChild(Elemento1)

                    ' DatiIVA is filled first and attached after Importo, so it sits between
                    ' Importo and Natura.
                    DatiIVA = docXMLFatture.CreateNode("element", "DatiIVA", "")

                    Elemento1 = docXMLFatture.CreateElement("Imposta")
                    ' Imposta is written as formatted by FormattaNr, and it is the first child of
                    ' DatiIVA.
                    If Not IsDBNull(rT.Fields("Imposta").Value) Then Elemento1.InnerText = FormattaNr(rT.Fields("Imposta").Value, False)
                    DatiIVA.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Aliquota")
                    If Not IsDBNull(rT.Fields("ALIQUOTAIVA").Value) Then Elemento1.InnerText = FormattaNr(rT.Fields("ALIQUOTAIVA").Value, False)
                    ' Aliquota is blanked when the rate formats to zero while Imposta is a
                    ' positive number. Rate 0 with Imposta 22.00 gives an empty Aliquota, and rate
                    ' 0 with Imposta 0 keeps the zero rate. A non-numeric formatted rate is left
                    ' as it is.
                    If Len(Elemento1.InnerText) > 0 Then
                        If IsNumeric(Elemento1.InnerText) Then
                            If CDec(Elemento1.InnerText) = 0 Then
                                If Not IsDBNull(rT.Fields("Imposta").Value) Then
                                    If Len(rT.Fields("Imposta").Value) > 0 Then
                                        If IsNumeric(rT.Fields("Imposta").Value) Then
                                            If CDec(rT.Fields("Imposta").Value) > 0 Then
                                                Elemento1.InnerText = ""
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If


                    ' Aliquota is appended after the blanking check, so it may be an empty
                    ' element. It always follows Imposta inside DatiIVA.
                    DatiIVA.AppendChild(Elemento1)
                    ' DatiIVA is attached only once both of its children are in place.
                    DatiBeniServizi.AppendChild(DatiIVA)

                    Elemento1 = docXMLFatture.CreateElement("Natura")
                    ' Natura and RiferimentoNormativo close each simplified DatiBeniServizi, after
                    ' DatiIVA.
                    If Not IsDBNull(rT.Fields("Natura").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("Natura").Value, False)
                    DatiBeniServizi.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNormativo")
                    If Not IsDBNull(rT.Fields("RiferimentoNormativo").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("RiferimentoNormativo").Value, False)
                    DatiBeniServizi.AppendChild(Elemento1)

                    rT.MoveNext()
                Loop
                ' No DatiVeicoli or DatiPagamento is written on this path. After this point only
                ' attachments are added to the body.
                rT.Close()
                rT = Nothing

                ' Continua la sezione Dati_Beni_Servizi  a questo punto chiuso dell'esterno in accostamento if
            Else
            '***********************************************************************************************
                '                            <DatiBeniServizi>

                DatiBeniServizi = docXMLFatture.CreateNode("element", "DatiBeniServizi", "")
                ' The full path creates a single DatiBeniServizi before reading any lines. With no
                ' line rows it ends up holding only DatiRiepilogo elements.
                NODOPRINCIPALE.AppendChild(DatiBeniServizi)

                rX = New Recordset
                ' Lines come in NRIGO order. NumeroLinea is taken from its own column, so the
                ' written numbering does not depend on the loop count.
                rX.Open("SELECT * FROM R_DatiBeniServizi WHERE NTESTATA=" & Rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' ORDER BY NRIGO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)

                Do While Not rX.EOF
                '                                <DettaglioLinee>

                    DettaglioLinee = docXMLFatture.CreateNode("element", "DettaglioLinee", "")
                    ' Each line becomes one DettaglioLinee, and its children are appended in a
                    ' fixed order ending with AltriDatiGestionali.
                    DatiBeniServizi.AppendChild(DettaglioLinee)

                    Elemento1 = docXMLFatture.CreateElement("NumeroLinea")
                    If Not IsDBNull(rX.Fields("NumeroLinea").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("NumeroLinea").Value, False)
                    DettaglioLinee.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("TipoCessionePrestazione")
                    ' TipoCessionePrestazione is appended for every line, empty when null.
                    If Not IsDBNull(rX.Fields("TIPOCESSIONEPRESTAZIONE").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("TIPOCESSIONEPRESTAZIONE").Value, False)
                    DettaglioLinee.AppendChild(Elemento1)

                    ' rT holds the per-line queries while rX stays on the current line. Article
                    ' codes, line discounts and other management data are tied to the line through
                    ' NRIGOPRINCIPALE equal to the line's NRIGO.
                    rT = New Recordset
                    ' Both NTESTATA and NRIGO come from the current line row, so only codes
                    ' belonging to that line are read.
                    rT.Open("SELECT * FROM R_ArticoliFornitore WHERE NTESTATA=" & rX.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NRIGOPRINCIPALE=" & rX.Fields("NRIGO").Value & " ORDER BY NRIGO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    Do While Not rT.EOF

                        '                                <CodiceArticolo>

                        CodiceArticolo = docXMLFatture.CreateElement("CodiceArticolo")
                        ' Each code row adds one CodiceArticolo holding CodiceTipo then
                        ' CodiceValore. These sit after TipoCessionePrestazione and before
                        ' Descrizione.
                        DettaglioLinee.AppendChild(CodiceArticolo)

        '                                    <CodiceTipo>PR</CodiceTipo>
                        Elemento1 = docXMLFatture.CreateElement("CodiceTipo")
                        If Not IsDBNull(rT.Fields("CodiceTipo").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("CodiceTipo").Value, False)
                        CodiceArticolo.AppendChild(Elemento1)

        '                                    <CodiceValore>12345</CodiceValore>
                        Elemento1 = docXMLFatture.CreateElement("CodiceValore")
                        If Not IsDBNull(rT.Fields("CodiceValore").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("CodiceValore").Value, False)
                        CodiceArticolo.AppendChild(Elemento1)

                        rT.MoveNext()
                    Loop
                    rT.Close()
                    rT = Nothing


                '                                <Descrizione>Descrizione Fornitura</Descrizione>
                    Elemento1 = docXMLFatture.CreateElement("Descrizione")
                    ' Descrizione is written after all article codes, because the code loop
                    ' finishes before this element is created.
                    If Not IsDBNull(rX.Fields("Descrizione").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("Descrizione").Value, False)
                    DettaglioLinee.AppendChild(Elemento1)


                '                                <Quantita>2.00</Quantita>
                    Elemento1 = docXMLFatture.CreateElement("Quantita")
                    ' Quantity passes through FormattaQTAMin2Dec before FormattaNr with True.
                    If Not IsDBNull(rX.Fields("QTA").Value) Then Elemento1.InnerText = FormattaNr(FormattaQTAMin2Dec(rX.Fields("QTA").Value), True)
                    DettaglioLinee.AppendChild(Elemento1)

                '                                <UnitaMisura>TN</UnitaMisura>
                    Elemento1 = docXMLFatture.CreateElement("UnitaMisura")
                    ' UnitaMisura comes from UM as filtered text.
                    If Not IsDBNull(rX.Fields("UM").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("UM").Value, False)
                    DettaglioLinee.AppendChild(Elemento1)

                '                                <DataInizioPeriodo>2015-12-02</DataInizioPeriodo>
                    Elemento1 = docXMLFatture.CreateElement("DataInizioPeriodo")
                    ' The period dates are formatted as date only, and each is empty when its
                    ' column is null.
                    If Not IsDBNull(rX.Fields("DataInizioPeriodo").Value) Then Elemento1.InnerText = FormattaData(rX.Fields("DataInizioPeriodo").Value, False)
                    DettaglioLinee.AppendChild(Elemento1)

        '                                <DataFinePeriodo>2015-12-02</DataFinePeriodo>
                    Elemento1 = docXMLFatture.CreateElement("DataFinePeriodo")
                    If Not IsDBNull(rX.Fields("DataFinePeriodo").Value) Then Elemento1.InnerText = FormattaData(rX.Fields("DataFinePeriodo").Value, False)
                    DettaglioLinee.AppendChild(Elemento1)

        '                                <PrezzoUnitario>1234.5678</PrezzoUnitario>
                    Elemento1 = docXMLFatture.CreateElement("PrezzoUnitario")
                    If Not IsDBNull(rX.Fields("PREZZOUNITARIO").Value) Then
                        ' The stored value is kept as the default. It is replaced only by the
                        ' reformatting branches below.
                        Prezzo_Unitario = rX.Fields("PREZZOUNITARIO").Value
                        ' The check runs on the value's text, so a decimal part is seen only when
                        ' that text uses a comma. Text without a comma is always reformatted to
                        ' two decimals, e.g. 7 becomes 7,00.
                        PosInd = InStr(1, rX.Fields("PREZZOUNITARIO").Value, ",")
                        If PosInd > 0 Then
                            ' Len minus the comma position minus one is one less than the number
                            ' of digits after the comma: "12,5" gives 0, "12,50" gives 1, "12,500"
                            ' gives 2. Only text with three or more decimals passes through
                            ' unchanged. Anything shorter is reformatted to two decimals, e.g.
                            ' "12,5" becomes 12,50.
                            PosInd = Len(rX.Fields("PREZZOUNITARIO").Value) - PosInd - 1
                            If PosInd < 2 Then
                                ' FormatNumber uses the current culture's decimal and grouping
                                ' settings, so the text handed to FormattaNr depends on the
                                ' machine's regional configuration.
                                Prezzo_Unitario = FormatNumber(CDec(rX.Fields("PREZZOUNITARIO").Value), 2)
                            End If
                        Else
                            Prezzo_Unitario = FormatNumber(CDec(rX.Fields("PREZZOUNITARIO").Value), 2)

                        End If
                        ' The chosen text goes through FormattaNr with True, like quantity and
                        ' total price.
                        Elemento1.InnerText = FormattaNr(Prezzo_Unitario, True)
                    End If

                    ' PrezzoUnitario is appended even when the stored price is null, in which case
                    ' it is empty.
                    DettaglioLinee.AppendChild(Elemento1)


                    '*************************************************************************

                    rT = New Recordset
                    ' Line discounts are written after PrezzoUnitario and before PrezzoTotale, one
                    ' ScontoMaggiorazione per row in NRIGO order.
                    rT.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & rX.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NRIGOPRINCIPALE=" & rX.Fields("NRIGO").Value & " ORDER BY NRIGO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    ' A line with no discount rows goes straight from PrezzoUnitario to
                    ' PrezzoTotale.
                    Do While Not rT.EOF

                        ' Reset for every discount row so a percentage on one row does not
                        ' suppress Importo on the next row.
                        BloccoPrezzoTotale = False

        '  <ScontoMaggiorazione>
         '    <Tipo>SC</Tipo>
        '      <Percentuale>5.00</Percentuale>
         '     <Importo>123.46</Importo>
        ' </ScontoMaggiorazione>
                        ScontoMaggiorazione = docXMLFatture.CreateElement("ScontoMaggiorazione")
                        ' Each discount row adds its own ScontoMaggiorazione inside the current
                        ' DettaglioLinee, after PrezzoUnitario.
                        DettaglioLinee.AppendChild(ScontoMaggiorazione)

                        Elemento1 = docXMLFatture.CreateElement("Tipo")
                        ' Tipo is always written first inside the discount, as filtered text or
                        ' empty.
                        If Not IsDBNull(rT.Fields("TIPOSCONTO").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("TIPOSCONTO").Value, False)
                        ScontoMaggiorazione.AppendChild(Elemento1)

                        ' Percentage wins over amount. Percentuale goes out only when it is
                        ' numeric and above zero, and then Importo is skipped. E.g. 5 and 15.00
                        ' gives only Percentuale 5.00, while 0 and 15.00 gives only Importo 15.00.
                        If Not IsDBNull(rT.Fields("PERCENTUALESCONTO").Value) Then
                            If Len(rT.Fields("PERCENTUALESCONTO").Value) > 0 Then
                                If IsNumeric(rT.Fields("PERCENTUALESCONTO").Value) Then
                                    If CDec(rT.Fields("PERCENTUALESCONTO").Value) > 0 Then

                                        Elemento1 = docXMLFatture.CreateElement("Percentuale")
                                        ' The inner null check always passes here because the
                                        ' outer check has already ruled out null.
                                        If Not IsDBNull(rT.Fields("PERCENTUALESCONTO").Value) Then Elemento1.InnerText = FormattaNr(rT.Fields("PERCENTUALESCONTO").Value, False)
                                        ScontoMaggiorazione.AppendChild(Elemento1)

                                        BloccoPrezzoTotale = True
                                    End If
                                End If
                            End If
                        End If
                        If BloccoPrezzoTotale = False Then
                            Elemento1 = docXMLFatture.CreateElement("Importo")
                            ' When no valid positive percentage exists, Importo is written even if
                            ' ImportoSCONTO is null, giving an empty Importo element.
                            If Not IsDBNull(rT.Fields("ImportoSCONTO").Value) Then Elemento1.InnerText = FormattaNr(rT.Fields("ImportoSCONTO").Value, False)
                            ScontoMaggiorazione.AppendChild(Elemento1)
                        End If

                        rT.MoveNext()
                    Loop
                    rT.Close()
                    rT = Nothing

                    '*************************************************************************************************************

                    '  <PrezzoTotale>2469.14</PrezzoTotale>
                    Elemento1 = docXMLFatture.CreateElement("PrezzoTotale")
                    ' PrezzoTotale goes through FormattaPrezzoTotale before FormattaNr with True,
                    ' and it comes after all discounts of the line.
                    If Not IsDBNull(rX.Fields("PREZZOTOTALE").Value) Then Elemento1.InnerText = FormattaNr(FormattaPrezzoTotale(rX.Fields("PREZZOTOTALE").Value), True)
                    ' PrezzoTotale is taken from the stored column and is not recomputed from
                    ' quantity, price or discounts.
                    DettaglioLinee.AppendChild(Elemento1)

                    '                                <AliquotaIVA>8.00</AliquotaIVA>
                    Elemento1 = docXMLFatture.CreateElement("AliquotaIVA")
                    ' The line VAT rate goes through FormattaNr with False, unlike quantity and
                    ' prices, which use True.
                    If Not IsDBNull(rX.Fields("AliquotaIVA").Value) Then Elemento1.InnerText = FormattaNr(rX.Fields("AliquotaIVA").Value, False)
                    DettaglioLinee.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Ritenuta")
                    ' The line Ritenuta is the filtered stored text. It is not mapped the way the
                    ' fund Ritenuta maps "-1" to "SI".
                    If Not IsDBNull(rX.Fields("Ritenuta").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("Ritenuta").Value, False)
                    DettaglioLinee.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Natura")
                    If Not IsDBNull(rX.Fields("Natura").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("Natura").Value, False)
                    DettaglioLinee.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("RiferimentoAmministrazione")
                    ' Natura and RiferimentoAmministrazione are appended for every line, empty
                    ' when null.
                    If Not IsDBNull(rX.Fields("RiferimentoAmministrazione").Value) Then Elemento1.InnerText = ControlloCaratteri(rX.Fields("RiferimentoAmministrazione").Value, False)
                    DettaglioLinee.AppendChild(Elemento1)


                    '               <AltriDatiGestionali>



                    rT = New Recordset
                    ' One AltriDatiGestionali per row in NRIGO order, placed after
                    ' RiferimentoAmministrazione as the last children of the line.
                    rT.Open("SELECT * FROM R_ALTRIDATIGESTIONALI WHERE NTESTATA=" & rX.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NRIGOPRINCIPALE=" & rX.Fields("NRIGO").Value & " ORDER BY NRIGO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                    ' With no management rows, the line ends at RiferimentoAmministrazione.
                    Do While Not rT.EOF
                        AltriDatiGestionali = docXMLFatture.CreateElement("AltriDatiGestionali")
                        DettaglioLinee.AppendChild(AltriDatiGestionali)

                        Elemento1 = docXMLFatture.CreateElement("TipoDato")
                        ' TipoDato and RiferimentoTesto are filtered text, and each is appended
                        ' even when null.
                        If Not IsDBNull(rT.Fields("TIPODATO").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("TIPODATO").Value, False)
                        AltriDatiGestionali.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("RiferimentoTesto")
                        If Not IsDBNull(rT.Fields("RiferimentoTesto").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("RiferimentoTesto").Value, False)
                        AltriDatiGestionali.AppendChild(Elemento1)


                        ' RiferimentoNumero is number-formatted, while RiferimentoTesto is only
                        ' character-filtered.
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoNumero")
                        If Not IsDBNull(rT.Fields("RiferimentoNumero").Value) Then Elemento1.InnerText = FormattaNr(rT.Fields("RiferimentoNumero").Value, False)
                        AltriDatiGestionali.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("RiferimentoData")
                        ' RiferimentoData is formatted as a date only.
                        If Not IsDBNull(rT.Fields("RiferimentoData").Value) Then Elemento1.InnerText = FormattaData(rT.Fields("RiferimentoData").Value, False)
                        AltriDatiGestionali.AppendChild(Elemento1)

                        rT.MoveNext()
                    Loop
                    rT.Close()
                    rT = Nothing

                    '  </AltriDatiGestionali>


                    rX.MoveNext()
                Loop
                ' The line recordset is closed only after every line, with all its nested queries,
                ' has been written.
                rX.Close()
                rX = Nothing


                '**********************************************************************************
                '                                <DatiRiepilogo>
                '                                    <AliquotaIVA>8.00</AliquotaIVA>
                '                                    <Natura>N1</Natura>
                '                                    <SpeseAccessorie>600.00</SpeseAccessorie>
                '                                    <Arrotondamento>.20</Arrotondamento>
                '                                    <ImponibileImporto>16088.20</ImponibileImporto>
                '                                    <Imposta>1287.06</Imposta>
                '                                    <EsigibilitaIVA>I</EsigibilitaIVA>
                '                                    <RiferimentoNormativo>Operazione in regime di inversione contabile</RiferimentoNormativo>
                '                                </DatiRiepilogo>



                rT = New Recordset
                ' These rows are appended to the same DatiBeniServizi after the line loop, so
                ' summary rows always follow every DettaglioLinee.
                rT.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & Rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'  ORDER BY NRIGO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not rT.EOF

                    ' Each summary row becomes one DatiRiepilogo, in NRIGO order.
                    DatiRiepilogo = docXMLFatture.CreateElement("DatiRiepilogo")
                    ' DatiRiepilogo goes into the same DatiBeniServizi as the lines, not into a
                    ' new one.
                    DatiBeniServizi.AppendChild(DatiRiepilogo)

                    Elemento1 = docXMLFatture.CreateElement("AliquotaIVA")
                    ' The summary rate is written as FormattaNr gives it. The zero-rate blanking
                    ' used on the simplified path is not applied here.
                    If Not IsDBNull(rT.Fields("AliquotaIVA").Value) Then Elemento1.InnerText = FormattaNr(rT.Fields("AliquotaIVA").Value, False)
                    DatiRiepilogo.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Natura")
                    If Not IsDBNull(rT.Fields("Natura").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("Natura").Value, False)
                    DatiRiepilogo.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("SpeseAccessorie")
                    If Not IsDBNull(rT.Fields("SpeseAccessorie").Value) Then Elemento1.InnerText = FormattaNr(rT.Fields("SpeseAccessorie").Value, False)
                    DatiRiepilogo.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Arrotondamento")
                    If Not IsDBNull(rT.Fields("Arrotondamento").Value) Then Elemento1.InnerText = FormattaNr(rT.Fields("Arrotondamento").Value, False)
                    DatiRiepilogo.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("ImponibileImporto")
                    ' ImponibileImporto and Imposta are stored totals read from R_DATIRIEPILOGO.
                    ' They are not summed from the lines above.
                    If Not IsDBNull(rT.Fields("IMPONIBILEIMPORTO").Value) Then Elemento1.InnerText = FormattaNr(rT.Fields("IMPONIBILEIMPORTO").Value, False)
                    DatiRiepilogo.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Imposta")
                    If Not IsDBNull(rT.Fields("Imposta").Value) Then Elemento1.InnerText = FormattaNr(rT.Fields("Imposta").Value, False)
                    DatiRiepilogo.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("EsigibilitaIVA")
                    ' EsigibilitaIVA and RiferimentoNormativo close each DatiRiepilogo as filtered
                    ' text.
                    If Not IsDBNull(rT.Fields("EsigibilitaIVA").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("EsigibilitaIVA").Value, False)
                    DatiRiepilogo.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("RiferimentoNormativo")
                    If Not IsDBNull(rT.Fields("RiferimentoNormativo").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("RiferimentoNormativo").Value, False)
                    DatiRiepilogo.AppendChild(Elemento1)

                    rT.MoveNext()
                Loop
                rT.Close()
                rT = Nothing
                '**********************************************************************************

                '                            <DatiVeicoli>
        '                                <Data>2015-12-02</Data>
        '                                <TotalePercorso>km 1234</TotalePercorso>
        '                            </DatiVeicoli>
                'ISTR08.08.2017.03
                DatiVeicoli = docXMLFatture.CreateNode("element", "DatiVeicoli", "")
                ' DatiVeicoli is appended for every full-path document, after DatiBeniServizi and
                ' before payments, even when both vehicle fields are null.
                NODOPRINCIPALE.AppendChild(DatiVeicoli)

                Elemento1 = docXMLFatture.CreateElement("Data")
                ' The vehicle date and distance come from the header row. The distance is copied
                ' as filtered text, not number-formatted.
                If Not IsDBNull(Rs.Fields("veicoloData").Value) Then Elemento1.InnerText = FormattaData(Rs.Fields("veicoloData").Value, False)
                DatiVeicoli.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("TotalePercorso")
                If Not IsDBNull(Rs.Fields("veicoloTotalePercorso").Value) Then Elemento1.InnerText = ControlloCaratteri(Rs.Fields("veicoloTotalePercorso").Value, False)
                DatiVeicoli.AppendChild(Elemento1)


                rT = New Recordset
                ' Every payment row becomes its own DatiPagamento with exactly one
                ' DettaglioPagamento. The ORDER BY is on the filter column, so row order is
                ' whatever the provider returns.
                rT.Open("SELECT * FROM T_DATIPAGAMENTO WHERE NTESTATA=" & Rs.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' ORDER BY NTESTATA", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Do While Not rT.EOF
                    '                            <DatiPagamento>

                    DatiPagamento = docXMLFatture.CreateNode("element", "DatiPagamento", "")
                    ' Each DatiPagamento is appended directly to the body, so several payment rows
                    ' give several sibling DatiPagamento elements.
                    NODOPRINCIPALE.AppendChild(DatiPagamento)



                    ' CondizioniPagamento must come before DettaglioPagamento inside each
                    ' DatiPagamento.
                    Elemento1 = docXMLFatture.CreateElement("CondizioniPagamento")
                    If Not IsDBNull(rT.Fields("CondizioniPagamento").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("CondizioniPagamento").Value, False)
                    DatiPagamento.AppendChild(Elemento1)

        '                                <CondizioniPagamento>TP02</CondizioniPagamento>


                    '<DettaglioPagamento>

                    DettaglioPagamento = docXMLFatture.CreateNode("element", "DettaglioPagamento", "")
                    DatiPagamento.AppendChild(DettaglioPagamento)

                    Elemento1 = docXMLFatture.CreateElement("Beneficiario")
                    ' Beneficiario and ModalitaPagamento are the first two children of
                    ' DettaglioPagamento.
                    If Not IsDBNull(rT.Fields("Beneficiario").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("Beneficiario").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("ModalitaPagamento")
                    If Not IsDBNull(rT.Fields("ModalitaPagamento").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("ModalitaPagamento").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("DataRiferimentoTerminiPagamento")
                    ' The formatted date is also passed through ControlloCaratteri, unlike the
                    ' other payment dates.
                    If Not IsDBNull(rT.Fields("DATARIFPAGAMENTO").Value) Then Elemento1.InnerText = ControlloCaratteri(FormattaData(rT.Fields("DATARIFPAGAMENTO").Value, False), False)
                    DettaglioPagamento.AppendChild(Elemento1)


                    Elemento1 = docXMLFatture.CreateElement("GiorniTerminiPagamento")
                    ' GiorniTerminiPagamento is filtered text and is not number-formatted.
                    If Not IsDBNull(rT.Fields("GGTERMINIPAG").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("GGTERMINIPAG").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("DataScadenzaPagamento")
                    ' The due date is formatted as a date only, without the extra character
                    ' filtering used on the reference date above.
                    If Not IsDBNull(rT.Fields("DATASCADPAGAMENTO").Value) Then Elemento1.InnerText = FormattaData(rT.Fields("DATASCADPAGAMENTO").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

        '                                        <DataRiferimentoTerminiPagamento>2015-12-02</DataRiferimentoTerminiPagamento>


                    Elemento1 = docXMLFatture.CreateElement("ImportoPagamento")
                    ' ImportoPagamento is the stored amount formatted by FormattaNr. It is not
                    ' checked against the document total.
                    If Not IsDBNull(rT.Fields("IMPORTOPAG").Value) Then Elemento1.InnerText = FormattaNr(rT.Fields("IMPORTOPAG").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodUfficioPostale")
                    If Not IsDBNull(rT.Fields("CODUFFPOSTALE").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("CODUFFPOSTALE").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CognomeQuietanzante")
                    If Not IsDBNull(rT.Fields("COGNOMEQ").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("COGNOMEQ").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("NomeQuietanzante")
                    If Not IsDBNull(rT.Fields("NOMEQ").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("NOMEQ").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CFQuietanzante")
                    ' CFQuietanzante is filled from the cfq column as filtered text.
                    If Not IsDBNull(rT.Fields("cfq").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("cfq").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)


                    Elemento1 = docXMLFatture.CreateElement("TitoloQuietanzante")
                    If Not IsDBNull(rT.Fields("TITOLOQ").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("TITOLOQ").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("IstitutoFinanziario")
                    If Not IsDBNull(rT.Fields("ISTITUTOFINANZIARIO").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("ISTITUTOFINANZIARIO").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("IBAN")
                    ' The bank identifiers IBAN, ABI, CAB and BIC are each copied as filtered
                    ' text, in that order.
                    If Not IsDBNull(rT.Fields("IBAN").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("IBAN").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("ABI")
                    If Not IsDBNull(rT.Fields("ABI").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("ABI").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CAB")
                    If Not IsDBNull(rT.Fields("CAB").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("CAB").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("BIC")
                    If Not IsDBNull(rT.Fields("BIC").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("BIC").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("ScontoPagamentoAnticipato")
                    ' The early-payment discount and the late-payment penalty are
                    ' number-formatted. Their limit and start dates are formatted as date only.
                    If Not IsDBNull(rT.Fields("SCONTOPAGAMENTOANTICIPATO").Value) Then Elemento1.InnerText = FormattaNr(rT.Fields("SCONTOPAGAMENTOANTICIPATO").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("DataLimitePagamentoAnticipato")
                    If Not IsDBNull(rT.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value) Then Elemento1.InnerText = FormattaData(rT.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("PenalitaPagamentiRitardati")
                    If Not IsDBNull(rT.Fields("PENALITA").Value) Then Elemento1.InnerText = FormattaNr(rT.Fields("PENALITA").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("DataDecorrenzaPenale")
                    If Not IsDBNull(rT.Fields("DataDecorrenzaPenale").Value) Then Elemento1.InnerText = FormattaData(rT.Fields("DataDecorrenzaPenale").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CodicePagamento")
                    ' CodicePagamento is the last child of every DettaglioPagamento.
                    If Not IsDBNull(rT.Fields("CodicePagamento").Value) Then Elemento1.InnerText = ControlloCaratteri(rT.Fields("CodicePagamento").Value, False)
                    DettaglioPagamento.AppendChild(Elemento1)

                    rT.MoveNext()
                Loop
                rT.Close()
                rT = Nothing

            End If


            '               <Allegati>
            rT = New Recordset
            ' Attachments are added on both paths, after payment data on the full path and after
            ' DatiBeniServizi on the simplified one.
            rT.Open("SELECT * FROM ALLEGATIDOC WHERE NTESTATA=" & Rs.Fields("NTESTATA").Value & " ORDER BY NTESTATA", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            Do While Not rT.EOF
                strFormatoAttachment = ""
                ' A row whose file is not found under PathAlllegati is skipped without notice, so
                ' no Allegati element is written for it.
                If System.IO.File.Exists(PathAlllegati & "\" & rT.Fields("NOMEFILE").Value) Then
                    ' GetExtension returns the final extension including its dot. A file without
                    ' an extension gives an empty FormatoAttachment.
                    strFormatoAttachment = System.IO.Path.GetExtension(PathAlllegati & "\" & rT.Fields("NOMEFILE").Value)
                    Allegati = docXMLFatture.CreateNode("element", "Allegati", "")
                    ' Each found file adds its own Allegati as the last children of the body.
                    NODOPRINCIPALE.AppendChild(Allegati)

                    Elemento1 = docXMLFatture.CreateElement("NomeAttachment")
                    ' NomeAttachment is the stored file name without character filtering. Only the
                    ' content element below is built from the file itself.
                    If Not IsDBNull(rT.Fields("NOMEFILE").Value) Then Elemento1.InnerText = rT.Fields("NOMEFILE").Value
                    Allegati.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("FormatoAttachment")
                    ' GetExtension keeps the leading dot, and removing it gives e.g. "pdf" for
                    ' "report.pdf".
                    Elemento1.InnerText = Replace(strFormatoAttachment, ".", "")
                    Allegati.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Attachment")
                    ' The content comes from ConvertiInFormato2045, built on the same full path
                    ' that was checked above.
                    Elemento1.InnerText = ConvertiInFormato2045(PathAlllegati & "\" & rT.Fields("NOMEFILE").Value)
                    Allegati.AppendChild(Elemento1)
                End If

                rT.MoveNext()
            Loop
            ' Attachments are the last section of each body, after which the outer loop moves to
            ' the next document.
            rT.Close()
            rT = Nothing

            ' The next document starts a new body. ConBollovirtuale is reset at the top of the
            ' loop.
            Rs.MoveNext()
        Loop
        ' Rs is closed but left assigned, so the Finally check reads its state, finds it closed,
        ' and skips it.
        Rs.Close()

    Catch ex As Exception
        ' Any failure stops the whole run. Bodies already appended stay under NodoPadre, later
        ' documents are not built, and the message is reported under the name "CreaCorpo".
        GestioneErroreNet(0, ex.Message, "CreaCorpo", False)
    Finally
        ' The State bit test closes only recordsets still open. After a normal run rT and rX are
        ' already Nothing, while after an exception mid-section the one in use, and the outer
        ' document recordset, are closed here.
        If rT IsNot Nothing AndAlso (rT.State And ObjectStateEnum.adStateOpen) <> 0 Then rT.Close()
        If rX IsNot Nothing AndAlso (rX.State And ObjectStateEnum.adStateOpen) <> 0 Then rX.Close()
        If Rs IsNot Nothing AndAlso (Rs.State And ObjectStateEnum.adStateOpen) <> 0 Then Rs.Close()
    End Try

End Sub

End Module
