Imports System.Xml
Partial Module basCreaXMLFile
    ''' <summary>
    ''' Builds one FatturaElettronicaBody under NodoPadre from the T_DatiGenerali row keyed by
    ''' Nrprogressivo, NrTestata and the current company code. Nodes are appended to docXMLFatture
    ''' in the order they are built, so the order of the steps below is the element order of the
    ''' output. NodoPadre, docXMLFatture, Base, CodAnaAzienda and PathAlllegati must be set before
    ''' the call.
    ''' </summary>
    Public Sub CreaCorpo121(ByVal Nrprogressivo As Long, ByVal NrTestata As Long)
        Try
            ' Each Nodo variable holds the parent node being filled at that moment, and several
            ' are reused for unrelated elements. Nodo5 is DatiCassaPrevidenziale and later
            ' DatiBeniServizi. Nodo6 is a header ScontoMaggiorazione and later DatiIVA or
            ' DettaglioLinee. Nodo8 is DatiContratto and later a line ScontoMaggiorazione. Nodo15
            ' is Anagrafica or DatiFatturaRettificata. Nodo20 is DatiDDT and later
            ' DettaglioPagamento. Only Nodo, Nodo1 and Nodo2 keep one meaning for the whole
            ' method: the body, DatiGenerali and DatiGeneraliDocumento.
            Dim Nodo, Nodo1, Nodo2, Nodo3, Nodo4, Nodo5, Nodo6, Nodo6b, Nodo7, Nodo8, Nodo9, Nodo10, Nodo11, Nodo12, Nodo13, Nodo14, Nodo15, Nodo16, Nodo17, Nodo18, Nodo19, Nodo20, Nodo23, NodoPagamento As XmlNode
            ' rst1 first holds the AZIENDE row and then the header row, which stays open to the
            ' end so every section can read its fields. rst0 serves the top-level child-table
            ' loops and the line loop. rst2 serves the inner per-row queries and the summary,
            ' payment and attachment loops. rst0 and rst2 each get a fresh Recordset before every
            ' Open and are closed right after their loop.
            Dim rst0 As New ADODB.Recordset
            Dim rst1 As New ADODB.Recordset
            Dim rst2 As New ADODB.Recordset
            ' imposta carries the unit-price text from PREZZOUNITARIO to FormattaNr. It is used
            ' only in the PrezzoUnitario step of the line loop.
            Dim imposta As String
            ' Posizione first receives the comma position from InStr. It is then overwritten with
            ' the number of characters after the comma minus one. As a Short it takes InStr's
            ' Integer result by implicit narrowing. That narrowing throws, and so reaches the
            ' handler, only for text longer than 32767 characters.
            Dim Posizione As Short
            ' FatturacontRit is set once, right after Numero. It then chooses between the two
            ' layouts twice: once for the content of DatiGenerali and once for the body content
            ' that follows it.
            Dim FatturacontRit As Boolean = False
            ' Nodo8b holds each DatiRiepilogo element of the full layout while its children are
            ' appended.
            Dim Nodo8b As XmlNode
            ' bolloTrovato becomes True when NUMEROBOLLO has text, in the DatiBollo block of
            ' either layout. Its only reader is the stamp-Causale check of the full layout.
            Dim bolloTrovato As Boolean = False
            ' strDescrBollo stays empty when AZIENDE has a null DESCRIZIONEBOLLO. The Len check
            ' before the stamp Causale then skips that element.
            Dim strDescrBollo As String = ""
            ' Single quotes are doubled so the company code can be placed inside the quoted string
            ' literals of the queries below.
            Dim CodAziendaSql As String = Replace(CodAnaAzienda, "'", "''")

            ' Only the first AZIENDE row for the company is read. With no row, reading the field
            ' throws and the handler at the end takes over.
            rst1.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & CodAziendaSql & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If IsDBNull(rst1.Fields("DESCRIZIONEBOLLO").Value) = False Then
                strDescrBollo = rst1.Fields("DESCRIZIONEBOLLO").Value
            End If
            ' AZIENDE is read only for DESCRIZIONEBOLLO. rst1 is closed and replaced with a new
            ' Recordset so the same variable can hold the header row. ADO refuses to Open a
            ' Recordset that is still open, so the Close must come before the next Open.
            rst1.Close()
            rst1 = Nothing
            rst1 = New ADODB.Recordset
            ' Only the first matching header row is used. The NTESTATA of this row equals
            ' NrTestata because of the filter, so later queries can use either value.
            rst1.Open("SELECT * FROM T_DatiGenerali WHERE PROGRESSIVOINVIO=" & CStr(Nrprogressivo) & " AND CODICEAZ='" & CodAziendaSql & "'AND NTESTATA=" & NrTestata & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            ' When no header row matches, nothing is appended and the method only closes rst1.
            If rst1.EOF = False Then
                ' CreateNode with an empty namespace URI yields the same unqualified element as
                ' CreateElement, so the two styles used in this method are interchangeable. The
                ' body is attached to NodoPadre at once, before any of its content exists.
                Nodo = docXMLFatture.CreateNode(XmlNodeType.Element, "FatturaElettronicaBody", "")
                NodoPadre.AppendChild(Nodo)

                ' DatiGenerali receives DatiGeneraliDocumento first. Every later child of
                ' DatiGenerali, in either layout, is appended after it, so DatiGeneraliDocumento
                ' always stays its first child.
                Nodo1 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiGenerali", "")
                Nodo.AppendChild(Nodo1)

                ' Nodo2 stays the target for every element of DatiGeneraliDocumento. That includes
                ' the elements written by the reduced-layout DatiBollo block much later in the
                ' method.
                Nodo2 = docXMLFatture.CreateElement("DatiGeneraliDocumento")
                Nodo1.AppendChild(Nodo2)

                ' Throughout this method, an element is created and appended even when its source
                ' field is null, so a null field yields an empty element rather than a missing
                ' one. Skipping an element needs an explicit length or value check, as done for
                ' DatiSAL or Percentuale.
                Elemento1 = docXMLFatture.CreateElement("TipoDocumento")
                ' Before becoming InnerText, text fields go through ControlloCaratteri, dates
                ' through FormattaData and amounts through FormattaNr. Setting InnerText stores
                ' plain text, so characters such as "<" or "&" are escaped when the document is
                ' written out.
                If IsDBNull(rst1.Fields("TIPODOC").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rst1.Fields("TIPODOC").Value)
                End If
                Nodo2.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Divisa")
                ' Divisa is copied from DIVISA as cleaned text, and no default currency is
                ' supplied when the field is null.
                If IsDBNull(rst1.Fields("DIVISA").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rst1.Fields("DIVISA").Value)
                End If
                Nodo2.AppendChild(Elemento1)
                ' Data is the only date in DatiGeneraliDocumento and calls FormattaData with one
                ' argument. The transport date-times further down pass True as a second argument.
                Elemento1 = docXMLFatture.CreateElement("Data")
                If IsDBNull(rst1.Fields("DATA").Value) = False Then
                    Elemento1.InnerText = FormattaData(rst1.Fields("DATA").Value)
                End If
                Nodo2.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Numero")
                ' Numero is treated as text through ControlloCaratteri and is not passed to
                ' FormattaNr.
                If IsDBNull(rst1.Fields("Numero").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rst1.Fields("Numero").Value)
                End If
                Nodo2.AppendChild(Elemento1)
                ' TIPODOC values TD07, TD08 and TD09 set FatturacontRit and select the reduced
                ' layout. Every other code, including one not listed here, takes the full layout
                ' in the branch below.
                If rst1.Fields("TIPODOC").Value = "TD07" OrElse rst1.Fields("TIPODOC").Value = "TD08" OrElse rst1.Fields("TIPODOC").Value = "TD09" Then
                    FatturacontRit = True
                End If
                ' In the full layout, DatiGeneraliDocumento holds, in this order: the retentions,
                ' the stamp, the pension funds, the discounts, the total, the rounding, the
                ' causals and Art73. The related documents, DDT, transport and main invoice then
                ' follow under DatiGenerali.
                If FatturacontRit = False Then
                    ' The first DatiRitenuta always comes from the header fields, even when they
                    ' are all null. One more DatiRitenuta follows for each R_DatiRitenuta row.
                    Nodo3 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiRitenuta", "")
                    ' The DatiRitenuta built from the header is appended first. It is therefore
                    ' always the first DatiRitenuta, ahead of any rows from R_DatiRitenuta.
                    Nodo2.AppendChild(Nodo3)
                    Elemento1 = docXMLFatture.CreateElement("TipoRitenuta")
                    If IsDBNull(rst1.Fields("TipoRitenuta").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("TipoRitenuta").Value)
                    Nodo3.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ImportoRitenuta")
                    ' Retention amounts and rates pass through FormattaNr and then through
                    ' ControlloCaratteri. Most other amounts in this method use FormattaNr alone.
                    If IsDBNull(rst1.Fields("ImportoRitenuta").Value) = False Then Elemento1.InnerText = ControlloCaratteri(FormattaNr(rst1.Fields("ImportoRitenuta").Value))
                    Nodo3.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("AliquotaRitenuta")
                    If IsDBNull(rst1.Fields("AliquotaRitenuta").Value) = False Then Elemento1.InnerText = ControlloCaratteri(FormattaNr(rst1.Fields("AliquotaRitenuta").Value))
                    Nodo3.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("CausalePagamento")
                    ' Setting InnerText to "" keeps the element present and empty when the causal
                    ' check below writes nothing.
                    Elemento1.InnerText = ""
                    If IsDBNull(rst1.Fields("CausalePagamento").Value) = False Then
                        If Len(rst1.Fields("CausalePagamento").Value) > 0 Then
                            ' Only the first two characters of the cleaned causal are kept, then
                            ' trimmed. For example, "A - lavoro" gives "A ", which trims to "A".
                            ' Null or empty input leaves the element empty but still present.
                            Elemento1.InnerText = Trim(Mid(ControlloCaratteri(rst1.Fields("CausalePagamento").Value), 1, 2))
                        End If
                    End If
                    Nodo3.AppendChild(Elemento1)

                    ' Each child-table section follows the same pattern: a fresh Recordset, a
                    ' read-only keyset Open, a loop to EOF that appends one element per row, then
                    ' Close and Nothing.
                    rst0 = New ADODB.Recordset
                    ' ORDER BY NRIGO keeps the extra retentions in row order. These rows are
                    ' matched on NTESTATA and company only, not on Nrprogressivo.
                    rst0.Open("SELECT * FROM R_DatiRitenuta WHERE NTESTATA=" & NrTestata & " AND CODICEAZ='" & CodAziendaSql & "' ORDER BY NRIGO", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    ' With no R_DatiRitenuta rows, EOF is True at once and only the header
                    ' DatiRitenuta exists.
                    While rst0.EOF = False
                        Nodo3 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiRitenuta", "")
                        ' Each extra DatiRitenuta is appended to Nodo2 right after the previous
                        ' one, so all DatiRitenuta stay together ahead of DatiBollo.
                        Nodo2.AppendChild(Nodo3)
                        Elemento1 = docXMLFatture.CreateElement("TipoRitenuta")
                        ' ADO looks up field names without regard to case, so TIPORITENUTA finds
                        ' the column whatever case the table uses.
                        If IsDBNull(rst0.Fields("TIPORITENUTA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("TIPORITENUTA").Value)
                        Nodo3.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("ImportoRitenuta")
                        If IsDBNull(rst0.Fields("ImportoRitenuta").Value) = False Then Elemento1.InnerText = ControlloCaratteri(FormattaNr(rst0.Fields("ImportoRitenuta").Value))
                        Nodo3.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("AliquotaRitenuta")
                        If IsDBNull(rst0.Fields("AliquotaRitenuta").Value) = False Then Elemento1.InnerText = ControlloCaratteri(FormattaNr(rst0.Fields("AliquotaRitenuta").Value))
                        Nodo3.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CausalePagamento")
                        Elemento1.InnerText = ""
                        If IsDBNull(rst0.Fields("CausalePagamento").Value) = False Then
                            If Len(rst0.Fields("CausalePagamento").Value) > 0 Then
                                ' Each extra retention's causal gets the same two-character cut
                                ' and trim as the header causal.
                                Elemento1.InnerText = Trim(Mid(ControlloCaratteri(rst0.Fields("CausalePagamento").Value), 1, 2))
                            End If
                        End If
                        Nodo3.AppendChild(Elemento1)

                        ' MoveNext must stay the last step of each loop body. Without it EOF never
                        ' turns True and the loop repeats the same row.
                        rst0.MoveNext()
                    End While
                    rst0.Close()
                    rst0 = Nothing

                    ' In the full layout, DatiBollo comes after every DatiRitenuta and before the
                    ' pension-fund entries.
                    Nodo4 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiBollo", "")
                    Nodo2.AppendChild(Nodo4)
                    Elemento1 = docXMLFatture.CreateElement("BolloVirtuale")
                    Elemento1.InnerText = ""
                    ' BolloVirtuale is set to "SI" whenever NUMEROBOLLO has text; the number
                    ' itself is not written. With no number, an empty BolloVirtuale is still
                    ' appended.
                    If IsDBNull(rst1.Fields("NUMEROBOLLO").Value) = False Then
                        If Len(rst1.Fields("NUMEROBOLLO").Value) > 0 Then
                            Elemento1.InnerText = "SI"
                            bolloTrovato = True
                        End If
                    End If
                    Nodo4.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ImportoBollo")
                    ' ImportoBollo depends only on IMPORTOBOLLO, not on NUMEROBOLLO. An amount is
                    ' therefore written even when BolloVirtuale stays empty.
                    If IsDBNull(rst1.Fields("IMPORTOBOLLO").Value) = False Then Elemento1.InnerText = FormattaNr(rst1.Fields("IMPORTOBOLLO").Value)
                    Nodo4.AppendChild(Elemento1)

                    rst0 = New ADODB.Recordset
                    ' One DatiCassaPrevidenziale is written per R_CASSA_PREVIDENZIALE row, with no
                    ' ORDER BY, so the rows come out in the order the source returns them.
                    rst0.Open("SELECT * FROM R_CASSA_PREVIDENZIALE WHERE NTESTATA=" & rst1.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    While rst0.EOF = False
                        ' Each DatiCassaPrevidenziale gets its children in a fixed order:
                        ' TipoCassa, AlCassa, ImportoContributoCassa, ImponibileCassa,
                        ' AliquotaIVA, Ritenuta, Natura and RiferimentoAmministrazione. AlCassa
                        ' reads ALIQUOTA, and ImportoContributoCassa reads IMPORTOCASSA.
                        Nodo5 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiCassaPrevidenziale", "")
                        Nodo2.AppendChild(Nodo5)
                        Elemento1 = docXMLFatture.CreateElement("TipoCassa")
                        If IsDBNull(rst0.Fields("TIPOCASSA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("TIPOCASSA").Value)
                        Nodo5.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("AlCassa")
                        If IsDBNull(rst0.Fields("ALIQUOTA").Value) = False Then Elemento1.InnerText = FormattaNr(rst0.Fields("ALIQUOTA").Value)
                        Nodo5.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("ImportoContributoCassa")
                        If IsDBNull(rst0.Fields("IMPORTOCASSA").Value) = False Then Elemento1.InnerText = FormattaNr(rst0.Fields("IMPORTOCASSA").Value)
                        Nodo5.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("ImponibileCassa")
                        If IsDBNull(rst0.Fields("IMPONIBILECASSA").Value) = False Then Elemento1.InnerText = FormattaNr(rst0.Fields("IMPONIBILECASSA").Value)
                        Nodo5.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("AliquotaIVA")
                        If IsDBNull(rst0.Fields("ALIQUOTAIVA").Value) = False Then Elemento1.InnerText = FormattaNr(rst0.Fields("ALIQUOTAIVA").Value)
                        Nodo5.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Ritenuta")
                        ' Ritenuta starts empty so the element exists even when RITENUTA is null
                        ' or holds another value.
                        Elemento1.InnerText = ""
                        If IsDBNull(rst0.Fields("RITENUTA").Value) = False Then
                            ' Only a RITENUTA value equal to "-1" produces "SI". Any other value,
                            ' and null, leaves Ritenuta as an empty element.
                            If rst0.Fields("RITENUTA").Value = "-1" Then Elemento1.InnerText = "SI"
                        End If
                        Nodo5.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Natura")
                        If IsDBNull(rst0.Fields("Natura").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("Natura").Value)
                        Nodo5.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoAmministrazione")
                        If IsDBNull(rst0.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("RIFERIMENTOAMMINISTRAZIONE").Value)
                        Nodo5.AppendChild(Elemento1)
                        rst0.MoveNext()
                    End While
                    rst0.Close()
                    rst0 = Nothing

                    rst0 = New ADODB.Recordset
                    ' Header discounts come from R_SCONTI and always write all three children,
                    ' Tipo, Percentuale and Importo, each empty when its field is null. The
                    ' line-level discounts further down differ: they write either Percentuale or
                    ' Importo.
                    rst0.Open("SELECT * FROM R_SCONTI WHERE NTESTATA=" & rst1.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    While rst0.EOF = False
                        Nodo6 = docXMLFatture.CreateNode(XmlNodeType.Element, "ScontoMaggiorazione", "")
                        ' Header discounts are appended after the last DatiCassaPrevidenziale and
                        ' before ImportoTotaleDocumento.
                        Nodo2.AppendChild(Nodo6)
                        Elemento1 = docXMLFatture.CreateElement("Tipo")
                        If IsDBNull(rst0.Fields("TIPOSCONTO").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("TIPOSCONTO").Value)
                        Nodo6.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Percentuale")
                        If IsDBNull(rst0.Fields("PERCENTUALESCONTO").Value) = False Then Elemento1.InnerText = FormattaNr(rst0.Fields("PERCENTUALESCONTO").Value)
                        Nodo6.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Importo")
                        If IsDBNull(rst0.Fields("IMPORTOSCONTO").Value) = False Then Elemento1.InnerText = FormattaNr(rst0.Fields("IMPORTOSCONTO").Value)
                        Nodo6.AppendChild(Elemento1)
                        rst0.MoveNext()
                    End While
                    rst0.Close()
                    rst0 = Nothing

                    ' ImportoTotaleDocumento follows the last header ScontoMaggiorazione, and
                    ' Arrotondamento follows it. Both are written even when null.
                    Elemento1 = docXMLFatture.CreateElement("ImportoTotaleDocumento")
                    If IsDBNull(rst1.Fields("IMPORTOTOTALEDOCUMENTO").Value) = False Then Elemento1.InnerText = FormattaNr(rst1.Fields("IMPORTOTOTALEDOCUMENTO").Value)
                    Nodo2.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Arrotondamento")
                    If IsDBNull(rst1.Fields("Arrotondamento").Value) = False Then Elemento1.InnerText = FormattaNr(rst1.Fields("Arrotondamento").Value)
                    Nodo2.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Causale")
                    ' The header's own Causale is always the first Causale element and is empty
                    ' when the field is null.
                    If IsDBNull(rst1.Fields("Causale").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("Causale").Value)
                    Nodo2.AppendChild(Elemento1)
                    ' The company's stamp description from AZIENDE becomes an extra Causale only
                    ' when that description has text and a NUMEROBOLLO was found. bolloTrovato
                    ' must be set by the DatiBollo block above, so that block has to stay before
                    ' this check. The extra Causale sits between the header's own Causale and
                    ' Causale1.
                    If Len(strDescrBollo) > 0 Then
                        If bolloTrovato = True Then
                            Elemento1 = docXMLFatture.CreateElement("Causale")
                            Elemento1.InnerText = ControlloCaratteri(strDescrBollo)
                            Nodo2.AppendChild(Elemento1)
                        End If
                    End If
                    ' Causale1 to Causale9 each always yield a Causale element. The header
                    ' therefore always produces at least ten Causale elements, plus the stamp one
                    ' when it applies.
                    Elemento1 = docXMLFatture.CreateElement("Causale")
                    If IsDBNull(rst1.Fields("Causale1").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("Causale1").Value)
                    Nodo2.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Causale")
                    If IsDBNull(rst1.Fields("Causale2").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("Causale2").Value)
                    Nodo2.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Causale")
                    If IsDBNull(rst1.Fields("Causale3").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("Causale3").Value)
                    Nodo2.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Causale")
                    If IsDBNull(rst1.Fields("Causale4").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("Causale4").Value)
                    Nodo2.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Causale")
                    If IsDBNull(rst1.Fields("Causale5").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("Causale5").Value)
                    Nodo2.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Causale")
                    If IsDBNull(rst1.Fields("Causale6").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("Causale6").Value)
                    Nodo2.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Causale")
                    If IsDBNull(rst1.Fields("Causale7").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("Causale7").Value)
                    Nodo2.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Causale")
                    If IsDBNull(rst1.Fields("Causale8").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("Causale8").Value)
                    Nodo2.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Causale")
                    If IsDBNull(rst1.Fields("Causale9").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("Causale9").Value)
                    Nodo2.AppendChild(Elemento1)
                    ' Art73 is the last child of DatiGeneraliDocumento in the full layout, after
                    ' all the Causale elements.
                    Elemento1 = docXMLFatture.CreateElement("Art73")
                    If IsDBNull(rst1.Fields("Art73").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("Art73").Value)
                    Nodo2.AppendChild(Elemento1)

                    rst0 = New ADODB.Recordset
                    ' Order, contract, convention, reception and linked-invoice references go
                    ' under DatiGenerali after DatiGeneraliDocumento, one element per row. Each of
                    ' these queries has no ORDER BY.
                    rst0.Open("SELECT * FROM R_ORDINI WHERE NTESTATA=" & rst1.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    While rst0.EOF = False
                        Nodo7 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiOrdineAcquisto", "")
                        ' The references go to Nodo1, DatiGenerali, not to Nodo2. This places them
                        ' after DatiGeneraliDocumento, which receives no more children in this
                        ' layout.
                        Nodo1.AppendChild(Nodo7)
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                        If IsDBNull(rst0.Fields("RIFERIMENTONUMEROLINEA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("RIFERIMENTONUMEROLINEA").Value)
                        Nodo7.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("IdDocumento")
                        If IsDBNull(rst0.Fields("NUMEROORDINE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NUMEROORDINE").Value)
                        Nodo7.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Data")
                        If IsDBNull(rst0.Fields("DataOrdine").Value) = False Then Elemento1.InnerText = FormattaData(rst0.Fields("DataOrdine").Value)
                        Nodo7.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("NumItem")
                        ' An order's NumItem is written as the raw field value. Contracts,
                        ' conventions, receptions and linked invoices pass NumItem through
                        ' ControlloCaratteri.
                        If IsDBNull(rst0.Fields("NUMITEM").Value) = False Then Elemento1.InnerText = rst0.Fields("NUMITEM").Value
                        Nodo7.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione")
                        If IsDBNull(rst0.Fields("CODICECOMMESSACONVENZIONE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CODICECOMMESSACONVENZIONE").Value)
                        Nodo7.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceCUP")
                        If IsDBNull(rst0.Fields("CodiceCUP").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CodiceCUP").Value)
                        Nodo7.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceCIG")
                        If IsDBNull(rst0.Fields("CodiceCIG").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CodiceCIG").Value)
                        Nodo7.AppendChild(Elemento1)
                        rst0.MoveNext()
                    End While
                    rst0.Close()
                    rst0 = Nothing

                    rst0 = New ADODB.Recordset
                    ' Contracts, conventions, receptions and linked invoices read the same column
                    ' names as orders (NUMEROORDINE, DataOrdine, NUMITEM and so on) from their own
                    ' tables.
                    rst0.Open("SELECT * FROM R_CONTRATTI WHERE NTESTATA=" & rst1.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    While rst0.EOF = False
                        Nodo8 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiContratto", "")
                        ' Every contract row writes all seven children, each empty when its field
                        ' is null, in the same order as the order block.
                        Nodo1.AppendChild(Nodo8)
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                        If IsDBNull(rst0.Fields("RIFERIMENTONUMEROLINEA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("RIFERIMENTONUMEROLINEA").Value)
                        Nodo8.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("IdDocumento")
                        If IsDBNull(rst0.Fields("NUMEROORDINE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NUMEROORDINE").Value)
                        Nodo8.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Data")
                        If IsDBNull(rst0.Fields("DataOrdine").Value) = False Then Elemento1.InnerText = FormattaData(rst0.Fields("DataOrdine").Value)
                        Nodo8.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("NumItem")
                        If IsDBNull(rst0.Fields("NUMITEM").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NUMITEM").Value)
                        Nodo8.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione")
                        If IsDBNull(rst0.Fields("CODICECOMMESSACONVENZIONE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CODICECOMMESSACONVENZIONE").Value)
                        Nodo8.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceCUP")
                        If IsDBNull(rst0.Fields("CodiceCUP").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CodiceCUP").Value)
                        Nodo8.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceCIG")
                        If IsDBNull(rst0.Fields("CodiceCIG").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CodiceCIG").Value)
                        Nodo8.AppendChild(Elemento1)
                        rst0.MoveNext()
                    End While
                    rst0.Close()
                    rst0 = Nothing

                    rst0 = New ADODB.Recordset
                    ' Conventions follow contracts, then receptions and linked invoices, so the
                    ' order under DatiGenerali is orders, contracts, conventions, receptions,
                    ' linked invoices.
                    rst0.Open("SELECT * FROM R_Convenzioni WHERE NTESTATA=" & rst1.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    While rst0.EOF = False
                        Nodo9 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiConvenzione", "")
                        Nodo1.AppendChild(Nodo9)
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                        If IsDBNull(rst0.Fields("RIFERIMENTONUMEROLINEA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("RIFERIMENTONUMEROLINEA").Value)
                        Nodo9.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("IdDocumento")
                        If IsDBNull(rst0.Fields("NUMEROORDINE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NUMEROORDINE").Value)
                        Nodo9.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Data")
                        If IsDBNull(rst0.Fields("DataOrdine").Value) = False Then Elemento1.InnerText = FormattaData(rst0.Fields("DataOrdine").Value)
                        Nodo9.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("NumItem")
                        If IsDBNull(rst0.Fields("NUMITEM").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NUMITEM").Value)
                        Nodo9.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione")
                        If IsDBNull(rst0.Fields("CODICECOMMESSACONVENZIONE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CODICECOMMESSACONVENZIONE").Value)
                        Nodo9.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceCUP")
                        If IsDBNull(rst0.Fields("CodiceCUP").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CodiceCUP").Value)
                        Nodo9.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceCIG")
                        If IsDBNull(rst0.Fields("CodiceCIG").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CodiceCIG").Value)
                        Nodo9.AppendChild(Elemento1)
                        rst0.MoveNext()
                    End While
                    rst0.Close()
                    rst0 = Nothing

                    rst0 = New ADODB.Recordset
                    rst0.Open("SELECT * FROM R_Ricezioni WHERE NTESTATA=" & rst1.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    While rst0.EOF = False
                        Nodo10 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiRicezione", "")
                        Nodo1.AppendChild(Nodo10)
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                        If IsDBNull(rst0.Fields("RIFERIMENTONUMEROLINEA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("RIFERIMENTONUMEROLINEA").Value)
                        Nodo10.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("IdDocumento")
                        If IsDBNull(rst0.Fields("NUMEROORDINE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NUMEROORDINE").Value)
                        Nodo10.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Data")
                        If IsDBNull(rst0.Fields("DataOrdine").Value) = False Then Elemento1.InnerText = FormattaData(rst0.Fields("DataOrdine").Value)
                        Nodo10.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("NumItem")
                        If IsDBNull(rst0.Fields("NUMITEM").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NUMITEM").Value)
                        Nodo10.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione")
                        If IsDBNull(rst0.Fields("CODICECOMMESSACONVENZIONE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CODICECOMMESSACONVENZIONE").Value)
                        Nodo10.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceCUP")
                        If IsDBNull(rst0.Fields("CodiceCUP").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CodiceCUP").Value)
                        Nodo10.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceCIG")
                        If IsDBNull(rst0.Fields("CodiceCIG").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CodiceCIG").Value)
                        Nodo10.AppendChild(Elemento1)
                        rst0.MoveNext()
                    End While
                    rst0.Close()
                    rst0 = Nothing

                    rst0 = New ADODB.Recordset
                    rst0.Open("SELECT * FROM R_Fatturecollegate WHERE NTESTATA=" & rst1.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    While rst0.EOF = False
                        Nodo11 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiFattureCollegate", "")
                        Nodo1.AppendChild(Nodo11)
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                        If IsDBNull(rst0.Fields("RIFERIMENTONUMEROLINEA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("RIFERIMENTONUMEROLINEA").Value)
                        Nodo11.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("IdDocumento")
                        If IsDBNull(rst0.Fields("NUMEROORDINE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NUMEROORDINE").Value)
                        Nodo11.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Data")
                        If IsDBNull(rst0.Fields("DataOrdine").Value) = False Then Elemento1.InnerText = FormattaData(rst0.Fields("DataOrdine").Value)
                        Nodo11.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("NumItem")
                        If IsDBNull(rst0.Fields("NUMITEM").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NUMITEM").Value)
                        Nodo11.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceCommessaConvenzione")
                        If IsDBNull(rst0.Fields("CODICECOMMESSACONVENZIONE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CODICECOMMESSACONVENZIONE").Value)
                        Nodo11.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceCUP")
                        If IsDBNull(rst0.Fields("CodiceCUP").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CodiceCUP").Value)
                        Nodo11.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceCIG")
                        If IsDBNull(rst0.Fields("CodiceCIG").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CodiceCIG").Value)
                        Nodo11.AppendChild(Elemento1)
                        rst0.MoveNext()
                    End While
                    rst0.Close()
                    rst0 = Nothing
                    '<DatiSAL>
                    Nodo12 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiSAL", "")
                    Nodo1.AppendChild(Nodo12)
                    If IsDBNull(rst1.Fields("RIFERIMENTOFASE1").Value) = False Then
                        If Len(rst1.Fields("RIFERIMENTOFASE1").Value) > 0 Then
                            Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                            Elemento1.InnerText = ControlloCaratteri(rst1.Fields("RIFERIMENTOFASE1").Value)
                            Nodo12.AppendChild(Elemento1)
                        End If
                    End If
                    ' Nodo12 is simply pointed at a new element. The DatiSAL before it is already
                    ' attached and stays in the tree.
                    Nodo12 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiSAL", "")
                    Nodo1.AppendChild(Nodo12)
                    If IsDBNull(rst1.Fields("RIFERIMENTOFASE2").Value) = False Then
                        If Len(rst1.Fields("RIFERIMENTOFASE2").Value) > 0 Then
                            Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                            Elemento1.InnerText = ControlloCaratteri(rst1.Fields("RIFERIMENTOFASE2").Value)
                            Nodo12.AppendChild(Elemento1)
                        End If
                    End If
                    Nodo12 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiSAL", "")
                    Nodo1.AppendChild(Nodo12)
                    If IsDBNull(rst1.Fields("RIFERIMENTOFASE3").Value) = False Then
                        If Len(rst1.Fields("RIFERIMENTOFASE3").Value) > 0 Then
                            Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                            Elemento1.InnerText = ControlloCaratteri(rst1.Fields("RIFERIMENTOFASE3").Value)
                            Nodo12.AppendChild(Elemento1)
                        End If
                    End If
                    Nodo12 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiSAL", "")
                    Nodo1.AppendChild(Nodo12)
                    If IsDBNull(rst1.Fields("RIFERIMENTOFASE4").Value) = False Then
                        If Len(rst1.Fields("RIFERIMENTOFASE4").Value) > 0 Then
                            Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                            Elemento1.InnerText = ControlloCaratteri(rst1.Fields("RIFERIMENTOFASE4").Value)
                            Nodo12.AppendChild(Elemento1)
                        End If
                    End If
                    Nodo12 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiSAL", "")
                    Nodo1.AppendChild(Nodo12)
                    If IsDBNull(rst1.Fields("RIFERIMENTOFASE5").Value) = False Then
                        If Len(rst1.Fields("RIFERIMENTOFASE5").Value) > 0 Then
                            Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                            Elemento1.InnerText = ControlloCaratteri(rst1.Fields("RIFERIMENTOFASE5").Value)
                            Nodo12.AppendChild(Elemento1)
                        End If
                    End If
                    Nodo12 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiSAL", "")
                    Nodo1.AppendChild(Nodo12)
                    If IsDBNull(rst1.Fields("RIFERIMENTOFASE6").Value) = False Then
                        If Len(rst1.Fields("RIFERIMENTOFASE6").Value) > 0 Then
                            Elemento1 = docXMLFatture.CreateElement("RiferimentoFase")
                            Elemento1.InnerText = ControlloCaratteri(rst1.Fields("RIFERIMENTOFASE6").Value)
                            Nodo12.AppendChild(Elemento1)
                        End If
                    End If
                    '</DatiSAL>
                    rst0 = New ADODB.Recordset
                    ' Each R_DDT row gives one DatiDDT. Its RiferimentoNumeroLinea children come
                    ' from R_LINEADDT rows with the same IDDDT and follow NumeroDDT and DataDDT.
                    ' rst2 is opened and closed once per DDT row.
                    rst0.Open("SELECT * FROM R_DDT WHERE NTESTATA=" & rst1.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    While rst0.EOF = False
                        ' Each DatiDDT comes after the six DatiSAL elements and before
                        ' DatiTrasporto.
                        Nodo20 = docXMLFatture.CreateElement("DatiDDT")
                        Nodo1.AppendChild(Nodo20)
                        Elemento1 = docXMLFatture.CreateElement("NumeroDDT")
                        If IsDBNull(rst0.Fields("NumeroDDT").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NumeroDDT").Value)
                        Nodo20.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("DataDDT")
                        If IsDBNull(rst0.Fields("DataDDT").Value) = False Then Elemento1.InnerText = FormattaData(rst0.Fields("DataDDT").Value)
                        Nodo20.AppendChild(Elemento1)
                        rst2 = New ADODB.Recordset
                        ' The line query filters on IDDDT from the current R_DDT row, placed into
                        ' the SQL as an unquoted number, together with the header's NTESTATA and
                        ' the company code.
                        rst2.Open("SELECT * FROM R_LINEADDT WHERE NTESTATA=" & rst1.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "' AND IDDDT=" & rst0.Fields("IDDDT").Value & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                        ' A DDT with no R_LINEADDT rows gets only NumeroDDT and DataDDT.
                        While rst2.EOF = False
                            Elemento1 = docXMLFatture.CreateElement("RiferimentoNumeroLinea")
                            If IsDBNull(rst2.Fields("RIFERIMENTONUMEROLINEADDT").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("RIFERIMENTONUMEROLINEADDT").Value)
                            Nodo20.AppendChild(Elemento1)
                            rst2.MoveNext()
                        End While
                        rst2.Close()
                        rst2 = Nothing
                        ' rst0 advances only after the line query for the current DDT has been
                        ' built and read, because that query takes IDDDT from rst0's current row.
                        rst0.MoveNext()
                    End While
                    rst0.Close()
                    rst0 = Nothing

                    ' One DatiTrasporto is always appended, even with no T_TRASPORTO row. Each row
                    ' adds a further DatiAnagraficiVettore and a further set of transport children
                    ' into that same node. Two rows therefore repeat MezzoTrasporto,
                    ' CausaleTrasporto and the other elements inside one DatiTrasporto.
                    Nodo13 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiTrasporto", "")
                    Nodo1.AppendChild(Nodo13)
                    rst0 = New ADODB.Recordset
                    ' Carrier rows are matched on NTESTATA and company with no ORDER BY. With
                    ' several rows, the order of their blocks inside DatiTrasporto follows what
                    ' the source returns.
                    rst0.Open("SELECT * FROM T_TRASPORTO WHERE NTESTATA=" & rst1.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    While rst0.EOF = False
                        Nodo14 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiAnagraficiVettore", "")
                        Nodo13.AppendChild(Nodo14)
                        ' Inside DatiAnagraficiVettore the order is IdFiscaleIVA (with IdPaese and
                        ' IdCodice), CodiceFiscale, Anagrafica, then NumeroLicenzaGuida.
                        Nodo16 = docXMLFatture.CreateNode(XmlNodeType.Element, "IdFiscaleIVA", "")
                        Nodo14.AppendChild(Nodo16)
                        Elemento1 = docXMLFatture.CreateElement("IdPaese")
                        If IsDBNull(rst0.Fields("NAZIONEVETTORE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NAZIONEVETTORE").Value)
                        Nodo16.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("IdCodice")
                        ' IdCodice takes PARTITAIVAVETTORE when it has text and falls back to
                        ' CODICEFISCALEVETTORE, trimmed, when it is an empty string. When
                        ' PARTITAIVAVETTORE is null, IdCodice stays empty and the fiscal code is
                        ' not used there. The fiscal code is still written to CodiceFiscale below
                        ' in both cases.
                        If IsDBNull(rst0.Fields("PARTITAIVAVETTORE").Value) = False Then
                            If Len(rst0.Fields("PARTITAIVAVETTORE").Value) > 0 Then
                                Elemento1.InnerText = ControlloCaratteri(rst0.Fields("PARTITAIVAVETTORE").Value)
                            Else
                                ' Only the fiscal code is trimmed before cleaning; the VAT number
                                ' is taken as stored. With an empty PARTITAIVAVETTORE, IdCodice
                                ' and CodiceFiscale therefore carry the same trimmed fiscal code.
                                If IsDBNull(rst0.Fields("CODICEFISCALEVETTORE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(Trim(rst0.Fields("CODICEFISCALEVETTORE").Value))
                            End If
                        End If
                        Nodo16.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                        If IsDBNull(rst0.Fields("CODICEFISCALEVETTORE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(Trim(rst0.Fields("CODICEFISCALEVETTORE").Value))
                        Nodo14.AppendChild(Elemento1)
                        Nodo15 = docXMLFatture.CreateNode(XmlNodeType.Element, "Anagrafica", "")
                        Nodo14.AppendChild(Nodo15)
                        Elemento1 = docXMLFatture.CreateElement("Denominazione")
                        ' Denominazione, Nome, Cognome, Titolo and CodEORI are all appended to
                        ' Anagrafica, each empty when null, so every carrier row produces all
                        ' five.
                        If IsDBNull(rst0.Fields("RAGIONEOSCIALEVETTORE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("RAGIONEOSCIALEVETTORE").Value)
                        Nodo15.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Nome")
                        If IsDBNull(rst0.Fields("NomeVETTORE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NomeVETTORE").Value)
                        Nodo15.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Cognome")
                        If IsDBNull(rst0.Fields("CognomeVETTORE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CognomeVETTORE").Value)
                        Nodo15.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Titolo")
                        If IsDBNull(rst0.Fields("TitoloVETTORE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("TitoloVETTORE").Value)
                        Nodo15.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CodEORI")
                        If IsDBNull(rst0.Fields("CodEORIVETTORE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CodEORIVETTORE").Value)
                        Nodo15.AppendChild(Elemento1)
                        ' NumeroLicenzaGuida is appended to Nodo14, DatiAnagraficiVettore, after
                        ' Anagrafica rather than inside it.
                        Elemento1 = docXMLFatture.CreateElement("NumeroLicenzaGuida")
                        If IsDBNull(rst0.Fields("NumeroLicenzaGuida").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NumeroLicenzaGuida").Value)
                        Nodo14.AppendChild(Elemento1)
                        ' From here on, the transport fields go straight to Nodo13, after the
                        ' DatiAnagraficiVettore of the same row.
                        Elemento1 = docXMLFatture.CreateElement("MezzoTrasporto")
                        If IsDBNull(rst0.Fields("MezzoTrasporto").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("MezzoTrasporto").Value)
                        Nodo13.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CausaleTrasporto")
                        If IsDBNull(rst0.Fields("CausaleTrasporto").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CausaleTrasporto").Value)
                        Nodo13.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("NumeroColli")
                        If IsDBNull(rst0.Fields("NumeroColli").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NumeroColli").Value)
                        Nodo13.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Descrizione")
                        If IsDBNull(rst0.Fields("Descrizione").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("Descrizione").Value)
                        Nodo13.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("UnitaMisuraPeso")
                        If IsDBNull(rst0.Fields("UMP").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("UMP").Value)
                        Nodo13.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("PesoLordo")
                        ' Weights pass through FormattaNr and then ControlloCaratteri. NumeroColli
                        ' is only cleaned as text.
                        If IsDBNull(rst0.Fields("PesoLordo").Value) = False Then Elemento1.InnerText = ControlloCaratteri(FormattaNr(rst0.Fields("PesoLordo").Value))
                        Nodo13.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("PesoNetto")
                        If IsDBNull(rst0.Fields("PesoNetto").Value) = False Then Elemento1.InnerText = ControlloCaratteri(FormattaNr(rst0.Fields("PesoNetto").Value))
                        Nodo13.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("DataOraRitiro")
                        ' Date and time are joined with a space before formatting. Only DATARITIRO
                        ' is tested for null, so the time field is concatenated as it is.
                        If IsDBNull(rst0.Fields("DATARITIRO").Value) = False Then Elemento1.InnerText = FormattaData(rst0.Fields("DATARITIRO").Value & " " & rst0.Fields("ORARITIRO").Value, True)
                        Nodo13.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("DataInizioTrasporto")
                        ' DataInizioTrasporto calls FormattaData with one argument, unlike the two
                        ' joined date-time values.
                        If IsDBNull(rst0.Fields("DataInizioTrasporto").Value) = False Then Elemento1.InnerText = FormattaData(rst0.Fields("DataInizioTrasporto").Value)
                        Nodo13.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("TipoResa")
                        If IsDBNull(rst0.Fields("TipoResa").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("TipoResa").Value)
                        Nodo13.AppendChild(Elemento1)
                        ' IndirizzoResa is appended for every transport row, after TipoResa, and
                        ' each of its address children is empty when null.
                        Nodo18 = docXMLFatture.CreateNode(XmlNodeType.Element, "IndirizzoResa", "")
                        Nodo13.AppendChild(Nodo18)
                        Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                        If IsDBNull(rst0.Fields("IndirizzoResa").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("IndirizzoResa").Value)
                        Nodo18.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                        If IsDBNull(rst0.Fields("NumeroCivicoRESA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NumeroCivicoRESA").Value)
                        Nodo18.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("CAP")
                        If IsDBNull(rst0.Fields("CAPRESA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("CAPRESA").Value)
                        Nodo18.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Comune")
                        If IsDBNull(rst0.Fields("ComuneRESA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("ComuneRESA").Value)
                        Nodo18.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Provincia")
                        ' The province code is upper-cased before cleaning.
                        If IsDBNull(rst0.Fields("ProvinciaRESA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(UCase(rst0.Fields("ProvinciaRESA").Value))
                        Nodo18.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Nazione")
                        If IsDBNull(rst0.Fields("NazioneRESA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NazioneRESA").Value)
                        Nodo18.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("DataOraConsegna")
                        ' DataOraConsegna joins DataConsegna and ORAConsegna in the same way as
                        ' DataOraRitiro, then also passes the formatted text through
                        ' ControlloCaratteri. Only DataConsegna is tested for null. The element
                        ' lands after IndirizzoResa.
                        If IsDBNull(rst0.Fields("DataConsegna").Value) = False Then Elemento1.InnerText = ControlloCaratteri(FormattaData(rst0.Fields("DataConsegna").Value & " " & rst0.Fields("ORAConsegna").Value, True))
                        Nodo13.AppendChild(Elemento1)
                        rst0.MoveNext()
                    End While
                    rst0.Close()
                    rst0 = Nothing

                    ' FatturaPrincipale and its two children are always appended in the full
                    ' layout, even when the main invoice fields are null.
                    Nodo17 = docXMLFatture.CreateElement("FatturaPrincipale")
                    ' FatturaPrincipale is the last child of DatiGenerali in the full layout,
                    ' after DatiTrasporto.
                    Nodo1.AppendChild(Nodo17)
                    Elemento1 = docXMLFatture.CreateElement("NumeroFatturaPrincipale")
                    If IsDBNull(rst1.Fields("NUMEROFATTURAPRINCIPALE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("NUMEROFATTURAPRINCIPALE").Value)
                    Nodo17.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("DataFatturaPrincipale")
                    If IsDBNull(rst1.Fields("DATAFATTURAPRINCIPALE").Value) = False Then Elemento1.InnerText = FormattaData(rst1.Fields("DATAFATTURAPRINCIPALE").Value)
                    Nodo17.AppendChild(Elemento1)

                Else
                    ' In the reduced layout, DatiFatturaRettificata is written only when NumeroFR
                    ' has text. With no NumeroFR, DatiGenerali holds only DatiGeneraliDocumento.
                    If IsDBNull(rst1.Fields("NumeroFR").Value) = False Then
                        If Len(rst1.Fields("NumeroFR").Value) > 0 Then
                            Nodo15 = docXMLFatture.CreateElement("DatiFatturaRettificata")
                            ' DatiFatturaRettificata goes to Nodo1, so it follows
                            ' DatiGeneraliDocumento inside DatiGenerali.
                            Nodo1.AppendChild(Nodo15)
                            Elemento1 = docXMLFatture.CreateElement("NumeroFR")
                            If IsDBNull(rst1.Fields("NumeroFR").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("NumeroFR").Value)
                            Nodo15.AppendChild(Elemento1)
                            ' Once NumeroFR has text, DataFR and ElementiRettificati are appended
                            ' too, each empty when its field is null.
                            Elemento1 = docXMLFatture.CreateElement("DataFR")
                            If IsDBNull(rst1.Fields("DataFR").Value) = False Then Elemento1.InnerText = FormattaData(rst1.Fields("DataFR").Value)
                            Nodo15.AppendChild(Elemento1)
                            Elemento1 = docXMLFatture.CreateElement("ElementiRettificati")
                            If IsDBNull(rst1.Fields("ElementiRettificati").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("ElementiRettificati").Value)
                            Nodo15.AppendChild(Elemento1)
                        End If
                    End If
                End If
                ' The reduced layout writes DatiBollo here. Since nothing else is added to
                ' DatiGeneraliDocumento in that branch, it still follows Numero, as in the full
                ' layout.
                If FatturacontRit = True Then
                    Nodo4 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiBollo", "")
                    Nodo2.AppendChild(Nodo4)
                    Elemento1 = docXMLFatture.CreateElement("BolloVirtuale")
                    Elemento1.InnerText = ""
                    ' The stamp logic matches the full layout: "SI" for any NUMEROBOLLO text, and
                    ' ImportoBollo from IMPORTOBOLLO alone. bolloTrovato is set here as well, but
                    ' the stamp Causale is written only in the full layout, so none appears in
                    ' this one.
                    If IsDBNull(rst1.Fields("NUMEROBOLLO").Value) = False Then
                        If Len(rst1.Fields("NUMEROBOLLO").Value) > 0 Then
                            Elemento1.InnerText = "SI"
                            bolloTrovato = True
                        End If
                    End If
                    Nodo4.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("ImportoBollo")
                    If IsDBNull(rst1.Fields("IMPORTOBOLLO").Value) = False Then Elemento1.InnerText = FormattaNr(rst1.Fields("IMPORTOBOLLO").Value)
                    Nodo4.AppendChild(Elemento1)

                    rst2 = New ADODB.Recordset
                    ' In the reduced layout, there are no line items. Each R_DATIRIEPILOGO row
                    ' becomes its own DatiBeniServizi directly under the body, ordered by NRIGO.
                    rst2.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & rst1.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'  ORDER BY NRIGO", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    ' With no R_DATIRIEPILOGO rows, the reduced body holds no DatiBeniServizi at
                    ' all.
                    While rst2.EOF = False
                        Nodo5 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiBeniServizi", "")
                        ' Each reduced DatiBeniServizi is appended straight to Nodo, the body, so
                        ' several rows give several sibling DatiBeniServizi after DatiGenerali.
                        Nodo.AppendChild(Nodo5)
                        Elemento1 = docXMLFatture.CreateElement("Descrizione")
                        If IsDBNull(rst2.Fields("Descrizione").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("Descrizione").Value)
                        Nodo5.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Importo")
                        ' Importo reads IMPONIBILEIMPORTO, the same column the full layout writes
                        ' as ImponibileImporto.
                        If IsDBNull(rst2.Fields("IMPONIBILEIMPORTO").Value) = False Then Elemento1.InnerText = FormattaNr(rst2.Fields("IMPONIBILEIMPORTO").Value)
                        Nodo5.AppendChild(Elemento1)
                        ' DatiIVA is filled first and appended only after Aliquota is settled, so
                        ' it lands after Importo and before Natura.
                        Nodo6 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiIVA", "")
                        Elemento1 = docXMLFatture.CreateElement("Imposta")
                        ' Imposta is formatted before the Aliquota check, but that check reads the
                        ' raw Imposta field, not this formatted text.
                        If IsDBNull(rst2.Fields("Imposta").Value) = False Then Elemento1.InnerText = FormattaNr(rst2.Fields("Imposta").Value)
                        Nodo6.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Aliquota")
                        If IsDBNull(rst2.Fields("ALIQUOTAIVA").Value) = False Then Elemento1.InnerText = FormattaNr(rst2.Fields("ALIQUOTAIVA").Value)
                        ' Aliquota is blanked only when the formatted rate is numeric and zero and
                        ' Imposta is numeric and greater than zero. A rate of 0 with an Imposta of
                        ' 12.50 gives an empty Aliquota, leaving Imposta as the only filled child
                        ' of DatiIVA. A rate of 0 with an Imposta of 0 keeps the formatted zero.
                        ' Any non-numeric text on either side leaves the formatted rate untouched.
                        If Len(Elemento1.InnerText) > 0 Then
                            If IsNumeric(Elemento1.InnerText) Then
                                ' CDec parses the text that FormattaNr returned, so any numeric
                                ' form of a zero rate counts as zero here.
                                If CDec(Elemento1.InnerText) = 0 Then
                                    If IsDBNull(rst2.Fields("Imposta").Value) = False Then
                                        If Len(rst2.Fields("Imposta").Value) > 0 Then
                                            If IsNumeric(rst2.Fields("Imposta").Value) Then
                                                If CDec(rst2.Fields("Imposta").Value) > 0 Then
                                                    Elemento1.InnerText = ""
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        Nodo6.AppendChild(Elemento1)
                        Nodo5.AppendChild(Nodo6)
                        Elemento1 = docXMLFatture.CreateElement("Natura")
                        If IsDBNull(rst2.Fields("Natura").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("Natura").Value)
                        ' Natura and RiferimentoNormativo close each reduced DatiBeniServizi,
                        ' after DatiIVA.
                        Nodo5.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoNormativo")
                        If IsDBNull(rst2.Fields("RiferimentoNormativo").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("RiferimentoNormativo").Value)
                        Nodo5.AppendChild(Elemento1)
                        rst2.MoveNext()
                    End While
                    rst2.Close()
                    rst2 = Nothing
                Else

                    ' In the full layout, a single DatiBeniServizi holds every DettaglioLinee
                    ' followed by every DatiRiepilogo. The line loop must run before the summary
                    ' loop to keep that order.
                    Nodo5 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiBeniServizi", "")
                    ' The single DatiBeniServizi is attached before its content is read. With no
                    ' lines and no summaries it is still written, empty.
                    Nodo.AppendChild(Nodo5)
                    rst0 = New ADODB.Recordset
                    ' Lines are read in NRIGO order. NumeroLinea is copied from its own column
                    ' rather than counted by the loop, so it is written as stored.
                    rst0.Open("SELECT * FROM R_DatiBeniServizi WHERE NTESTATA=" & rst1.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "' ORDER BY NRIGO", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                    While rst0.EOF = False
                        ' Each DettaglioLinee gets, in order: NumeroLinea,
                        ' TipoCessionePrestazione, any CodiceArticolo, Descrizione, Quantita,
                        ' UnitaMisura, the two period dates, PrezzoUnitario, any
                        ' ScontoMaggiorazione, PrezzoTotale, AliquotaIVA, Ritenuta, Natura,
                        ' RiferimentoAmministrazione and any AltriDatiGestionali.
                        Nodo6 = docXMLFatture.CreateNode(XmlNodeType.Element, "DettaglioLinee", "")
                        Nodo5.AppendChild(Nodo6)
                        Elemento1 = docXMLFatture.CreateElement("NumeroLinea")
                        If IsDBNull(rst0.Fields("NumeroLinea").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("NumeroLinea").Value)
                        Nodo6.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("TipoCessionePrestazione")
                        If IsDBNull(rst0.Fields("TIPOCESSIONEPRESTAZIONE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("TIPOCESSIONEPRESTAZIONE").Value)
                        Nodo6.AppendChild(Elemento1)
                        rst2 = New ADODB.Recordset
                        ' Article codes are matched to the line by NRIGOPRINCIPALE = the line's
                        ' NRIGO. They are written between TipoCessionePrestazione and Descrizione,
                        ' in NRIGO order.
                        rst2.Open("SELECT * FROM R_ArticoliFornitore WHERE NTESTATA=" & rst0.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "' AND NRIGOPRINCIPALE=" & rst0.Fields("NRIGO").Value & " ORDER BY NRIGO", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                        While rst2.EOF = False
                            ' Each CodiceArticolo holds CodiceTipo and CodiceValore, and both are
                            ' present even when null.
                            Nodo7 = docXMLFatture.CreateElement("CodiceArticolo")
                            Nodo6.AppendChild(Nodo7)
                            Elemento1 = docXMLFatture.CreateElement("CodiceTipo")
                            If IsDBNull(rst2.Fields("CodiceTipo").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("CodiceTipo").Value)
                            Nodo7.AppendChild(Elemento1)
                            Elemento1 = docXMLFatture.CreateElement("CodiceValore")
                            If IsDBNull(rst2.Fields("CodiceValore").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("CodiceValore").Value)
                            Nodo7.AppendChild(Elemento1)
                            rst2.MoveNext()
                        End While
                        rst2.Close()
                        rst2 = Nothing
                        Elemento1 = docXMLFatture.CreateElement("Descrizione")
                        If IsDBNull(rst0.Fields("Descrizione").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("Descrizione").Value)
                        Nodo6.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Quantita")
                        ' QTA goes through FormattaQTAMin2Dec and then FormattaNr with True as
                        ' second argument. PrezzoUnitario and PrezzoTotale use the same
                        ' two-argument form; the other amounts call FormattaNr with one argument.
                        If IsDBNull(rst0.Fields("QTA").Value) = False Then Elemento1.InnerText = FormattaNr(FormattaQTAMin2Dec(rst0.Fields("QTA").Value), True)
                        Nodo6.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("UnitaMisura")
                        If IsDBNull(rst0.Fields("UM").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("UM").Value)
                        Nodo6.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("DataInizioPeriodo")
                        If IsDBNull(rst0.Fields("DataInizioPeriodo").Value) = False Then Elemento1.InnerText = FormattaData(rst0.Fields("DataInizioPeriodo").Value)
                        Nodo6.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("DataFinePeriodo")
                        If IsDBNull(rst0.Fields("DataFinePeriodo").Value) = False Then Elemento1.InnerText = FormattaData(rst0.Fields("DataFinePeriodo").Value)
                        Nodo6.AppendChild(Elemento1)
                        ' PrezzoUnitario is appended further down even when PREZZOUNITARIO is
                        ' null, and is then empty.
                        Elemento1 = docXMLFatture.CreateElement("PrezzoUnitario")


                        ' PREZZOUNITARIO is reshaped before FormattaNr according to how many
                        ' characters follow the first comma. Posizione becomes Len - comma
                        ' position - 1, so "12,5" gives 4 - 3 - 1 = 0 and "12,34" gives 5 - 3 - 1
                        ' = 1, and both are rewritten by FormatNumber with two decimals. "12,3456"
                        ' gives 7 - 3 - 1 = 3, so that text is kept as stored. A value with no
                        ' comma, such as "10", also goes through FormatNumber with two decimals.
                        ' Only the comma is searched for, so the stored text is expected to use a
                        ' comma as the decimal separator.
                        If IsDBNull(rst0.Fields("PREZZOUNITARIO").Value) = False Then
                            imposta = rst0.Fields("PREZZOUNITARIO").Value
                            Posizione = InStr(1, rst0.Fields("PREZZOUNITARIO").Value, ",")
                            If Posizione > 0 Then
                                ' A value ending in its comma, such as "12,", gives 3 - 3 - 1 =
                                ' -1. That is below 2, so it also goes through FormatNumber.
                                Posizione = Len(rst0.Fields("PREZZOUNITARIO").Value) - Posizione - 1
                                If Posizione < 2 Then
                                    imposta = FormatNumber(CDec(rst0.Fields("PREZZOUNITARIO").Value), 2)
                                End If
                            Else
                                ' By default FormatNumber groups digits according to the regional
                                ' settings, so a larger price can reach FormattaNr with a
                                ' thousands separator.
                                imposta = FormatNumber(CDec(rst0.Fields("PREZZOUNITARIO").Value), 2)
                            End If
                            Elemento1.InnerText = FormattaNr(imposta, True)
                        End If
                        Nodo6.AppendChild(Elemento1)

                        rst2 = New ADODB.Recordset
                        ' Line discounts use the same NRIGOPRINCIPALE link as article codes. They
                        ' are written after PrezzoUnitario and before PrezzoTotale, in NRIGO
                        ' order.
                        rst2.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & rst0.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "' AND NRIGOPRINCIPALE=" & rst0.Fields("NRIGO").Value & " ORDER BY NRIGO", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                        While rst2.EOF = False
                            ' ScrittoPerc is declared with an initializer inside the loop, so it
                            ' is reset to False for every discount row.
                            Dim ScrittoPerc As Boolean = False
                            ' Each line ScontoMaggiorazione gets Tipo first, then exactly one of
                            ' Percentuale or Importo.
                            Nodo8 = docXMLFatture.CreateElement("ScontoMaggiorazione")
                            Nodo6.AppendChild(Nodo8)
                            Elemento1 = docXMLFatture.CreateElement("Tipo")
                            If IsDBNull(rst2.Fields("TIPOSCONTO").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("TIPOSCONTO").Value)
                            Nodo8.AppendChild(Elemento1)
                            ' A line discount writes Percentuale only when PERCENTUALESCONTO is
                            ' numeric and greater than zero, and otherwise writes Importo, so a
                            ' ScontoMaggiorazione never holds both. A percentage of 0 with
                            ' ImportoSCONTO 5 gives Importo 5. A null, empty, non-numeric or
                            ' negative percentage also falls through to Importo.
                            If IsDBNull(rst2.Fields("PERCENTUALESCONTO").Value) = False Then
                                If Len(rst2.Fields("PERCENTUALESCONTO").Value) > 0 Then
                                    If IsNumeric(rst2.Fields("PERCENTUALESCONTO").Value) Then
                                        If CDec(rst2.Fields("PERCENTUALESCONTO").Value) > 0 Then
                                            Elemento1 = docXMLFatture.CreateElement("Percentuale")
                                            If IsDBNull(rst2.Fields("PERCENTUALESCONTO").Value) = False Then Elemento1.InnerText = FormattaNr(rst2.Fields("PERCENTUALESCONTO").Value)
                                            Nodo8.AppendChild(Elemento1)
                                            ScrittoPerc = True
                                        End If
                                    End If
                                End If
                            End If
                            If ScrittoPerc = False Then
                                Elemento1 = docXMLFatture.CreateElement("Importo")
                                ' On the Importo path, a null ImportoSCONTO still yields an empty
                                ' Importo element.
                                If IsDBNull(rst2.Fields("ImportoSCONTO").Value) = False Then Elemento1.InnerText = FormattaNr(rst2.Fields("ImportoSCONTO").Value)
                                Nodo8.AppendChild(Elemento1)
                            End If
                            rst2.MoveNext()
                        End While
                        rst2.Close()
                        rst2 = Nothing

                        Elemento1 = docXMLFatture.CreateElement("PrezzoTotale")
                        ' PrezzoTotale passes through FormattaPrezzoTotale before FormattaNr with
                        ' True.
                        If IsDBNull(rst0.Fields("PREZZOTOTALE").Value) = False Then Elemento1.InnerText = FormattaNr(FormattaPrezzoTotale(rst0.Fields("PREZZOTOTALE").Value), True)
                        Nodo6.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("AliquotaIVA")
                        If IsDBNull(rst0.Fields("AliquotaIVA").Value) = False Then Elemento1.InnerText = FormattaNr(rst0.Fields("AliquotaIVA").Value)
                        Nodo6.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Ritenuta")
                        ' Line-level Ritenuta copies the field text as stored, unlike the
                        ' pension-fund Ritenuta, which maps "-1" to "SI".
                        If IsDBNull(rst0.Fields("Ritenuta").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("Ritenuta").Value)
                        Nodo6.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Natura")
                        If IsDBNull(rst0.Fields("Natura").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("Natura").Value)
                        Nodo6.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoAmministrazione")
                        If IsDBNull(rst0.Fields("RiferimentoAmministrazione").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst0.Fields("RiferimentoAmministrazione").Value)
                        Nodo6.AppendChild(Elemento1)
                        rst2 = New ADODB.Recordset
                        ' AltriDatiGestionali use the same NRIGOPRINCIPALE link and come after
                        ' RiferimentoAmministrazione. rst2 serves three nested queries per line,
                        ' each closed before the next one opens.
                        rst2.Open("SELECT * FROM R_ALTRIDATIGESTIONALI WHERE NTESTATA=" & rst0.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "' AND NRIGOPRINCIPALE=" & rst0.Fields("NRIGO").Value & " ORDER BY NRIGO", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                        While rst2.EOF = False
                            Nodo6b = docXMLFatture.CreateElement("AltriDatiGestionali")
                            Nodo6.AppendChild(Nodo6b)
                            Elemento1 = docXMLFatture.CreateElement("TipoDato")
                            If IsDBNull(rst2.Fields("TIPODATO").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("TIPODATO").Value)
                            Nodo6b.AppendChild(Elemento1)
                            Elemento1 = docXMLFatture.CreateElement("RiferimentoTesto")
                            If IsDBNull(rst2.Fields("RiferimentoTesto").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("RiferimentoTesto").Value)
                            Nodo6b.AppendChild(Elemento1)
                            Elemento1 = docXMLFatture.CreateElement("RiferimentoNumero")
                            ' RiferimentoNumero is formatted as a number and RiferimentoData as a
                            ' date. All four children are present in every AltriDatiGestionali.
                            If IsDBNull(rst2.Fields("RiferimentoNumero").Value) = False Then Elemento1.InnerText = FormattaNr(rst2.Fields("RiferimentoNumero").Value)
                            Nodo6b.AppendChild(Elemento1)
                            Elemento1 = docXMLFatture.CreateElement("RiferimentoData")
                            If IsDBNull(rst2.Fields("RiferimentoData").Value) = False Then Elemento1.InnerText = FormattaData(rst2.Fields("RiferimentoData").Value)
                            Nodo6b.AppendChild(Elemento1)
                            rst2.MoveNext()
                        End While
                        rst2.Close()
                        rst2 = Nothing
                        ' rst0 moves on only after the three inner queries, because each of them
                        ' takes NTESTATA and NRIGO from rst0's current line.
                        rst0.MoveNext()
                    End While
                    rst0.Close()
                    rst0 = Nothing

                    rst2 = New ADODB.Recordset
                    ' The summaries use the same query as the reduced layout. Here they become
                    ' DatiRiepilogo children of the single DatiBeniServizi.
                    rst2.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & rst1.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "'  ORDER BY NRIGO", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    ' With no summary rows, DatiBeniServizi holds only the DettaglioLinee.
                    While rst2.EOF = False
                        ' Each DatiRiepilogo holds AliquotaIVA, Natura, SpeseAccessorie,
                        ' Arrotondamento, ImponibileImporto, Imposta, EsigibilitaIVA and
                        ' RiferimentoNormativo in that order, each present even when null.
                        Nodo8b = docXMLFatture.CreateElement("DatiRiepilogo")
                        Nodo5.AppendChild(Nodo8b)
                        Elemento1 = docXMLFatture.CreateElement("AliquotaIVA")
                        ' The summary AliquotaIVA is written as formatted, without the zero-rate
                        ' blanking used in the reduced layout.
                        If IsDBNull(rst2.Fields("AliquotaIVA").Value) = False Then Elemento1.InnerText = FormattaNr(rst2.Fields("AliquotaIVA").Value)
                        Nodo8b.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Natura")
                        If IsDBNull(rst2.Fields("Natura").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("Natura").Value)
                        Nodo8b.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("SpeseAccessorie")
                        If IsDBNull(rst2.Fields("SpeseAccessorie").Value) = False Then Elemento1.InnerText = FormattaNr(rst2.Fields("SpeseAccessorie").Value)
                        Nodo8b.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Arrotondamento")
                        If IsDBNull(rst2.Fields("Arrotondamento").Value) = False Then Elemento1.InnerText = FormattaNr(rst2.Fields("Arrotondamento").Value)
                        Nodo8b.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("ImponibileImporto")
                        If IsDBNull(rst2.Fields("IMPONIBILEIMPORTO").Value) = False Then Elemento1.InnerText = FormattaNr(rst2.Fields("IMPONIBILEIMPORTO").Value)
                        Nodo8b.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("Imposta")
                        If IsDBNull(rst2.Fields("Imposta").Value) = False Then Elemento1.InnerText = FormattaNr(rst2.Fields("Imposta").Value)
                        Nodo8b.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("EsigibilitaIVA")
                        If IsDBNull(rst2.Fields("EsigibilitaIVA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("EsigibilitaIVA").Value)
                        Nodo8b.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("RiferimentoNormativo")
                        If IsDBNull(rst2.Fields("RiferimentoNormativo").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("RiferimentoNormativo").Value)
                        Nodo8b.AppendChild(Elemento1)
                        rst2.MoveNext()
                    End While
                    rst2.Close()
                    rst2 = Nothing

                    ' DatiVeicoli is always appended in the full layout, after DatiBeniServizi and
                    ' before the payments, even when both vehicle fields are null.
                    Nodo19 = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiVeicoli", "")
                    Nodo.AppendChild(Nodo19)
                    Elemento1 = docXMLFatture.CreateElement("Data")
                    ' DatiVeicoli reads veicoloData and veicoloTotalePercorso from the header row.
                    ' TotalePercorso is cleaned text and is not formatted as a number.
                    If IsDBNull(rst1.Fields("veicoloData").Value) = False Then Elemento1.InnerText = FormattaData(rst1.Fields("veicoloData").Value)
                    Nodo19.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("TotalePercorso")
                    If IsDBNull(rst1.Fields("veicoloTotalePercorso").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst1.Fields("veicoloTotalePercorso").Value)
                    Nodo19.AppendChild(Elemento1)
                    rst2 = New ADODB.Recordset
                    ' Each payment row gives its own DatiPagamento with exactly one
                    ' DettaglioPagamento. ORDER BY NTESTATA is constant under this filter, so the
                    ' row order is whatever the source returns.
                    rst2.Open("SELECT * FROM T_DATIPAGAMENTO WHERE NTESTATA=" & rst1.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAziendaSql & "' ORDER BY NTESTATA", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                    While rst2.EOF = False
                        NodoPagamento = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiPagamento", "")
                        ' Payment blocks are appended to the body after DatiVeicoli, one per
                        ' T_DATIPAGAMENTO row. With no rows, no DatiPagamento appears.
                        Nodo.AppendChild(NodoPagamento)
                        Elemento1 = docXMLFatture.CreateElement("CondizioniPagamento")
                        If IsDBNull(rst2.Fields("CondizioniPagamento").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("CondizioniPagamento").Value)
                        NodoPagamento.AppendChild(Elemento1)
                        ' Nodo20, last used for DatiDDT, now holds the single DettaglioPagamento
                        ' of this payment row.
                        Nodo20 = docXMLFatture.CreateNode(XmlNodeType.Element, "DettaglioPagamento", "")
                        NodoPagamento.AppendChild(Nodo20)

                        Elemento1 = docXMLFatture.CreateElement("Beneficiario")
                        If IsDBNull(rst2.Fields("Beneficiario").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("Beneficiario").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("ModalitaPagamento")
                        If IsDBNull(rst2.Fields("ModalitaPagamento").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("ModalitaPagamento").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("DataRiferimentoTerminiPagamento")
                        ' DataRiferimentoTerminiPagamento passes through FormattaData and then
                        ' ControlloCaratteri. The other payment dates use FormattaData alone.
                        If IsDBNull(rst2.Fields("DATARIFPAGAMENTO").Value) = False Then Elemento1.InnerText = ControlloCaratteri(FormattaData(rst2.Fields("DATARIFPAGAMENTO").Value))
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("GiorniTerminiPagamento")
                        ' GiorniTerminiPagamento is copied from GGTERMINIPAG as cleaned text and
                        ' is not formatted as a number.
                        If IsDBNull(rst2.Fields("GGTERMINIPAG").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("GGTERMINIPAG").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("DataScadenzaPagamento")
                        If IsDBNull(rst2.Fields("DATASCADPAGAMENTO").Value) = False Then Elemento1.InnerText = FormattaData(rst2.Fields("DATASCADPAGAMENTO").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("ImportoPagamento")
                        ' ImportoPagamento, ScontoPagamentoAnticipato and
                        ' PenalitaPagamentiRitardati are the payment amounts formatted with
                        ' FormattaNr.
                        If IsDBNull(rst2.Fields("IMPORTOPAG").Value) = False Then Elemento1.InnerText = FormattaNr(rst2.Fields("IMPORTOPAG").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("CodUfficioPostale")
                        If IsDBNull(rst2.Fields("CODUFFPOSTALE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("CODUFFPOSTALE").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("CognomeQuietanzante")
                        If IsDBNull(rst2.Fields("COGNOMEQ").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("COGNOMEQ").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("NomeQuietanzante")
                        If IsDBNull(rst2.Fields("NOMEQ").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("NOMEQ").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("CFQuietanzante")
                        ' The lower-case "cfq" still finds its column, because ADO field lookup
                        ' ignores case.
                        If IsDBNull(rst2.Fields("cfq").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("cfq").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("TitoloQuietanzante")
                        If IsDBNull(rst2.Fields("TITOLOQ").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("TITOLOQ").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("IstitutoFinanziario")
                        If IsDBNull(rst2.Fields("ISTITUTOFINANZIARIO").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("ISTITUTOFINANZIARIO").Value)
                        Nodo20.AppendChild(Elemento1)

                        ' IstitutoFinanziario, IBAN, ABI, CAB and BIC are each written as cleaned
                        ' text, empty when null, for every payment row.
                        Elemento1 = docXMLFatture.CreateElement("IBAN")
                        If IsDBNull(rst2.Fields("IBAN").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("IBAN").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("ABI")
                        If IsDBNull(rst2.Fields("ABI").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("ABI").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("CAB")
                        If IsDBNull(rst2.Fields("CAB").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("CAB").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("BIC")
                        If IsDBNull(rst2.Fields("BIC").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("BIC").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("ScontoPagamentoAnticipato")
                        If IsDBNull(rst2.Fields("SCONTOPAGAMENTOANTICIPATO").Value) = False Then Elemento1.InnerText = FormattaNr(rst2.Fields("SCONTOPAGAMENTOANTICIPATO").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("DataLimitePagamentoAnticipato")
                        If IsDBNull(rst2.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value) = False Then Elemento1.InnerText = FormattaData(rst2.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("PenalitaPagamentiRitardati")
                        If IsDBNull(rst2.Fields("PENALITA").Value) = False Then Elemento1.InnerText = FormattaNr(rst2.Fields("PENALITA").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("DataDecorrenzaPenale")
                        If IsDBNull(rst2.Fields("DataDecorrenzaPenale").Value) = False Then Elemento1.InnerText = FormattaData(rst2.Fields("DataDecorrenzaPenale").Value)
                        Nodo20.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("CodicePagamento")
                        If IsDBNull(rst2.Fields("CodicePagamento").Value) = False Then Elemento1.InnerText = ControlloCaratteri(rst2.Fields("CodicePagamento").Value)
                        Nodo20.AppendChild(Elemento1)

                        rst2.MoveNext()

                    End While
                    rst2.Close()
                    rst2 = Nothing
                End If

                ' Attachments are written in both layouts, after everything else in the body.
                rst2 = New ADODB.Recordset
                ' Attachments are matched on NTESTATA alone, without the company filter used by
                ' the other queries. ORDER BY NTESTATA does not order them among themselves.
                rst2.Open("SELECT * FROM ALLEGATIDOC WHERE NTESTATA=" & rst1.Fields("NTESTATA").Value & " ORDER BY NTESTATA", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                While rst2.EOF = False

                    ' strEstensione is declared with an initializer inside the loop, so it starts
                    ' empty for each attachment row.
                    Dim strEstensione As String = ""
                    ' A row whose file is not found under PathAlllegati is skipped, and no
                    ' Allegati element is written for it.
                    If IO.File.Exists(PathAlllegati & "\" & rst2.Fields("NOMEFILE").Value) Then
                        ' GetExtension returns the extension with its leading dot. For a name with
                        ' no extension it returns an empty string, which leaves FormatoAttachment
                        ' empty.
                        strEstensione = IO.Path.GetExtension(PathAlllegati & "\" & rst2.Fields("NOMEFILE").Value)

                        Nodo23 = docXMLFatture.CreateNode(XmlNodeType.Element, "Allegati", "")
                        ' In the full layout, Allegati comes after the DatiPagamento blocks. In
                        ' the reduced layout, it comes after the DatiBeniServizi siblings.
                        Nodo.AppendChild(Nodo23)

                        Elemento1 = docXMLFatture.CreateElement("NomeAttachment")
                        ' NomeAttachment is the stored file name as it is, without
                        ' ControlloCaratteri and without the folder part.
                        If IsDBNull(rst2.Fields("NOMEFILE").Value) = False Then Elemento1.InnerText = rst2.Fields("NOMEFILE").Value
                        Nodo23.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("FormatoAttachment")
                        ' The format is the extension without its dot, in the case found on disk;
                        ' for example, "fattura.PDF" gives "PDF".
                        Elemento1.InnerText = Replace(strEstensione, ".", "")
                        Nodo23.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("Attachment")
                        ' The full path, folder plus "\" plus NOMEFILE, is passed to
                        ' ConvertiInFormato2045, and its return value becomes the Attachment text.
                        Elemento1.InnerText = ConvertiInFormato2045(PathAlllegati & "\" & rst2.Fields("NOMEFILE").Value)
                        Nodo23.AppendChild(Elemento1)

                    End If

                    ' MoveNext sits outside the File.Exists check, so a skipped row still advances
                    ' the loop.
                    rst2.MoveNext()
                End While
                rst2.Close()
                rst2 = Nothing
            End If
            ' rst1 is closed both when a header row was found and when none matched.
            rst1.Close()
        Catch ex As Exception
            ' Any exception is passed to GestioneErroreNet under the name "CreaCorpo" and not
            ' rethrown. The caller continues with whatever part of the body was already appended
            ' to NodoPadre.
            GestioneErroreNet(0, ex.Message, "CreaCorpo", False)
        End Try
    End Sub


End Module
