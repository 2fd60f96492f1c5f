' Appends the header section of the invoice XML held in the shared docXMLFatture document, using
' company data from the AZIENDE table and recipient data from the T_Cessionario table.
' CreaIntestazione11 first creates every container node it may need, then attaches them under the
' root in the order they must appear in the output. It fills the transmission data, the supplier,
' its fiscal representative, the customer, the third party and the issuing subject. Each leaf is
' built through the shared Elemento1 variable, so sibling order is simply the order of the
' AppendChild calls. It reads module state (docXMLFatture, FoglioStile, CodAnaAzienda, Base) that
' must be prepared before the call.
Imports System.Xml
Imports Microsoft.VisualBasic
Imports Chilkat    'www.chilkatsoft.com/versionHistory.asp
Imports System.Math
Imports ADODB
Imports quaviRel.GestioneErrorePA
Imports quaviRel.clsRaccordoGestionali


Partial Module basCreaXMLFile
    ''' <summary>
    ''' Expects docXMLFatture to already hold its root element at the index picked below and Base to
    ''' be an open connection. NrProgressivo has two roles: it is written as the ProgressivoInvio
    ''' text, and it is the key that selects the T_Cessionario row for this company. The header is
    ''' built in two phases. The AZIENDE row fills transmission, supplier and representative data.
    ''' The T_Cessionario row fills the customer and third-party blocks. A missing row in either
    ''' table silently skips its phase.
    ''' </summary>
    Public Sub CreaIntestazione11(ByVal NrProgressivo As Long)
        ' Both recordsets are declared outside the Try so the Catch block can still see them and
        ' close whichever one is open when an exception interrupts the build.
        Dim RsAziende As ADODB.Recordset = Nothing
        Dim rsCes As ADODB.Recordset = Nothing
        Try
            ' Every container is declared and created up front, but only the ones actually
            ' appended become part of the document. Nodes belonging to a skipped phase are simply
            ' discarded.
            Dim NodoTrasmissione As XmlNode
            Dim NodoDatiTrasmissione As XmlNode
            Dim NodoIdTrasmittente As XmlNode
            Dim NodoContattiTrasmissione As XmlNode
            Dim NodoCedentePrestatore As XmlNode
            Dim NodoDatiAnaCedPre As XmlNode
            Dim NodoIdFiscaleIVAPre As XmlNode
            Dim NodoAnagraficaCedPre As XmlNode
            Dim NodoSedeCedPre As XmlNode
            Dim NodoSO As XmlNode
            Dim NodoIscrizione As XmlNode
            Dim NodoContattiCedPre As XmlNode
            Dim NodoRiferimentoAmministrazione As XmlNode
            Dim NodoRappresentanteFiscale As XmlNode
            Dim NodoDatiAnaRF As XmlNode
            Dim NodoIdFiscaleIVARF As XmlNode
            Dim NodoAnagraficaRF As XmlNode
            Dim NodoCedentePrestatoreCC As XmlNode
            Dim NodoAnaCC As XmlNode
            Dim NodoIdFiscaleCC As XmlNode
            Dim NodoAnaCC2 As XmlNode
            Dim NodoSedeCC As XmlNode
            Dim NodoTerzoiOSE As XmlNode
            Dim NodoAnaTIOSE As XmlNode
            Dim NodoIdFiscaleTIOSE As XmlNode
            Dim NodoAnaTIOSE2 As XmlNode

            ' NodoPadre is module-level state, so it is cleared here before being repointed at the
            ' root of the current document.
            NodoPadre = Nothing
            ' CreateNode with an empty namespace URI gives elements in no namespace. Their names
            ' must match the expected tags exactly, because nothing else validates them here.
            NodoTrasmissione = docXMLFatture.CreateNode("element", "FatturaElettronicaHeader", "")
            NodoDatiTrasmissione = docXMLFatture.CreateNode("element", "DatiTrasmissione", "")
            NodoIdTrasmittente = docXMLFatture.CreateNode("element", "IdTrasmittente", "")
            NodoContattiTrasmissione = docXMLFatture.CreateNode("element", "ContattiTrasmittente", "")
            NodoCedentePrestatore = docXMLFatture.CreateNode("element", "CedentePrestatore", "")
            NodoDatiAnaCedPre = docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            NodoIdFiscaleIVAPre = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            NodoAnagraficaCedPre = docXMLFatture.CreateNode("element", "Anagrafica", "")
            NodoSedeCedPre = docXMLFatture.CreateNode("element", "Sede", "")
            NodoSO = docXMLFatture.CreateNode("element", "StabileOrganizzazione", "")
            NodoIscrizione = docXMLFatture.CreateNode("element", "IscrizioneREA", "")
            NodoContattiCedPre = docXMLFatture.CreateNode("element", "Contatti", "")
            NodoRiferimentoAmministrazione = docXMLFatture.CreateNode("element", "RiferimentoAmministrazione", "")
            NodoRappresentanteFiscale = docXMLFatture.CreateNode("element", "RappresentanteFiscale", "")
            ' Same-named nodes such as DatiAnagrafici, IdFiscaleIVA and Anagrafica are created
            ' once per party. An XmlNode can have only one parent, so appending a shared instance
            ' a second time would move it out of the earlier block instead of copying it.
            NodoDatiAnaRF = docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            NodoIdFiscaleIVARF = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            NodoAnagraficaRF = docXMLFatture.CreateNode("element", "Anagrafica", "")
            NodoCedentePrestatoreCC = docXMLFatture.CreateNode("element", "CessionarioCommittente", "")
            NodoAnaCC = docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            NodoIdFiscaleCC = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            NodoAnaCC2 = docXMLFatture.CreateNode("element", "Anagrafica", "")
            NodoSedeCC = docXMLFatture.CreateNode("element", "Sede", "")
            NodoTerzoiOSE = docXMLFatture.CreateNode("element", "TerzoIntermediarioOSoggettoEmittente", "")
            NodoAnaTIOSE = docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            NodoIdFiscaleTIOSE = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            NodoAnaTIOSE2 = docXMLFatture.CreateNode("element", "Anagrafica", "")

            RsAziende = New ADODB.Recordset
            rsCes = New ADODB.Recordset
            ' Starts as an empty string, so RiferimentoAmministrazione is still emitted, empty,
            ' when no T_Cessionario row exists or its column is null.
            Dim RifAzi As String = ""

            ' When FoglioStile is set, one more top-level node precedes the root, so the root is
            ' taken from index 2 instead of 1. If the document's prologue changes, this index must
            ' change with it, or the header lands under the wrong node or raises an error.
            If FoglioStile Then
                NodoPadre = docXMLFatture.ChildNodes(2)       'DEVE SPENZOLARE DA DICHIARAZIONE E NON FATTURA
            Else
                NodoPadre = docXMLFatture.ChildNodes(1)       'DEVE SPENZOLARE DA DICHIARAZIONE E NON FATTURA
            End If
            ''DATI TRASMISSIONE
            NodoPadre.AppendChild(NodoTrasmissione)
            ' DatiTrasmissione and IdTrasmittente are attached before the company lookup. If no
            ' AZIENDE row matches, the header therefore still contains these two elements, but
            ' empty.
            NodoTrasmissione.AppendChild(NodoDatiTrasmissione)
            NodoDatiTrasmissione.AppendChild(NodoIdTrasmittente)
            ' Single quotes in the company code are doubled before being embedded in the SQL
            ' literal, so a code such as A'B becomes 'A''B'. A read-only keyset cursor is enough
            ' because the rows are only read.
            RsAziende.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            ' Everything up to the matching End If depends on the company row. With no row, the
            ' supplier and representative blocks are skipped entirely, but the customer phase
            ' below still runs.
            If Not RsAziende.EOF Then
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If Not IsDBNull(RsAziende.Fields("NAZIONE").Value) Then Elemento1.InnerText = RsAziende.Fields("NAZIONE").Value
                NodoIdTrasmittente.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                If Not IsDBNull(RsAziende.Fields("IDCODICE").Value) Then Elemento1.InnerText = RsAziende.Fields("IDCODICE").Value
                NodoIdTrasmittente.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("ProgressivoInvio")
                ' The Long is converted implicitly to its decimal text, so a progressive of 42 is
                ' written as 42.
                Elemento1.InnerText = NrProgressivo
                NodoDatiTrasmissione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("FormatoTrasmissione")
                ' The transmission format is a fixed literal for this header variant; it is not
                ' read from the database.
                Elemento1.InnerText = "SDI11"
                NodoDatiTrasmissione.AppendChild(Elemento1)

                ' A fresh Recordset replaces the unopened one created above. The same filter is
                ' used again later, when the customer block is built.
                rsCes = New ADODB.Recordset
                rsCes.Open("SELECT * FROM T_Cessionario WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                ' CodiceDestinatario exists only when a recipient row is found. When it is
                ' missing, ContattiTrasmittente directly follows FormatoTrasmissione.
                If Not rsCes.EOF Then
                    Elemento1 = docXMLFatture.CreateElement("CodiceDestinatario")
                    If Not IsDBNull(rsCes.Fields("CODICEDESTINATARIOPA").Value) Then Elemento1.InnerText = rsCes.Fields("CODICEDESTINATARIOPA").Value
                    NodoDatiTrasmissione.AppendChild(Elemento1)
                    ' Captured now because the value is needed later inside the supplier block,
                    ' after this recordset has already been closed.
                    If Not IsDBNull(rsCes.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) Then RifAzi = rsCes.Fields("RIFERIMENTOAMMINISTRAZIONE").Value
                End If
                rsCes.Close()
                rsCes = Nothing
                ' Appended after CodiceDestinatario, so the contacts end up as the last child of
                ' DatiTrasmissione. The TELEFONOT and EMAILT columns hold the transmitter's own
                ' contacts, separate from the supplier's Telefono and Email used further down.
                NodoDatiTrasmissione.AppendChild(NodoContattiTrasmissione)
                Elemento1 = docXMLFatture.CreateElement("Telefono")
                If Not IsDBNull(RsAziende.Fields("TELEFONOT").Value) Then Elemento1.InnerText = RsAziende.Fields("TELEFONOT").Value
                NodoContattiTrasmissione.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Email")
                If Not IsDBNull(RsAziende.Fields("EMAILT").Value) Then Elemento1.InnerText = RsAziende.Fields("EMAILT").Value
                NodoContattiTrasmissione.AppendChild(Elemento1)

                '================ CEDENTE PRESTATORE====================
                NodoTrasmissione.AppendChild(NodoCedentePrestatore)
                ' For the supplier, the order within DatiAnagrafici follows the appends:
                ' IdFiscaleIVA, an optional CodiceFiscale, Anagrafica, then the register and
                ' tax-regime elements.
                NodoCedentePrestatore.AppendChild(NodoDatiAnaCedPre)
                NodoDatiAnaCedPre.AppendChild(NodoIdFiscaleIVAPre)
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If Not IsDBNull(RsAziende.Fields("NAZIONE").Value) Then Elemento1.InnerText = RsAziende.Fields("NAZIONE").Value
                NodoIdFiscaleIVAPre.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                ' The VAT number is used when it is non-empty. An empty string falls back to
                ' CODICEFISCALE. When PARTITAIVA is null the fallback is not tried and IdCodice
                ' stays empty. Example: PARTITAIVA holds an empty string and CODICEFISCALE holds
                ' X, so IdCodice gets X.
                If Not IsDBNull(RsAziende.Fields("PARTITAIVA").Value) Then
                    If Len(RsAziende.Fields("PARTITAIVA").Value) > 0 Then
                        Elemento1.InnerText = RsAziende.Fields("PARTITAIVA").Value
                    Else
                        If Not IsDBNull(RsAziende.Fields("CODICEFISCALE").Value) Then Elemento1.InnerText = RsAziende.Fields("CODICEFISCALE").Value
                    End If
                End If
                NodoIdFiscaleIVAPre.AppendChild(Elemento1)

                ' ADO resolves field names without regard to case, so CodiceFiscale reads the same
                ' column as CODICEFISCALE above. This element is added only when the value is both
                ' non-null and non-empty.
                If Not IsDBNull(RsAziende.Fields("CodiceFiscale").Value) Then
                    If Len(RsAziende.Fields("CodiceFiscale").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                        Elemento1.InnerText = RsAziende.Fields("CodiceFiscale").Value
                        NodoDatiAnaCedPre.AppendChild(Elemento1)
                    End If
                End If

                NodoDatiAnaCedPre.AppendChild(NodoAnagraficaCedPre)
                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(RsAziende.Fields("RAGIONESOCIALE").Value) Then Elemento1.InnerText = RsAziende.Fields("RAGIONESOCIALE").Value
                NodoAnagraficaCedPre.AppendChild(Elemento1)

                ' Nome, Cognome, Titolo and CodEORI follow the same rule: an element is created
                ' only when its column is non-null and has length above zero. A blank value
                ' therefore leaves no tag, unlike Denominazione, which is always written.
                If Not IsDBNull(RsAziende.Fields("Nome").Value) Then
                    If Len(RsAziende.Fields("Nome").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Nome")
                        Elemento1.InnerText = RsAziende.Fields("Nome").Value
                        NodoAnagraficaCedPre.AppendChild(Elemento1)
                    End If
                End If

                If Not IsDBNull(RsAziende.Fields("Cognome").Value) Then
                    If Len(RsAziende.Fields("Cognome").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Cognome")
                        Elemento1.InnerText = RsAziende.Fields("Cognome").Value
                        NodoAnagraficaCedPre.AppendChild(Elemento1)
                    End If
                End If

                If Not IsDBNull(RsAziende.Fields("Titolo").Value) Then
                    If Len(RsAziende.Fields("Titolo").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Titolo")
                        Elemento1.InnerText = RsAziende.Fields("Titolo").Value
                        NodoAnagraficaCedPre.AppendChild(Elemento1)
                    End If
                End If

                If Not IsDBNull(RsAziende.Fields("CodEORI").Value) Then
                    If Len(RsAziende.Fields("CodEORI").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("CodEORI")
                        Elemento1.InnerText = RsAziende.Fields("CodEORI").Value
                        NodoAnagraficaCedPre.AppendChild(Elemento1)
                    End If
                End If

                ' From here on, the register and regime elements are always appended. They appear
                ' as empty tags when their columns are null.
                Elemento1 = docXMLFatture.CreateElement("AlboProfessionale")
                If Not IsDBNull(RsAziende.Fields("AlboProfessionale").Value) Then Elemento1.InnerText = RsAziende.Fields("AlboProfessionale").Value
                NodoDatiAnaCedPre.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("ProvinciaAlbo")
                If Not IsDBNull(RsAziende.Fields("ProvinciaAlbo").Value) Then Elemento1.InnerText = RsAziende.Fields("ProvinciaAlbo").Value
                NodoDatiAnaCedPre.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroIscrizioneAlbo")
                If Not IsDBNull(RsAziende.Fields("NumeroIscrizioneAlbo").Value) Then Elemento1.InnerText = RsAziende.Fields("NumeroIscrizioneAlbo").Value
                NodoDatiAnaCedPre.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("DataIscrizioneAlbo")
                ' The date passes through FormattaData with False before becoming text. Any change
                ' to the required date format belongs in that helper, not here.
                If Not IsDBNull(RsAziende.Fields("DataIscrizioneAlbo").Value) Then Elemento1.InnerText = FormattaData(RsAziende.Fields("DataIscrizioneAlbo").Value, False)
                NodoDatiAnaCedPre.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("RegimeFiscale")
                If Not IsDBNull(RsAziende.Fields("RegimeFiscale").Value) Then Elemento1.InnerText = RsAziende.Fields("RegimeFiscale").Value
                NodoDatiAnaCedPre.AppendChild(Elemento1)


                ' The supplier's registered office reuses the unsuffixed AZIENDE columns. Nazione
                ' here reads the same column as NAZIONE used for IdPaese.
                NodoCedentePrestatore.AppendChild(NodoSedeCedPre)	'indirizzo sede azienda
                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If Not IsDBNull(RsAziende.Fields("Indirizzo").Value) Then Elemento1.InnerText = RsAziende.Fields("Indirizzo").Value
                NodoSedeCedPre.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If Not IsDBNull(RsAziende.Fields("NumeroCivico").Value) Then Elemento1.InnerText = RsAziende.Fields("NumeroCivico").Value
                NodoSedeCedPre.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CAP")
                If Not IsDBNull(RsAziende.Fields("CAP").Value) Then Elemento1.InnerText = RsAziende.Fields("CAP").Value
                NodoSedeCedPre.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Comune")
                If Not IsDBNull(RsAziende.Fields("Comune").Value) Then Elemento1.InnerText = RsAziende.Fields("Comune").Value
                NodoSedeCedPre.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If Not IsDBNull(RsAziende.Fields("Provincia").Value) Then Elemento1.InnerText = RsAziende.Fields("Provincia").Value
                NodoSedeCedPre.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If Not IsDBNull(RsAziende.Fields("Nazione").Value) Then Elemento1.InnerText = RsAziende.Fields("Nazione").Value
                NodoSedeCedPre.AppendChild(Elemento1)

                ' The permanent-establishment block is always appended, filled from the
                ' STABILE-suffixed columns. When those columns are null it is emitted with empty
                ' children.
                NodoCedentePrestatore.AppendChild(NodoSO)
                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If Not IsDBNull(RsAziende.Fields("IndirizzoSTABILE").Value) Then Elemento1.InnerText = RsAziende.Fields("IndirizzoSTABILE").Value
                NodoSO.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If Not IsDBNull(RsAziende.Fields("NumeroCivicoSTABILE").Value) Then Elemento1.InnerText = RsAziende.Fields("NumeroCivicoSTABILE").Value
                NodoSO.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CAP")
                If Not IsDBNull(RsAziende.Fields("CAPSTABILE").Value) Then Elemento1.InnerText = RsAziende.Fields("CAPSTABILE").Value
                NodoSO.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Comune")
                If Not IsDBNull(RsAziende.Fields("ComuneSTABILE").Value) Then Elemento1.InnerText = RsAziende.Fields("ComuneSTABILE").Value
                NodoSO.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If Not IsDBNull(RsAziende.Fields("ProvinciaSTABILE").Value) Then Elemento1.InnerText = RsAziende.Fields("ProvinciaSTABILE").Value
                NodoSO.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If Not IsDBNull(RsAziende.Fields("NazioneSTABILE").Value) Then Elemento1.InnerText = RsAziende.Fields("NazioneSTABILE").Value
                NodoSO.AppendChild(Elemento1)

                ' The register block is always emitted. Its five children are each empty when
                ' their column is null.
                NodoCedentePrestatore.AppendChild(NodoIscrizione)
                Elemento1 = docXMLFatture.CreateElement("Ufficio")
                If Not IsDBNull(RsAziende.Fields("UfficioREA").Value) Then Elemento1.InnerText = RsAziende.Fields("UfficioREA").Value
                NodoIscrizione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("NumeroREA")
                If Not IsDBNull(RsAziende.Fields("NumeroREA").Value) Then Elemento1.InnerText = RsAziende.Fields("NumeroREA").Value
                NodoIscrizione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CapitaleSociale")
                ' The share capital is converted through FormattaNr with False rather than written
                ' raw, so its text form is decided by that helper.
                If Not IsDBNull(RsAziende.Fields("CapitaleSociale").Value) Then Elemento1.InnerText = FormattaNr(RsAziende.Fields("CapitaleSociale").Value, False)
                NodoIscrizione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("SocioUnico")
                If Not IsDBNull(RsAziende.Fields("SocioUnico").Value) Then Elemento1.InnerText = RsAziende.Fields("SocioUnico").Value
                NodoIscrizione.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("StatoLiquidazione")
                If Not IsDBNull(RsAziende.Fields("StatoLiquidazione").Value) Then Elemento1.InnerText = RsAziende.Fields("StatoLiquidazione").Value
                NodoIscrizione.AppendChild(Elemento1)

                NodoCedentePrestatore.AppendChild(NodoContattiCedPre)
                Elemento1 = docXMLFatture.CreateElement("Telefono")
                If Not IsDBNull(RsAziende.Fields("Telefono").Value) Then Elemento1.InnerText = RsAziende.Fields("Telefono").Value
                NodoContattiCedPre.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Fax")
                If Not IsDBNull(RsAziende.Fields("Fax").Value) Then Elemento1.InnerText = RsAziende.Fields("Fax").Value
                NodoContattiCedPre.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Email")
                If Not IsDBNull(RsAziende.Fields("Email").Value) Then Elemento1.InnerText = RsAziende.Fields("Email").Value
                NodoContattiCedPre.AppendChild(Elemento1)

                ' Unlike the other blocks, this element carries text directly instead of children,
                ' using the value saved from the first T_Cessionario read.
                NodoCedentePrestatore.AppendChild(NodoRiferimentoAmministrazione)
                NodoRiferimentoAmministrazione.InnerText = RifAzi

                ' The fiscal-representative block is always added when the company row exists,
                ' filled from the RF-suffixed columns. Unlike the supplier block, its Nome,
                ' Cognome, Titolo, CodEORI and CodiceFiscale are emitted even when empty.
                NodoTrasmissione.AppendChild(NodoRappresentanteFiscale)
                NodoRappresentanteFiscale.AppendChild(NodoDatiAnaRF)
                NodoDatiAnaRF.AppendChild(NodoIdFiscaleIVARF)
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If Not IsDBNull(RsAziende.Fields("NAZIONERF").Value) Then Elemento1.InnerText = RsAziende.Fields("NAZIONERF").Value
                NodoIdFiscaleIVARF.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                ' Same fallback rule as for the supplier. A non-empty PARTITAIVARF wins. An empty
                ' string uses CODICEFISCALERF. A null leaves IdCodice empty.
                If Not IsDBNull(RsAziende.Fields("PARTITAIVARF").Value) Then
                    If Len(RsAziende.Fields("PARTITAIVARF").Value) > 0 Then
                        Elemento1.InnerText = RsAziende.Fields("PARTITAIVARF").Value
                    Else
                        If Not IsDBNull(RsAziende.Fields("CODICEFISCALERF").Value) Then Elemento1.InnerText = RsAziende.Fields("CODICEFISCALERF").Value
                    End If
                End If
                NodoIdFiscaleIVARF.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                If Not IsDBNull(RsAziende.Fields("CodiceFiscaleRF").Value) Then Elemento1.InnerText = RsAziende.Fields("CodiceFiscaleRF").Value
                NodoDatiAnaRF.AppendChild(Elemento1)
                NodoDatiAnaRF.AppendChild(NodoAnagraficaRF)
                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(RsAziende.Fields("RAGIONESOCIALERF").Value) Then Elemento1.InnerText = RsAziende.Fields("RAGIONESOCIALERF").Value
                NodoAnagraficaRF.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nome")
                If Not IsDBNull(RsAziende.Fields("NomeRF").Value) Then Elemento1.InnerText = RsAziende.Fields("NomeRF").Value
                NodoAnagraficaRF.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If Not IsDBNull(RsAziende.Fields("CognomeRF").Value) Then Elemento1.InnerText = RsAziende.Fields("CognomeRF").Value
                NodoAnagraficaRF.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Titolo")
                If Not IsDBNull(RsAziende.Fields("TitoloRF").Value) Then Elemento1.InnerText = RsAziende.Fields("TitoloRF").Value
                NodoAnagraficaRF.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CodEORI")
                If Not IsDBNull(RsAziende.Fields("CodEORIRF").Value) Then Elemento1.InnerText = RsAziende.Fields("CodEORIRF").Value
                NodoAnagraficaRF.AppendChild(Elemento1)


            End If
            ' Closed whether or not a row was found, because the variable is reused for the second
            ' query below.
            RsAziende.Close()
            RsAziende = Nothing

            ' RsAziende now holds the T_Cessionario row, so from here on, column names such as
            ' PARTITAIVA and Nome refer to the customer, not the company.
            RsAziende = New ADODB.Recordset
            RsAziende.Open("SELECT * FROM T_Cessionario WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            ' Runs even when the company phase was skipped. The customer and third-party blocks
            ' then follow the transmission nodes directly.
            If Not RsAziende.EOF Then
                NodoTrasmissione.AppendChild(NodoCedentePrestatoreCC)
                NodoCedentePrestatoreCC.AppendChild(NodoAnaCC)
                ' IdFiscaleIVA is attached before its content is checked. If the customer has no
                ' VAT number, an empty IdFiscaleIVA element stays in the output.
                NodoAnaCC.AppendChild(NodoIdFiscaleCC)
                ' The customer block has no fallback to the tax code. IdPaese and IdCodice are
                ' both written only when PARTITAIVA is non-empty; otherwise both are omitted.
                If Not IsDBNull(RsAziende.Fields("PARTITAIVA").Value) Then
                    If Len(RsAziende.Fields("PARTITAIVA").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("IdPaese")
                        If Not IsDBNull(RsAziende.Fields("NAZIONE").Value) Then Elemento1.InnerText = RsAziende.Fields("NAZIONE").Value
                        NodoIdFiscaleCC.AppendChild(Elemento1)
                        Elemento1 = docXMLFatture.CreateElement("IdCodice")
                        Elemento1.InnerText = RsAziende.Fields("PARTITAIVA").Value
                        NodoIdFiscaleCC.AppendChild(Elemento1)
                    End If
                End If

                ' Only null is checked here, so a stored empty string still produces an empty
                ' CodiceFiscale tag.
                If Not IsDBNull(RsAziende.Fields("CODICEFISCALE").Value) Then
                    Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                    Elemento1.InnerText = RsAziende.Fields("CODICEFISCALE").Value
                    NodoAnaCC.AppendChild(Elemento1)
                End If
                NodoAnaCC.AppendChild(NodoAnaCC2)
                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(RsAziende.Fields("RAGIONESOCIALE").Value) Then Elemento1.InnerText = RsAziende.Fields("RAGIONESOCIALE").Value
                NodoAnaCC2.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nome")
                If Not IsDBNull(RsAziende.Fields("Nome").Value) Then Elemento1.InnerText = RsAziende.Fields("Nome").Value
                NodoAnaCC2.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If Not IsDBNull(RsAziende.Fields("Cognome").Value) Then Elemento1.InnerText = RsAziende.Fields("Cognome").Value
                NodoAnaCC2.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Titolo")
                If Not IsDBNull(RsAziende.Fields("Titolo").Value) Then Elemento1.InnerText = RsAziende.Fields("Titolo").Value
                NodoAnaCC2.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CodEORI")
                If Not IsDBNull(RsAziende.Fields("CodEORI").Value) Then Elemento1.InnerText = RsAziende.Fields("CodEORI").Value
                NodoAnaCC2.AppendChild(Elemento1)

                ' The customer address comes from the same T_Cessionario row, with each child
                ' written empty when its column is null.
                NodoCedentePrestatoreCC.AppendChild(NodoSedeCC)	'indirizzo sede azienda
                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If Not IsDBNull(RsAziende.Fields("Indirizzo").Value) Then Elemento1.InnerText = RsAziende.Fields("Indirizzo").Value
                NodoSedeCC.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If Not IsDBNull(RsAziende.Fields("NumeroCivico").Value) Then Elemento1.InnerText = RsAziende.Fields("NumeroCivico").Value
                NodoSedeCC.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CAP")
                If Not IsDBNull(RsAziende.Fields("CAP").Value) Then Elemento1.InnerText = RsAziende.Fields("CAP").Value
                NodoSedeCC.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Comune")
                If Not IsDBNull(RsAziende.Fields("Comune").Value) Then Elemento1.InnerText = RsAziende.Fields("Comune").Value
                NodoSedeCC.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If Not IsDBNull(RsAziende.Fields("Provincia").Value) Then Elemento1.InnerText = RsAziende.Fields("Provincia").Value
                NodoSedeCC.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If Not IsDBNull(RsAziende.Fields("Nazione").Value) Then Elemento1.InnerText = RsAziende.Fields("Nazione").Value
                NodoSedeCC.AppendChild(Elemento1)

                ' The third-party block is always appended when a customer row exists. It is
                ' filled from the SE-suffixed columns of that same row, so an empty set of SE
                ' columns still yields the full, empty structure.
                NodoTrasmissione.AppendChild(NodoTerzoiOSE)
                NodoTerzoiOSE.AppendChild(NodoAnaTIOSE)
                NodoAnaTIOSE.AppendChild(NodoIdFiscaleTIOSE)
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If Not IsDBNull(RsAziende.Fields("NAZIONESE").Value) Then Elemento1.InnerText = RsAziende.Fields("NAZIONESE").Value
                NodoIdFiscaleTIOSE.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                ' Same fallback as the other IdCodice values: a non-empty PARTITAIVASE is used, an
                ' empty one falls back to CODICEFISCALESE, and a null leaves the element empty.
                If Not IsDBNull(RsAziende.Fields("PARTITAIVASE").Value) Then
                    If Len(RsAziende.Fields("PARTITAIVASE").Value) > 0 Then
                        Elemento1.InnerText = RsAziende.Fields("PARTITAIVASE").Value
                    Else
                        If Not IsDBNull(RsAziende.Fields("CODICEFISCALESE").Value) Then Elemento1.InnerText = RsAziende.Fields("CODICEFISCALESE").Value
                    End If
                End If
                NodoIdFiscaleTIOSE.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                If Not IsDBNull(RsAziende.Fields("CodiceFiscaleSE").Value) Then Elemento1.InnerText = RsAziende.Fields("CodiceFiscaleSE").Value
                NodoAnaTIOSE.AppendChild(Elemento1)
                NodoAnaTIOSE.AppendChild(NodoAnaTIOSE2)
                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If Not IsDBNull(RsAziende.Fields("RAGIONESOCIALESE").Value) Then Elemento1.InnerText = RsAziende.Fields("RAGIONESOCIALESE").Value
                NodoAnaTIOSE2.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nome")
                If Not IsDBNull(RsAziende.Fields("NomeSE").Value) Then Elemento1.InnerText = RsAziende.Fields("NomeSE").Value
                NodoAnaTIOSE2.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If Not IsDBNull(RsAziende.Fields("CognomeSE").Value) Then Elemento1.InnerText = RsAziende.Fields("CognomeSE").Value
                NodoAnaTIOSE2.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Titolo")
                If Not IsDBNull(RsAziende.Fields("TitoloSE").Value) Then Elemento1.InnerText = RsAziende.Fields("TitoloSE").Value
                NodoAnaTIOSE2.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CodEORI")
                If Not IsDBNull(RsAziende.Fields("CodEORISE").Value) Then Elemento1.InnerText = RsAziende.Fields("CodEORISE").Value
                NodoAnaTIOSE2.AppendChild(Elemento1)

                'SOGGETTO EMITTENTE
                Elemento1 = docXMLFatture.CreateElement("SoggettoEmittente")
                ' SoggettoEmittente is appended directly to the header, after the third-party
                ' block, so it comes last among the header's children. Its text is the raw
                ' TIPOSOGG value.
                If Not IsDBNull(RsAziende.Fields("TIPOSOGG").Value) Then Elemento1.InnerText = RsAziende.Fields("TIPOSOGG").Value
                NodoTrasmissione.AppendChild(Elemento1)

            End If
            ' The second recordset is closed on both paths. The Catch block below covers only the
            ' case where an exception skips this line.
            RsAziende.Close()
            RsAziende = Nothing

        Catch ex As Exception
            ' The error is reported under the name CreaIntestazione, not CreaIntestazione11. Nodes
            ' appended before the failure remain in docXMLFatture, so callers receive a partially
            ' built header instead of a rollback.
            GestioneErroreNet(0, ex.Message, "CreaIntestazione", False)
            ' Each recordset is closed only if it exists and is not already closed. This covers
            ' rsCes, which may be unopened, closed or Nothing, depending on where the failure
            ' happened.
            If rsCes IsNot Nothing AndAlso rsCes.State <> ADODB.ObjectStateEnum.adStateClosed Then rsCes.Close()
            If RsAziende IsNot Nothing AndAlso RsAziende.State <> ADODB.ObjectStateEnum.adStateClosed Then RsAziende.Close()
        End Try
    End Sub

End Module
