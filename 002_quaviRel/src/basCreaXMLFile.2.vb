' Builds the FatturaElettronicaHeader element of an electronic invoice inside the shared document
' docXMLFatture. It fills the transmission, seller, optional tax representative, buyer and
' third-party issuer blocks from database rows. Transmitter and seller values come from the
' AZIENDE row of company CodAnaAzienda; the recipient code, buyer and intermediary values come
' from the T_Cessionario row for that company and the given sending number. Values are read
' through ADODB recordsets on the shared connection Base and written as the text of new elements,
' and the order of appends is the order of elements in the output. The parent node must already
' sit in docXMLFatture at the child position chosen by FoglioStile, and the shared NodoPadre and
' Elemento1 variables are overwritten along the way.
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Math

Partial Module basCreaXMLFile


    ''' <summary>
    ''' NrProgressivo becomes the ProgressivoInvio text and also selects the T_Cessionario row, so
    ''' the same number ties the transmission block to its buyer. Exceptions are passed to
    ''' GestioneErroreNet rather than rethrown, so any nodes appended before a failure stay in
    ''' docXMLFatture.
    ''' </summary>
    Sub CreaIntestazione10(ByVal NrProgressivo As Long)
        ' Both recordsets are declared outside the Try so that the Catch block can close whichever
        ' one is still open.
        Dim Rst As ADODB.Recordset = Nothing
        Dim rst1 As ADODB.Recordset = Nothing
        Try
            Dim NodoFE As XmlNode
            '
            Dim NTrasmissione As XmlNode
            Dim NTrasmittente As XmlNode
            Dim NContattiTrasmittente As XmlNode
            '
            Dim NCedentePrestatore As XmlNode
            Dim DatiAnagraficiCP As XmlNode
            Dim IdFiscaleIVACP As XmlNode
            Dim AnagraficaCP As XmlNode
            Dim Sede As XmlNode
            Dim StabileOrganizzazione As XmlNode
            Dim IscrizioneREA As XmlNode
            Dim ContattiCedente As XmlNode
            Dim RiferimentoAmministrazione As XmlNode
            Dim RappresentanteFiscale As XmlNode
            Dim DatiAnagraficiRappresentante As XmlNode
            Dim IdFiscaleIVARappresentante As XmlNode
            Dim AnagraficaRappresentante As XmlNode
            Dim CessionarioCommittente As XmlNode
            Dim DatiAnagraficiCessionario As XmlNode
            Dim IdFiscaleIVACessionario As XmlNode
            Dim AnagraficaCessionario As XmlNode
            Dim SedeCessionario As XmlNode
            Dim TerzoIntermediario As XmlNode
            Dim DatiAnagraficiIntermediario As XmlNode
            Dim IdFiscaleIVAIntermediario As XmlNode
            Dim AnagraficaIntermediario As XmlNode
            '
            NodoPadre = Nothing


            ' Every container node is created up front with an empty namespace URI, so the header
            ' elements carry no namespace. Each container is attached only later, and a node that
            ' is never appended does not appear in the output.
            NodoFE = docXMLFatture.CreateNode(XmlNodeType.Element, "FatturaElettronicaHeader", "")
            NTrasmissione = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiTrasmissione", "")
            NTrasmittente = docXMLFatture.CreateNode(XmlNodeType.Element, "IdTrasmittente", "")
            NContattiTrasmittente = docXMLFatture.CreateNode(XmlNodeType.Element, "ContattiTrasmittente", "")
            '
            NCedentePrestatore = docXMLFatture.CreateNode(XmlNodeType.Element, "CedentePrestatore", "")
            DatiAnagraficiCP = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiAnagrafici", "")
            IdFiscaleIVACP = docXMLFatture.CreateNode(XmlNodeType.Element, "IdFiscaleIVA", "")
            AnagraficaCP = docXMLFatture.CreateNode(XmlNodeType.Element, "Anagrafica", "")
            Sede = docXMLFatture.CreateNode(XmlNodeType.Element, "Sede", "")
            StabileOrganizzazione = docXMLFatture.CreateNode(XmlNodeType.Element, "StabileOrganizzazione", "")
            IscrizioneREA = docXMLFatture.CreateNode(XmlNodeType.Element, "IscrizioneREA", "")
            ContattiCedente = docXMLFatture.CreateNode(XmlNodeType.Element, "Contatti", "")
            RiferimentoAmministrazione = docXMLFatture.CreateNode(XmlNodeType.Element, "RiferimentoAmministrazione", "")
            RappresentanteFiscale = docXMLFatture.CreateNode(XmlNodeType.Element, "RappresentanteFiscale", "")
            DatiAnagraficiRappresentante = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiAnagrafici", "")
            IdFiscaleIVARappresentante = docXMLFatture.CreateNode(XmlNodeType.Element, "IdFiscaleIVA", "")
            AnagraficaRappresentante = docXMLFatture.CreateNode(XmlNodeType.Element, "Anagrafica", "")
            '
            CessionarioCommittente = docXMLFatture.CreateNode(XmlNodeType.Element, "CessionarioCommittente", "")
            DatiAnagraficiCessionario = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiAnagrafici", "")
            IdFiscaleIVACessionario = docXMLFatture.CreateNode(XmlNodeType.Element, "IdFiscaleIVA", "")
            AnagraficaCessionario = docXMLFatture.CreateNode(XmlNodeType.Element, "Anagrafica", "")
            SedeCessionario = docXMLFatture.CreateNode(XmlNodeType.Element, "Sede", "")
            TerzoIntermediario = docXMLFatture.CreateNode(XmlNodeType.Element, "TerzoIntermediarioOSoggettoEmittente", "")
            DatiAnagraficiIntermediario = docXMLFatture.CreateNode(XmlNodeType.Element, "DatiAnagrafici", "")
            IdFiscaleIVAIntermediario = docXMLFatture.CreateNode(XmlNodeType.Element, "IdFiscaleIVA", "")
            AnagraficaIntermediario = docXMLFatture.CreateNode(XmlNodeType.Element, "Anagrafica", "")
            Rst = New ADODB.Recordset
            rst1 = New ADODB.Recordset

            ' FoglioStile moves the expected parent node one position along the document's
            ' top-level children, to index 2 instead of 1. If no node sits at that index, the
            ' AppendChild below fails and the Catch block reports it.
            If FoglioStile Then
                NodoPadre = docXMLFatture.ChildNodes(2)
            Else
                NodoPadre = docXMLFatture.ChildNodes(1)
            End If

            NodoPadre.AppendChild(NodoFE)

            ' DatiTrasmissione and its IdTrasmittente are attached before the company row is read.
            ' When AZIENDE has no matching row they therefore stay in the header as empty
            ' containers, and no seller block is written.
            NodoFE.AppendChild(NTrasmissione)
            NTrasmissione.AppendChild(NTrasmittente)

            ' Single quotes in the company code are doubled, so a code like AB'C stays inside the
            ' SQL string literal. The recordset is opened read-only and only its first record is
            ' used.
            Rst.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not Rst.EOF Then
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If Not IsDBNull(Rst.Fields("NAZIONE").Value) Then Elemento1.InnerText = Rst.Fields("NAZIONE").Value
                NTrasmittente.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                If Not IsDBNull(Rst.Fields("IDCODICE").Value) Then Elemento1.InnerText = Rst.Fields("IDCODICE").Value
                NTrasmittente.AppendChild(Elemento1)

                ' ProgressivoInvio goes to DatiTrasmissione, not IdTrasmittente, so it follows the
                ' IdTrasmittente container in output order. A Long of 42 becomes the text "42"
                ' through implicit conversion.
                Elemento1 = docXMLFatture.CreateElement("ProgressivoInvio")
                Elemento1.InnerText = NrProgressivo
                NTrasmissione.AppendChild(Elemento1)

                ' FormatoTrasmissione is always the fixed literal SDI10, whatever the data.
                Elemento1 = docXMLFatture.CreateElement("FormatoTrasmissione")
                Elemento1.InnerText = "SDI10"
                NTrasmissione.AppendChild(Elemento1)

                rst1 = New ADODB.Recordset
                ' The same T_Cessionario query is run again later for the buyer block; here it
                ' only supplies CodiceDestinatario, which is left out entirely when no row
                ' matches. NrProgressivo is concatenated as a bare number, without quotes.
                rst1.Open("SELECT * FROM T_Cessionario WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                If Not rst1.EOF Then
                    Elemento1 = docXMLFatture.CreateElement("CodiceDestinatario")
                    If Not IsDBNull(rst1.Fields("CODICEDESTINATARIOPA").Value) Then Elemento1.InnerText = rst1.Fields("CODICEDESTINATARIOPA").Value
                    NTrasmissione.AppendChild(Elemento1)
                End If
                ' rst1 is closed and cleared here, so the Catch block's check finds nothing left
                ' to close for it.
                rst1.Close()
                rst1 = Nothing

                ' Appending ContattiTrasmittente after CodiceDestinatario fixes the child order as
                ' IdTrasmittente, ProgressivoInvio, FormatoTrasmissione, CodiceDestinatario,
                ' ContattiTrasmittente. Its Telefono and Email come from TELEFONOT and EMAILT and
                ' are written as empty elements when null.
                NTrasmissione.AppendChild(NContattiTrasmittente)

                Elemento1 = docXMLFatture.CreateElement("Telefono")
                If Not IsDBNull(Rst.Fields("TELEFONOT").Value) Then Elemento1.InnerText = Rst.Fields("TELEFONOT").Value
                NContattiTrasmittente.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Email")
                If Not IsDBNull(Rst.Fields("EMAILT").Value) Then Elemento1.InnerText = Rst.Fields("EMAILT").Value
                NContattiTrasmittente.AppendChild(Elemento1)


                ' The seller block reuses the AZIENDE row that is already open, so the NAZIONE
                ' column feeds both the transmitter IdPaese and the seller IdPaese.
                NodoFE.AppendChild(NCedentePrestatore)
                NCedentePrestatore.AppendChild(DatiAnagraficiCP)
                DatiAnagraficiCP.AppendChild(IdFiscaleIVACP)

                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If Not IsDBNull(Rst.Fields("NAZIONE").Value) Then Elemento1.InnerText = Rst.Fields("NAZIONE").Value
                IdFiscaleIVACP.AppendChild(Elemento1)

                ' Example: PARTITAIVA empty and CODICEFISCALE set gives IdCodice the CODICEFISCALE
                ' value. If both are null, IdCodice is still appended, with no text.
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                ' The fallback to CODICEFISCALE runs when PARTITAIVA is null or an empty string.
                If Not IsDBNull(Rst.Fields("PARTITAIVA").Value) AndAlso Len(Rst.Fields("PARTITAIVA").Value) > 0 Then
                    Elemento1.InnerText = Rst.Fields("PARTITAIVA").Value
                Else
                    If Not IsDBNull(Rst.Fields("CODICEFISCALE").Value) Then Elemento1.InnerText = Rst.Fields("CODICEFISCALE").Value
                End If
                IdFiscaleIVACP.AppendChild(Elemento1)

                ' The separate CodiceFiscale element is written only when the column holds at
                ' least one character. It comes before Anagrafica because it is appended first.
                If Not IsDBNull(Rst.Fields("CodiceFiscale").Value) Then
                    If Len(Rst.Fields("CodiceFiscale").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                        Elemento1.InnerText = Rst.Fields("CodiceFiscale").Value
                        DatiAnagraficiCP.AppendChild(Elemento1)
                    End If
                End If
                DatiAnagraficiCP.AppendChild(AnagraficaCP)
                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(Rst.Fields("RAGIONESOCIALE").Value) Then Elemento1.InnerText = Rst.Fields("RAGIONESOCIALE").Value
                AnagraficaCP.AppendChild(Elemento1)

                ' Nome, Cognome, Titolo and CodEORI follow one pattern: the element is created and
                ' appended only when its column is neither null nor empty. Denominazione, by
                ' contrast, is always appended and is empty when null.
                If Not IsDBNull(Rst.Fields("Nome").Value) Then
                    If Len(Rst.Fields("Nome").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Nome")
                        Elemento1.InnerText = Rst.Fields("Nome").Value
                        AnagraficaCP.AppendChild(Elemento1)
                    End If
                End If

                If Not IsDBNull(Rst.Fields("Cognome").Value) Then
                    If Len(Rst.Fields("Cognome").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Cognome")
                        Elemento1.InnerText = Rst.Fields("Cognome").Value
                        AnagraficaCP.AppendChild(Elemento1)
                    End If
                End If
                If Not IsDBNull(Rst.Fields("Titolo").Value) Then
                    If Len(Rst.Fields("Titolo").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Titolo")
                        Elemento1.InnerText = Rst.Fields("Titolo").Value
                        AnagraficaCP.AppendChild(Elemento1)
                    End If
                End If
                If Not IsDBNull(Rst.Fields("CodEORI").Value) Then
                    If Len(Rst.Fields("CodEORI").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("CodEORI")
                        Elemento1.InnerText = Rst.Fields("CodEORI").Value
                        AnagraficaCP.AppendChild(Elemento1)
                    End If
                End If

                ' The albo fields and RegimeFiscale are always appended to DatiAnagrafici after
                ' Anagrafica, so a null column gives an empty element rather than a missing one.
                Elemento1 = docXMLFatture.CreateElement("AlboProfessionale")
                If Not IsDBNull(Rst.Fields("AlboProfessionale").Value) Then Elemento1.InnerText = Rst.Fields("AlboProfessionale").Value
                DatiAnagraficiCP.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("ProvinciaAlbo")
                If Not IsDBNull(Rst.Fields("ProvinciaAlbo").Value) Then Elemento1.InnerText = Rst.Fields("ProvinciaAlbo").Value
                DatiAnagraficiCP.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroIscrizioneAlbo")
                If Not IsDBNull(Rst.Fields("NumeroIscrizioneAlbo").Value) Then Elemento1.InnerText = Rst.Fields("NumeroIscrizioneAlbo").Value
                DatiAnagraficiCP.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("DataIscrizioneAlbo")
                ' Only DataIscrizioneAlbo goes through FormattaData, with False as its second
                ' argument; the other albo columns are copied as raw column text.
                If Not IsDBNull(Rst.Fields("DataIscrizioneAlbo").Value) Then Elemento1.InnerText = FormattaData(Rst.Fields("DataIscrizioneAlbo").Value, False)
                DatiAnagraficiCP.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("RegimeFiscale")
                If Not IsDBNull(Rst.Fields("RegimeFiscale").Value) Then Elemento1.InnerText = Rst.Fields("RegimeFiscale").Value
                DatiAnagraficiCP.AppendChild(Elemento1)


                ' Sede follows DatiAnagrafici in CedentePrestatore, and all six address elements
                ' are always written, each empty when its column is null.
                NCedentePrestatore.AppendChild(Sede)

                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If Not IsDBNull(Rst.Fields("Indirizzo").Value) Then Elemento1.InnerText = Rst.Fields("Indirizzo").Value
                Sede.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If Not IsDBNull(Rst.Fields("NumeroCivico").Value) Then Elemento1.InnerText = Rst.Fields("NumeroCivico").Value
                Sede.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CAP")
                If Not IsDBNull(Rst.Fields("CAP").Value) Then Elemento1.InnerText = Rst.Fields("CAP").Value
                Sede.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Comune")
                If Not IsDBNull(Rst.Fields("Comune").Value) Then Elemento1.InnerText = Rst.Fields("Comune").Value
                Sede.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If Not IsDBNull(Rst.Fields("Provincia").Value) Then Elemento1.InnerText = Rst.Fields("Provincia").Value
                Sede.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If Not IsDBNull(Rst.Fields("Nazione").Value) Then Elemento1.InnerText = Rst.Fields("Nazione").Value
                Sede.AppendChild(Elemento1)

                'StabileOrganizzazione

                NCedentePrestatore.AppendChild(StabileOrganizzazione)

                ' StabileOrganizzazione is appended without any condition and reads the
                ' STABILE-suffixed columns, so the header always contains it, with empty children
                ' when those columns are null.
                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If Not IsDBNull(Rst.Fields("IndirizzoSTABILE").Value) Then Elemento1.InnerText = Rst.Fields("IndirizzoSTABILE").Value
                StabileOrganizzazione.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If Not IsDBNull(Rst.Fields("NumeroCivicoSTABILE").Value) Then Elemento1.InnerText = Rst.Fields("NumeroCivicoSTABILE").Value
                StabileOrganizzazione.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CAP")
                If Not IsDBNull(Rst.Fields("CAPSTABILE").Value) Then Elemento1.InnerText = Rst.Fields("CAPSTABILE").Value
                StabileOrganizzazione.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Comune")
                If Not IsDBNull(Rst.Fields("ComuneSTABILE").Value) Then Elemento1.InnerText = Rst.Fields("ComuneSTABILE").Value
                StabileOrganizzazione.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If Not IsDBNull(Rst.Fields("ProvinciaSTABILE").Value) Then Elemento1.InnerText = Rst.Fields("ProvinciaSTABILE").Value
                StabileOrganizzazione.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If Not IsDBNull(Rst.Fields("NazioneSTABILE").Value) Then Elemento1.InnerText = Rst.Fields("NazioneSTABILE").Value
                StabileOrganizzazione.AppendChild(Elemento1)

                ' IscrizioneREA is likewise always attached, right after StabileOrganizzazione,
                ' and is filled from the REA-related columns of the same AZIENDE row.
                NCedentePrestatore.AppendChild(IscrizioneREA)


                Elemento1 = docXMLFatture.CreateElement("Ufficio")
                If Not IsDBNull(Rst.Fields("UfficioREA").Value) Then Elemento1.InnerText = Rst.Fields("UfficioREA").Value
                IscrizioneREA.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroREA")
                If Not IsDBNull(Rst.Fields("NumeroREA").Value) Then Elemento1.InnerText = Rst.Fields("NumeroREA").Value
                IscrizioneREA.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CapitaleSociale")
                ' CapitaleSociale is the only REA value routed through FormattaNr, with False as
                ' its second argument. The other REA values are copied as raw text.
                If Not IsDBNull(Rst.Fields("CapitaleSociale").Value) Then Elemento1.InnerText = FormattaNr(Rst.Fields("CapitaleSociale").Value, False)
                IscrizioneREA.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("SocioUnico")
                If Not IsDBNull(Rst.Fields("SocioUnico").Value) Then Elemento1.InnerText = Rst.Fields("SocioUnico").Value
                IscrizioneREA.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("StatoLiquidazione")
                If Not IsDBNull(Rst.Fields("StatoLiquidazione").Value) Then Elemento1.InnerText = Rst.Fields("StatoLiquidazione").Value
                IscrizioneREA.AppendChild(Elemento1)

                'NCedentePrestatore
                NCedentePrestatore.AppendChild(ContattiCedente)

                ' Seller contacts come from the Telefono, Fax and Email columns, which are
                ' separate from the TELEFONOT and EMAILT columns used for the transmitter
                ' contacts.
                Elemento1 = docXMLFatture.CreateElement("Telefono")
                If Not IsDBNull(Rst.Fields("Telefono").Value) Then Elemento1.InnerText = Rst.Fields("Telefono").Value
                ContattiCedente.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Fax")
                If Not IsDBNull(Rst.Fields("Fax").Value) Then Elemento1.InnerText = Rst.Fields("Fax").Value
                ContattiCedente.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Email")
                If Not IsDBNull(Rst.Fields("Email").Value) Then Elemento1.InnerText = Rst.Fields("Email").Value
                ContattiCedente.AppendChild(Elemento1)

                NCedentePrestatore.AppendChild(RiferimentoAmministrazione)

                ' RiferimentoAmministrazione has no child elements; its text is set directly on
                ' the container appended just above, so a null column leaves an empty element in
                ' place.
                If Not IsDBNull(Rst.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) Then RiferimentoAmministrazione.InnerText = Rst.Fields("RIFERIMENTOAMMINISTRAZIONE").Value

                ' RAPPRESENTANTE FISCALE
                If (Not IsDBNull(Rst.Fields("PARTITAIVARF").Value) AndAlso Len(Rst.Fields("PARTITAIVARF").Value) > 0) OrElse (Not IsDBNull(Rst.Fields("CODICEFISCALERF").Value) AndAlso Len(Rst.Fields("CODICEFISCALERF").Value) > 0) Then NodoFE.AppendChild(RappresentanteFiscale)
                ' The tax representative block comes from the RF columns of the same AZIENDE row.
                ' It is appended only when PARTITAIVARF or CODICEFISCALERF holds text.
                RappresentanteFiscale.AppendChild(DatiAnagraficiRappresentante)
                ' When the condition above is false, this subtree is still built and filled but
                ' stays detached from NodoFE, so none of it reaches the output.
                DatiAnagraficiRappresentante.AppendChild(IdFiscaleIVARappresentante)

                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If Not IsDBNull(Rst.Fields("NAZIONERF").Value) Then Elemento1.InnerText = Rst.Fields("NAZIONERF").Value
                IdFiscaleIVARappresentante.AppendChild(Elemento1)

                ' Unlike the seller, CODICEFISCALERF is used only when PARTITAIVARF is
                ' an empty string, not when it is null.
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                If Not IsDBNull(Rst.Fields("PARTITAIVARF").Value) Then
                    If Len(Rst.Fields("PARTITAIVARF").Value) > 0 Then
                        Elemento1.InnerText = Rst.Fields("PARTITAIVARF").Value
                    Else
                        If Not IsDBNull(Rst.Fields("CODICEFISCALERF").Value) Then Elemento1.InnerText = Rst.Fields("CODICEFISCALERF").Value
                    End If
                End If
                IdFiscaleIVARappresentante.AppendChild(Elemento1)

                ' Once the block is attached, the representative's CodiceFiscale, Denominazione,
                ' Nome, Cognome, Titolo and CodEORI are always appended, unlike the seller's
                ' optional ones. Empty columns therefore produce empty elements.
                Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                If Not IsDBNull(Rst.Fields("CodiceFiscaleRF").Value) Then Elemento1.InnerText = Rst.Fields("CodiceFiscaleRF").Value
                DatiAnagraficiRappresentante.AppendChild(Elemento1)

                DatiAnagraficiRappresentante.AppendChild(AnagraficaRappresentante)

                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(Rst.Fields("RAGIONESOCIALERF").Value) Then Elemento1.InnerText = Rst.Fields("RAGIONESOCIALERF").Value
                AnagraficaRappresentante.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nome")
                If Not IsDBNull(Rst.Fields("NomeRF").Value) Then Elemento1.InnerText = Rst.Fields("NomeRF").Value
                AnagraficaRappresentante.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If Not IsDBNull(Rst.Fields("CognomeRF").Value) Then Elemento1.InnerText = Rst.Fields("CognomeRF").Value
                AnagraficaRappresentante.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Titolo")
                If Not IsDBNull(Rst.Fields("TitoloRF").Value) Then Elemento1.InnerText = Rst.Fields("TitoloRF").Value
                AnagraficaRappresentante.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CodEORI")
                If Not IsDBNull(Rst.Fields("CodEORIRF").Value) Then Elemento1.InnerText = Rst.Fields("CodEORIRF").Value
                AnagraficaRappresentante.AppendChild(Elemento1)

            End If
            ' The AZIENDE recordset is closed whether or not a row was found, before the same
            ' variable is reused for T_Cessionario.
            Rst.Close()
            Rst = Nothing
            '
            Rst = New ADODB.Recordset
            ' This reruns the query used for CodiceDestinatario. Without a matching row, no
            ' CessionarioCommittente, intermediary block or SoggettoEmittente is written.
            Rst.Open("SELECT * FROM T_Cessionario WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If Not Rst.EOF Then
                ' The buyer block follows the seller block, or the tax representative when that
                ' was attached, because appends to NodoFE keep their order.
                NodoFE.AppendChild(CessionarioCommittente)
                CessionarioCommittente.AppendChild(DatiAnagraficiCessionario)


                ' The buyer's IdPaese and IdCodice are written only when PARTITAIVA holds text.
                ' Otherwise IdFiscaleIVA is left out, and no fiscal code is used in its
                ' place.
                If Not IsDBNull(Rst.Fields("PARTITAIVA").Value) Then
                    If Len(Rst.Fields("PARTITAIVA").Value) > 0 Then
                        DatiAnagraficiCessionario.AppendChild(IdFiscaleIVACessionario)
                        Elemento1 = docXMLFatture.CreateElement("IdPaese")
                        If Not IsDBNull(Rst.Fields("NAZIONE").Value) Then Elemento1.InnerText = Rst.Fields("NAZIONE").Value
                        IdFiscaleIVACessionario.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("IdCodice")
                        Elemento1.InnerText = Rst.Fields("PARTITAIVA").Value
                        IdFiscaleIVACessionario.AppendChild(Elemento1)

                    End If
                End If


                ' The buyer's CodiceFiscale is written whenever the column is not null, even if it
                ' is an empty string, whereas the seller's needs at least one character. Example:
                ' PARTITAIVA null and CODICEFISCALE set gives a DatiAnagrafici with CodiceFiscale
                ' but no IdFiscaleIVA.
                If Not IsDBNull(Rst.Fields("CODICEFISCALE").Value) Then
                    Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                    Elemento1.InnerText = Rst.Fields("CODICEFISCALE").Value
                    DatiAnagraficiCessionario.AppendChild(Elemento1)
                End If
                DatiAnagraficiCessionario.AppendChild(AnagraficaCessionario)

                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(Rst.Fields("RAGIONESOCIALE").Value) Then Elemento1.InnerText = Rst.Fields("RAGIONESOCIALE").Value
                AnagraficaCessionario.AppendChild(Elemento1)

                ' Every buyer name field is always appended and is empty when null, so
                ' Denominazione, Nome and Cognome all appear together in Anagrafica.
                Elemento1 = docXMLFatture.CreateElement("Nome")
                If Not IsDBNull(Rst.Fields("Nome").Value) Then Elemento1.InnerText = Rst.Fields("Nome").Value
                AnagraficaCessionario.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If Not IsDBNull(Rst.Fields("Cognome").Value) Then Elemento1.InnerText = Rst.Fields("Cognome").Value
                AnagraficaCessionario.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Titolo")
                If Not IsDBNull(Rst.Fields("Titolo").Value) Then Elemento1.InnerText = Rst.Fields("Titolo").Value
                AnagraficaCessionario.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CodEORI")
                If Not IsDBNull(Rst.Fields("CodEORI").Value) Then Elemento1.InnerText = Rst.Fields("CodEORI").Value
                AnagraficaCessionario.AppendChild(Elemento1)

                ' The buyer address uses the unsuffixed address columns of T_Cessionario and, like
                ' the seller's Sede, always writes all six children.
                CessionarioCommittente.AppendChild(SedeCessionario)

                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If Not IsDBNull(Rst.Fields("Indirizzo").Value) Then Elemento1.InnerText = Rst.Fields("Indirizzo").Value
                SedeCessionario.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If Not IsDBNull(Rst.Fields("NumeroCivico").Value) Then Elemento1.InnerText = Rst.Fields("NumeroCivico").Value
                SedeCessionario.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CAP")
                If Not IsDBNull(Rst.Fields("CAP").Value) Then Elemento1.InnerText = Rst.Fields("CAP").Value
                SedeCessionario.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Comune")
                If Not IsDBNull(Rst.Fields("Comune").Value) Then Elemento1.InnerText = Rst.Fields("Comune").Value
                SedeCessionario.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If Not IsDBNull(Rst.Fields("Provincia").Value) Then Elemento1.InnerText = Rst.Fields("Provincia").Value
                SedeCessionario.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If Not IsDBNull(Rst.Fields("Nazione").Value) Then Elemento1.InnerText = Rst.Fields("Nazione").Value
                SedeCessionario.AppendChild(Elemento1)

                ' TERZO INTERMEDIARIO
                NodoFE.AppendChild(TerzoIntermediario)
                ' The intermediary block is attached whenever the T_Cessionario row exists, with
                ' no check that its SE-suffixed columns hold data. Empty columns therefore yield a
                ' block of empty elements.
                TerzoIntermediario.AppendChild(DatiAnagraficiIntermediario)
                DatiAnagraficiIntermediario.AppendChild(IdFiscaleIVAIntermediario)


                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If Not IsDBNull(Rst.Fields("NAZIONESE").Value) Then Elemento1.InnerText = Rst.Fields("NAZIONESE").Value
                IdFiscaleIVAIntermediario.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                ' As with the representative, CODICEFISCALESE replaces PARTITAIVASE only when
                ' PARTITAIVASE is an empty string. If PARTITAIVASE is null, IdCodice stays empty
                ' even when CODICEFISCALESE has a value.
                If Not IsDBNull(Rst.Fields("PARTITAIVASE").Value) Then
                    If Len(Rst.Fields("PARTITAIVASE").Value) > 0 Then
                        Elemento1.InnerText = Rst.Fields("PARTITAIVASE").Value
                    Else
                        If Not IsDBNull(Rst.Fields("CODICEFISCALESE").Value) Then Elemento1.InnerText = Rst.Fields("CODICEFISCALESE").Value
                    End If
                End If
                IdFiscaleIVAIntermediario.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                If Not IsDBNull(Rst.Fields("CodiceFiscaleSE").Value) Then Elemento1.InnerText = Rst.Fields("CodiceFiscaleSE").Value
                DatiAnagraficiIntermediario.AppendChild(Elemento1)

                DatiAnagraficiIntermediario.AppendChild(AnagraficaIntermediario)

                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(Rst.Fields("RAGIONESOCIALESE").Value) Then Elemento1.InnerText = Rst.Fields("RAGIONESOCIALESE").Value
                AnagraficaIntermediario.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nome")
                If Not IsDBNull(Rst.Fields("NomeSE").Value) Then Elemento1.InnerText = Rst.Fields("NomeSE").Value
                AnagraficaIntermediario.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If Not IsDBNull(Rst.Fields("CognomeSE").Value) Then Elemento1.InnerText = Rst.Fields("CognomeSE").Value
                AnagraficaIntermediario.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Titolo")
                If Not IsDBNull(Rst.Fields("TitoloSE").Value) Then Elemento1.InnerText = Rst.Fields("TitoloSE").Value
                AnagraficaIntermediario.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CodEORI")
                If Not IsDBNull(Rst.Fields("CodEORISE").Value) Then Elemento1.InnerText = Rst.Fields("CodEORISE").Value
                AnagraficaIntermediario.AppendChild(Elemento1)

                ' SoggettoEmittente is a direct child of the header and comes after
                ' TerzoIntermediarioOSoggettoEmittente; its text is copied from TIPOSOGG as it
                ' stands.
                Elemento1 = docXMLFatture.CreateElement("SoggettoEmittente")
                If Not IsDBNull(Rst.Fields("TIPOSOGG").Value) Then Elemento1.InnerText = Rst.Fields("TIPOSOGG").Value
                NodoFE.AppendChild(Elemento1)

            End If
            ' This close runs only on the normal path; after an exception, the Catch block does
            ' the closing instead.
            Rst.Close()
            Rst = Nothing
            '

        Catch ex As Exception
            ' Any recordset still open is closed, then only the message text is passed on.
            If rst1 IsNot Nothing AndAlso rst1.State = ADODB.ObjectStateEnum.adStateOpen Then rst1.Close()
            ' The open-state check is needed because Rst may be a new recordset whose Open failed,
            ' and closing a recordset that is not open would raise a second error.
            If Rst IsNot Nothing AndAlso Rst.State = ADODB.ObjectStateEnum.adStateOpen Then Rst.Close()
            ' The error is reported under the name CreaIntestazione with the message text only.
            ' The exception is not rethrown, so the caller continues with whatever part of the
            ' header was already built.
            GestioneErroreNet(0, ex.Message, "CreaIntestazione", False)
        End Try
    End Sub

End Module
