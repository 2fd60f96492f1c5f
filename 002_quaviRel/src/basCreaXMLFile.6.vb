' Builds the header section of an Italian FatturaPA electronic invoice inside the shared XML
' document docXMLFatture, for the company in CodAnaAzienda and one transmission number. Data comes
' through ADODB recordsets on the shared connection Base: T_DATIGENERALI picks the path, AZIENDE
' supplies transmitter, seller and fiscal representative data, and T_Cessionario supplies buyer,
' intermediary and recipient code. Child elements are appended in the order the header expects, so
' the sequence of AppendChild calls is part of the output format. The root node must already exist
' in docXMLFatture before this runs, and FoglioStile must say whether one extra node precedes it.
' Errors are passed to GestioneErroreNet rather than raised.
Option Explicit

Imports System.Xml
Imports ADODB

Partial Module basCreaXMLFile
    ''' <summary>
    ''' Writes the FatturaElettronicaHeader for the transmission numbered NrProgressivo, or hands
    ''' off to CreaIntestazione12Semplificata for document types TD07, TD08 and TD09. rLetto and
    ''' rLetto1 are declared outside the Try so the Catch block can close whichever one is still
    ''' open.
    ''' </summary>
    Public Sub CreaIntestazione12(NrProgressivo As Long)
        Dim rLetto As New ADODB.Recordset
        Dim rLetto1 As ADODB.Recordset = Nothing
        Try


            ' Every header element with children gets its own variable so that elements can be
            ' filled after they are attached, and so that each place in the tree has its own node
            ' instance.
            Dim NodeIntest As Xml.XmlNode
            Dim NodeDatiTr As Xml.XmlNode
            Dim NodeIdTraz As Xml.XmlNode
            Dim NodeConTra As Xml.XmlNode
            Dim NodePecDest As Xml.XmlNode
            Dim NodeCedPre As Xml.XmlNode
            Dim NodeDatAna As Xml.XmlNode
            Dim NodePartIVA As Xml.XmlNode
            Dim NodeAnagra As Xml.XmlNode
            Dim NodeSede As Xml.XmlNode
            Dim NodeStabOrg As Xml.XmlNode
            Dim NodeStabOrg1 As Xml.XmlNode
            Dim NodeIscrReg As Xml.XmlNode
            Dim NodeContatti As Xml.XmlNode
            Dim NoeRiferAmm As Xml.XmlNode
            Dim NodeRapFisc As Xml.XmlNode
            Dim NodeRapFiscCess As Xml.XmlNode
            Dim NodeDatiAnaRapFisc As Xml.XmlNode
            Dim NodePartIVARapFisc As Xml.XmlNode
            Dim NodeANagraRapFisc As Xml.XmlNode
            Dim NodeAnagRapFiscCess As Xml.XmlNode
            Dim NodeCessionario As Xml.XmlNode
            Dim NodeDatiAnaCess As Xml.XmlNode
            Dim NodePartIVACess As Xml.XmlNode
            Dim NodeAnagCess As Xml.XmlNode
            Dim NodeSedeCess As Xml.XmlNode

            Dim NodeTerzoInt As Xml.XmlNode
            Dim NodeDatiAnagTI As Xml.XmlNode
            Dim NodeIdFiscTI As Xml.XmlNode
            Dim NodeIdFiscTI1 As Xml.XmlNode
            Dim NodeAnagTI As Xml.XmlNode


            ' RifAmmin and PECDestin carry values read from T_Cessionario into the seller and
            ' transmission sections, which are written while the AZIENDE recordset is the main
            ' source.
            Dim RifAmmin As String
            Dim PECDestin As String
            ' Set when the recipient code has exactly 7 characters; later decides whether the
            ' buyer gets its own StabileOrganizzazione and RappresentanteFiscale blocks.
            Dim FPR12 As Boolean

            rLetto = New ADODB.Recordset
            ' The document type decides which header layout is written. Replace doubles any single
            ' quote in the company code so it stays inside the quoted SQL literal.
            rLetto.Open("SELECT TIPODOC FROM T_DATIGENERALI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If rLetto.EOF = False Then
                ' Only the three listed types leave this method early; any other value, or no
                ' matching row, goes on to the full header below.
                Select Case rLetto.Fields("TIPODOC").Value
                    Case "TD07", "TD08", "TD09"
                        CreaIntestazione12Semplificata(NrProgressivo)
                        ' Closing is wrapped in its own Try so a failure while closing cannot stop
                        ' the early exit or reach the outer handler.
                        Try
                            rLetto.Close()
                            rLetto = Nothing
                        Catch ex As Exception
                        End Try

                        Exit Sub
                End Select
            End If
            ' Reached for every type that is not delegated, and also when no T_DATIGENERALI row
            ' exists.
            rLetto.Close()
            rLetto = Nothing


            ' Cleared before the root is looked up again below, so a value left over from an
            ' earlier call is not reused.
            NodoPadre = Nothing
            ' An empty namespace URI creates plain, unqualified elements. All container nodes are
            ' made up front and attached later in output order.
            NodeIntest = docXMLFatture.CreateNode("element", "FatturaElettronicaHeader", "")
            NodeDatiTr = docXMLFatture.CreateNode("element", "DatiTrasmissione", "")
            NodeIdTraz = docXMLFatture.CreateNode("element", "IdTrasmittente", "")
            NodeConTra = docXMLFatture.CreateNode("element", "ContattiTrasmittente", "")
            NodePecDest = docXMLFatture.CreateNode("element", "PECDestinatario", "")
            NodeCedPre = docXMLFatture.CreateNode("element", "CedentePrestatore", "")
            NodeDatAna = docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            NodePartIVA = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            NodeAnagra = docXMLFatture.CreateNode("element", "Anagrafica", "")
            NodeSede = docXMLFatture.CreateNode("element", "Sede", "")
            NodeStabOrg = docXMLFatture.CreateNode("element", "StabileOrganizzazione", "")
            ' A second StabileOrganizzazione instance is needed for the buyer, because AppendChild
            ' on a node that already has a parent moves it instead of copying it.
            NodeStabOrg1 = docXMLFatture.CreateNode("element", "StabileOrganizzazione", "")
            NodeIscrReg = docXMLFatture.CreateNode("element", "IscrizioneREA", "")
            NodeContatti = docXMLFatture.CreateNode("element", "Contatti", "")
            NoeRiferAmm = docXMLFatture.CreateNode("element", "RiferimentoAmministrazione", "")
            NodeRapFisc = docXMLFatture.CreateNode("element", "RappresentanteFiscale", "")
            ' The buyer's RappresentanteFiscale is likewise a separate instance from the
            ' seller-side one made just above.
            NodeRapFiscCess = docXMLFatture.CreateNode("element", "RappresentanteFiscale", "")

            NodeDatiAnaRapFisc = docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            NodePartIVARapFisc = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            NodeANagraRapFisc = docXMLFatture.CreateNode("element", "Anagrafica", "")
            NodeAnagRapFiscCess = docXMLFatture.CreateNode("element", "Anagrafica", "")
            NodeCessionario = docXMLFatture.CreateNode("element", "CessionarioCommittente", "")
            NodeDatiAnaCess = docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            NodePartIVACess = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            NodeAnagCess = docXMLFatture.CreateNode("element", "Anagrafica", "")
            NodeSedeCess = docXMLFatture.CreateNode("element", "Sede", "")


            ' Nodes for the third intermediary or issuing subject; NodeIdFiscTI1 is a second
            ' IdFiscaleIVA used inside the buyer's RappresentanteFiscale block.
            NodeTerzoInt = docXMLFatture.CreateNode("element", "TerzoIntermediarioOSoggettoEmittente", "")
            NodeDatiAnagTI = docXMLFatture.CreateNode("element", "DatiAnagrafici", "")
            NodeIdFiscTI = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            NodeIdFiscTI1 = docXMLFatture.CreateNode("element", "IdFiscaleIVA", "")
            NodeAnagTI = docXMLFatture.CreateNode("element", "Anagrafica", "")

            rLetto1 = New ADODB.Recordset

            ' Defaults used when T_Cessionario has no row: empty administration reference, no PEC
            ' element, and format FPA12.
            RifAmmin = ""
            PECDestin = ""
            FPR12 = False

            ' The root's position among the document's top-level nodes depends on FoglioStile:
            ' with it True the root is the third child, otherwise the second, so one extra node
            ' sits before the root in the first case.
            If FoglioStile = True Then
                NodoPadre = docXMLFatture.ChildNodes(2) ' leggo il nodo radice
            Else
                NodoPadre = docXMLFatture.ChildNodes(1) ' leggo il nodo radice
            End If
            ' The header is attached first, so everything added below lands in the live document,
            ' including when an error stops the method partway.
            NodoPadre.AppendChild(NodeIntest)

            'Dati trasmissione
            NodeIntest.AppendChild(NodeDatiTr)
            ' DatiTrasmissione and IdTrasmittente are attached before the company lookup, so if
            ' AZIENDE has no row they remain in the output as empty elements.
            NodeDatiTr.AppendChild(NodeIdTraz)


            ' rLetto1 holds the company row from here to the end of the seller and fiscal
            ' representative sections; other queries use rLetto so this row stays open.
            rLetto1.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If rLetto1.EOF = False Then
                ' Elemento1 is a shared variable reused for every leaf element; each element is
                ' created, filled and appended before the next one is made. A NULL column leaves
                ' the element in place with empty text.
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If IsDBNull(rLetto1.Fields("NAZIONE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NAZIONE").Value, False)
                End If
                NodeIdTraz.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                If IsDBNull(rLetto1.Fields("IDCODICE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("IDCODICE").Value, False)
                End If
                NodeIdTraz.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("ProgressivoInvio")
                ' The Long is converted to its decimal text, for example 42 becomes "42".
                Elemento1.InnerText = NrProgressivo
                NodeDatiTr.AppendChild(Elemento1)

                ' FPA12 is the default format. The element is appended only after the
                ' recipient-code check below, so it carries the final value.
                Elemento1 = docXMLFatture.CreateElement("FormatoTrasmissione")
                Elemento1.InnerText = "FPA12"

                rLetto = New ADODB.Recordset
                ' Reads only the recipient code to choose the format: a code of 7 characters
                ' switches the text to FPR12 and sets the flag; any other length, NULL, or a
                ' missing row keeps FPA12.
                rLetto.Open("SELECT CODICEDESTINATARIOPA FROM T_Cessionario WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                If rLetto.EOF = False Then
                    If IsDBNull(rLetto.Fields("CODICEDESTINATARIOPA").Value) = False Then
                        If Len(rLetto.Fields("CODICEDESTINATARIOPA").Value) = 7 Then
                            Elemento1.InnerText = "FPR12"
                            FPR12 = True
                        End If
                    End If
                End If
                rLetto.Close()
                rLetto = Nothing

                ' FormatoTrasmissione follows ProgressivoInvio, which follows IdTrasmittente,
                ' matching the order the section expects.
                NodeDatiTr.AppendChild(Elemento1)

                rLetto = New ADODB.Recordset
                ' The same row is read again in full for CodiceDestinatario and for the two values
                ' kept in RifAmmin and PECDestin. With no row, CodiceDestinatario is left out
                ' entirely.
                rLetto.Open("SELECT * FROM T_Cessionario WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                If rLetto.EOF = False Then
                    Elemento1 = docXMLFatture.CreateElement("CodiceDestinatario")
                    If IsDBNull(rLetto.Fields("CODICEDESTINATARIOPA").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(rLetto.Fields("CODICEDESTINATARIOPA").Value, False)
                    End If
                    NodeDatiTr.AppendChild(Elemento1)

                    If IsDBNull(rLetto.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) = False Then
                        RifAmmin = rLetto.Fields("RIFERIMENTOAMMINISTRAZIONE").Value
                    End If
                    If IsDBNull(rLetto.Fields("PEC").Value) = False Then
                        PECDestin = rLetto.Fields("PEC").Value
                    End If
                End If
                rLetto.Close()
                rLetto = Nothing

                ' ContattiTrasmittente uses the transmitter columns TELEFONOT and EMAILT of the
                ' company row, not the seller contact columns used further down.
                NodeDatiTr.AppendChild(NodeConTra)

                Elemento1 = docXMLFatture.CreateElement("Telefono")
                If IsDBNull(rLetto1.Fields("TELEFONOT").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("TELEFONOT").Value, False)
                End If
                NodeConTra.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Email")
                If IsDBNull(rLetto1.Fields("EMAILT").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("EMAILT").Value, False)
                End If
                NodeConTra.AppendChild(Elemento1)

                ' PECDestinatario is written only when a PEC value was found, and comes after
                ' ContattiTrasmittente. The length is tested before trimming, so a value made only
                ' of spaces still adds the element, with empty text.
                If Len(PECDestin) > 0 Then
                    NodePecDest.InnerText = Trim(PECDestin)
                    NodeDatiTr.AppendChild(NodePecDest)
                End If


                ' The seller section follows DatiTrasmissione inside the header.
                NodeIntest.AppendChild(NodeCedPre)

                ' Dati anagrafici Cedente prestatore
                NodeCedPre.AppendChild(NodeDatAna)
                NodeDatAna.AppendChild(NodePartIVA)

                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If IsDBNull(rLetto1.Fields("NAZIONE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NAZIONE").Value, False)
                End If
                NodePartIVA.AppendChild(Elemento1)

                ' IdCodice takes PARTITAIVA when it is non-empty and falls back to CODICEFISCALE
                ' only when PARTITAIVA is an empty string; a NULL PARTITAIVA leaves IdCodice empty
                ' without trying the fallback.
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                If IsDBNull(rLetto1.Fields("PARTITAIVA").Value) = False Then
                    If Len(rLetto1.Fields("PARTITAIVA").Value) > 0 Then
                        Elemento1.InnerText = ControlloCaratteri(Trim(rLetto1.Fields("PARTITAIVA").Value), False)
                    Else
                        If IsDBNull(rLetto1.Fields("CODICEFISCALE").Value) = False Then
                            Elemento1.InnerText = ControlloCaratteri(Trim(rLetto1.Fields("CODICEFISCALE").Value), False)
                        End If
                    End If
                End If

                NodePartIVA.AppendChild(Elemento1)


                ' CodiceFiscale is written only when it holds text, unlike the Albo and REA fields
                ' below, which are always appended.
                If IsDBNull(rLetto1.Fields("CodiceFiscale").Value) = False Then
                    If Len(rLetto1.Fields("CodiceFiscale").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                        Elemento1.InnerText = ControlloCaratteri(Trim(rLetto1.Fields("CodiceFiscale").Value), False)
                        NodeDatAna.AppendChild(Elemento1)
                    End If
                End If

                NodeDatAna.AppendChild(NodeAnagra)

                ' Denominazione is always added under Anagrafica; Nome, Cognome, Titolo and
                ' CodEORI follow only when their columns are non-empty.
                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If IsDBNull(rLetto1.Fields("RAGIONESOCIALE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("RAGIONESOCIALE").Value, False)
                End If
                NodeAnagra.AppendChild(Elemento1)

                If IsDBNull(rLetto1.Fields("Nome").Value) = False Then
                    If Len(rLetto1.Fields("Nome").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Nome")
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("Nome").Value, False)
                        NodeAnagra.AppendChild(Elemento1)
                    End If

                End If
                If IsDBNull(rLetto1.Fields("Cognome").Value) = False Then
                    If Len(rLetto1.Fields("Cognome").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Cognome")
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("Cognome").Value, False)
                        NodeAnagra.AppendChild(Elemento1)
                    End If

                End If
                If IsDBNull(rLetto1.Fields("Titolo").Value) = False Then
                    If Len(rLetto1.Fields("Titolo").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("Titolo")
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("Titolo").Value, False)
                        NodeAnagra.AppendChild(Elemento1)
                    End If

                End If

                If IsDBNull(rLetto1.Fields("CodEORI").Value) = False Then
                    If Len(rLetto1.Fields("CodEORI").Value) > 0 Then
                        Elemento1 = docXMLFatture.CreateElement("CodEORI")
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("CodEORI").Value, False)
                        NodeAnagra.AppendChild(Elemento1)
                    End If

                End If

                ' These Albo elements go under DatiAnagrafici, after Anagrafica, and are appended
                ' even when the column is NULL.
                Elemento1 = docXMLFatture.CreateElement("AlboProfessionale")
                If IsDBNull(rLetto1.Fields("AlboProfessionale").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("AlboProfessionale").Value, False)
                End If
                NodeDatAna.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("ProvinciaAlbo")
                If IsDBNull(rLetto1.Fields("ProvinciaAlbo").Value) = False Then
                    ' Province codes are upper-cased before character checking; the same is done
                    ' for every Provincia element in this method.
                    Elemento1.InnerText = ControlloCaratteri(UCase(rLetto1.Fields("ProvinciaAlbo").Value), False)
                End If
                NodeDatAna.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroIscrizioneAlbo")
                If IsDBNull(rLetto1.Fields("NumeroIscrizioneAlbo").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NumeroIscrizioneAlbo").Value, False)
                End If
                NodeDatAna.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("DataIscrizioneAlbo")
                If IsDBNull(rLetto1.Fields("DataIscrizioneAlbo").Value) = False Then
                    ' Dates go through FormattaData instead of ControlloCaratteri, to turn the
                    ' database value into the text form used in the XML.
                    Elemento1.InnerText = FormattaData(rLetto1.Fields("DataIscrizioneAlbo").Value, False)
                End If
                NodeDatAna.AppendChild(Elemento1)

                ' RegimeFiscale is the last child of the seller's DatiAnagrafici.
                Elemento1 = docXMLFatture.CreateElement("RegimeFiscale")
                If IsDBNull(rLetto1.Fields("RegimeFiscale").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("RegimeFiscale").Value, False)
                End If
                NodeDatAna.AppendChild(Elemento1)

                ' dati Sede
                NodeCedPre.AppendChild(NodeSede)
                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If IsDBNull(rLetto1.Fields("Indirizzo").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("Indirizzo").Value, False)
                End If
                NodeSede.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If IsDBNull(rLetto1.Fields("NumeroCivico").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NumeroCivico").Value, False)
                End If
                NodeSede.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CAP")
                If IsDBNull(rLetto1.Fields("CAP").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("CAP").Value, False)
                End If
                NodeSede.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Comune")
                If IsDBNull(rLetto1.Fields("Comune").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("Comune").Value, False)
                End If
                NodeSede.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If IsDBNull(rLetto1.Fields("Provincia").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(UCase(rLetto1.Fields("Provincia").Value), False)
                End If
                NodeSede.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If IsDBNull(rLetto1.Fields("Nazione").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("Nazione").Value, False)
                End If
                NodeSede.AppendChild(Elemento1)

                'Stabile organizzazione
                NodeCedPre.AppendChild(NodeStabOrg)

                ' The seller's StabileOrganizzazione is always written, filled from the STABILE
                ' columns of the company row.
                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If IsDBNull(rLetto1.Fields("IndirizzoSTABILE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("IndirizzoSTABILE").Value, False)
                End If
                NodeStabOrg.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If IsDBNull(rLetto1.Fields("NumeroCivicoSTABILE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NumeroCivicoSTABILE").Value, False)
                End If
                NodeStabOrg.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CAP")
                If IsDBNull(rLetto1.Fields("CAPSTABILE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("CAPSTABILE").Value, False)
                End If
                NodeStabOrg.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Comune")
                If IsDBNull(rLetto1.Fields("ComuneSTABILE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("ComuneSTABILE").Value, False)
                End If
                NodeStabOrg.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If IsDBNull(rLetto1.Fields("ProvinciaSTABILE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(UCase(rLetto1.Fields("ProvinciaSTABILE").Value), False)
                End If
                NodeStabOrg.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If IsDBNull(rLetto1.Fields("NazioneSTABILE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NazioneSTABILE").Value, False)
                End If
                NodeStabOrg.AppendChild(Elemento1)

                'Iscrizione REA
                NodeCedPre.AppendChild(NodeIscrReg)

                Elemento1 = docXMLFatture.CreateElement("Ufficio")
                If IsDBNull(rLetto1.Fields("UfficioREA").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("UfficioREA").Value, False)
                End If
                NodeIscrReg.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroREA")
                If IsDBNull(rLetto1.Fields("NumeroREA").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NumeroREA").Value, False)
                End If
                NodeIscrReg.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CapitaleSociale")
                If IsDBNull(rLetto1.Fields("CapitaleSociale").Value) = False Then
                    ' The capital amount is first formatted by FormattaNr, then passed through
                    ' ControlloCaratteri like the other text values.
                    Elemento1.InnerText = ControlloCaratteri(FormattaNr(rLetto1.Fields("CapitaleSociale").Value, False), False)
                End If
                NodeIscrReg.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("SocioUnico")
                If IsDBNull(rLetto1.Fields("SocioUnico").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("SocioUnico").Value, False)
                End If
                NodeIscrReg.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("StatoLiquidazione")
                If IsDBNull(rLetto1.Fields("StatoLiquidazione").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("StatoLiquidazione").Value, False)
                End If
                NodeIscrReg.AppendChild(Elemento1)
                'contatti 
                NodeCedPre.AppendChild(NodeContatti)

                Elemento1 = docXMLFatture.CreateElement("Telefono")
                If IsDBNull(rLetto1.Fields("Telefono").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("Telefono").Value, False)
                End If
                NodeContatti.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Fax")
                If IsDBNull(rLetto1.Fields("Fax").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("Fax").Value, False)
                End If
                NodeContatti.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Email")
                If IsDBNull(rLetto1.Fields("Email").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("Email").Value, False)
                End If
                NodeContatti.AppendChild(Elemento1)


                ' riferimento amministrazione
                NodeCedPre.AppendChild(NoeRiferAmm)
                ' RiferimentoAmministrazione is always appended to the seller, with empty text
                ' when T_Cessionario gave no value.
                NoeRiferAmm.InnerText = ControlloCaratteri(Trim(RifAmmin), False)


                ' dati rappresentante fiscale
                NodeIntest.AppendChild(NodeRapFisc)
                NodeRapFisc.AppendChild(NodeDatiAnaRapFisc)
                NodeDatiAnaRapFisc.AppendChild(NodePartIVARapFisc)

                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If IsDBNull(rLetto1.Fields("NAZIONERF").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NAZIONERF").Value, False)
                End If
                NodePartIVARapFisc.AppendChild(Elemento1)

                ' Same fallback as the seller IdCodice: CODICEFISCALERF is used only when
                ' PARTITAIVARF is an empty string.
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                If IsDBNull(rLetto1.Fields("PARTITAIVARF").Value) = False Then
                    If Len(rLetto1.Fields("PARTITAIVARF").Value) > 0 Then
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("PARTITAIVARF").Value, False)
                    Else
                        If IsDBNull(rLetto1.Fields("CODICEFISCALERF").Value) = False Then
                            Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("CODICEFISCALERF").Value, False)
                        End If
                    End If
                End If
                NodePartIVARapFisc.AppendChild(Elemento1)

                ' Unlike the seller's CodiceFiscale, this one is always appended, empty when
                ' CodiceFiscaleRF is NULL.
                Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                If IsDBNull(rLetto1.Fields("CodiceFiscaleRF").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(Trim(rLetto1.Fields("CodiceFiscaleRF").Value), False)
                End If

                NodeDatiAnaRapFisc.AppendChild(Elemento1)

                NodeDatiAnaRapFisc.AppendChild(NodeANagraRapFisc)

                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If IsDBNull(rLetto1.Fields("RAGIONESOCIALERF").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("RAGIONESOCIALERF").Value, False)
                End If
                NodeANagraRapFisc.AppendChild(Elemento1)

                ' In this section Nome, Cognome, Titolo and CodEORI are appended even when empty,
                ' unlike the seller's Anagrafica.
                Elemento1 = docXMLFatture.CreateElement("Nome")
                If IsDBNull(rLetto1.Fields("NomeRF").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NomeRF").Value, False)
                End If
                NodeANagraRapFisc.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If IsDBNull(rLetto1.Fields("CognomeRF").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("CognomeRF").Value, False)
                End If
                NodeANagraRapFisc.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Titolo")
                If IsDBNull(rLetto1.Fields("TitoloRF").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("TitoloRF").Value, False)
                End If
                NodeANagraRapFisc.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CodEORI")
                If IsDBNull(rLetto1.Fields("CodEORIRF").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("CodEORIRF").Value, False)
                End If
                NodeANagraRapFisc.AppendChild(Elemento1)

            End If
            ' Closed whether or not a row was found; the variable is then reused for the buyer
            ' query.
            rLetto1.Close()
            rLetto1 = Nothing

            'Cessionario
            rLetto1 = New ADODB.Recordset
            ' The third read of T_Cessionario; this row feeds the buyer section, the optional
            ' buyer StabileOrganizzazione and RappresentanteFiscale, and the intermediary section.
            rLetto1.Open("SELECT * FROM T_Cessionario WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & NrProgressivo & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If rLetto1.EOF = False Then

                ' CessionarioCommittente follows RappresentanteFiscale in the header because it is
                ' appended after it.
                NodeIntest.AppendChild(NodeCessionario)
                NodeCessionario.AppendChild(NodeDatiAnaCess)
                NodeDatiAnaCess.AppendChild(NodePartIVACess)
                ' IdFiscaleIVA is attached in every case, but gets IdPaese and IdCodice only when
                ' PARTITAIVA is non-empty; otherwise it stays an empty element.
                If IsDBNull(rLetto1.Fields("PARTITAIVA").Value) = False Then
                    If Len(rLetto1.Fields("PARTITAIVA").Value) > 0 Then

                        Elemento1 = docXMLFatture.CreateElement("IdPaese")
                        If IsDBNull(rLetto1.Fields("NAZIONE").Value) = False Then
                            Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NAZIONE").Value, False)
                        End If
                        NodePartIVACess.AppendChild(Elemento1)

                        Elemento1 = docXMLFatture.CreateElement("IdCodice")
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("PARTITAIVA").Value, False)

                        NodePartIVACess.AppendChild(Elemento1)
                    End If
                End If

                ' Written whenever the column is not NULL, even if it holds an empty string.
                If IsDBNull(rLetto1.Fields("CODICEFISCALE").Value) = False Then
                    Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                    Elemento1.InnerText = ControlloCaratteri(Trim(rLetto1.Fields("CODICEFISCALE").Value), False)
                    NodeDatiAnaCess.AppendChild(Elemento1)
                End If

                NodeDatiAnaCess.AppendChild(NodeAnagCess)

                ' The buyer's Anagrafica children are appended even when their columns are NULL.
                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If IsDBNull(rLetto1.Fields("RAGIONESOCIALE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("RAGIONESOCIALE").Value, False)
                End If
                NodeAnagCess.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nome")
                If IsDBNull(rLetto1.Fields("Nome").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("Nome").Value, False)
                End If
                NodeAnagCess.AppendChild(Elemento1)
                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If IsDBNull(rLetto1.Fields("Cognome").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("Cognome").Value, False)
                End If
                NodeAnagCess.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Titolo")
                If IsDBNull(rLetto1.Fields("Titolo").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("Titolo").Value, False)
                End If
                NodeAnagCess.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CodEORI")
                If IsDBNull(rLetto1.Fields("CodEORI").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("CodEORI").Value, False)
                End If
                NodeAnagCess.AppendChild(Elemento1)


                ' The buyer's Sede is filled from the plain address columns of T_Cessionario.
                NodeCessionario.AppendChild(NodeSedeCess)

                Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                If IsDBNull(rLetto1.Fields("Indirizzo").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("Indirizzo").Value, False)
                End If
                NodeSedeCess.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                If IsDBNull(rLetto1.Fields("NumeroCivico").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NumeroCivico").Value, False)
                End If
                NodeSedeCess.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CAP")
                If IsDBNull(rLetto1.Fields("CAP").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("CAP").Value, False)
                End If
                NodeSedeCess.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Comune")
                If IsDBNull(rLetto1.Fields("Comune").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("Comune").Value, False)
                End If
                NodeSedeCess.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Provincia")
                If IsDBNull(rLetto1.Fields("Provincia").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(UCase(rLetto1.Fields("Provincia").Value), False)
                End If
                NodeSedeCess.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nazione")
                If IsDBNull(rLetto1.Fields("Nazione").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("Nazione").Value, False)
                End If
                NodeSedeCess.AppendChild(Elemento1)

                ' Only in the FPR12 case does the buyer get a StabileOrganizzazione and a
                ' RappresentanteFiscale, both from the buyer's own STABILE and RF columns.
                If FPR12 = True Then
                    'prima condizione 
                    'B) FatturaPA ordinaria, B2B o documento informatico originale; indirizzo stabile o RF
                    '   se CodiceDestinatario ha 7 caratteri 

                    NodeCessionario.AppendChild(NodeStabOrg1)

                    Elemento1 = docXMLFatture.CreateElement("Indirizzo")
                    If IsDBNull(rLetto1.Fields("IndirizzoSTABILE").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("IndirizzoSTABILE").Value, False)
                    End If
                    NodeStabOrg1.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("NumeroCivico")
                    If IsDBNull(rLetto1.Fields("NumeroCivicoSTABILE").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NumeroCivicoSTABILE").Value, False)
                    End If

                    NodeStabOrg1.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("CAP")
                    If IsDBNull(rLetto1.Fields("CAPSTABILE").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("CAPSTABILE").Value, False)
                    End If

                    NodeStabOrg1.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Comune")
                    If IsDBNull(rLetto1.Fields("ComuneSTABILE").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("ComuneSTABILE").Value, False)
                    End If
                    NodeStabOrg1.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Provincia")
                    If IsDBNull(rLetto1.Fields("ProvinciaSTABILE").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(UCase(rLetto1.Fields("ProvinciaSTABILE").Value), False)
                    End If
                    NodeStabOrg1.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Nazione")
                    If IsDBNull(rLetto1.Fields("NazioneSTABILE").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NazioneSTABILE").Value, False)
                    End If
                    NodeStabOrg1.AppendChild(Elemento1)


                    ' The buyer's representative is attached before its children are built. Its
                    ' IdFiscaleIVA (NodeIdFiscTI1) is attached to it after IdPaese and IdCodice
                    ' are added, but before Denominazione, so IdFiscaleIVA still comes first.
                    NodeCessionario.AppendChild(NodeRapFiscCess)

                    Elemento1 = docXMLFatture.CreateElement("IdPaese")
                    If IsDBNull(rLetto1.Fields("NAZIONERF").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NAZIONERF").Value, False)
                    End If
                    NodeIdFiscTI1.AppendChild(Elemento1)

                    ' IdCodice is added only when PARTITAIVARF is non-empty; there is no fallback
                    ' to a tax code here.
                    Elemento1 = docXMLFatture.CreateElement("IdCodice")
                    If IsDBNull(rLetto1.Fields("PARTITAIVARF").Value) = False Then
                        If Len(rLetto1.Fields("PARTITAIVARF").Value) > 0 Then
                            Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("PARTITAIVARF").Value, False)
                            NodeIdFiscTI1.AppendChild(Elemento1)
                        End If
                    End If

                    NodeRapFiscCess.AppendChild(NodeIdFiscTI1)

                    ' Denominazione, Nome and Cognome are appended directly under this
                    ' RappresentanteFiscale, with empty text when NULL.
                    Elemento1 = docXMLFatture.CreateElement("Denominazione")
                    If IsDBNull(rLetto1.Fields("RAGIONESOCIALERF").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("RAGIONESOCIALERF").Value, False)
                    End If
                    NodeRapFiscCess.AppendChild(Elemento1)

                    Elemento1 = docXMLFatture.CreateElement("Nome")
                    If IsDBNull(rLetto1.Fields("NomeRF").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NomeRF").Value, False)
                    End If

                    NodeRapFiscCess.AppendChild(Elemento1)
                    Elemento1 = docXMLFatture.CreateElement("Cognome")
                    If IsDBNull(rLetto1.Fields("CognomeRF").Value) = False Then
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("CognomeRF").Value, False)
                    End If
                    NodeRapFiscCess.AppendChild(Elemento1)

                End If

                'terzo INtermediario
                NodeIntest.AppendChild(NodeTerzoInt)
                NodeTerzoInt.AppendChild(NodeDatiAnagTI)
                NodeDatiAnagTI.AppendChild(NodeIdFiscTI)
                Elemento1 = docXMLFatture.CreateElement("IdPaese")
                If IsDBNull(rLetto1.Fields("NAZIONESE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NAZIONESE").Value, False)
                End If
                NodeIdFiscTI.AppendChild(Elemento1)

                ' Same PARTITAIVA then CODICEFISCALE fallback as above, using the SE columns; a
                ' NULL PARTITAIVASE leaves IdCodice empty.
                Elemento1 = docXMLFatture.CreateElement("IdCodice")
                If IsDBNull(rLetto1.Fields("PARTITAIVASE").Value) = False Then
                    If Len(rLetto1.Fields("PARTITAIVASE").Value) > 0 Then
                        Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("PARTITAIVASE").Value, False)
                    Else
                        If IsDBNull(rLetto1.Fields("CODICEFISCALESE").Value) = False Then
                            Elemento1.InnerText = ControlloCaratteri(Trim(rLetto1.Fields("CODICEFISCALESE").Value), False)
                        End If
                    End If
                End If

                NodeIdFiscTI.AppendChild(Elemento1)


                ' CodiceFiscale sits between IdFiscaleIVA and Anagrafica because it is appended
                ' before NodeAnagTI.
                Elemento1 = docXMLFatture.CreateElement("CodiceFiscale")
                If IsDBNull(rLetto1.Fields("CodiceFiscaleSE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(Trim(rLetto1.Fields("CodiceFiscaleSE").Value), False)
                End If
                NodeDatiAnagTI.AppendChild(Elemento1)
                NodeDatiAnagTI.AppendChild(NodeAnagTI)

                Elemento1 = docXMLFatture.CreateElement("Denominazione")
                If IsDBNull(rLetto1.Fields("RAGIONESOCIALESE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("RAGIONESOCIALESE").Value, False)
                End If
                NodeAnagTI.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Nome")
                If IsDBNull(rLetto1.Fields("NomeSE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("NomeSE").Value, False)
                End If
                NodeAnagTI.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Cognome")
                If IsDBNull(rLetto1.Fields("CognomeSE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("CognomeSE").Value, False)
                End If
                NodeAnagTI.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("Titolo")
                If IsDBNull(rLetto1.Fields("TitoloSE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("TitoloSE").Value, False)
                End If
                NodeAnagTI.AppendChild(Elemento1)

                Elemento1 = docXMLFatture.CreateElement("CodEORI")
                If IsDBNull(rLetto1.Fields("CodEORISE").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("CodEORISE").Value, False)
                End If
                NodeAnagTI.AppendChild(Elemento1)

                ' SoggettoEmittente goes directly under the header, after
                ' TerzoIntermediarioOSoggettoEmittente, taking its text from TIPOSOGG.
                Elemento1 = docXMLFatture.CreateElement("SoggettoEmittente")
                If IsDBNull(rLetto1.Fields("TIPOSOGG").Value) = False Then
                    Elemento1.InnerText = ControlloCaratteri(rLetto1.Fields("TIPOSOGG").Value, False)
                End If
                NodeIntest.AppendChild(Elemento1)

            End If
            ' With no T_Cessionario row the header ends after the seller-side
            ' RappresentanteFiscale, without buyer or intermediary sections.
            rLetto1.Close()
            rLetto1 = Nothing

        Catch ex As Exception
            ' Either recordset may still be open depending on where the error happened; each is
            ' closed only if it exists and is not already closed, and errors while closing are
            ' ignored.
            Try
                If Not rLetto Is Nothing AndAlso rLetto.State <> ObjectStateEnum.adStateClosed Then rLetto.Close()
                If Not rLetto1 Is Nothing AndAlso rLetto1.State <> ObjectStateEnum.adStateClosed Then rLetto1.Close()
            Catch
            End Try
            ' The error is reported and not raised again, so the caller continues with whatever
            ' part of the header was already attached to the document.
            GestioneErroreNet(0, ex.Message, "CreaIntestazione", False)
        End Try
    End Sub


End Module
