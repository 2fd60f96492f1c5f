Partial Module basCreaXMLFile
    '************************* INIZIO TRACCIATO FATTURA
    Public Sub CreaIntestazione121Ribaltato(NrProgressivo As Long, NrTestata As Long)
        ' Builds FatturaElettronicaHeader under the document root. The T_Cessionario row for this
        ' company, batch and invoice fills CedentePrestatore, the header-level
        ' RappresentanteFiscale and TerzoIntermediarioOSoggettoEmittente. The AZIENDE row of the
        ' current company fills IdTrasmittente and CessionarioCommittente. AppendChild adds at the
        ' end, so the order of the append calls is the order of the elements in the output.
        Dim AppoggioRec As New ADODB.Recordset
        ' rspCessionario is reused for four queries in turn: AZIENDE, then T_Cessionario for this
        ' invoice, then AZIENDE again, then T_Cessionario again. Each query is closed and set to
        ' Nothing before the next New, so at most one is open at a time. The Finally block only
        ' has to close whichever one an exception left open.
        Dim rspCessionario As New ADODB.Recordset
        ' Everything, from node creation to the last query, runs inside this Try. Any ADO or XML
        ' exception jumps to the Catch, which reports it and returns normally. Nodes already
        ' appended stay in docXMLFatture.
        Try

            ' NodoPadre and Elemento1 are not declared in this method, so their values live
            ' outside it. Clearing NodoPadre first means a failure in the node creation below
            ' leaves it Nothing, instead of still pointing at the root used by an earlier call.
            NodoPadre = Nothing
            ' Every structural node is created up front with CreateNode and an empty namespace
            ' URI, so it is an element in no namespace, like the leaves made later by
            ' CreateElement. A node stays detached until AppendChild places it. Nodes whose
            ' section is skipped, because no row was found or FatturaSDI is False, stay detached
            ' and never reach the output.
            Dim NodoFatturaElettronicaHeader As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "FatturaElettronicaHeader", "")
            ' DatiTrasmissione receives its children in this order: IdTrasmittente,
            ' ProgressivoInvio, FormatoTrasmissione, CodiceDestinatario, ContattiTrasmittente and,
            ' only for a non-empty PEC, PECDestinatario. The last three are added only when the
            ' T_Cessionario row for this invoice exists.
            Dim NodoFatturaElettronicaHeader_DatiTrasmissione As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "DatiTrasmissione", "")
            Dim NodoFatturaElettronicaHeader_DatiTrasmissione_IdTrasmittente As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "IdTrasmittente", "")
            Dim NodoFatturaElettronicaHeader_DatiTrasmissione_ContattiTrasmittente As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "ContattiTrasmittente", "")
            ' PECDestinatario is the structural node that gets its text set directly instead of
            ' receiving child elements.
            Dim NodoFatturaElettronicaHeader_DatiTrasmissione_PECDestinatario As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "PECDestinatario", "")
            ' CedentePrestatore gets its children in this order: DatiAnagrafici, Sede,
            ' StabileOrganizzazione, IscrizioneREA, Contatti, RiferimentoAmministrazione. Its
            ' values come from the T_Cessionario row, except RegimeFiscale, and except the Albo,
            ' IscrizioneREA and Contatti children, which stay empty.
            Dim NodoFatturaElettronicaHeader_CedentePrestatore As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "CedentePrestatore", "")
            Dim NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            Dim NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici_IdFiscaleIva As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            Dim NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici_Anagrafica As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "Anagrafica", "")
            Dim NodoFatturaElettronicaHeader_CedentePrestatore_Sede As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "Sede", "")
            Dim NodoFatturaElettronicaHeader_CedentePrestatore_StabileOrganizzazione As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "StabileOrganizzazione", "")
            ' A separate StabileOrganizzazione node is needed for CessionarioCommittente because
            ' an XmlNode has only one parent. Appending the CedentePrestatore node a second time
            ' would move it out of its first place.
            Dim NodoFatturaElettronicaHeader_CessionarioCommittente_StabileOrganizzazione As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "StabileOrganizzazione", "")
            Dim NodoFatturaElettronicaHeader_CedentePrestatore_IscrizioneREA As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "IscrizioneREA", "")
            Dim NodoFatturaElettronicaHeader_CedentePrestatore_Contatti As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "Contatti", "")
            Dim NodoFatturaElettronicaHeader_CedentePrestatore_RiferimentoAmministrazione As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "RiferimentoAmministrazione", "")
            ' Under this node the code places DatiAnagrafici directly. That DatiAnagrafici holds
            ' IdFiscaleIVA, CodiceFiscale and Anagrafica, filled from the RF columns of
            ' T_Cessionario.
            Dim NodoFatturaElettronicaHeader_RappresentanteFiscale As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "RappresentanteFiscale", "")
            ' This node carries the element name RappresentanteFiscale and is the one placed under
            ' CessionarioCommittente. The node above is the header-level RappresentanteFiscale.
            Dim NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "RappresentanteFiscale", "")
            ' This DatiAnagrafici and its IdFiscaleIVA and Anagrafica children belong to the
            ' header-level RappresentanteFiscale. The nested one under CessionarioCommittente does
            ' not use them.
            Dim NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            Dim NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici_IdFiscaleIVA As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            Dim NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici_Anagrafica As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "Anagrafica", "")
            Dim NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_Anagrafica As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "Anagrafica", "")
            ' CessionarioCommittente always receives DatiAnagrafici and Sede. It receives
            ' StabileOrganizzazione and the nested RappresentanteFiscale only when FatturaSDI is
            ' True. All its values come from the AZIENDE row.
            Dim NodoFatturaElettronicaHeader_CessionarioCommittente As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "CessionarioCommittente", "")
            Dim NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            Dim NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici_IdFiscaleIva As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            Dim NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici_Anagrafica As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "Anagrafica", "")
            Dim NodoFatturaElettronicaHeader_CessionarioCommittente_Sede As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "Sede", "")
            ' This node and its DatiAnagrafici, IdFiscaleIVA and Anagrafica children are filled
            ' from the SE columns, which come from the last T_Cessionario read at the end of the
            ' method.
            Dim NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittente As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "TerzoIntermediarioOSoggettoEmittente", "")
            Dim NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittente_DatiAnagrafici As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            Dim NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittent_DatiAnagrafici_IdFiscaleIVA As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            ' Despite its variable name, this is an IdFiscaleIVA element. It ends up inside the
            ' RappresentanteFiscale of CessionarioCommittente, not under
            ' TerzoIntermediarioOSoggettoEmittente.
            Dim NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittent_DatiAnagrafici_CodiceFiscale As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            Dim NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittent_Anagrafica As Xml.XmlNode = basCostanti.docXMLFatture.CreateNode("element", "Anagrafica", "")
            ' These four locals carry values from one section to a later one. RegimeFiscale and
            ' FatturaSDI are taken while the first AZIENDE recordset is open and used after it has
            ' been closed. rifamministrazione and RifPEC are read early in the T_Cessionario
            ' section and written further down.
            Dim rifamministrazione As String = ""
            Dim RifPEC As String = ""
            ' Set only by the seven-character destination-code test below.
            Dim FatturaSDI As Boolean = False
            Dim RegimeFiscale As String = ""

            If basCostanti.FoglioStile Then
                ' With FoglioStile set, the root is taken as the third top-level node, otherwise
                ' as the second. If the document has fewer top-level nodes, ChildNodes gives
                ' Nothing and the first AppendChild throws into the Catch below.
                NodoPadre = basCostanti.docXMLFatture.ChildNodes(2)
            Else
                NodoPadre = basCostanti.docXMLFatture.ChildNodes(1)
            End If

            ' The header is appended as the last child of the root. Calling this method twice on
            ' the same document therefore leaves two FatturaElettronicaHeader elements under it.
            NodoPadre.AppendChild(NodoFatturaElettronicaHeader)
            NodoFatturaElettronicaHeader.AppendChild(NodoFatturaElettronicaHeader_DatiTrasmissione)
            NodoFatturaElettronicaHeader_DatiTrasmissione.AppendChild(NodoFatturaElettronicaHeader_DatiTrasmissione_IdTrasmittente)

            ' Single quotes in the company code are doubled so the value stays one string literal
            ' in the SQL text.
            rspCessionario.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(basCostanti.CodAnaAzienda, "'", "''") & "'", basCostanti.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            ' When AZIENDE has no row for the company, IdTrasmittente stays an empty element and
            ' ProgressivoInvio is never written. RegimeFiscale then stays empty and FatturaSDI
            ' stays False.
            If Not rspCessionario.EOF Then

                ' Elemento1 is reused for every leaf element. Reassigning it after AppendChild
                ' does not touch the node already placed, because each CreateElement call returns
                ' a new node.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("IdPaese")
                ' Throughout this method a null column usually still produces the element, only
                ' with no text. The IsDBNull test guards the InnerText assignment, not the
                ' AppendChild that follows it.
                If Not IsDBNull(rspCessionario.Fields("NAZIONE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("NAZIONE").Value, False)
                End If

                ' IdPaese precedes IdCodice in IdTrasmittente only because of the order of these
                ' two append calls. Swapping the calls swaps the output.
                NodoFatturaElettronicaHeader_DatiTrasmissione_IdTrasmittente.AppendChild(Elemento1)
                Elemento1 = basCostanti.docXMLFatture.CreateElement("IdCodice")
                If Not IsDBNull(rspCessionario.Fields("IDCODICE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("IDCODICE").Value, False)
                End If

                NodoFatturaElettronicaHeader_DatiTrasmissione_IdTrasmittente.AppendChild(Elemento1)

                ' ProgressivoInvio is appended to DatiTrasmissione after IdTrasmittente.
                ' FormatoTrasmissione, created next, is appended only after the AZIENDE recordset
                ' is closed, so it still lands after ProgressivoInvio.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("ProgressivoInvio")

                ' The Long becomes its decimal text; for example, 42 is written as "42".
                Elemento1.InnerText = NrProgressivo
                ' ProgressivoInvio is appended inside the AZIENDE branch. It is written only when
                ' that row exists, even though its value comes from the parameter.
                NodoFatturaElettronicaHeader_DatiTrasmissione.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("FormatoTrasmissione")

                ' Default format, replaced below when the destination code has seven characters.
                Elemento1.InnerText = "FPA12"

                ' The recordset made by New in the declaration is replaced here, so only this
                ' instance is opened. It is closed and released before the outer recordset is
                ' closed.
                AppoggioRec = New ADODB.Recordset

                ' This lookup filters on company and ProgressivoInvio but not on NTESTATA. When
                ' several invoices share the batch, the first row returned decides the format for
                ' this header.
                AppoggioRec.Open("SELECT CODICEDESTINATARIOPA FROM T_Cessionario WHERE CODICEAZ='" & Replace(basCostanti.CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & "", basCostanti.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                ' AppoggioRec holds only the one selected column. With no row, or with a null
                ' value, FormatoTrasmissione keeps FPA12 and FatturaSDI stays False.
                If Not AppoggioRec.EOF Then
                    If Not IsDBNull(AppoggioRec.Fields("CODICEDESTINATARIOPA").Value) Then
                        ' The format switches from FPA12 to FPR12 only when the destination code
                        ' is exactly seven characters long. A six-character code keeps FPA12, and
                        ' so does a null code or no row. The same test sets FatturaSDI, which
                        ' later decides whether CessionarioCommittente gets StabileOrganizzazione
                        ' and RappresentanteFiscale.
                        If Len(AppoggioRec.Fields("CODICEDESTINATARIOPA").Value) = 7 Then
                            ' Only InnerText changes here. The element itself is appended to
                            ' DatiTrasmissione later, after both this recordset and the AZIENDE
                            ' one are closed.
                            Elemento1.InnerText = "FPR12"

                            ' FatturaSDI is kept in a local because the test reads T_Cessionario,
                            ' while its effect falls on the CessionarioCommittente section built
                            ' later from AZIENDE.
                            FatturaSDI = True
                        End If
                    End If
                End If
                ' Closing and clearing AppoggioRec here means the Finally block finds Nothing on
                ' the normal path. It acts only if an exception struck while this lookup was open.
                AppoggioRec.Close()
                AppoggioRec = Nothing

                ' RegimeFiscale comes from the AZIENDE row but is written into CedentePrestatore,
                ' which is otherwise filled from T_Cessionario. A null column leaves it empty. It
                ' stays empty when AZIENDE has no row.
                If Not IsDBNull(rspCessionario.Fields("regimefiscale").Value) Then
                    ' The value is stored as it comes from the column, with no ControlloCaratteri
                    ' call and no Trim, unlike most other values in this method.
                    RegimeFiscale = rspCessionario.Fields("regimefiscale").Value
                End If

            End If
            ' The AZIENDE row is needed again for CessionarioCommittente, but the recordset is
            ' closed here and a new one is opened later.
            rspCessionario.Close()
            rspCessionario = Nothing
            ' FormatoTrasmissione is appended here, after ProgressivoInvio and before
            ' CodiceDestinatario. It holds FPA12 or FPR12 as decided above.
            NodoFatturaElettronicaHeader_DatiTrasmissione.AppendChild(Elemento1)

            ' Adesso esamino la situazione del cliente o fornitore che mi interessa

            ' Cessionario/committente
            rspCessionario = New ADODB.Recordset

            ' Only the row matching company, batch and invoice number is used. If none matches, no
            ' CodiceDestinatario, contacts, CedentePrestatore or header-level
            ' RappresentanteFiscale is written.
            rspCessionario.Open("SELECT * FROM T_Cessionario WHERE CODICEAZ='" & Replace(basCostanti.CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & " AND NTESTATA=" & NrTestata & "", basCostanti.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            ' Every value written from here to the matching End If is read from this one row. When
            ' more than one row matched, only the first one returned is used.
            If Not rspCessionario.EOF Then
                ' CodiceDestinatario reads the same column that chose FPA12 or FPR12 above. Here
                ' it comes from the row for this invoice, while the format came from the first row
                ' of the batch, so the two can come from different rows.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("CodiceDestinatario")
                If Not IsDBNull(rspCessionario.Fields("CODICEDESTINATARIOPA").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("CODICEDESTINATARIOPA").Value, False)
                End If
                NodoFatturaElettronicaHeader_DatiTrasmissione.AppendChild(Elemento1)
                ' A null RIFERIMENTOAMMINISTRAZIONE or PEC leaves the string empty; both are
                ' written later.
                If Not IsDBNull(rspCessionario.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) Then
                    rifamministrazione = rspCessionario.Fields("RIFERIMENTOAMMINISTRAZIONE").Value
                End If
                ' RifPEC keeps the raw column value, spaces included. The Len test and the Trim
                ' happen further down.
                If Not IsDBNull(rspCessionario.Fields("PEC").Value) Then
                    RifPEC = rspCessionario.Fields("PEC").Value
                End If
                ' ContattiTrasmittente is always written, with empty Telefono and Email.
                NodoFatturaElettronicaHeader_DatiTrasmissione.AppendChild(NodoFatturaElettronicaHeader_DatiTrasmissione_ContattiTrasmittente)

                ' Telefono and Email are set to an empty string explicitly, so the element is
                ' written with no text.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("Telefono")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_DatiTrasmissione_ContattiTrasmittente.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Email")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_DatiTrasmissione_ContattiTrasmittente.AppendChild(Elemento1)

                ' PECDestinatario is written only for a non-empty PEC, after ContattiTrasmittente.
                ' The length test runs on the untrimmed value, so a PEC of only spaces yields an
                ' empty PECDestinatario.
                If Len(RifPEC) > 0 Then
                    NodoFatturaElettronicaHeader_DatiTrasmissione_PECDestinatario.InnerText = Trim(RifPEC)
                    NodoFatturaElettronicaHeader_DatiTrasmissione.AppendChild(NodoFatturaElettronicaHeader_DatiTrasmissione_PECDestinatario)
                End If

                ' CedentePrestatore is appended only inside this branch. With no T_Cessionario
                ' row, the intermediary section at the end is skipped too, so the header goes from
                ' DatiTrasmissione straight to CessionarioCommittente.
                NodoFatturaElettronicaHeader.AppendChild(NodoFatturaElettronicaHeader_CedentePrestatore)
                NodoFatturaElettronicaHeader_CedentePrestatore.AppendChild(NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici)
                NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici.AppendChild(NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici_IdFiscaleIva)
                ' IdFiscaleIVA is attached to DatiAnagrafici before it is filled. AppendChild adds
                ' the live node, so children added afterwards still show up inside it.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("IdPaese")
                ' IdPaese of CedentePrestatore comes from NAZIONE in T_Cessionario, whereas
                ' IdTrasmittente took it from AZIENDE.
                If Not IsDBNull(rspCessionario.Fields("NAZIONE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("NAZIONE").Value, False)
                End If
                NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici_IdFiscaleIva.AppendChild(Elemento1)
                ' IdCodice falls back to CODICEFISCALE only when PARTITAIVA is an empty string.
                ' When PARTITAIVA is null, the element stays empty even if a fiscal code exists.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("IdCodice")
                If Not IsDBNull(rspCessionario.Fields("PARTITAIVA").Value) Then
                    ' The length test runs on the untrimmed value. A PARTITAIVA of only spaces,
                    ' for example "  " with Len 2, passes the test, is trimmed to an empty string
                    ' and leaves IdCodice empty, and CODICEFISCALE is never tried.
                    If Len(rspCessionario.Fields("PARTITAIVA").Value) > 0 Then
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(Trim(rspCessionario.Fields("PARTITAIVA").Value), False)
                    Else
                        If Not IsDBNull(rspCessionario.Fields("CODICEFISCALE").Value) Then
                            ' Example: PARTITAIVA "" and CODICEFISCALE " ABC " give "ABC" after
                            ' Trim, which is then passed through ControlloCaratteri into IdCodice.
                            Elemento1.InnerText = basCostanti.ControlloCaratteri(Trim(rspCessionario.Fields("CODICEFISCALE").Value), False)
                        End If
                    End If
                End If
                ' IdCodice is appended whatever branch ran, so IdFiscaleIVA of CedentePrestatore
                ' always holds IdPaese and IdCodice, either of which can be empty.
                NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici_IdFiscaleIva.AppendChild(Elemento1)

                ' CodiceFiscale is added beside IdFiscaleIVA only when the column holds text. It
                ' can therefore repeat the value used as IdCodice.
                If Not IsDBNull(rspCessionario.Fields("CodiceFiscale").Value) Then
                    ' Len is again taken before Trim, so a value made only of spaces writes an
                    ' empty CodiceFiscale element.
                    If Len(rspCessionario.Fields("CodiceFiscale").Value) > 0 Then
                        Elemento1 = basCostanti.docXMLFatture.CreateElement("CodiceFiscale")
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(Trim(rspCessionario.Fields("CodiceFiscale").Value), False)
                        NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici.AppendChild(Elemento1)
                    End If
                End If

                ' Anagrafica is attached after the optional CodiceFiscale. When that element is
                ' written, it sits between IdFiscaleIVA and Anagrafica.
                NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici.AppendChild(NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici_Anagrafica)
                Elemento1 = basCostanti.docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(rspCessionario.Fields("RAGIONESOCIALE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("RAGIONESOCIALE").Value, False)
                End If
                NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici_Anagrafica.AppendChild(Elemento1)

                ' Nome, Cognome, Titolo and CodEORI are added only when they hold text.
                ' Denominazione above is always added, empty when null.
                If Not IsDBNull(rspCessionario.Fields("Nome").Value) Then
                    If Len(rspCessionario.Fields("Nome").Value) > 0 Then
                        Elemento1 = basCostanti.docXMLFatture.CreateElement("Nome")
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("Nome").Value, False)
                        NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici_Anagrafica.AppendChild(Elemento1)
                    End If
                End If

                If Not IsDBNull(rspCessionario.Fields("Cognome").Value) Then
                    If Len(rspCessionario.Fields("Cognome").Value) > 0 Then
                        Elemento1 = basCostanti.docXMLFatture.CreateElement("Cognome")
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("Cognome").Value, False)
                        NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici_Anagrafica.AppendChild(Elemento1)
                    End If
                End If

                If Not IsDBNull(rspCessionario.Fields("Titolo").Value) Then
                    If Len(rspCessionario.Fields("Titolo").Value) > 0 Then
                        Elemento1 = basCostanti.docXMLFatture.CreateElement("Titolo")
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("Titolo").Value, False)
                        NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici_Anagrafica.AppendChild(Elemento1)
                    End If
                End If

                If Not IsDBNull(rspCessionario.Fields("CodEORI").Value) Then
                    If Len(rspCessionario.Fields("CodEORI").Value) > 0 Then
                        Elemento1 = basCostanti.docXMLFatture.CreateElement("CodEORI")
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("CodEORI").Value, False)
                        NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici_Anagrafica.AppendChild(Elemento1)
                    End If
                End If

                ' The Albo elements are always written, empty, after Anagrafica and before
                ' RegimeFiscale.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("AlboProfessionale")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("ProvinciaAlbo")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("NumeroIscrizioneAlbo")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("DataIscrizioneAlbo")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("RegimeFiscale")
                ' RegimeFiscale goes at the end of DatiAnagrafici, after the four Albo elements.
                ' It holds the AZIENDE value saved earlier, or an empty string when that row or
                ' column was missing.
                Elemento1.InnerText = RegimeFiscale
                NodoFatturaElettronicaHeader_CedentePrestatore_DatiAnagrafici.AppendChild(Elemento1)

                ' Sede follows DatiAnagrafici in CedentePrestatore. Its six children are always
                ' written, in the order Indirizzo, NumeroCivico, CAP, Comune, Provincia, Nazione,
                ' each empty when its column is null.
                NodoFatturaElettronicaHeader_CedentePrestatore.AppendChild(NodoFatturaElettronicaHeader_CedentePrestatore_Sede)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Indirizzo")
                If Not IsDBNull(rspCessionario.Fields("Indirizzo").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("Indirizzo").Value, False)
                End If
                NodoFatturaElettronicaHeader_CedentePrestatore_Sede.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("NumeroCivico")
                If Not IsDBNull(rspCessionario.Fields("NumeroCivico").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("NumeroCivico").Value, False)
                End If
                NodoFatturaElettronicaHeader_CedentePrestatore_Sede.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("CAP")
                If Not IsDBNull(rspCessionario.Fields("CAP").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("CAP").Value, False)
                End If
                NodoFatturaElettronicaHeader_CedentePrestatore_Sede.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Comune")
                If Not IsDBNull(rspCessionario.Fields("Comune").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("Comune").Value, False)
                End If
                NodoFatturaElettronicaHeader_CedentePrestatore_Sede.AppendChild(Elemento1)

                ' Provincia is uppercased both before and after ControlloCaratteri, so the output
                ' is uppercase whatever that call returns.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("Provincia")

                If Not IsDBNull(rspCessionario.Fields("Provincia").Value) Then
                    Elemento1.InnerText = UCase(basCostanti.ControlloCaratteri(UCase(rspCessionario.Fields("Provincia").Value), False))
                End If

                NodoFatturaElettronicaHeader_CedentePrestatore_Sede.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Nazione")
                If Not IsDBNull(rspCessionario.Fields("Nazione").Value) Then
                    ' Nazione is uppercased only after ControlloCaratteri. For example, a stored
                    ' "it" becomes "IT".
                    Elemento1.InnerText = UCase(basCostanti.ControlloCaratteri(rspCessionario.Fields("Nazione").Value, False))
                End If
                NodoFatturaElettronicaHeader_CedentePrestatore_Sede.AppendChild(Elemento1)

                ' StabileOrganizzazione of CedentePrestatore is always written. When the STABILE
                ' columns are null, its children are empty.
                NodoFatturaElettronicaHeader_CedentePrestatore.AppendChild(NodoFatturaElettronicaHeader_CedentePrestatore_StabileOrganizzazione)

                ' These children read the STABILE columns of the same T_Cessionario row, in the
                ' same order and with the same uppercasing as Sede.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("Indirizzo")
                If Not IsDBNull(rspCessionario.Fields("IndirizzoSTABILE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("IndirizzoSTABILE").Value, False)
                End If
                NodoFatturaElettronicaHeader_CedentePrestatore_StabileOrganizzazione.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("NumeroCivico")
                If Not IsDBNull(rspCessionario.Fields("NumeroCivicoSTABILE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("NumeroCivicoSTABILE").Value, False)
                End If
                NodoFatturaElettronicaHeader_CedentePrestatore_StabileOrganizzazione.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("CAP")
                If Not IsDBNull(rspCessionario.Fields("CAPSTABILE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("CAPSTABILE").Value, False)
                End If
                NodoFatturaElettronicaHeader_CedentePrestatore_StabileOrganizzazione.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Comune")
                If Not IsDBNull(rspCessionario.Fields("ComuneSTABILE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("ComuneSTABILE").Value, False)
                End If
                NodoFatturaElettronicaHeader_CedentePrestatore_StabileOrganizzazione.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Provincia")

                If Not IsDBNull(rspCessionario.Fields("ProvinciaSTABILE").Value) Then
                    Elemento1.InnerText = UCase(basCostanti.ControlloCaratteri(UCase(rspCessionario.Fields("ProvinciaSTABILE").Value), False))
                End If
                NodoFatturaElettronicaHeader_CedentePrestatore_StabileOrganizzazione.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Nazione")
                If Not IsDBNull(rspCessionario.Fields("NazioneSTABILE").Value) Then
                    Elemento1.InnerText = UCase(basCostanti.ControlloCaratteri(rspCessionario.Fields("NazioneSTABILE").Value, False))
                End If
                NodoFatturaElettronicaHeader_CedentePrestatore_StabileOrganizzazione.AppendChild(Elemento1)

                ' IscrizioneREA and Contatti are always written with empty children.
                NodoFatturaElettronicaHeader_CedentePrestatore.AppendChild(NodoFatturaElettronicaHeader_CedentePrestatore_IscrizioneREA)
                ' IscrizioneREA gets five empty children: Ufficio, NumeroREA, CapitaleSociale,
                ' SocioUnico and StatoLiquidazione. No column is read for them.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("Ufficio")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_CedentePrestatore_IscrizioneREA.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("NumeroREA")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_CedentePrestatore_IscrizioneREA.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("CapitaleSociale")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_CedentePrestatore_IscrizioneREA.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("SocioUnico")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_CedentePrestatore_IscrizioneREA.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("StatoLiquidazione")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_CedentePrestatore_IscrizioneREA.AppendChild(Elemento1)

                ' Contatti of CedentePrestatore holds empty Telefono, Fax and Email. The PEC read
                ' above goes only to PECDestinatario, not here.
                NodoFatturaElettronicaHeader_CedentePrestatore.AppendChild(NodoFatturaElettronicaHeader_CedentePrestatore_Contatti)
                Elemento1 = basCostanti.docXMLFatture.CreateElement("Telefono")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_CedentePrestatore_Contatti.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Fax")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_CedentePrestatore_Contatti.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Email")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_CedentePrestatore_Contatti.AppendChild(Elemento1)

                ' RiferimentoAmministrazione is attached before its text is set. Setting InnerText
                ' changes the attached node in place, so the order of these two lines does not
                ' affect the output.
                NodoFatturaElettronicaHeader_CedentePrestatore.AppendChild(NodoFatturaElettronicaHeader_CedentePrestatore_RiferimentoAmministrazione)
                ' RiferimentoAmministrazione is empty when the column was null.
                NodoFatturaElettronicaHeader_CedentePrestatore_RiferimentoAmministrazione.InnerText = basCostanti.ControlloCaratteri(Trim(rifamministrazione), False)

                ' The header-level RappresentanteFiscale follows CedentePrestatore and precedes
                ' CessionarioCommittente in the output. Its DatiAnagrafici goes directly under it.
                NodoFatturaElettronicaHeader.AppendChild(NodoFatturaElettronicaHeader_RappresentanteFiscale)
                ' This DatiAnagrafici node is a child of the header-level RappresentanteFiscale
                ' only. The RappresentanteFiscale inside CessionarioCommittente uses a different
                ' node and has no DatiAnagrafici.
                NodoFatturaElettronicaHeader_RappresentanteFiscale.AppendChild(NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici)
                NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici.AppendChild(NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici_IdFiscaleIVA)
                Elemento1 = basCostanti.docXMLFatture.CreateElement("IdPaese")
                If Not IsDBNull(rspCessionario.Fields("NAZIONERF").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("NAZIONERF").Value, False)
                End If
                ' IdPaese is written here even when NAZIONERF is null, and even when IdCodice
                ' below ends up empty.
                NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici_IdFiscaleIVA.AppendChild(Elemento1)
                Elemento1 = basCostanti.docXMLFatture.CreateElement("IdCodice")
                ' This IdCodice has no fiscal-code fallback; it stays empty when PARTITAIVARF is
                ' null or empty.
                If Not IsDBNull(rspCessionario.Fields("PARTITAIVARF").Value) Then

                    If Len(rspCessionario.Fields("PARTITAIVARF").Value) > 0 Then
                        ' The value goes to ControlloCaratteri without Trim, unlike IdCodice of
                        ' CedentePrestatore.
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("PARTITAIVARF").Value, False)
                    End If

                End If
                NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici_IdFiscaleIVA.AppendChild(Elemento1)

                ' CodiceFiscale, Titolo and CodEORI of this representative are always empty.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("CodiceFiscale")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici.AppendChild(Elemento1)

                ' Anagrafica follows the empty CodiceFiscale, so this DatiAnagrafici has
                ' IdFiscaleIVA, CodiceFiscale and Anagrafica in that order.
                NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici.AppendChild(NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici_Anagrafica)
                Elemento1 = basCostanti.docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(rspCessionario.Fields("RAGIONESOCIALERF").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("RAGIONESOCIALERF").Value, False)
                End If
                NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici_Anagrafica.AppendChild(Elemento1)
                ' Here Nome and Cognome are written even when NomeRF or CognomeRF is null, with no
                ' text. CedentePrestatore instead leaves out a name field that is null or empty.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("Nome")
                If Not IsDBNull(rspCessionario.Fields("NomeRF").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("NomeRF").Value, False)
                End If

                NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici_Anagrafica.AppendChild(Elemento1)
                Elemento1 = basCostanti.docXMLFatture.CreateElement("Cognome")
                If Not IsDBNull(rspCessionario.Fields("CognomeRF").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("CognomeRF").Value, False)
                End If
                NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici_Anagrafica.AppendChild(Elemento1)
                Elemento1 = basCostanti.docXMLFatture.CreateElement("Titolo")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici_Anagrafica.AppendChild(Elemento1)
                Elemento1 = basCostanti.docXMLFatture.CreateElement("CodEORI")
                Elemento1.InnerText = ""
                NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante_DatiAnagrafici_Anagrafica.AppendChild(Elemento1)
            End If

            ' The recordset is closed before the variable is reused. The invoice row is read once
            ' more at the end of the method for the intermediary section.
            rspCessionario.Close()
            rspCessionario = Nothing

            rspCessionario = New ADODB.Recordset
            ' AZIENDE is read again because the first recordset was closed. The same company row
            ' now fills CessionarioCommittente.
            rspCessionario.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(basCostanti.CodAnaAzienda, "'", "''") & "'", basCostanti.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not rspCessionario.EOF Then
                ' With no AZIENDE row, CessionarioCommittente is not appended at all. Neither its
                ' StabileOrganizzazione nor its nested RappresentanteFiscale is written either,
                ' whatever FatturaSDI holds.
                NodoFatturaElettronicaHeader.AppendChild(NodoFatturaElettronicaHeader_CessionarioCommittente)
                NodoFatturaElettronicaHeader_CessionarioCommittente.AppendChild(NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici)
                ' IdFiscaleIVA is attached before the PARTITAIVA test. When that column is null or
                ' empty, the output has an empty IdFiscaleIVA element with no IdPaese and no
                ' IdCodice.
                NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici.AppendChild(NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici_IdFiscaleIva)

                ' IdPaese and IdCodice are created only when PARTITAIVA holds text.
                If Not IsDBNull(rspCessionario.Fields("PARTITAIVA").Value) Then

                    If Len(rspCessionario.Fields("PARTITAIVA").Value) > 0 Then
                        Elemento1 = basCostanti.docXMLFatture.CreateElement("IdPaese")
                        If Not IsDBNull(rspCessionario.Fields("NAZIONE").Value) Then
                            Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("NAZIONE").Value, False)
                        End If
                        NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici_IdFiscaleIva.AppendChild(Elemento1)

                        Elemento1 = basCostanti.docXMLFatture.CreateElement("IdCodice")
                        ' PARTITAIVA is passed to ControlloCaratteri untrimmed, whereas
                        ' CodiceFiscale below is trimmed first.
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("PARTITAIVA").Value, False)
                        NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici_IdFiscaleIva.AppendChild(Elemento1)
                    End If

                End If

                ' Unlike CedentePrestatore, CodiceFiscale is written here whenever the column is
                ' not null, even when it holds an empty string.
                If Not IsDBNull(rspCessionario.Fields("CODICEFISCALE").Value) Then
                    Elemento1 = basCostanti.docXMLFatture.CreateElement("CodiceFiscale")
                    ' An all-space CODICEFISCALE still produces a CodiceFiscale element; Trim
                    ' reduces it to an empty string before ControlloCaratteri.
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(Trim(rspCessionario.Fields("CODICEFISCALE").Value), False)
                    NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici.AppendChild(Elemento1)
                End If

                ' Anagrafica is attached after the optional CodiceFiscale. The order inside
                ' DatiAnagrafici is IdFiscaleIVA, then CodiceFiscale when present, then
                ' Anagrafica.
                NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici.AppendChild(NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici_Anagrafica)
                Elemento1 = basCostanti.docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(rspCessionario.Fields("RAGIONESOCIALE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("RAGIONESOCIALE").Value, False)
                End If
                NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici_Anagrafica.AppendChild(Elemento1)
                ' Unlike in CedentePrestatore, every name field of CessionarioCommittente is
                ' written. Denominazione, Nome, Cognome, Titolo and CodEORI always appear here,
                ' empty when their column is null.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("Nome")
                If Not IsDBNull(rspCessionario.Fields("Nome").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("Nome").Value, False)
                End If

                NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici_Anagrafica.AppendChild(Elemento1)
                Elemento1 = basCostanti.docXMLFatture.CreateElement("Cognome")
                If Not IsDBNull(rspCessionario.Fields("Cognome").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("Cognome").Value, False)
                End If
                NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici_Anagrafica.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Titolo")
                If Not IsDBNull(rspCessionario.Fields("Titolo").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("Titolo").Value, False)
                End If
                NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici_Anagrafica.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("CodEORI")
                If Not IsDBNull(rspCessionario.Fields("CodEORI").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("CodEORI").Value, False)
                End If
                NodoFatturaElettronicaHeader_CessionarioCommittente_DatiAnagrafici_Anagrafica.AppendChild(Elemento1)

                ' Sede reads the plain address columns of AZIENDE, with the same null handling and
                ' uppercasing as the Sede of CedentePrestatore.
                NodoFatturaElettronicaHeader_CessionarioCommittente.AppendChild(NodoFatturaElettronicaHeader_CessionarioCommittente_Sede)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Indirizzo")
                If Not IsDBNull(rspCessionario.Fields("Indirizzo").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("Indirizzo").Value, False)
                End If
                NodoFatturaElettronicaHeader_CessionarioCommittente_Sede.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("NumeroCivico")
                If Not IsDBNull(rspCessionario.Fields("NumeroCivico").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("NumeroCivico").Value, False)
                End If
                NodoFatturaElettronicaHeader_CessionarioCommittente_Sede.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("CAP")
                If Not IsDBNull(rspCessionario.Fields("CAP").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("CAP").Value, False)
                End If
                NodoFatturaElettronicaHeader_CessionarioCommittente_Sede.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Comune")
                If Not IsDBNull(rspCessionario.Fields("Comune").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("Comune").Value, False)
                End If
                NodoFatturaElettronicaHeader_CessionarioCommittente_Sede.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Provincia")

                If Not IsDBNull(rspCessionario.Fields("Provincia").Value) Then
                    Elemento1.InnerText = UCase(basCostanti.ControlloCaratteri(UCase(rspCessionario.Fields("Provincia").Value), False))
                End If
                NodoFatturaElettronicaHeader_CessionarioCommittente_Sede.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Nazione")
                If Not IsDBNull(rspCessionario.Fields("Nazione").Value) Then
                    Elemento1.InnerText = UCase(basCostanti.ControlloCaratteri(rspCessionario.Fields("Nazione").Value, False))
                End If
                NodoFatturaElettronicaHeader_CessionarioCommittente_Sede.AppendChild(Elemento1)

                ' StabileOrganizzazione and RappresentanteFiscale of CessionarioCommittente are
                ' written only for FPR12 transmissions. For FPA12, the STABILE and RF columns of
                ' AZIENDE are not read here.
                If FatturaSDI = True Then
                    ' StabileOrganizzazione is appended after Sede and before the nested
                    ' RappresentanteFiscale. The order of these two AppendChild calls on
                    ' CessionarioCommittente fixes the order in the output.
                    NodoFatturaElettronicaHeader_CessionarioCommittente.AppendChild(NodoFatturaElettronicaHeader_CessionarioCommittente_StabileOrganizzazione)

                    Elemento1 = basCostanti.docXMLFatture.CreateElement("Indirizzo")
                    If Not IsDBNull(rspCessionario.Fields("IndirizzoSTABILE").Value) Then
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("IndirizzoSTABILE").Value, False)
                    End If
                    NodoFatturaElettronicaHeader_CessionarioCommittente_StabileOrganizzazione.AppendChild(Elemento1)

                    Elemento1 = basCostanti.docXMLFatture.CreateElement("NumeroCivico")
                    If Not IsDBNull(rspCessionario.Fields("NumeroCivicoSTABILE").Value) Then
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("NumeroCivicoSTABILE").Value, False)
                    End If
                    NodoFatturaElettronicaHeader_CessionarioCommittente_StabileOrganizzazione.AppendChild(Elemento1)

                    Elemento1 = basCostanti.docXMLFatture.CreateElement("CAP")
                    If Not IsDBNull(rspCessionario.Fields("CAPSTABILE").Value) Then
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("CAPSTABILE").Value, False)
                    End If
                    NodoFatturaElettronicaHeader_CessionarioCommittente_StabileOrganizzazione.AppendChild(Elemento1)


                    Elemento1 = basCostanti.docXMLFatture.CreateElement("Comune")
                    If Not IsDBNull(rspCessionario.Fields("ComuneSTABILE").Value) Then
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("ComuneSTABILE").Value, False)
                    End If
                    NodoFatturaElettronicaHeader_CessionarioCommittente_StabileOrganizzazione.AppendChild(Elemento1)

                    Elemento1 = basCostanti.docXMLFatture.CreateElement("Provincia")

                    If Not IsDBNull(rspCessionario.Fields("ProvinciaSTABILE").Value) Then
                        Elemento1.InnerText = UCase(basCostanti.ControlloCaratteri(UCase(rspCessionario.Fields("ProvinciaSTABILE").Value), False))
                    End If
                    NodoFatturaElettronicaHeader_CessionarioCommittente_StabileOrganizzazione.AppendChild(Elemento1)

                    Elemento1 = basCostanti.docXMLFatture.CreateElement("Nazione")
                    If Not IsDBNull(rspCessionario.Fields("NazioneSTABILE").Value) Then
                        Elemento1.InnerText = UCase(basCostanti.ControlloCaratteri(rspCessionario.Fields("NazioneSTABILE").Value, False))
                    End If
                    NodoFatturaElettronicaHeader_CessionarioCommittente_StabileOrganizzazione.AppendChild(Elemento1)


                    ' The node appended here has the element name RappresentanteFiscale. It is
                    ' attached before its children exist and is filled in place by the appends
                    ' that follow.
                    NodoFatturaElettronicaHeader_CessionarioCommittente.AppendChild(NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante)

                    ' IdPaese goes into the IdFiscaleIVA node held by the variable ending in
                    ' CodiceFiscale. That node is still detached at this point and is attached
                    ' only after IdCodice has been decided.
                    Elemento1 = basCostanti.docXMLFatture.CreateElement("IdPaese")
                    If Not IsDBNull(rspCessionario.Fields("NAZIONERF").Value) Then
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("NAZIONERF").Value, False)
                    End If
                    NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittent_DatiAnagrafici_CodiceFiscale.AppendChild(Elemento1)

                    Elemento1 = basCostanti.docXMLFatture.CreateElement("IdCodice")
                    ' With PARTITAIVARF null or empty, this IdCodice element is created but never
                    ' appended.
                    If Not IsDBNull(rspCessionario.Fields("PARTITAIVARF").Value) Then
                        If Len(rspCessionario.Fields("PARTITAIVARF").Value) > 0 Then
                            Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("PARTITAIVARF").Value, False)
                            ' IdCodice is added only when PARTITAIVARF has text, whereas IdPaese
                            ' is always added. An empty PARTITAIVARF leaves IdFiscaleIVA holding
                            ' only IdPaese.
                            NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittent_DatiAnagrafici_CodiceFiscale.AppendChild(Elemento1)
                        End If
                    End If
                    ' IdFiscaleIVA is attached after its children are built but before
                    ' Denominazione, Nome and Cognome, so it stays the first child. Unlike the
                    ' header-level RappresentanteFiscale, these names go directly under the node
                    ' with no Anagrafica wrapper.
                    NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante.AppendChild(NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittent_DatiAnagrafici_CodiceFiscale)

                    ' Denominazione, Nome and Cognome are appended even when their RF column is
                    ' null, with no text. This nested representative gets no Titolo or CodEORI.
                    Elemento1 = basCostanti.docXMLFatture.CreateElement("Denominazione")
                    If Not IsDBNull(rspCessionario.Fields("RAGIONESOCIALERF").Value) Then
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("RAGIONESOCIALERF").Value, False)
                    End If
                    NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante.AppendChild(Elemento1)

                    Elemento1 = basCostanti.docXMLFatture.CreateElement("Nome")
                    If Not IsDBNull(rspCessionario.Fields("NomeRF").Value) Then
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("NomeRF").Value, False)
                    End If
                    NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante.AppendChild(Elemento1)

                    Elemento1 = basCostanti.docXMLFatture.CreateElement("Cognome")
                    If Not IsDBNull(rspCessionario.Fields("CognomeRF").Value) Then
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("CognomeRF").Value, False)
                    End If
                    NodoFatturaElettronicaHeader_RappresentanteFiscale_Rappresentante.AppendChild(Elemento1)

                End If

            End If
            ' On the normal path the recordset is closed and cleared here, before the intermediary
            ' read opens a new one.
            rspCessionario.Close()
            rspCessionario = Nothing


            ' Terzo intermediario
            rspCessionario = New ADODB.Recordset
            ' T_Cessionario is read again with the same filter as before. If no row matches,
            ' neither TerzoIntermediarioOSoggettoEmittente nor SoggettoEmittente is written.
            rspCessionario.Open("SELECT * FROM T_Cessionario WHERE CODICEAZ='" & Replace(basCostanti.CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & " AND NTESTATA=" & NrTestata & "", basCostanti.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not rspCessionario.EOF Then

                ' TerzoIntermediarioOSoggettoEmittente is the last container appended to the
                ' header, so it comes after CessionarioCommittente. Only SoggettoEmittente follows
                ' it.
                NodoFatturaElettronicaHeader.AppendChild(NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittente)
                NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittente.AppendChild(NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittente_DatiAnagrafici)
                NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittente_DatiAnagrafici.AppendChild(NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittent_DatiAnagrafici_IdFiscaleIVA)
                ' IdPaese is written even when NAZIONESE is null, with no text.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("IdPaese")
                If Not IsDBNull(rspCessionario.Fields("NAZIONESE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("NAZIONESE").Value, False)
                End If
                NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittent_DatiAnagrafici_IdFiscaleIVA.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("IdCodice")
                ' Same fallback as for CedentePrestatore: CODICEFISCALESE replaces an empty
                ' PARTITAIVASE. A null PARTITAIVASE leaves IdCodice empty.
                If Not IsDBNull(rspCessionario.Fields("PARTITAIVASE").Value) Then
                    If Len(rspCessionario.Fields("PARTITAIVASE").Value) > 0 Then

                        ' PARTITAIVASE is not trimmed, while the CODICEFISCALESE fallback is.
                        ' Because the length test uses the untrimmed value, an all-space
                        ' PARTITAIVASE passes it and is written as ControlloCaratteri returns it.
                        Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("PARTITAIVASE").Value, False)
                    Else
                        If Not IsDBNull(rspCessionario.Fields("CODICEFISCALESE").Value) Then
                            Elemento1.InnerText = basCostanti.ControlloCaratteri(Trim(rspCessionario.Fields("CODICEFISCALESE").Value), False)
                        End If
                    End If
                End If
                NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittent_DatiAnagrafici_IdFiscaleIVA.AppendChild(Elemento1)

                ' CodiceFiscale is always written here, empty when CODICEFISCALESE is null.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("CodiceFiscale")
                If Not IsDBNull(rspCessionario.Fields("CodiceFiscaleSE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(Trim(rspCessionario.Fields("CodiceFiscaleSE").Value), False)
                End If
                ' CodiceFiscale sits between IdFiscaleIVA and Anagrafica because it is appended
                ' after IdFiscaleIVA and before the Anagrafica append on the next line.
                NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittente_DatiAnagrafici.AppendChild(Elemento1)
                NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittente_DatiAnagrafici.AppendChild(NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittent_Anagrafica)

                ' All five Anagrafica children are written: Denominazione, Nome, Cognome, Titolo
                ' and CodEORI, each empty when its SE column is null.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(rspCessionario.Fields("RAGIONESOCIALESE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("RAGIONESOCIALESE").Value, False)
                End If
                NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittent_Anagrafica.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Nome")
                If Not IsDBNull(rspCessionario.Fields("NomeSE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("NomeSE").Value, False)
                End If
                NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittent_Anagrafica.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Cognome")
                If Not IsDBNull(rspCessionario.Fields("CognomeSE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("CognomeSE").Value, False)
                End If
                NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittent_Anagrafica.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("Titolo")
                If Not IsDBNull(rspCessionario.Fields("TitoloSE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("TitoloSE").Value, False)
                End If
                NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittent_Anagrafica.AppendChild(Elemento1)

                Elemento1 = basCostanti.docXMLFatture.CreateElement("CodEORI")
                If Not IsDBNull(rspCessionario.Fields("CodEORISE").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("CodEORISE").Value, False)
                End If
                NodoFatturaElettronicaHeader_TerzoIntermediarioOSoggettoEmittent_Anagrafica.AppendChild(Elemento1)

                ' SoggettoEmittente goes directly under FatturaElettronicaHeader, after
                ' TerzoIntermediarioOSoggettoEmittente. It is empty when TIPOSOGG is null.
                Elemento1 = basCostanti.docXMLFatture.CreateElement("SoggettoEmittente")
                If Not IsDBNull(rspCessionario.Fields("TIPOSOGG").Value) Then
                    Elemento1.InnerText = basCostanti.ControlloCaratteri(rspCessionario.Fields("TIPOSOGG").Value, False)
                End If
                ' This is the last append of the method, so whenever SoggettoEmittente is written
                ' it is the final child of FatturaElettronicaHeader.
                NodoFatturaElettronicaHeader.AppendChild(Elemento1)
            End If

            ' Closing and clearing here on the normal path leaves nothing for the Finally block to
            ' close.
            rspCessionario.Close()
            rspCessionario = Nothing

        Catch ex As Exception
            ' The exception is reported and not rethrown. The caller goes on with a header built
            ' only up to the failing step.
            basGestioneErrore.GestioneErroreNet(0, ex.Message, "CreaIntestazionetd20", False)
        Finally
            ' Finally closes a recordset only if it is still open, which happens only when an
            ' exception interrupted a section; it does not set the variable to Nothing. On the
            ' normal path both variables are already Nothing and the tests skip the calls.
            If AppoggioRec IsNot Nothing AndAlso AppoggioRec.State = ADODB.ObjectStateEnum.adStateOpen Then AppoggioRec.Close()
            If rspCessionario IsNot Nothing AndAlso rspCessionario.State = ADODB.ObjectStateEnum.adStateOpen Then rspCessionario.Close()
        End Try

    End Sub
End Module
