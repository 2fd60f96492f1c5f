' Builds the FatturaElettronicaHeader section of the shared XML document docXMLFatture for one
' ProgressivoInvio number, reading the issuing company from AZIENDE and the customer from
' T_Cessionario through the shared connection Base. The header is appended under NodoPadre, a
' child of docXMLFatture picked by the FoglioStile flag, so the document must already hold its
' leading nodes before this runs. Data flows from recordset fields through ControlloCaratteri into
' elements, and XML child order is simply the order of the AppendChild calls. The shared Elemento1
' variable is reused as scratch for every leaf element. Errors are caught and passed to
' GestioneErroreNet instead of being raised.
Imports Chilkat
Imports System.Xml
Imports VB = Microsoft.VisualBasic
Imports quaviRel.clsGestioneFile

Partial Module basCreaXMLFile


    ''' <summary>
    ''' Writes DatiTrasmissione, CedentePrestatore and CessionarioCommittente under one
    ''' FatturaElettronicaHeader. NrProgressivo is written as ProgressivoInvio and also selects the
    ''' T_Cessionario row, so it must match a row saved for the current CodAnaAzienda. When no such
    ''' row exists, the header has no CodiceDestinatario, no PEC and no CessionarioCommittente.
    ''' </summary>
    Public Sub CreaIntestazione12Semplificata(ByVal NrProgressivo As Long)
        Try

            ' NodoPadre is module-level, so it is cleared first and then chosen again on each
            ' call; no value from an earlier call carries over.
            NodoPadre = Nothing

            Dim Nodofatturaelettronicaheader As XmlNode
            Dim NodoDatiTrasmissione As XmlNode
            Dim NodoIdTrasmittente As XmlNode
            Dim NodoContattiTrasmittente As XmlNode
            Dim NodoPECDestinatario As XmlNode
            Dim NodoCedentePrestatore As XmlNode
            Dim NodoIdFiscaleIVA As XmlNode
            Dim NodoSede As XmlNode
            Dim NodoStabileOrganizzazione As XmlNode
            Dim NodoStabileOrganizzazione1 As XmlNode
            Dim NodoIscrizioneREA As XmlNode
            Dim NodoContatti As XmlNode
            Dim NodoRiferimentoAmministrazione As XmlNode
            Dim NodoRappresentanteFiscale As XmlNode
            Dim NodoRappresentanteFiscale1 As XmlNode
            Dim NodoRappresentanteFiscale1IdFiscaleIVA As XmlNode
            Dim NodoRappresentanteFiscale1Anagrafica As XmlNode
            Dim NodoCessionarioCommittente As XmlNode
            Dim NodoIdentificativiFiscali As XmlNode
            Dim NodoIdentificativiFiscaliIdFiscaleIVA As XmlNode
            Dim NodoAltriDatiIdentificativi As XmlNode
            Dim NodoSede1 As XmlNode
            Dim NodoTerzoIntermediarioOSoggettoEmittente As XmlNode
            Dim NodoTerzoIntermediarioOSoggettoEmittenteIdentificativiFiscali As XmlNode
            Dim NodoTerzoIntermediarioOSoggettoEmittenteIdentificativiFiscaliIdFiscaleIVA As XmlNode



            Dim Recordset As New ADODB.Recordset
            Dim Recordset2 As New ADODB.Recordset
            Dim ContattoUfficio As String = ""
            Dim pec As String = ""
            Dim ProtocolloDTEExists As Boolean = False
            Dim fatturaAccompagnatoria As Boolean = False

            ' With FoglioStile set, the parent is the third child of the document rather than the
            ' second. The code that builds the document must therefore put one more node ahead of
            ' the root element in that case, or the header ends up under the wrong node.
            If FoglioStile = True Then
                NodoPadre = docXMLFatture.ChildNodes(2)
            Else
                NodoPadre = docXMLFatture.ChildNodes(1)
            End If

            ' All container nodes are created up front but stay detached until appended. A node
            ' that is never appended does not appear in the output, whatever it holds.
            Nodofatturaelettronicaheader = docXMLFatture.CreateNode("element", "FatturaElettronicaHeader", "")
            NodoDatiTrasmissione = docXMLFatture.CreateNode("element", "DatiTrasmissione", "")
            NodoIdTrasmittente = docXMLFatture.CreateNode("element", "IdTrasmittente", "")
            NodoContattiTrasmittente = docXMLFatture.CreateNode("element", "ContattiTrasmittente", "")
            NodoPECDestinatario = docXMLFatture.CreateNode("element", "PECDestinatario", "")
            NodoCedentePrestatore = docXMLFatture.CreateNode("element", "CedentePrestatore", "")
            NodoIdFiscaleIVA = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            NodoSede = docXMLFatture.CreateNode("element", "Sede", "")
            NodoStabileOrganizzazione = docXMLFatture.CreateNode("element", "StabileOrganizzazione", "")
            NodoStabileOrganizzazione1 = docXMLFatture.CreateNode("element", "StabileOrganizzazione", "")
            NodoIscrizioneREA = docXMLFatture.CreateNode("element", "IscrizioneREA", "")
            NodoContatti = docXMLFatture.CreateNode("element", "Contatti", "")
            NodoRiferimentoAmministrazione = docXMLFatture.CreateNode("element", "RiferimentoAmministrazione", "")
            NodoRappresentanteFiscale = docXMLFatture.CreateNode("element", "RappresentanteFiscale", "")
            NodoRappresentanteFiscale1 = docXMLFatture.CreateNode("element", "RappresentanteFiscale", "")
            NodoRappresentanteFiscale1IdFiscaleIVA = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            NodoRappresentanteFiscale1Anagrafica = docXMLFatture.CreateNode("element", "Anagrafica", "")

            NodoCessionarioCommittente = docXMLFatture.CreateNode("element", "CessionarioCommittente", "")
            NodoIdentificativiFiscali = docXMLFatture.CreateNode("element", "IdentificativiFiscali", "")
            NodoIdentificativiFiscaliIdFiscaleIVA = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            NodoAltriDatiIdentificativi = docXMLFatture.CreateNode("element", "AltriDatiIdentificativi", "")
            NodoSede1 = docXMLFatture.CreateNode("element", "Sede", "")
            NodoTerzoIntermediarioOSoggettoEmittente = docXMLFatture.CreateNode("element", "TerzoIntermediarioOSoggettoEmittente", "")
            NodoTerzoIntermediarioOSoggettoEmittenteIdentificativiFiscali = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            NodoTerzoIntermediarioOSoggettoEmittenteIdentificativiFiscaliIdFiscaleIVA = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")

            ' The header node is attached to the document at once. Every later append therefore
            ' shows up in the output even if a later step throws.
            NodoPadre.AppendChild(Nodofatturaelettronicaheader)
            Nodofatturaelettronicaheader.AppendChild(NodoDatiTrasmissione)

            'sezione 1.1 DatiTrasmissione
            NodoDatiTrasmissione.AppendChild(NodoIdTrasmittente)
            ' The apostrophe in CodAnaAzienda is doubled so the value stays one SQL string
            ' literal. For example, an input of A'B becomes 'A''B' in the query. The cursor is
            ' read-only, and this recordset stays open until after the whole CedentePrestatore
            ' block has been read.
            Recordset.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            ' Everything down to RegimeFiscale depends on the company row. With no AZIENDE row,
            ' DatiTrasmissione keeps only an empty IdTrasmittente, and CedentePrestatore is never
            ' attached.
            If Not Recordset.EOF Then
                'sezione 1.1.1 IdTrasmittente
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                ' Here and in the blocks below, a null field still produces the element, just with
                ' no text. Only the fields guarded by a length test drop the element entirely.
                If Not IsDBNull(Recordset.Fields("NAZIONE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("NAZIONE").Value)
                NodoIdTrasmittente.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                If Not IsDBNull(Recordset.Fields("IDCODICE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("IDCODICE").Value)
                NodoIdTrasmittente.AppendChild(Elemento1)
                'sezione 1.2 DatiTrasmissione
                Elemento1 = docXMLFatture.CreateElement("ProgressivoInvio")
                ' The Long is converted to its decimal text on assignment; for example, 42 becomes
                ' "42".
                Elemento1.InnerText = NrProgressivo
                NodoDatiTrasmissione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("FormatoTrasmissione")
                ' Fixed text; it does not depend on any database field.
                Elemento1.InnerText = "FSM10"
                NodoDatiTrasmissione.AppendChild(Elemento1)
                Recordset2 = New ADODB.Recordset
                ' A second, separate read of the customer row, used only for CodiceDestinatario
                ' and the PEC address. The full customer data is read again further down with the
                ' same WHERE clause.
                Recordset2.Open("SELECT * FROM T_Cessionario WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                If Not Recordset2.EOF Then
                    ' CodiceDestinatario is emitted only when the customer row exists, and it sits
                    ' after FormatoTrasmissione because appends keep their order.
                    Elemento1 = docXMLFatture.CreateElement("CodiceDestinatario")
                    If Not IsDBNull(Recordset2.Fields("CODICEDESTINATARIOPA").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset2.Fields("CODICEDESTINATARIOPA").Value)
                    NodoDatiTrasmissione.AppendChild(Elemento1)
                    If Not IsDBNull(Recordset2.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) Then ContattoUfficio = Recordset2.Fields("RIFERIMENTOAMMINISTRAZIONE").Value
                    If Not IsDBNull(Recordset2.Fields("PEC").Value) Then pec = Recordset2.Fields("PEC").Value
                End If
                ' Closing and releasing this recordset here frees it before the long
                ' CedentePrestatore section; pec keeps the value it read.
                Recordset2.Close()
                Recordset2 = Nothing

                ' PECDestinatario is added only when the customer row had a non-null, non-empty
                ' PEC, and it becomes the last child of DatiTrasmissione. The stored text is
                ' trimmed.
                If Len(pec) > 0 Then
                    NodoPECDestinatario.InnerText = Trim(pec)
                    NodoDatiTrasmissione.AppendChild(NodoPECDestinatario)
                End If


                'sezione 1.4 CedentePrestatore
                ' sezione 1.4.1 DatiAnagrafici
                'sezione 1.4.1.1 IdFisacleIVA
                Nodofatturaelettronicaheader.AppendChild(NodoCedentePrestatore)
                ' The supplier IdFiscaleIVA reuses NAZIONE as its country, the same field used for
                ' IdTrasmittente.
                NodoCedentePrestatore.AppendChild(NodoIdFiscaleIVA)
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If Not IsDBNull(Recordset.Fields("NAZIONE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("NAZIONE").Value)
                NodoIdFiscaleIVA.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                ' IdCodice falls back to CODICEFISCALE only when PARTITAIVA is present but empty.
                ' For example, PARTITAIVA "" with CODICEFISCALE " X1 " gives "X1". A null
                ' PARTITAIVA leaves IdCodice empty with no fallback.
                If Not IsDBNull(Recordset.Fields("PARTITAIVA").Value) Then
                    If Len(Recordset.Fields("PARTITAIVA").Value) > 0 Then
                        Elemento1.InnerText = ControlloCaratteri(VB.Trim(Recordset.Fields("PARTITAIVA").Value))
                    Else
                        If Not IsDBNull(Recordset.Fields("CODICEFISCALE").Value) Then Elemento1.InnerText = ControlloCaratteri(VB.Trim(Recordset.Fields("CODICEFISCALE").Value))
                    End If
                End If
                NodoIdFiscaleIVA.AppendChild(Elemento1)
                ' CodiceFiscale is written only when the field is non-null and its length is above
                ' zero. The length test runs on the untrimmed value, so the trim only affects the
                ' text that is written.
                If Not IsDBNull(Recordset.Fields("CodiceFiscale").Value) Then
                    If Len(Recordset.Fields("CodiceFiscale").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                        Elemento1.InnerText = ControlloCaratteri(VB.Trim(Recordset.Fields("CodiceFiscale").Value))
                        NodoCedentePrestatore.AppendChild(Elemento1)
                    End If
                End If
                ' Denominazione is always appended, even when empty. Nome and Cognome below are
                ' appended only when they have text.
                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(Recordset.Fields("RAGIONESOCIALE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("RAGIONESOCIALE").Value)
                NodoCedentePrestatore.AppendChild(Elemento1)
                If Not IsDBNull(Recordset.Fields("Nome").Value) Then
                    If Len(Recordset.Fields("Nome").Value) > 0 Then
                    Elemento1 = docXMLFatture.CreateElement("Nome")
                    Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("Nome").Value)
                    NodoCedentePrestatore.AppendChild(Elemento1)
                    End If
                End If
                If Not IsDBNull(Recordset.Fields("Cognome").Value) Then
                    If Len(Recordset.Fields("Cognome").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Cognome")
                        Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("Cognome").Value)
                        NodoCedentePrestatore.AppendChild(Elemento1)
                    End If
                End If

                'sezione 1.4.2 Sede
                NodoCedentePrestatore.AppendChild(NodoSede)
                ' Sede is attached before its children are created, so it follows Cognome in
                ' document order. Its six children are always emitted in this fixed order.
                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If Not IsDBNull(Recordset.Fields("Indirizzo").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("Indirizzo").Value)
                NodoSede.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If Not IsDBNull(Recordset.Fields("NumeroCivico").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("NumeroCivico").Value)
                NodoSede.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CAP")
                If Not IsDBNull(Recordset.Fields("CAP").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("CAP").Value)
                NodoSede.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Comune")
                If Not IsDBNull(Recordset.Fields("Comune").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("Comune").Value)
                NodoSede.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Provincia")
                ' Only the province value is upper-cased before ControlloCaratteri; for example,
                ' "mi" is written as "MI".
                If Not IsDBNull(Recordset.Fields("Provincia").Value) Then Elemento1.InnerText = ControlloCaratteri(UCase(Recordset.Fields("Provincia").Value))
                NodoSede.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If Not IsDBNull(Recordset.Fields("Nazione").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("Nazione").Value)
                NodoSede.AppendChild(Elemento1)
                ' sezione 1.4.3 StabileOrganizzazione
                NodoCedentePrestatore.AppendChild(NodoStabileOrganizzazione)
                ' StabileOrganizzazione is always attached with all six children. It is filled
                ' from the *STABILE columns and left empty where those columns are null.
                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If Not IsDBNull(Recordset.Fields("IndirizzoSTABILE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("IndirizzoSTABILE").Value)
                NodoStabileOrganizzazione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If Not IsDBNull(Recordset.Fields("NumeroCivicoSTABILE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("NumeroCivicoSTABILE").Value)
                NodoStabileOrganizzazione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CAP")
                If Not IsDBNull(Recordset.Fields("CAPSTABILE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("CAPSTABILE").Value)
                NodoStabileOrganizzazione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Comune")
                If Not IsDBNull(Recordset.Fields("ComuneSTABILE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("ComuneSTABILE").Value)
                NodoStabileOrganizzazione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If Not IsDBNull(Recordset.Fields("ProvinciaSTABILE").Value) Then Elemento1.InnerText = ControlloCaratteri(UCase(Recordset.Fields("ProvinciaSTABILE").Value))
                NodoStabileOrganizzazione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If Not IsDBNull(Recordset.Fields("NazioneSTABILE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("NazioneSTABILE").Value)
                NodoStabileOrganizzazione.AppendChild(Elemento1)

                'sezione 1.5 RappresentanteFiscale
                NodoCedentePrestatore.AppendChild(NodoRappresentanteFiscale)
                ' The supplier RappresentanteFiscale is nested inside CedentePrestatore and is
                ' always emitted. Its IdFiscaleIVA comes first, followed by Denominazione, Nome
                ' and Cognome.
                NodoRappresentanteFiscale.AppendChild(NodoRappresentanteFiscale1IdFiscaleIVA)
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If Not IsDBNull(Recordset.Fields("NAZIONERF").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("NAZIONERF").Value)
                NodoRappresentanteFiscale1IdFiscaleIVA.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                ' Same fallback rule as the supplier IdCodice. The difference is that the
                ' PARTITAIVARF value is not trimmed, while the CODICEFISCALERF fallback is.
                If Not IsDBNull(Recordset.Fields("PARTITAIVARF").Value) Then
                    If Len(Recordset.Fields("PARTITAIVARF").Value) > 0 Then
                        Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("PARTITAIVARF").Value)
                    Else
                        If Not IsDBNull(Recordset.Fields("CODICEFISCALERF").Value) Then Elemento1.InnerText = ControlloCaratteri(VB.Trim(Recordset.Fields("CODICEFISCALERF").Value))
                    End If
                End If
                NodoRappresentanteFiscale1IdFiscaleIVA.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(Recordset.Fields("RAGIONESOCIALERF").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("RAGIONESOCIALERF").Value)
                NodoRappresentanteFiscale.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Nome")
                If Not IsDBNull(Recordset.Fields("NomeRF").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("NomeRF").Value)
                NodoRappresentanteFiscale.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If Not IsDBNull(Recordset.Fields("CognomeRF").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("CognomeRF").Value)
                NodoRappresentanteFiscale.AppendChild(Elemento1)
                'sezione 1.6 IscrizioneREA
                NodoCedentePrestatore.AppendChild(NodoIscrizioneREA)
                ' IscrizioneREA is always attached after RappresentanteFiscale, so
                ' CedentePrestatore ends with IscrizioneREA and then RegimeFiscale.
                Elemento1 = docXMLFatture.CreateElement("Ufficio")
                If Not IsDBNull(Recordset.Fields("UfficioREA").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("UfficioREA").Value)
                NodoIscrizioneREA.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("NumeroREA")
                If Not IsDBNull(Recordset.Fields("NumeroREA").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("NumeroREA").Value)
                NodoIscrizioneREA.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CapitaleSociale")
                ' CapitaleSociale goes through FormattaNr before ControlloCaratteri. It is the
                ' only numeric field here that gets extra formatting.
                If Not IsDBNull(Recordset.Fields("CapitaleSociale").Value) Then Elemento1.InnerText = ControlloCaratteri(FormattaNr(Recordset.Fields("CapitaleSociale").Value))
                NodoIscrizioneREA.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("SocioUnico")
                If Not IsDBNull(Recordset.Fields("SocioUnico").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("SocioUnico").Value)
                NodoIscrizioneREA.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("StatoLiquidazione")
                If Not IsDBNull(Recordset.Fields("StatoLiquidazione").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("StatoLiquidazione").Value)
                NodoIscrizioneREA.AppendChild(Elemento1)
                ' RegimeFiscale is appended to CedentePrestatore, not to IscrizioneREA. Because it
                ' is appended after IscrizioneREA, it becomes the last child of CedentePrestatore.
                Elemento1 = docXMLFatture.CreateElement("RegimeFiscale")
                If Not IsDBNull(Recordset.Fields("RegimeFiscale").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("RegimeFiscale").Value)
                NodoCedentePrestatore.AppendChild(Elemento1)

            End If
            ' This close runs whether or not the company row was found. Recordset is then replaced
            ' with a new instance for the customer query.
            Recordset.Close()
            Recordset = Nothing

            Recordset = New ADODB.Recordset
            ' This is the same query as the earlier Recordset2 read. Here it drives the whole
            ' CessionarioCommittente block, which is added to the header only when the row exists.
            Recordset.Open("SELECT * FROM T_Cessionario WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not Recordset.EOF Then
                'sezione 1.8 CessionarioCommittente
                Nodofatturaelettronicaheader.AppendChild(NodoCessionarioCommittente)
                ' sezione 1.8.1 DatiAnagrafici
                ' sezione 1.8.1.1 IdentificativiFiscali
                NodoCessionarioCommittente.AppendChild(NodoIdentificativiFiscali)
                ' IdPaese and IdCodice are emitted only when PARTITAIVA has text. With no VAT
                ' number, IdFiscaleIVA stays empty and is not attached.
                If Not IsDBNull(Recordset.Fields("PARTITAIVA").Value) Then
                    If Len(Recordset.Fields("PARTITAIVA").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("IdPaese")
                        If Not IsDBNull(Recordset.Fields("NAZIONE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("NAZIONE").Value)
                        NodoIdentificativiFiscaliIdFiscaleIVA.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("IdCodice")
                        Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("PARTITAIVA").Value)
                        NodoIdentificativiFiscaliIdFiscaleIVA.AppendChild(Elemento1)
                    End If
                End If
                ' IdFiscaleIVA is attached only after its children are added, and only when it
                ' has children. It comes before CodiceFiscale.
                If NodoIdentificativiFiscaliIdFiscaleIVA.HasChildNodes Then NodoIdentificativiFiscali.AppendChild(NodoIdentificativiFiscaliIdFiscaleIVA)
                ' Unlike the supplier, the customer CodiceFiscale has no length check. A non-null
                ' empty value still produces an empty CodiceFiscale element.
                If Not IsDBNull(Recordset.Fields("CODICEFISCALE").Value) Then
                    Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                    Elemento1.InnerText = ControlloCaratteri(VB.Trim(Recordset.Fields("CODICEFISCALE").Value))
                    NodoIdentificativiFiscali.AppendChild(Elemento1)
                End If
                NodoCessionarioCommittente.AppendChild(NodoIdentificativiFiscali)
                ' Denominazione, Nome and Cognome go into AltriDatiIdentificativi, which is still
                ' detached at this point. They only reach the document when that node is appended
                ' to CessionarioCommittente at the end.
                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(Recordset.Fields("RAGIONESOCIALE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("RAGIONESOCIALE").Value)
                NodoAltriDatiIdentificativi.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Nome")
                If Not IsDBNull(Recordset.Fields("Nome").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("Nome").Value)
                NodoAltriDatiIdentificativi.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If Not IsDBNull(Recordset.Fields("Cognome").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("Cognome").Value)
                NodoAltriDatiIdentificativi.AppendChild(Elemento1)
                'sezione 1.8.1.3 AltriDatiIdentificativi
                NodoAltriDatiIdentificativi.AppendChild(NodoSede1)
                ' Sede1 is attached to AltriDatiIdentificativi before its children are added, so
                ' it follows Cognome in order. Indirizzo through Provincia are always emitted.
                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If Not IsDBNull(Recordset.Fields("Indirizzo").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("Indirizzo").Value)
                NodoSede1.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If Not IsDBNull(Recordset.Fields("NumeroCivico").Value) Then
                    Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("NumeroCivico").Value)
                End If
                NodoSede1.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CAP")
                If Not IsDBNull(Recordset.Fields("CAP").Value) Then
                    Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("CAP").Value)
                End If
                NodoSede1.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Comune")
                If Not IsDBNull(Recordset.Fields("Comune").Value) Then
                    Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("Comune").Value)
                End If
                NodoSede1.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Provincia")
                ' Province text is upper-cased here the same way as for the supplier.
                If Not IsDBNull(Recordset.Fields("Provincia").Value) Then Elemento1.InnerText = ControlloCaratteri(UCase(Recordset.Fields("Provincia").Value))
                NodoSede1.AppendChild(Elemento1)
                ' Nazione is emitted only when Comune has text. For example, Comune "Roma" with
                ' Nazione null gives an empty Nazione element, while Comune null or "" gives no
                ' Nazione element at all.
                If Not IsDBNull(Recordset.Fields("Comune").Value) Then
                    If Len(Recordset.Fields("Comune").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Nazione")
                        If Not IsDBNull(Recordset.Fields("Nazione").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("Nazione").Value)
                        NodoSede1.AppendChild(Elemento1)
                    End If
                End If

                'sezione 1.8 CessionarioCommittente StabileOrganizzazione
                NodoAltriDatiIdentificativi.AppendChild(NodoStabileOrganizzazione1)
                ' The customer StabileOrganizzazione uses its own node,
                ' NodoStabileOrganizzazione1. Reusing the supplier node would move it out of
                ' CedentePrestatore, because appending a node that is already in the tree
                ' relocates it.
                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If Not IsDBNull(Recordset.Fields("IndirizzoSTABILE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("IndirizzoSTABILE").Value)
                NodoStabileOrganizzazione1.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If Not IsDBNull(Recordset.Fields("NumeroCivicoSTABILE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("NumeroCivicoSTABILE").Value)
                NodoStabileOrganizzazione1.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CAP")
                If Not IsDBNull(Recordset.Fields("CAPSTABILE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("CAPSTABILE").Value)
                NodoStabileOrganizzazione1.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Comune")
                If Not IsDBNull(Recordset.Fields("ComuneSTABILE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("ComuneSTABILE").Value)
                NodoStabileOrganizzazione1.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If Not IsDBNull(Recordset.Fields("ProvinciaSTABILE").Value) Then Elemento1.InnerText = ControlloCaratteri(UCase(Recordset.Fields("ProvinciaSTABILE").Value))
                NodoStabileOrganizzazione1.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If Not IsDBNull(Recordset.Fields("NazioneSTABILE").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("NazioneSTABILE").Value)
                NodoStabileOrganizzazione1.AppendChild(Elemento1)


                ' The customer RappresentanteFiscale also has its own node, placed after
                ' StabileOrganizzazione inside AltriDatiIdentificativi.
                NodoAltriDatiIdentificativi.AppendChild(NodoRappresentanteFiscale1)
                ' IdPaese is always added to the representative IdFiscaleIVA, even when NAZIONERF
                ' is null.
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If Not IsDBNull(Recordset.Fields("NAZIONERF").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("NAZIONERF").Value)
                NodoTerzoIntermediarioOSoggettoEmittenteIdentificativiFiscaliIdFiscaleIVA.AppendChild(Elemento1)
                ' IdCodice is added only when PARTITAIVARF has text, and there is no fallback to a
                ' tax code here. So a row with no representative VAT number yields an IdFiscaleIVA
                ' holding only IdPaese.
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                If Not IsDBNull(Recordset.Fields("PARTITAIVARF").Value) Then
                    If Len(Recordset.Fields("PARTITAIVARF").Value) > 0 Then
                        Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("PARTITAIVARF").Value)
                        NodoTerzoIntermediarioOSoggettoEmittenteIdentificativiFiscaliIdFiscaleIVA.AppendChild(Elemento1)
                    End If
                End If
                ' The IdFiscaleIVA is attached after its children are filled, and it goes first
                ' under RappresentanteFiscale, ahead of Denominazione, Nome and Cognome.
                NodoRappresentanteFiscale1.AppendChild(NodoTerzoIntermediarioOSoggettoEmittenteIdentificativiFiscaliIdFiscaleIVA)
                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(Recordset.Fields("RAGIONESOCIALERF").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("RAGIONESOCIALERF").Value)
                NodoRappresentanteFiscale1.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Nome")
                If Not IsDBNull(Recordset.Fields("NomeRF").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("NomeRF").Value)
                NodoRappresentanteFiscale1.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If Not IsDBNull(Recordset.Fields("CognomeRF").Value) Then Elemento1.InnerText = ControlloCaratteri(Recordset.Fields("CognomeRF").Value)
                NodoRappresentanteFiscale1.AppendChild(Elemento1)
                End If
            ' The customer recordset is closed whether or not a row was found.
            Recordset.Close()
            Recordset = Nothing
            ' AltriDatiIdentificativi is attached last, so within CessionarioCommittente it
            ' follows IdentificativiFiscali. When no customer row was found,
            ' CessionarioCommittente was never added to the header, so this append has no effect
            ' on the document.
            NodoCessionarioCommittente.AppendChild(NodoAltriDatiIdentificativi)


            ' Leaves before the Catch on the normal path.
            Exit Sub
        Catch ex As Exception
            ' Failures are reported under the name "CreaIntestazione" and are not rethrown. Any
            ' nodes already appended stay in docXMLFatture, so the caller may go on with a partly
            ' built header.
            Call GestioneErroreNet(0, ex.Message, "CreaIntestazione", False)
        End Try

    End Sub


End Module
