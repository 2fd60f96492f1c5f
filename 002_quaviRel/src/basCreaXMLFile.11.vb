' Builds the FatturaElettronicaHeader branch of a simplified invoice inside the shared XmlDocument
' docXMLFatture. The issuing company comes from the AZIENDE table and the receiving party from
' T_Cessionario, both read through the shared ADODB connection Base. The single procedure first
' locates the root node, then fills DatiTrasmissione and CedentePrestatore from the company row,
' and finally fills CessionarioCommittente from the row matching the transmission and header
' numbers passed in. It shares module-level state with the rest of the module: NodoPadre, the
' scratch element Elemento1, the FoglioStile flag and the company code CodAnaAzienda. The root
' element must already be in docXMLFatture before this runs, and text values are passed through
' ControlloCaratteri before being written.
Imports System.Data.OleDb
Imports quaviRel.basCostanti
Imports System.Xml

Partial Module basCreaXMLFile

    '****************************************************
    'Creazione parte intestazione
    '****************************************************
    Public Sub CreaIntestazione121Semplificata(ByVal NrProgressivo As Long, ByVal NrTestata As Long)
        ' Appends the header for one invoice, identified by CodAnaAzienda plus NrProgressivo and
        ' NrTestata. Elements appear in the XML in the order they are appended here, so moving a
        ' block changes the output sequence. Any exception stops the build at that point and goes
        ' to the Catch at the end; nodes already appended stay in the document.
        Try
            ' The shared parent is cleared so that a value left over from an earlier call is never
            ' reused.
            NodoPadre = Nothing
            ' All container nodes are created up front and stay detached until appended; a node
            ' that is never appended does not appear in the output. Several carry the same element
            ' name (IdFiscaleIVA is used four times), so where a block lands depends on the
            ' variable, not the name.
            Dim NodoIntestazione As XmlNode = docXMLFatture.CreateNode("element", "FatturaElettronicaHeader", "")
            Dim NodoDatiTrasmissione As XmlNode = docXMLFatture.CreateNode("element", "DatiTrasmissione", "")
            Dim NodoIdTrasmittente As XmlNode = docXMLFatture.CreateNode("element", "IdTrasmittente", "")
            Dim NodoContattiTrasmittente As XmlNode = docXMLFatture.CreateNode("element", "ContattiTrasmittente", "")
            Dim NodoAmministrazione As XmlNode = docXMLFatture.CreateNode("element", "PECDestinatario", "")
            Dim NodoCedentePrestatore As XmlNode = docXMLFatture.CreateNode("element", "CedentePrestatore", "")
            Dim NodoIdFiscaleIVA As XmlNode = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            Dim NodoSede As XmlNode = docXMLFatture.CreateNode("element", "Sede", "")
            Dim NodoStabileOrganizzazione As XmlNode = docXMLFatture.CreateNode("element", "StabileOrganizzazione", "")
            ' NodoSerieNumeri is created with the element name StabileOrganizzazione and receives
            ' the receiver's StabileOrganizzazione address fields further down.
            Dim NodoSerieNumeri As XmlNode = docXMLFatture.CreateNode("element", "StabileOrganizzazione", "")
            Dim NodoIscrizioneREA As XmlNode = docXMLFatture.CreateNode("element", "IscrizioneREA", "")
            Dim NodoContatti As XmlNode = docXMLFatture.CreateNode("element", "Contatti", "")
            Dim NodoRiferimentoAmministrazione As XmlNode = docXMLFatture.CreateNode("element", "RiferimentoAmministrazione", "")
            Dim NodoRappresentanteFiscale As XmlNode = docXMLFatture.CreateNode("element", "RappresentanteFiscale", "")
            ' Created with the element name RappresentanteFiscale; used for the receiver-side
            ' representative block, distinct from NodoRappresentanteFiscale on the issuer side.
            Dim NodoRappresentanteFiscaleNome As XmlNode = docXMLFatture.CreateNode("element", "RappresentanteFiscale", "")
            Dim NodoRappresentanteFiscaleIDfiscale As XmlNode = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            Dim NodoAnagrafica As XmlNode = docXMLFatture.CreateNode("element", "Anagrafica", "")
            Dim NodoCessionarioCommittente As XmlNode = docXMLFatture.CreateNode("element", "CessionarioCommittente", "")
            Dim NodoIdentificativiFiscali As XmlNode = docXMLFatture.CreateNode("element", "IdentificativiFiscali", "")
            Dim NodoIdFiscaleIVACess As XmlNode = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            Dim NodoAltriDatiIdentificativi As XmlNode = docXMLFatture.CreateNode("element", "AltriDatiIdentificativi", "")
            ' Created with the element name Sede; it becomes the receiver's address block inside
            ' AltriDatiIdentificativi.
            Dim NodoAmministrazioneDenominazione As XmlNode = docXMLFatture.CreateNode("element", "Sede", "")
            Dim NodoAltriDatiIdentificativiSede As XmlNode = docXMLFatture.CreateNode("element", "TerzoIntermediarioOSoggettoEmittente", "")
            Dim NodoIdFiscaleIVATerzo As XmlNode = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            Dim NodoIdFiscaleIVARappresentante As XmlNode = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")

            ' RsTestata is reused for two different queries: first AZIENDE, then T_Cessionario.
            Dim RsTestata As New ADODB.Recordset
            Dim RsCessionario As New ADODB.Recordset
            Dim MyRifAmm As String = ""
            Dim MyPEC As String = ""
            Dim RifAzienda As Boolean = False
            Dim RifInttestazione As Boolean = False

            ' The root element is taken as the third child of the document when FoglioStile is set
            ' and as the second child otherwise. The index must match how the document was
            ' prepared earlier; if no node sits there, the AppendChild below throws and the Catch
            ' handles it.
            If FoglioStile = True Then
                NodoPadre = docXMLFatture.ChildNodes(2)
            Else
                NodoPadre = docXMLFatture.ChildNodes(1)
            End If

            ' The header container is attached before any of its children are filled in, so it
            ' sits under the root even if the company lookup finds nothing.
            NodoPadre.AppendChild(NodoIntestazione)
            NodoIntestazione.AppendChild(NodoDatiTrasmissione)
            NodoDatiTrasmissione.AppendChild(NodoIdTrasmittente)
            'dati identificativi dalla testata
            RsTestata.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            ' The company code in the query above has its single quotes doubled so it stays inside
            ' the SQL literal. When no AZIENDE row matches, the header holds only DatiTrasmissione
            ' with an empty IdTrasmittente, and the receiver section below still runs.
            If Not RsTestata.EOF Then
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                ' When a column is DBNull the element is still appended, just with no text. This
                ' null-gives-empty-element pattern repeats for most fields below, so mandatory
                ' tags appear even when data is missing.
                If IsDBNull(RsTestata.Fields("NAZIONE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("NAZIONE").Value, False)
                NodoIdTrasmittente.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                If IsDBNull(RsTestata.Fields("IDCODICE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("IDCODICE").Value, False)
                NodoIdTrasmittente.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("ProgressivoInvio")
                ' The Long is converted to text implicitly; for example, 42 becomes "42" with no
                ' padding.
                Elemento1.InnerText = NrProgressivo
                NodoDatiTrasmissione.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("FormatoTrasmissione")
                ' Fixed literal; the format code is not read from the database.
                Elemento1.InnerText = "FSM10"
                NodoDatiTrasmissione.AppendChild(Elemento1)

                RsCessionario = New ADODB.Recordset
                ' The receiver row is read here only for routing data and is read again for the
                ' receiver block further down. NrProgressivo and NrTestata are numbers and are
                ' concatenated without quotes.
                RsCessionario.Open("SELECT * FROM T_Cessionario WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & " AND NTESTATA=" & NrTestata & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                ' With no receiver row, CodiceDestinatario is omitted altogether rather than
                ' written empty, because the element is only created inside this branch.
                If Not RsCessionario.EOF Then
                    Elemento1 = docXMLFatture.CreateElement("CodiceDestinatario")
                    If IsDBNull(RsCessionario.Fields("CODICEDESTINATARIOPA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsCessionario.Fields("CODICEDESTINATARIOPA").Value, False)
                    NodoDatiTrasmissione.AppendChild(Elemento1)
                    If IsDBNull(RsCessionario.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) = False Then MyRifAmm = RsCessionario.Fields("RIFERIMENTOAMMINISTRAZIONE").Value
                    ' The PEC is copied to a local so the recordset can be closed before the value
                    ' is written.
                    If IsDBNull(RsCessionario.Fields("PEC").Value) = False Then MyPEC = RsCessionario.Fields("PEC").Value
                End If
                RsCessionario.Close()
                RsCessionario = Nothing
                ' PECDestinatario is added only when the PEC is non-empty. Trim is applied after
                ' the length test, so a PEC made only of spaces passes the test (for example, Len
                ' of "  " is 2) and is written as an empty element.
                If Len(MyPEC) > 0 Then
                    NodoAmministrazione.InnerText = Trim(MyPEC)
                    NodoDatiTrasmissione.AppendChild(NodoAmministrazione)
                End If

                ' The issuer block is appended after DatiTrasmissione, so it follows the
                ' transmission data in the header.
                NodoIntestazione.AppendChild(NodoCedentePrestatore)
                NodoCedentePrestatore.AppendChild(NodoIdFiscaleIVA)
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If IsDBNull(RsTestata.Fields("NAZIONE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("NAZIONE").Value, False)
                NodoIdFiscaleIVA.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                ' IdCodice prefers PARTITAIVA and falls back to CODICEFISCALE only when PARTITAIVA
                ' is non-null but empty. For example, PARTITAIVA "" with CODICEFISCALE "X" gives
                ' "X", while a null PARTITAIVA leaves IdCodice empty even if CODICEFISCALE has a
                ' value.
                If IsDBNull(RsTestata.Fields("PARTITAIVA").Value) = False Then
                    If Len(RsTestata.Fields("PARTITAIVA").Value) > 0 Then
                        Elemento1.InnerText = ControlloCaratteri(Trim(RsTestata.Fields("PARTITAIVA").Value), False)
                    Else
                        If IsDBNull(RsTestata.Fields("CODICEFISCALE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(Trim(RsTestata.Fields("CODICEFISCALE").Value), False)
                    End If
                End If
                NodoIdFiscaleIVA.AppendChild(Elemento1)

                ' Unlike IdCodice, the CodiceFiscale element is added only when the column is
                ' non-null and non-empty.
                If IsDBNull(RsTestata.Fields("CodiceFiscale").Value) = False Then
                    If Len(RsTestata.Fields("CodiceFiscale").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                        Elemento1.InnerText = ControlloCaratteri(Trim(RsTestata.Fields("CodiceFiscale").Value), False)
                        NodoCedentePrestatore.AppendChild(Elemento1)
                    End If
                End If

                ' Denominazione is always appended, even when empty, while Nome and Cognome below
                ' appear only when they hold text.
                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If IsDBNull(RsTestata.Fields("RAGIONESOCIALE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("RAGIONESOCIALE").Value, False)
                NodoCedentePrestatore.AppendChild(Elemento1)

                If IsDBNull(RsTestata.Fields("Nome").Value) = False Then
                    If Len(RsTestata.Fields("Nome").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Nome")
                        Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("Nome").Value, False)
                        NodoCedentePrestatore.AppendChild(Elemento1)
                    End If
                End If

                If IsDBNull(RsTestata.Fields("Cognome").Value) = False Then
                    If Len(RsTestata.Fields("Cognome").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Cognome")
                        Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("Cognome").Value, False)
                        NodoCedentePrestatore.AppendChild(Elemento1)
                    End If
                End If

                ' The address fields are always appended in this fixed order, each one left empty
                ' if its column is null.
                NodoCedentePrestatore.AppendChild(NodoSede)
                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If IsDBNull(RsTestata.Fields("Indirizzo").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("Indirizzo").Value, False)
                NodoSede.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If IsDBNull(RsTestata.Fields("NumeroCivico").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("NumeroCivico").Value, False)
                NodoSede.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CAP")
                If IsDBNull(RsTestata.Fields("CAP").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("CAP").Value, False)
                NodoSede.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Comune")
                If IsDBNull(RsTestata.Fields("Comune").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("Comune").Value, False)
                NodoSede.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Provincia")
                ' Provincia is upper-cased both before and after ControlloCaratteri, so any
                ' characters that function adds also come out in upper case.
                If IsDBNull(RsTestata.Fields("Provincia").Value) = False Then Elemento1.InnerText = UCase(ControlloCaratteri(UCase(RsTestata.Fields("Provincia").Value), False))
                NodoSede.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If IsDBNull(RsTestata.Fields("Nazione").Value) = False Then Elemento1.InnerText = UCase(ControlloCaratteri(RsTestata.Fields("Nazione").Value, False))
                NodoSede.AppendChild(Elemento1)

                ' StabileOrganizzazione is appended unconditionally; if all its columns are null,
                ' it still appears with six empty children.
                NodoCedentePrestatore.AppendChild(NodoStabileOrganizzazione)
                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If IsDBNull(RsTestata.Fields("IndirizzoSTABILE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("IndirizzoSTABILE").Value, False)
                NodoStabileOrganizzazione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If IsDBNull(RsTestata.Fields("NumeroCivicoSTABILE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("NumeroCivicoSTABILE").Value, False)
                NodoStabileOrganizzazione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CAP")
                If IsDBNull(RsTestata.Fields("CAPSTABILE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("CAPSTABILE").Value, False)
                NodoStabileOrganizzazione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Comune")
                If IsDBNull(RsTestata.Fields("ComuneSTABILE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("ComuneSTABILE").Value, False)
                NodoStabileOrganizzazione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If IsDBNull(RsTestata.Fields("ProvinciaSTABILE").Value) = False Then Elemento1.InnerText = UCase(ControlloCaratteri(UCase(RsTestata.Fields("ProvinciaSTABILE").Value), False))
                NodoStabileOrganizzazione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If IsDBNull(RsTestata.Fields("NazioneSTABILE").Value) = False Then Elemento1.InnerText = UCase(ControlloCaratteri(RsTestata.Fields("NazioneSTABILE").Value, False))
                NodoStabileOrganizzazione.AppendChild(Elemento1)

                ' The issuer-side representative uses the same fallback as the issuer:
                ' PARTITAIVARF when non-empty, otherwise CODICEFISCALERF, and nothing if
                ' PARTITAIVARF is null.
                NodoCedentePrestatore.AppendChild(NodoRappresentanteFiscale)
                NodoRappresentanteFiscale.AppendChild(NodoRappresentanteFiscaleIDfiscale)
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If IsDBNull(RsTestata.Fields("NAZIONERF").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("NAZIONERF").Value, False)
                NodoRappresentanteFiscaleIDfiscale.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                If IsDBNull(RsTestata.Fields("PARTITAIVARF").Value) = False Then
                    If Len(RsTestata.Fields("PARTITAIVARF").Value) > 0 Then
                        Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("PARTITAIVARF").Value, False)
                    Else
                        If IsDBNull(RsTestata.Fields("CODICEFISCALERF").Value) = False Then Elemento1.InnerText = ControlloCaratteri(Trim(RsTestata.Fields("CODICEFISCALERF").Value), False)
                    End If
                End If
                NodoRappresentanteFiscaleIDfiscale.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If IsDBNull(RsTestata.Fields("RAGIONESOCIALERF").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("RAGIONESOCIALERF").Value, False)
                NodoRappresentanteFiscale.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nome")
                If IsDBNull(RsTestata.Fields("NomeRF").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("NomeRF").Value, False)
                NodoRappresentanteFiscale.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If IsDBNull(RsTestata.Fields("CognomeRF").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("CognomeRF").Value, False)
                NodoRappresentanteFiscale.AppendChild(Elemento1)

                ' The REA fields are grouped under IscrizioneREA, and each child is appended even
                ' when its column is null.
                NodoCedentePrestatore.AppendChild(NodoIscrizioneREA)
                Elemento1 = docXMLFatture.CreateElement("Ufficio")
                If IsDBNull(RsTestata.Fields("UfficioREA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("UfficioREA").Value, False)
                NodoIscrizioneREA.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroREA")
                If IsDBNull(RsTestata.Fields("NumeroREA").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("NumeroREA").Value, False)
                NodoIscrizioneREA.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CapitaleSociale")
                ' The capital amount is formatted by FormattaNr before character filtering, so the
                ' text written is the formatted number rather than the raw field value.
                If IsDBNull(RsTestata.Fields("CapitaleSociale").Value) = False Then Elemento1.InnerText = ControlloCaratteri(FormattaNr(RsTestata.Fields("CapitaleSociale").Value, False), False)
                NodoIscrizioneREA.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("SocioUnico")
                If IsDBNull(RsTestata.Fields("SocioUnico").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("SocioUnico").Value, False)
                NodoIscrizioneREA.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("StatoLiquidazione")
                If IsDBNull(RsTestata.Fields("StatoLiquidazione").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("StatoLiquidazione").Value, False)
                NodoIscrizioneREA.AppendChild(Elemento1)

                ' RegimeFiscale goes directly under CedentePrestatore, after IscrizioneREA, and
                ' closes the issuer block.
                Elemento1 = docXMLFatture.CreateElement("RegimeFiscale")
                If IsDBNull(RsTestata.Fields("RegimeFiscale").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("RegimeFiscale").Value, False)
                NodoCedentePrestatore.AppendChild(Elemento1)
            End If
            ' The recordset is closed before being reused for the receiver query.
            RsTestata.Close()
            RsTestata = Nothing


            RsTestata = New ADODB.Recordset
            ' Same filter as the routing query above: company code, transmission number and header
            ' number.
            RsTestata.Open("SELECT * FROM T_Cessionario WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & " AND NTESTATA=" & NrTestata & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            ' Without a matching receiver row, CessionarioCommittente is never attached to the
            ' header, so everything built for the receiver stays outside the document.
            If Not RsTestata.EOF Then
                'CESSIONARIO COMMITTENTE
                NodoIntestazione.AppendChild(NodoCessionarioCommittente)
                NodoCessionarioCommittente.AppendChild(NodoIdentificativiFiscali)
                ' IdPaese and IdCodice go into IdFiscaleIVA only when PARTITAIVA is non-empty.
                ' CodiceFiscale is added to IdentificativiFiscali whenever it is non-null, even if
                ' it is empty.
                If IsDBNull(RsTestata.Fields("PARTITAIVA").Value) = False Then
                    If Len(RsTestata.Fields("PARTITAIVA").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("IdPaese")
                        If IsDBNull(RsTestata.Fields("NAZIONE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("NAZIONE").Value, False)
                        NodoIdFiscaleIVACess.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("IdCodice")
                        Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("PARTITAIVA").Value, False)
                        NodoIdFiscaleIVACess.AppendChild(Elemento1)
                    End If
                End If
                If IsDBNull(RsTestata.Fields("CODICEFISCALE").Value) = False Then
                    Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                    Elemento1.InnerText = ControlloCaratteri(Trim(RsTestata.Fields("CODICEFISCALE").Value), False)
                    NodoIdentificativiFiscali.AppendChild(Elemento1)
                End If

                ' PrependChild places IdFiscaleIVA before CodiceFiscale. For example, PARTITAIVA
                ' "123" and CODICEFISCALE "ABC" give IdFiscaleIVA(IdPaese, IdCodice) followed by
                ' CodiceFiscale, while an empty PARTITAIVA gives only CodiceFiscale.
                If NodoIdFiscaleIVACess.HasChildNodes Then NodoIdentificativiFiscali.PrependChild(NodoIdFiscaleIVACess)
                ' The node is already a child, so this call moves it to the end of its parent.
                ' Nothing else has been appended there in between, so its position does not
                ' change.
                NodoCessionarioCommittente.AppendChild(NodoIdentificativiFiscali)

                ' The receiver names are collected in NodoAltriDatiIdentificativi, which is
                ' attached to CessionarioCommittente only at the very end. Denominazione, Nome and
                ' Cognome are always appended, empty if null.
                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If IsDBNull(RsTestata.Fields("RAGIONESOCIALE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("RAGIONESOCIALE").Value, False)
                NodoAltriDatiIdentificativi.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nome")
                If IsDBNull(RsTestata.Fields("Nome").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("Nome").Value, False)
                NodoAltriDatiIdentificativi.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If IsDBNull(RsTestata.Fields("Cognome").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("Cognome").Value, False)
                NodoAltriDatiIdentificativi.AppendChild(Elemento1)
                ' The Sede block is attached before it is filled, so it follows the three name
                ' elements.
                NodoAltriDatiIdentificativi.AppendChild(NodoAmministrazioneDenominazione)

                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If IsDBNull(RsTestata.Fields("Indirizzo").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("Indirizzo").Value, False)
                NodoAmministrazioneDenominazione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If IsDBNull(RsTestata.Fields("NumeroCivico").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("NumeroCivico").Value, False)
                NodoAmministrazioneDenominazione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CAP")
                If IsDBNull(RsTestata.Fields("CAP").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("CAP").Value, False)
                NodoAmministrazioneDenominazione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Comune")
                If IsDBNull(RsTestata.Fields("Comune").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("Comune").Value, False)
                NodoAmministrazioneDenominazione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If IsDBNull(RsTestata.Fields("Provincia").Value) = False Then Elemento1.InnerText = UCase(ControlloCaratteri(UCase(RsTestata.Fields("Provincia").Value), False))
                NodoAmministrazioneDenominazione.AppendChild(Elemento1)

                ' Nazione is written only when Comune is non-empty. For example, Comune "Roma"
                ' with Nazione "it" gives Nazione "IT", while an empty Comune leaves out the
                ' Nazione element entirely.
                If IsDBNull(RsTestata.Fields("Comune").Value) = False Then
                    If Len(RsTestata.Fields("Comune").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Nazione")
                        If IsDBNull(RsTestata.Fields("Nazione").Value) = False Then Elemento1.InnerText = UCase(ControlloCaratteri(RsTestata.Fields("Nazione").Value, False))
                        NodoAmministrazioneDenominazione.AppendChild(Elemento1)
                    End If
                End If

                ' The second address block, built from the STABILE columns, follows Sede inside
                ' AltriDatiIdentificativi, and each of its six children is always appended.
                NodoAltriDatiIdentificativi.AppendChild(NodoSerieNumeri)
                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If IsDBNull(RsTestata.Fields("IndirizzoSTABILE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("IndirizzoSTABILE").Value, False)
                NodoSerieNumeri.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If IsDBNull(RsTestata.Fields("NumeroCivicoSTABILE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("NumeroCivicoSTABILE").Value, False)
                NodoSerieNumeri.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CAP")
                If IsDBNull(RsTestata.Fields("CAPSTABILE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("CAPSTABILE").Value, False)
                NodoSerieNumeri.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Comune")
                If IsDBNull(RsTestata.Fields("ComuneSTABILE").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("ComuneSTABILE").Value, False)
                NodoSerieNumeri.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If IsDBNull(RsTestata.Fields("ProvinciaSTABILE").Value) = False Then Elemento1.InnerText = UCase(ControlloCaratteri(UCase(RsTestata.Fields("ProvinciaSTABILE").Value), False))
                NodoSerieNumeri.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If IsDBNull(RsTestata.Fields("NazioneSTABILE").Value) = False Then Elemento1.InnerText = UCase(ControlloCaratteri(RsTestata.Fields("NazioneSTABILE").Value, False))
                NodoSerieNumeri.AppendChild(Elemento1)

                ' The representative block is attached first; its IdFiscaleIVA child is filled
                ' before it is appended, so it becomes the first child, ahead of Denominazione,
                ' Nome and Cognome.
                NodoAltriDatiIdentificativi.AppendChild(NodoRappresentanteFiscaleNome)
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If IsDBNull(RsTestata.Fields("NAZIONERF").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("NAZIONERF").Value, False)
                NodoIdFiscaleIVARappresentante.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                ' Receiver-side IdCodice is appended only when PARTITAIVARF is non-empty, with no
                ' CODICEFISCALERF fallback; IdPaese is always present.
                If IsDBNull(RsTestata.Fields("PARTITAIVARF").Value) = False Then
                    If Len(RsTestata.Fields("PARTITAIVARF").Value) > 0 Then
                        Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("PARTITAIVARF").Value, False)
                        NodoIdFiscaleIVARappresentante.AppendChild(Elemento1)
                    End If
                End If
                NodoRappresentanteFiscaleNome.AppendChild(NodoIdFiscaleIVARappresentante)

                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If IsDBNull(RsTestata.Fields("RAGIONESOCIALERF").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("RAGIONESOCIALERF").Value, False)
                NodoRappresentanteFiscaleNome.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nome")
                If IsDBNull(RsTestata.Fields("NomeRF").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("NomeRF").Value, False)
                NodoRappresentanteFiscaleNome.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If IsDBNull(RsTestata.Fields("CognomeRF").Value) = False Then Elemento1.InnerText = ControlloCaratteri(RsTestata.Fields("CognomeRF").Value, False)
                NodoRappresentanteFiscaleNome.AppendChild(Elemento1)
            End If
            ' Closes the receiver recordset on the normal path; on an exception, the Catch does
            ' not close it.
            RsTestata.Close()
            RsTestata = Nothing

            ' This runs whether or not a receiver row was found. With no row, the parent node is
            ' still detached, so the AltriDatiIdentificativi block does not reach the document.
            NodoCessionarioCommittente.AppendChild(NodoAltriDatiIdentificativi)
        Catch ex As Exception
            ' The error is reported through GestioneErroreNet under the name CreaIntestazione, and
            ' control returns to the caller with the document partly built.
            GestioneErroreNet(0, ex.Message, "CreaIntestazione", False)
        End Try
    End Sub


End Module
