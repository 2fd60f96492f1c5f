' Builds the FatturaElettronicaHeader branch of the invoice XML held in the shared docXMLFatture
' document. It works on one sending (progressive number) and one header number, reading the
' sending company from AZIENDE and the customer, representative and issuing-party data from
' T_Cessionario. Document types in two listed groups are handed to CreaIntestazione121Semplificata
' or CreaIntestazione121Ribaltato before this method writes anything. For every other type the
' header is appended under NodoPadre, and the order of the AppendChild calls fixes the element
' order in the output. It depends on module-level state set elsewhere: the connection Base, the
' company code CodAnaAzienda, the FoglioStile flag, the shared scratch element Elemento1, and the
' helpers that clean text and format numbers and dates.
Option Explicit On

Imports ADODB
Imports System.Math
Imports System.Xml
Imports Chilkat

Partial Module basCreaXMLFile

    ''********************************************************
    ''
    ''Creazione dell'header del file XML 1.2
    ''
    ''********************************************************
    Public Sub CreaIntestazione121(ByVal NrProgressivo As Long, ByVal NrTestata As Long)

        ' RelT serves several short queries (document type, destination code, customer extras).
        ' RelAz first holds the company row and later the customer row. Both are declared outside
        ' the Try so the Catch can close whichever one is still open.
        Dim RelT As New ADODB.Recordset
        Dim RelAz As New ADODB.Recordset
        Try

            ' Every query below follows the same cycle of New, Open, Close, Nothing, so each Open
            ' starts on a fresh Recordset object.
            RelT = New ADODB.Recordset

            'Leggo il tipo documenti per verificare se è semplificato
            RelT.Open("SELECT TIPODOC FROM T_DATIGENERALI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & " AND NTESTATA=" & NrTestata & "", Base, 1, 1)
            ' The company code is embedded with each single quote doubled, so a code such as O'B
            ' reaches the SQL as O''B. The two trailing 1 arguments of Open are the ADO keyset
            ' cursor and read-only lock, and every query here uses them. When no T_DATIGENERALI
            ' row matches, no dispatch happens and the standard header below is built.
            If Not RelT.EOF Then
                ' Only the listed type codes divert to another builder. Any other value falls
                ' through to the full header built by this method.
                Select Case RelT("TIPODOC").Value
                    Case "TD07", "TD08", "TD09"
                        ' The simplified builder produces the whole header itself, so this method
                        ' has to stop afterwards rather than append a second header.
                        CreaIntestazione121Semplificata(NrProgressivo, NrTestata)
                        ' Closing has its own empty handler so a failure to close cannot reach the
                        ' outer Catch and report an error after the other builder has already run.
                        Try
                            RelT.Close()
                            RelT = Nothing
                        Catch ex As Exception

                        End Try
                        Exit Sub
                    ' The second group of type codes goes to CreaIntestazione121Ribaltato, with
                    ' the same quiet cleanup and early exit as the first group.
                    Case "TD16", "TD17", "TD18", "TD19", "TD20", "TD22", "TD23", "TD28", "TD29"
                        CreaIntestazione121Ribaltato(NrProgressivo, NrTestata)
                        Try
                            RelT.Close()
                            RelT = Nothing
                        Catch ex As Exception

                        End Try
                        Exit Sub
                End Select
            End If

            ' Execution reaches this point only for types outside both groups or when no
            ' general-data row exists. The recordset is released here because RelT is reused for
            ' the destination-code lookup.
            RelT.Close()
            RelT = Nothing

            ' NodoPadre is module-level and is cleared here, so a node left over from an earlier
            ' call cannot act as the parent before it is reassigned below.
            NodoPadre = Nothing

            ' All container elements are created up front with an empty namespace URI. A container
            ' appears in the output only once the code below appends it, so one that is never
            ' appended is simply not written.
            Dim NodoHeader As XmlNode = docXMLFatture.CreateNode("element", "FatturaElettronicaHeader", "")
            Dim NodoDatiTrasmissione As XmlNode = docXMLFatture.CreateNode("element", "DatiTrasmissione", "")
            Dim NodoIdTrasmittente As XmlNode = docXMLFatture.CreateNode("element", "IdTrasmittente", "")
            Dim NodoContattiTrasmittente As XmlNode = docXMLFatture.CreateNode("element", "ContattiTrasmittente", "")
            Dim NodoPECDestinatario As XmlNode = docXMLFatture.CreateNode("element", "PECDestinatario", "")
            Dim NodoCEDENTEPRESTATORE As XmlNode = docXMLFatture.CreateNode("element", "CedentePrestatore", "")
            Dim NodoDatiAnagrafici As XmlNode = docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            Dim NodoIdFiscaleIVA As XmlNode = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            Dim NodoAnagrafica As XmlNode = docXMLFatture.CreateNode("element", "Anagrafica", "")
            Dim NodoSede As XmlNode = docXMLFatture.CreateNode("element", "Sede", "")
            Dim NodoStabileOrganizzazione As XmlNode = docXMLFatture.CreateNode("element", "StabileOrganizzazione", "")
            ' The second StabileOrganizzazione and RappresentanteFiscale nodes exist because an
            ' XmlNode can have only one parent. The first copies belong under CedentePrestatore or
            ' the header, and the second copies go under CessionarioCommittente.
            Dim NodoStabileOrganizzazione2 As XmlNode = docXMLFatture.CreateNode("element", "StabileOrganizzazione", "")
            Dim NodoIscrizioneREA As XmlNode = docXMLFatture.CreateNode("element", "IscrizioneREA", "")
            Dim NodoContatti As XmlNode = docXMLFatture.CreateNode("element", "Contatti", "")
            Dim NodoRiferimentoAmministrazione As XmlNode = docXMLFatture.CreateNode("element", "RiferimentoAmministrazione", "")
            Dim NodoRappresentanteFiscale As XmlNode = docXMLFatture.CreateNode("element", "RappresentanteFiscale", "")
            Dim NodoRappresentanteFiscale2 As XmlNode = docXMLFatture.CreateNode("element", "RappresentanteFiscale", "")
            Dim NodoDatiAnagrafici2 As XmlNode = docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            Dim NodoIdFiscaleIVARF As XmlNode = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            Dim NodoAnagraficaRF As XmlNode = docXMLFatture.CreateNode("element", "Anagrafica", "")
            Dim NodoAnagraficaRF1 As XmlNode = docXMLFatture.CreateNode("element", "Anagrafica", "")
            Dim NodoCESSIONARIO As XmlNode = docXMLFatture.CreateNode("element", "CessionarioCommittente", "")
            Dim NodoDatiAnagraficiCS As XmlNode = docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            Dim NodoIdFiscaleIVACS As XmlNode = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            Dim NodoAnagraficaCS As XmlNode = docXMLFatture.CreateNode("element", "Anagrafica", "")
            Dim NodoSedeCs As XmlNode = docXMLFatture.CreateNode("element", "Sede", "")
            Dim NodoTERZOTRASM As XmlNode = docXMLFatture.CreateNode("element", "TerzoIntermediarioOSoggettoEmittente", "")
            Dim NodoDatiAnagraficiTT As XmlNode = docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            Dim NodoIDFISCALEIVATT As XmlNode = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            ' IdPaese/IdCodice of the representative under the customer.
            Dim NodoIdFiscaleIVARF2 As XmlNode = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            Dim NodoANAGRAFICATT As XmlNode = docXMLFatture.CreateNode("element", "Anagrafica", "")

            ' RFBool records whether the customer's destination code is exactly seven characters
            ' long. It later decides whether the customer gets its own StabileOrganizzazione and
            ' RappresentanteFiscale blocks.
            Dim RFBool As Boolean = False

            ' The reference and PEC values are read from T_Cessionario while DatiTrasmissione is
            ' being built but are written further down, so they are held in these strings. An
            ' empty string means no value was found.
            Dim strRiferimentoAmministrazione As String = ""
            Dim strPEC As String = ""

            ' The root's position among the document's top-level nodes shifts by one when
            ' FoglioStile is set. docXMLFatture must therefore already contain its leading nodes
            ' and root, in that order, before this method runs.
            If FoglioStile = True Then
                NodoPadre = docXMLFatture.ChildNodes(2)
            Else
                NodoPadre = docXMLFatture.ChildNodes(1)
            End If
            ' The order of the AppendChild calls is the order of elements in the output, so moving
            ' a call changes where that element appears inside its parent.
            NodoPadre.AppendChild(NodoHeader)
            NodoHeader.AppendChild(NodoDatiTrasmissione)
            NodoDatiTrasmissione.AppendChild(NodoIdTrasmittente)

            ' If the company row is missing, the method skips everything from IdPaese through the
            ' header-level RappresentanteFiscale. The header then keeps only DatiTrasmissione with
            ' an empty IdTrasmittente, followed by the customer sections.
            RelAz.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, 1, 1)
            If RelAz.EOF = False Then

                ' Elemento1 is a shared module-level variable reused for every leaf element, and
                ' each CreateElement replaces it, so a leaf must be appended before the next one
                ' is created. A NULL column still yields the element, just with empty text.
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If IsDBNull(RelAz("NAZIONE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("NAZIONE").Value, False)
                End If
                NodoIdTrasmittente.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                If IsDBNull(RelAz("IDCODICE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("IDCODICE").Value, False)
                End If
                NodoIdTrasmittente.AppendChild(Elemento1)

                ' ProgressivoInvio is written from the argument rather than the database, so it
                ' matches the key used by every query in this method.
                Elemento1 = docXMLFatture.CreateElement("ProgressivoInvio")
                Elemento1.InnerText = NrProgressivo
                NodoDatiTrasmissione.AppendChild(Elemento1)

                'Leggo se il codice destinatario del cliente/fornitore indirizzato all'azienda è un codice partecipante
                'Se è un partecipante devo aggiungere il tag FormatoTrasmissione al tag DatiTrasmissione
                Elemento1 = docXMLFatture.CreateElement("FormatoTrasmissione")
                ' FPA12 is the default. It becomes FPR12 only when the lookup below finds a
                ' non-NULL destination code exactly seven characters long. For example, a
                ' seven-character code gives FPR12 and sets RFBool, while a six-character code
                ' keeps FPA12.
                Elemento1.InnerText = "FPA12"

                RelT = New ADODB.Recordset
                ' This lookup filters by company and progressive only, without NTESTATA. When
                ' several header rows share the same progressive, the first row returned decides
                ' the format and RFBool.
                RelT.Open("SELECT CODICEDESTINATARIOPA FROM T_Cessionario WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & "", Base, 1, 1)
                If RelT.EOF = False Then
                    If IsDBNull(RelT("CODICEDESTINATARIOPA").Value) = False Then
                        If Len(RelT("CODICEDESTINATARIOPA").Value) = 7 Then
                            Elemento1.InnerText = "FPR12"
                            RFBool = True
                        End If
                    End If
                End If
                RelT.Close()
                RelT = Nothing

                ' The format element is appended only after the lookup, so its text is final when
                ' it is attached. It still comes after ProgressivoInvio and before
                ' CodiceDestinatario in DatiTrasmissione.
                NodoDatiTrasmissione.AppendChild(Elemento1)

                RelT = New ADODB.Recordset
                ' This query adds NTESTATA, so it reads the customer row for this exact header.
                ' Only CodiceDestinatario is written now; the reference and PEC are kept for
                ' later.
                RelT.Open("SELECT * FROM T_Cessionario WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & " AND NTESTATA=" & NrTestata & "", Base, 1, 1)
                If RelT.EOF = False Then

                    'Formatto il tipo testi e gestico i caratteri speciali
                    Elemento1 = docXMLFatture.CreateElement("CodiceDestinatario")
                    If IsDBNull(RelT("CODICEDESTINATARIOPA").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(RelT("CODICEDESTINATARIOPA").Value, False)
                    End If
                    NodoDatiTrasmissione.AppendChild(Elemento1)

                    'RIFERIMENTO AMMINISTRAZIONE

                    If IsDBNull(RelT("RIFERIMENTOAMMINISTRAZIONE").Value) = False Then
                        ' The reference is stored raw here; trimming and character cleaning happen
                        ' when it is written under CedentePrestatore.
                        strRiferimentoAmministrazione = RelT("RIFERIMENTOAMMINISTRAZIONE").Value
                    End If

                    'PEC DESTINATARIO

                    If IsDBNull(RelT("PEC").Value) = False Then
                        ' The PEC is stored raw and is later only trimmed, never passed through
                        ' ControlloCaratteri like the other values.
                        strPEC = RelT("PEC").Value
                    End If
                End If
                RelT.Close()
                RelT = Nothing

                ' ContattiTrasmittente is attached before its children are filled. Its telephone
                ' and e-mail come from the TELEFONOT and EMAILT columns, which are separate from
                ' the company's own Contatti columns used further down.
                NodoDatiTrasmissione.AppendChild(NodoContattiTrasmittente)

                Elemento1 = docXMLFatture.CreateElement("Telefono")
                If IsDBNull(RelAz("TELEFONOT").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("TELEFONOT").Value, False)
                End If
                NodoContattiTrasmittente.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Email")
                If IsDBNull(RelAz("EMAILT").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("EMAILT").Value, False)
                End If
                NodoContattiTrasmittente.AppendChild(Elemento1)

                ' PECDestinatario is the only optional child of DatiTrasmissione. With an empty
                ' PEC it is left out; otherwise it gets the trimmed value, so "  x  " becomes "x".
                If Len(strPEC) > 0 Then
                    NodoPECDestinatario.InnerText = Trim(strPEC)
                    NodoDatiTrasmissione.AppendChild(NodoPECDestinatario)
                End If

                NodoHeader.AppendChild(NodoCEDENTEPRESTATORE)
                NodoCEDENTEPRESTATORE.AppendChild(NodoDatiAnagrafici)
                NodoDatiAnagrafici.AppendChild(NodoIdFiscaleIVA)

                ' The seller's IdPaese reuses the NAZIONE column already used for the transmitter,
                ' so both carry the same country.
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If IsDBNull(RelAz("NAZIONE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("NAZIONE").Value, False)
                End If
                NodoIdFiscaleIVA.AppendChild(Elemento1)

                ' IdCodice prefers PARTITAIVA and falls back to CODICEFISCALE only when PARTITAIVA
                ' is non-NULL but empty. For example, PARTITAIVA "" with CODICEFISCALE "X" gives
                ' X, while a NULL PARTITAIVA leaves IdCodice empty even if a fiscal code exists.
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                If IsDBNull(RelAz("PARTITAIVA").Value) = False Then
                    If Len(RelAz("PARTITAIVA").Value) > 0 Then
                        Elemento1.InnerText = ControlloCaratteri(Trim(RelAz("PARTITAIVA").Value), False)
                    ElseIf IsDBNull(RelAz("CODICEFISCALE").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(Trim(RelAz("CODICEFISCALE").Value), False)
                    End If
                End If
                NodoIdFiscaleIVA.AppendChild(Elemento1)

                ' CodiceFiscale is added only when it is non-NULL and non-empty, so the element is
                ' absent rather than blank. Nome, Cognome, Titolo and CodEORI below follow the
                ' same rule, while Denominazione is always written.
                If IsDBNull(RelAz("CodiceFiscale").Value) = False Then
                    If Len(RelAz("CodiceFiscale").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                        Elemento1.InnerText = ControlloCaratteri(Trim(RelAz("CodiceFiscale").Value), False)
                        NodoDatiAnagrafici.AppendChild(Elemento1)
                    End If
                End If

                NodoDatiAnagrafici.AppendChild(NodoAnagrafica)

                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If IsDBNull(RelAz("RAGIONESOCIALE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("RAGIONESOCIALE").Value, False)
                End If
                NodoAnagrafica.AppendChild(Elemento1)

                If IsDBNull(RelAz("Nome").Value) = False Then
                    If Len(RelAz("Nome").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Nome")
                        Elemento1.InnerText = ControlloCaratteri(RelAz("Nome").Value, False)
                        NodoAnagrafica.AppendChild(Elemento1)
                    End If
                End If

                If IsDBNull(RelAz("Cognome").Value) = False Then
                    If Len(RelAz("Cognome").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Cognome")
                        Elemento1.InnerText = ControlloCaratteri(RelAz("Cognome").Value, False)
                        NodoAnagrafica.AppendChild(Elemento1)
                    End If
                End If

                If IsDBNull(RelAz("Titolo").Value) = False Then
                    If Len(RelAz("Titolo").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Titolo")
                        Elemento1.InnerText = ControlloCaratteri(RelAz("Titolo").Value, False)
                        NodoAnagrafica.AppendChild(Elemento1)
                    End If
                End If

                'Codice CodEORI

                If IsDBNull(RelAz("CodEORI").Value) = False Then
                    If Len(RelAz("CodEORI").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("CodEORI")
                        Elemento1.InnerText = ControlloCaratteri(RelAz("CodEORI").Value, False)
                        NodoAnagrafica.AppendChild(Elemento1)
                    End If
                End If

                ' The register fields, RegimeFiscale and the address elements are always appended,
                ' with empty text when their column is NULL. ProvinciaAlbo is upper-cased before
                ' cleaning.
                Elemento1 = docXMLFatture.CreateElement("AlboProfessionale")
                If IsDBNull(RelAz("AlboProfessionale").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("AlboProfessionale").Value, False)
                End If
                NodoDatiAnagrafici.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("ProvinciaAlbo")
                If IsDBNull(RelAz("ProvinciaAlbo").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(UCase(RelAz("ProvinciaAlbo").Value), False)
                End If
                NodoDatiAnagrafici.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroIscrizioneAlbo")
                If IsDBNull(RelAz("NumeroIscrizioneAlbo").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("NumeroIscrizioneAlbo").Value, False)
                End If
                NodoDatiAnagrafici.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("DataIscrizioneAlbo")
                If IsDBNull(RelAz("DataIscrizioneAlbo").Value) = False Then
                    ' The registration date goes through FormattaData instead of
                    ' ControlloCaratteri, so its text format is decided entirely by that helper.
                    Elemento1.InnerText = FormattaData(RelAz("DataIscrizioneAlbo").Value, False)
                End If
                NodoDatiAnagrafici.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("RegimeFiscale")
                If IsDBNull(RelAz("RegimeFiscale").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("RegimeFiscale").Value, False)
                End If
                NodoDatiAnagrafici.AppendChild(Elemento1)

                NodoCEDENTEPRESTATORE.AppendChild(NodoSede)

                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If IsDBNull(RelAz("Indirizzo").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("Indirizzo").Value, False)
                End If
                NodoSede.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If IsDBNull(RelAz("NumeroCivico").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("NumeroCivico").Value, False)
                End If
                NodoSede.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CAP")
                If IsDBNull(RelAz("CAP").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("CAP").Value, False)
                End If
                NodoSede.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Comune")
                If IsDBNull(RelAz("Comune").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("Comune").Value, False)
                End If
                NodoSede.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If IsDBNull(RelAz("Provincia").Value) = False Then
                    ' Provincia is upper-cased both before and after ControlloCaratteri, so
                    ' lower-case input such as "mi" is written as "MI" whatever the helper
                    ' returns. Nazione is upper-cased only after cleaning.
                    Elemento1.InnerText = UCase(ControlloCaratteri(UCase(RelAz("Provincia").Value), False))
                End If
                NodoSede.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If IsDBNull(RelAz("Nazione").Value) = False Then
                    Elemento1.InnerText = UCase(ControlloCaratteri(RelAz("Nazione").Value, False))
                End If
                NodoSede.AppendChild(Elemento1)

                ' The seller's StabileOrganizzazione is always attached, with empty children when
                ' the STABILE columns are NULL. The customer copy, by contrast, depends on RFBool.
                NodoCEDENTEPRESTATORE.AppendChild(NodoStabileOrganizzazione)

                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If IsDBNull(RelAz("IndirizzoSTABILE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("IndirizzoSTABILE").Value, False)
                End If
                NodoStabileOrganizzazione.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If IsDBNull(RelAz("NumeroCivicoSTABILE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("NumeroCivicoSTABILE").Value, False)
                End If
                NodoStabileOrganizzazione.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CAP")
                If IsDBNull(RelAz("CAPSTABILE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("CAPSTABILE").Value, False)
                End If
                NodoStabileOrganizzazione.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Comune")
                If IsDBNull(RelAz("ComuneSTABILE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("ComuneSTABILE").Value, False)
                End If
                NodoStabileOrganizzazione.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If IsDBNull(RelAz("ProvinciaSTABILE").Value) = False Then
                    Elemento1.InnerText = UCase(ControlloCaratteri(UCase(RelAz("ProvinciaSTABILE").Value), False))
                End If
                NodoStabileOrganizzazione.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If IsDBNull(RelAz("NazioneSTABILE").Value) = False Then
                    Elemento1.InnerText = UCase(ControlloCaratteri(RelAz("NazioneSTABILE").Value, False))
                End If
                NodoStabileOrganizzazione.AppendChild(Elemento1)

                NodoCEDENTEPRESTATORE.AppendChild(NodoIscrizioneREA)

                Elemento1 = docXMLFatture.CreateElement("Ufficio")
                If IsDBNull(RelAz("UfficioREA").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("UfficioREA").Value, False)
                End If
                NodoIscrizioneREA.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroREA")
                If IsDBNull(RelAz("NumeroREA").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("NumeroREA").Value, False)
                End If
                NodoIscrizioneREA.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CapitaleSociale")
                If IsDBNull(RelAz("CapitaleSociale").Value) = False Then
                    ' CapitaleSociale is formatted by FormattaNr first and only then cleaned, so
                    ' the number layout comes from that helper.
                    Elemento1.InnerText = ControlloCaratteri(FormattaNr(RelAz("CapitaleSociale").Value, False), False)
                End If
                NodoIscrizioneREA.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("SocioUnico")
                If IsDBNull(RelAz("SocioUnico").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("SocioUnico").Value, False)
                End If
                NodoIscrizioneREA.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("StatoLiquidazione")
                If IsDBNull(RelAz("StatoLiquidazione").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("StatoLiquidazione").Value, False)
                End If
                NodoIscrizioneREA.AppendChild(Elemento1)

                ' The company Contatti use the Telefono, Fax and Email columns, not the
                ' transmitter columns read earlier.
                NodoCEDENTEPRESTATORE.AppendChild(NodoContatti)

                Elemento1 = docXMLFatture.CreateElement("Telefono")
                If IsDBNull(RelAz("Telefono").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("Telefono").Value, False)
                End If
                NodoContatti.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Fax")
                If IsDBNull(RelAz("Fax").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("Fax").Value, False)
                End If
                NodoContatti.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Email")
                If IsDBNull(RelAz("Email").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("Email").Value, False)
                End If
                NodoContatti.AppendChild(Elemento1)

                'RIFERIMENTO AMMINISTRAZIONE

                NodoCEDENTEPRESTATORE.AppendChild(NodoRiferimentoAmministrazione)
                ' RiferimentoAmministrazione is always appended under the seller, even though its
                ' value comes from the customer table. It holds the trimmed, cleaned value saved
                ' earlier, or empty text when that row or column was missing.
                NodoRiferimentoAmministrazione.InnerText = ControlloCaratteri(Trim(strRiferimentoAmministrazione), False)

                'RappresentanteFiscale

                NodoHeader.AppendChild(NodoRappresentanteFiscale)
                ' The header-level RappresentanteFiscale is filled from the RF columns of the
                ' company row. Like the seller block, it is written only when that row exists.
                NodoRappresentanteFiscale.AppendChild(NodoDatiAnagrafici2)
                NodoDatiAnagrafici2.AppendChild(NodoIdFiscaleIVARF)

                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If IsDBNull(RelAz("NAZIONERF").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("NAZIONERF").Value, False)
                End If
                NodoIdFiscaleIVARF.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                ' This uses the same fallback as the seller's IdCodice, on PARTITAIVARF then
                ' CODICEFISCALERF, but without trimming the fiscal code. The separate
                ' CodiceFiscale element below does trim it.
                If IsDBNull(RelAz("PARTITAIVARF").Value) = False Then
                    If Len(RelAz("PARTITAIVARF").Value) > 0 Then
                        Elemento1.InnerText = ControlloCaratteri(RelAz("PARTITAIVARF").Value, False)
                    ElseIf IsDBNull(RelAz("CODICEFISCALERF").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(RelAz("CODICEFISCALERF").Value, False)
                    End If
                End If
                NodoIdFiscaleIVARF.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                If IsDBNull(RelAz("CodiceFiscaleRF").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(Trim(RelAz("CodiceFiscaleRF").Value), False)
                End If
                NodoDatiAnagrafici2.AppendChild(Elemento1)

                NodoDatiAnagrafici2.AppendChild(NodoAnagraficaRF)

                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If IsDBNull(RelAz("RAGIONESOCIALERF").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("RAGIONESOCIALERF").Value, False)
                End If
                NodoAnagraficaRF.AppendChild(Elemento1)

                ' Unlike the seller block, the representative's Nome, Cognome, Titolo and CodEORI
                ' are always appended, with empty text when NULL.
                Elemento1 = docXMLFatture.CreateElement("Nome")
                If IsDBNull(RelAz("NomeRF").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("NomeRF").Value, False)
                End If
                NodoAnagraficaRF.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If IsDBNull(RelAz("CognomeRF").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("CognomeRF").Value, False)
                End If
                NodoAnagraficaRF.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Titolo")
                If IsDBNull(RelAz("TitoloRF").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("TitoloRF").Value, False)
                End If
                NodoAnagraficaRF.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CodEORI")
                If IsDBNull(RelAz("CodEORIRF").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("CodEORIRF").Value, False)
                End If
                NodoAnagraficaRF.AppendChild(Elemento1)
            End If

            ' The company recordset is closed and the variable reused for the customer row, since
            ' only T_Cessionario is read from here on.
            RelAz.Close()
            RelAz = Nothing

            RelAz = New ADODB.Recordset
            ' The customer row is keyed by company, progressive and header number. Without it, no
            ' CessionarioCommittente, TerzoIntermediarioOSoggettoEmittente or SoggettoEmittente is
            ' written.
            RelAz.Open("SELECT * FROM T_Cessionario WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & " AND NTESTATA=" & NrTestata & "", Base, 1, 1)
            If RelAz.EOF = False Then

                'INTESTATARIO
                NodoHeader.AppendChild(NodoCESSIONARIO)

                NodoCESSIONARIO.AppendChild(NodoDatiAnagraficiCS)

                NodoDatiAnagraficiCS.AppendChild(NodoIdFiscaleIVACS)

                ' The customer's IdFiscaleIVA container is always attached, but IdPaese and
                ' IdCodice appear only when PARTITAIVA is non-empty. A customer known only by
                ' fiscal code therefore gets an empty container.
                If IsDBNull(RelAz("PARTITAIVA").Value) = False Then
                    If Len(RelAz("PARTITAIVA").Value) > 0 Then

                        Elemento1 = docXMLFatture.CreateElement("IdPaese")
                        If IsDBNull(RelAz("NAZIONE").Value) = False Then
                            Elemento1.InnerText = ControlloCaratteri(RelAz("NAZIONE").Value, False)
                        End If
                        NodoIdFiscaleIVACS.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("IdCodice")
                        Elemento1.InnerText = ControlloCaratteri(RelAz("PARTITAIVA").Value, False)
                        NodoIdFiscaleIVACS.AppendChild(Elemento1)
                    End If
                End If

                ' CodiceFiscale is written whenever the column is non-NULL, even when it is empty
                ' after trimming.
                If IsDBNull(RelAz("CODICEFISCALE").Value) = False Then

                    Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                    Elemento1.InnerText = ControlloCaratteri(Trim(RelAz("CODICEFISCALE").Value), False)
                    NodoDatiAnagraficiCS.AppendChild(Elemento1)
                End If

                NodoDatiAnagraficiCS.AppendChild(NodoAnagraficaCS)

                ' For the customer, Denominazione, Nome, Cognome, Titolo and CodEORI are always
                ' appended, with empty text when NULL.
                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If IsDBNull(RelAz("RAGIONESOCIALE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("RAGIONESOCIALE").Value, False)
                End If
                NodoAnagraficaCS.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nome")
                If IsDBNull(RelAz("Nome").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("Nome").Value, False)
                End If
                NodoAnagraficaCS.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If IsDBNull(RelAz("Cognome").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("Cognome").Value, False)
                End If
                NodoAnagraficaCS.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Titolo")
                If IsDBNull(RelAz("Titolo").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("Titolo").Value, False)
                End If
                NodoAnagraficaCS.AppendChild(Elemento1)

                'Codice CodEORI

                Elemento1 = docXMLFatture.CreateElement("CodEORI")
                If IsDBNull(RelAz("CodEORI").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("CodEORI").Value, False)
                End If
                NodoAnagraficaCS.AppendChild(Elemento1)

                NodoCESSIONARIO.AppendChild(NodoSedeCs)

                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If IsDBNull(RelAz("Indirizzo").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("Indirizzo").Value, False)
                End If
                NodoSedeCs.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If IsDBNull(RelAz("NumeroCivico").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("NumeroCivico").Value, False)
                End If
                NodoSedeCs.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CAP")
                If IsDBNull(RelAz("CAP").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("CAP").Value, False)
                End If
                NodoSedeCs.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Comune")
                If IsDBNull(RelAz("Comune").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("Comune").Value, False)
                End If
                NodoSedeCs.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If IsDBNull(RelAz("Provincia").Value) = False Then
                    Elemento1.InnerText = UCase(ControlloCaratteri(UCase(RelAz("Provincia").Value), False))
                End If
                NodoSedeCs.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If IsDBNull(RelAz("Nazione").Value) = False Then
                    Elemento1.InnerText = UCase(ControlloCaratteri(RelAz("Nazione").Value, False))
                End If
                NodoSedeCs.AppendChild(Elemento1)

                'STABILE ORGANIZZAZIONE SE ESISTE
                If RFBool = True Then

                    ' This block runs only when RFBool was set by the seven-character destination
                    ' code found earlier. The address comes from the STABILE columns of the
                    ' customer row, not from the company.
                    NodoCESSIONARIO.AppendChild(NodoStabileOrganizzazione2)

                    Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                    If IsDBNull(RelAz("IndirizzoSTABILE").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(RelAz("IndirizzoSTABILE").Value, False)
                    End If
                    NodoStabileOrganizzazione2.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                    If IsDBNull(RelAz("NumeroCivicoSTABILE").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(RelAz("NumeroCivicoSTABILE").Value, False)
                    End If
                    NodoStabileOrganizzazione2.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CAP")
                    If IsDBNull(RelAz("CAPSTABILE").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(RelAz("CAPSTABILE").Value, False)
                    End If
                    NodoStabileOrganizzazione2.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Comune")
                    If IsDBNull(RelAz("ComuneSTABILE").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(RelAz("ComuneSTABILE").Value, False)
                    End If
                    NodoStabileOrganizzazione2.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Provincia")
                    If IsDBNull(RelAz("ProvinciaSTABILE").Value) = False Then
                        Elemento1.InnerText = UCase(ControlloCaratteri(UCase(RelAz("ProvinciaSTABILE").Value), False))
                    End If
                    NodoStabileOrganizzazione2.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Nazione")
                    If IsDBNull(RelAz("NazioneSTABILE").Value) = False Then
                        Elemento1.InnerText = UCase(ControlloCaratteri(RelAz("NazioneSTABILE").Value, False))
                    End If
                    NodoStabileOrganizzazione2.AppendChild(Elemento1)

                    'RRAPPRESENTANTE FISCALE 2

                    NodoCESSIONARIO.AppendChild(NodoRappresentanteFiscale2)

                    ' The representative under the customer takes its IdPaese from NAZIONERF and
                    ' its IdCodice from PARTITAIVARF only, with no fiscal-code fallback. IdCodice
                    ' is attached only when it is non-empty.
                    Elemento1 = docXMLFatture.CreateElement("IdPaese")
                    If IsDBNull(RelAz("NAZIONERF").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(RelAz("NAZIONERF").Value, False)
                    End If
                    NodoIdFiscaleIVARF2.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("IdCodice")
                    If IsDBNull(RelAz("PARTITAIVARF").Value) = False Then
                        If Len(RelAz("PARTITAIVARF").Value) > 0 Then
                            Elemento1.InnerText = ControlloCaratteri(RelAz("PARTITAIVARF").Value, False)
                            NodoIdFiscaleIVARF2.AppendChild(Elemento1)
                        End If
                    End If
                    ' The IdFiscaleIVA container is attached after its children are filled.
                    ' Denominazione, Nome and Cognome then follow directly under
                    ' RappresentanteFiscale, in that order.
                    NodoRappresentanteFiscale2.AppendChild(NodoIdFiscaleIVARF2)

                    Elemento1 = docXMLFatture.CreateElement("Denominazione")
                    If IsDBNull(RelAz("RAGIONESOCIALERF").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(RelAz("RAGIONESOCIALERF").Value, False)
                    End If
                    NodoRappresentanteFiscale2.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Nome")
                    If IsDBNull(RelAz("NomeRF").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(RelAz("NomeRF").Value, False)
                    End If
                    NodoRappresentanteFiscale2.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Cognome")
                    If IsDBNull(RelAz("CognomeRF").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(RelAz("CognomeRF").Value, False)
                    End If
                    NodoRappresentanteFiscale2.AppendChild(Elemento1)
                End If

                'SOGGETTO EMITTENTE

                NodoHeader.AppendChild(NodoTERZOTRASM)
                ' The issuing-party block is always written when the customer row exists, using
                ' the SE columns. Its IdCodice uses the same PARTITAIVASE then CODICEFISCALESE
                ' fallback as the seller's.
                NodoTERZOTRASM.AppendChild(NodoDatiAnagraficiTT)
                NodoDatiAnagraficiTT.AppendChild(NodoIDFISCALEIVATT)

                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If IsDBNull(RelAz("NAZIONESE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("NAZIONESE").Value, False)
                End If
                NodoIDFISCALEIVATT.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                If IsDBNull(RelAz("PARTITAIVASE").Value) = False Then
                    If Len(RelAz("PARTITAIVASE").Value) > 0 Then
                        Elemento1.InnerText = ControlloCaratteri(RelAz("PARTITAIVASE").Value, False)
                    ElseIf IsDBNull(RelAz("CODICEFISCALESE").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(Trim(RelAz("CODICEFISCALESE").Value), False)
                    End If
                End If
                NodoIDFISCALEIVATT.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                If IsDBNull(RelAz("CodiceFiscaleSE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(Trim(RelAz("CodiceFiscaleSE").Value), False)
                End If
                NodoDatiAnagraficiTT.AppendChild(Elemento1)

                NodoDatiAnagraficiTT.AppendChild(NodoANAGRAFICATT)

                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If IsDBNull(RelAz("RAGIONESOCIALESE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("RAGIONESOCIALESE").Value, False)
                End If
                NodoANAGRAFICATT.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nome")
                If IsDBNull(RelAz("NomeSE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("NomeSE").Value, False)
                End If
                NodoANAGRAFICATT.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If IsDBNull(RelAz("CognomeSE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("CognomeSE").Value, False)
                End If
                NodoANAGRAFICATT.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Titolo")
                If IsDBNull(RelAz("TitoloSE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("TitoloSE").Value, False)
                End If
                NodoANAGRAFICATT.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CodEORI")
                If IsDBNull(RelAz("CodEORISE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("CodEORISE").Value, False)
                End If
                NodoANAGRAFICATT.AppendChild(Elemento1)

                ' SoggettoEmittente is appended straight to the header after
                ' TerzoIntermediarioOSoggettoEmittente, which makes it the last header element
                ' this method writes.
                Elemento1 = docXMLFatture.CreateElement("SoggettoEmittente")
                If IsDBNull(RelAz("TIPOSOGG").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(RelAz("TIPOSOGG").Value, False)
                End If
                NodoHeader.AppendChild(Elemento1)

            End If

            ' On a normal exit the customer recordset is released here; when an exception occurs,
            ' the Catch below closes whatever is still open instead.
            RelAz.Close()
            RelAz = Nothing

        Catch ex As Exception
            ' Reported under the name CreaIntestazione, after any recordset still open is closed.
            If RelT IsNot Nothing AndAlso RelT.State = ADODB.ObjectStateEnum.adStateOpen Then RelT.Close()
            If RelAz IsNot Nothing AndAlso RelAz.State = ADODB.ObjectStateEnum.adStateOpen Then RelAz.Close()
            ' The handler does not rethrow, so the caller carries on with a header that may be
            ' only partly built.
            Call GestioneErroreNet(0, ex.Message, "CreaIntestazione", False)
        End Try

    End Sub

End Module
