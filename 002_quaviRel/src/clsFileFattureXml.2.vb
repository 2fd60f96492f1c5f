' Reads one electronic invoice XML file into FatturaElettronicaType and copies its header data
' into ADO tables over the shared connection Base. The vendor is looked up in AZIENDE by VAT
' number, then by fiscal code. When neither matches, a vendor row and a sending-counter row are
' created. The vendor code is left in CodAnaAzienda, which the duplicate check and the customer
' row then use. An existing document with the same date, number and vendor is deleted, kept or
' stored again according to SovraScriviTutti, SilenteAPI or the user's answer, and the invoice's
' customer is then written to T_CESSIONARIO under a new header number.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Windows.Forms
Imports ADODB

Partial Public Class clsFIleFattureXml

    ''' <summary>
    ''' Moves frmA's progress bar one step for each percent event raised by the Chilkat zip object.
    ''' Setting Value past the bar's Maximum throws, and the handler then restarts the bar at 0, so
    ''' a long job makes the bar wrap around instead of stopping the zip operation.
    ''' </summary>
    Private Sub zip_OnPercentDone(sender As Object, args As Chilkat.PercentDoneEventArgs) Handles zip.OnPercentDone
        Try
            frmA.Pbar.Value = frmA.Pbar.Value + 1
        Catch ex As Exception
            frmA.Pbar.Value = 0
        End Try
    End Sub


    ''' <summary>
    ''' Returns True after the customer row is saved or when an existing document is kept unchanged.
    ''' Returns False when an error other than 5, 13 or 91 reaches L1 or the file yields no invoice,
    ''' because True is assigned only on those two success paths.
    ''' </summary>
    Public Function ImportaFileXmlNew(ByVal NomeFileXml As String) As Boolean
        ' Every failing statement goes to L1. Errors 5, 13 and 91, which include reading an
        ' optional XML section that is absent, resume at the following line.
        On Error GoTo L1

        Dim CodFisc As String = ""
        Dim PartiaIva As String = ""
        ' Records whether either lookup found the vendor; only while it stays False is a new
        ' AZIENDE row added.
        Dim EsisteAz As Boolean

        Dim rs As New Recordset

        ' Holds the answer about a duplicate document, checked by the Select Case further down.
        Dim esci As Short
        Dim Numero As String
        Dim Data As DateTime
        Dim Ntestata As Long
        Dim CodiceFiscale As String

        ImportaFileXmlNew = False

        ' apro
        Dim sr As New StreamReader(NomeFileXml)
        Dim ser As New XmlSerializer(GetType(FatturaElettronicaType))

        Dim Fattura As FatturaElettronicaType = CType(ser.Deserialize(sr), FatturaElettronicaType)

        sr.Close()
        ' A file that does not deserialize leaves Fattura empty: nothing is written.
        If Fattura Is Nothing Then Exit Function

        EsisteAz = False
        ' Both identifiers are read before any lookup. An absent IdFiscaleIVA section raises error
        ' 91 here, the assignment is skipped, PartiaIva stays empty, and the lookup then falls
        ' back to the fiscal code.
        PartiaIva = Fattura.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.IdFiscaleIVA.IdCodice
        CodFisc = Fattura.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.CodiceFiscale
        If Len(PartiaIva) > 0 Then
            rs = New Recordset
            ' Quotes in the value are doubled before it goes into the SQL text, so O'X becomes
            ' O''X. Rows flagged ELIMINATA are ignored. A match sets CodAnaAzienda, the vendor
            ' code every later step relies on.
            rs.Open("SELECT * FROM AZIENDE WHERE PARTITAIVA='" & Replace(PartiaIva, "'", "''") & "' AND ELIMINATA=0", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If rs.EOF = False Then
                CodAnaAzienda = rs.Fields("CODICEAZ").Value
                EsisteAz = True
            End If
            rs.Close()
            rs = Nothing
        End If

        ' The fiscal code is tried only when the VAT lookup found nothing, so a VAT match is never
        ' replaced by a fiscal-code match.
        If EsisteAz = False And Len(CodFisc) > 0 Then
            rs = New Recordset
            rs.Open("SELECT * FROM AZIENDE WHERE CODICEFISCALE='" & Replace(CodFisc, "'", "''") & "' AND ELIMINATA=0", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If rs.EOF = False Then
                CodAnaAzienda = rs.Fields("CODICEAZ").Value
                EsisteAz = True
            End If
            rs.Close()
            rs = Nothing
        End If

        If EsisteAz = False Then
            'Aggiorno Azienda'
            rs = New Recordset
            ' The rows matching this filter are never read. The keyset, optimistic recordset
            ' serves only to append a new AZIENDE row with AddNew and Update.
            rs.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='rrr'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            rs.AddNew()
            ' The code from CreaCodiceAzienda is kept in CodAnaAzienda, so the duplicate check and
            ' the customer row below point to this new vendor.
            CodAnaAzienda = CreaCodiceAzienda()
            rs.Fields("CODICEAZ").Value = CodAnaAzienda
            rs.Fields("PROGRESSIVOINVIO").Value = 0
            rs.Fields("CODICEFISCALE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.CodiceFiscale
            rs.Fields("PARTITAIVA").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.IdFiscaleIVA.IdCodice


            ' The register, REA, establishment and fiscal representative values below are read
            ' straight from the XML. When a section is absent, error 91 skips just that assignment
            ' and the field is not set by this code.
            rs.Fields("ALBOPROFESSIONALE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.AlboProfessionale
            rs.Fields("PROVINCIAALBO").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.ProvinciaAlbo

            rs.Fields("NUMEROISCRIZIONEALBO").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.NumeroIscrizioneAlbo
            rs.Fields("DATAISCRIZIONEALBO").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.DataIscrizioneAlbo
            rs.Fields("REGIMEFISCALE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.RegimeFiscale
            rs.Fields("CODEORI").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.Anagrafica.CodEORI

            rs.Fields("TITOLO").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.Anagrafica.Titolo
            ' The name fields are blanked first so that whichever of them the branch below does
            ' not fill is stored as an empty string.
            rs.Fields("RAGIONESOCIALE").Value = ""
            rs.Fields("NOME").Value = ""
            rs.Fields("COGNOME").Value = ""
            ' Anagrafica holds either a company name or a person's name. When element 0 is
            ' Denominazione, Items(0) goes to RAGIONESOCIALE; otherwise Items(0) and Items(1) fill
            ' NOME and COGNOME in that order.
            If (Fattura.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.Anagrafica.ItemsElementName(0)).ToString = "Denominazione" Then
                rs.Fields("RAGIONESOCIALE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.Anagrafica.Items(0).ToString
            Else
                rs.Fields("NOME").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.Anagrafica.Items(0).ToString
                rs.Fields("COGNOME").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.Anagrafica.Items(1).ToString
            End If

            rs.Fields("Frazione").Value = ""
            rs.Fields("INDIRIZZO").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.Sede.Indirizzo
            rs.Fields("NUMEROCIVICO").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.Sede.NumeroCivico
            rs.Fields("COMUNE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.Sede.Comune
            rs.Fields("CAP").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.Sede.CAP
            rs.Fields("PROVINCIA").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.Sede.Provincia

            rs.Fields("NAZIONE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.Sede.Nazione

            rs.Fields("EMAIL").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.Contatti.Email
            rs.Fields("TELEFONO").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.Contatti.Telefono
            rs.Fields("FAX").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.Contatti.Fax
            ' EMAILT and TELEFONOT take the transmitter's contacts, not the vendor's.
            rs.Fields("EMAILT").Value = Fattura.FatturaElettronicaHeader.DatiTrasmissione.ContattiTrasmittente.Email
            rs.Fields("TELEFONOT").Value = Fattura.FatturaElettronicaHeader.DatiTrasmissione.ContattiTrasmittente.Telefono

            rs.Fields("INDIRIZZOSTABILE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.StabileOrganizzazione.Indirizzo
            rs.Fields("NUMEROCIVICOSTABILE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.StabileOrganizzazione.NumeroCivico
            rs.Fields("COMUNESTABILE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.StabileOrganizzazione.Comune
            rs.Fields("CAPSTABILE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.StabileOrganizzazione.CAP
            rs.Fields("PROVINCIASTABILE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.StabileOrganizzazione.Provincia

            rs.Fields("NAZIONESTABILE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.StabileOrganizzazione.Nazione
            rs.Fields("UFFICIOREA").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.IscrizioneREA.Ufficio
            rs.Fields("NUMEROREA").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.IscrizioneREA.NumeroREA
            rs.Fields("CAPITALESOCIALE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.IscrizioneREA.CapitaleSociale

            rs.Fields("SOCIOUNICO").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.IscrizioneREA.SocioUnico
            rs.Fields("STATOLIQUIDAZIONE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.IscrizioneREA.StatoLiquidazione


            rs.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.RiferimentoAmministrazione
            rs.Fields("PARTITAIVARF").Value = Fattura.FatturaElettronicaHeader.RappresentanteFiscale.DatiAnagrafici.IdFiscaleIVA.IdCodice


            rs.Fields("NAZIONERF").Value = Fattura.FatturaElettronicaHeader.RappresentanteFiscale.DatiAnagrafici.IdFiscaleIVA.IdPaese

            rs.Fields("TITOLORF").Value = Fattura.FatturaElettronicaHeader.RappresentanteFiscale.DatiAnagrafici.Anagrafica.Titolo
            rs.Fields("RAGIONESOCIALERF").Value = ""
            rs.Fields("NOMERF").Value = ""
            rs.Fields("COGNOMERF").Value = ""
            ' The vendor's fiscal representative follows the same Denominazione or
            ' first-and-last-name choice as the vendor itself.
            If (Fattura.FatturaElettronicaHeader.RappresentanteFiscale.DatiAnagrafici.Anagrafica.ItemsElementName(0)).ToString = "Denominazione" Then
                rs.Fields("RAGIONESOCIALERF").Value = Fattura.FatturaElettronicaHeader.RappresentanteFiscale.DatiAnagrafici.Anagrafica.Items(0).ToString
            Else
                rs.Fields("NOMERF").Value = Fattura.FatturaElettronicaHeader.RappresentanteFiscale.DatiAnagrafici.Anagrafica.Items(0).ToString
                rs.Fields("COGNOMERF").Value = Fattura.FatturaElettronicaHeader.RappresentanteFiscale.DatiAnagrafici.Anagrafica.Items(1).ToString
            End If
            rs.Fields("CODEORIRF").Value = Fattura.FatturaElettronicaHeader.RappresentanteFiscale.DatiAnagrafici.Anagrafica.CodEORI

            rs.Fields("CODICEFISCALERF").Value = Fattura.FatturaElettronicaHeader.RappresentanteFiscale.DatiAnagrafici.CodiceFiscale

            ' The transmitter's IdCodice, not the vendor's fiscal code, goes into IDCODICE and
            ' keys the PROGRESSIVOINVIO row below.
            CodiceFiscale = Fattura.FatturaElettronicaHeader.DatiTrasmissione.IdTrasmittente.IdCodice

            rs.Fields("IDCODICE").Value = CodiceFiscale
            rs.Fields("TIPONUMERAZIONE").Value = "0"

            CONTROLLOSTRINGENULLE(rs)
            rs.Update()
            rs.Close()
            rs = Nothing


            rs = New Recordset
            ' The sending counter is keyed by the transmitter's code. The row is created with a
            ' zero counter when missing, and an existing row keeps its counter.
            rs.Open("SELECT * FROM PROGRESSIVOINVIO WHERE CODICEFISCALE='" & Replace(CodiceFiscale, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If rs.EOF Then
                rs.AddNew()
                rs.Fields("CODICEFISCALE").Value = CodiceFiscale
                rs.Fields("NRPROGRESSIVOINVIO").Value = 0
                rs.Update()
            End If
            rs.Close()
            rs = Nothing

        End If


        ' Only the first body is read. Further bodies in a file holding several documents are not
        ' imported by this method.
        Dim Corpi As FatturaElettronicaBodyType() = Fattura.FatturaElettronicaBody

        Dim Corpo As FatturaElettronicaBodyType = Corpi(0)
        Data = Corpo.DatiGenerali.DatiGeneraliDocumento.Data
        Numero = Corpo.DatiGenerali.DatiGeneraliDocumento.Numero

        rs = New Recordset
        ' Checks for a duplicate by document date, number and vendor code. The date is passed to
        ' DQ with a month-first pattern, so day 5 of month 3 is written as 03/05 followed by the
        ' year.
        rs.Open("SELECT * FROM T_DatiGenerali WHERE DATAREALE=" & DQ(Data, "MM/dd/yyyy") & " AND NUMERO='" & Replace(Numero, "'", "''") & "' AND CodiceAz='" & CodAnaAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
        If rs.EOF = False Then
            ' A set SovraScriviTutti forces 0 without asking. Otherwise a set SilenteAPI gives 1,
            ' storing the document again. Only the interactive case shows FrmMessImport and takes
            ' its answer.
            If SovraScriviTutti = False Then
                If SilenteAPI = False Then
                    Dim f = New FrmMessImport()
                    f.Label1.Text = "Il documento nr. " & Numero & " del " & Data & " esiste già."
                    f.TopMost = True
                    f.ShowDialog()
                    esci = f.RestituisciRisposta()
                    f.Dispose()
                Else
                    esci = 1
                End If
            Else
                esci = 0
            End If

            ' 0 deletes the stored document and jumps to L2, so this call writes the new customer row.
            ' 1 falls through and adds a new customer row next to the existing document. 2 leaves
            ' everything as it is and reports success.
            Select Case esci
                Case 0
                    ' The stored document's ntestata is read while the recordset is still open,
                    ' since the field can't be read after Close.
                    EliminaFattura(rs.Fields("ntestata").Value)
                    rs.Close()
                    rs = Nothing
                    GoTo L2

                Case 1

                Case 2
                    rs.Close()
                    rs = Nothing
                    ' Restores the cursor and reports success without writing anything for this
                    ' file.
                    Cursor.Current = Cursors.Default
                    ImportaFileXmlNew = True
                    Exit Function
            End Select
        End If
        ' Reached when no duplicate exists or when the answer was 1.
        rs.Close()
        rs = Nothing

L2:
        Dim cessionarioCommittente = Fattura.FatturaElettronicaHeader.CessionarioCommittente

        rs = New Recordset
        ' Uses the same AddNew-only pattern as the AZIENDE insert: the filtered rows are never
        ' read.
        rs.Open("SELECT * FROM T_CESSIONARIO WHERE NTESTATA=-2", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        rs.AddNew()
        ' NumeraTestata supplies the new header number that keys this customer row.
        Ntestata = NumeraTestata()
        rs.Fields("NTESTATA").Value = Ntestata
        rs.Fields("CODICEAZ").Value = CodAnaAzienda
        ' A new row starts as not sent, with sending counter 0.
        rs.Fields("PROGRESSIVOINVIO").Value = 0
        rs.Fields("INVIATO").Value = False

        ' The customer's title, company name, EORI code and personal name are stored as empty
        ' strings. Only its tax identifiers, address, establishment and fiscal representative come
        ' from the XML.
        rs.Fields("TITOLO").Value = ""

        rs.Fields("RAGIONESOCIALE").Value = ""
        rs.Fields("CODEORI").Value = ""
        rs.Fields("NOME").Value = ""
        rs.Fields("COGNOME").Value = ""


        rs.Fields("PARTITAIVA").Value = cessionarioCommittente.DatiAnagrafici.IdFiscaleIVA.IdCodice
        rs.Fields("CODICEFISCALE").Value = cessionarioCommittente.DatiAnagrafici.CodiceFiscale

        rs.Fields("INDIRIZZO").Value = cessionarioCommittente.Sede.Indirizzo
        rs.Fields("NUMEROCIVICO").Value = cessionarioCommittente.Sede.NumeroCivico
        rs.Fields("COMUNE").Value = cessionarioCommittente.Sede.Comune
        rs.Fields("CAP").Value = cessionarioCommittente.Sede.CAP
        rs.Fields("PROVINCIA").Value = cessionarioCommittente.Sede.Provincia
        ' NAZIONE takes the country of the customer's VAT identifier, not Sede.Nazione. A customer
        ' without IdFiscaleIVA therefore gets no country from this line, because error 91 skips
        ' it.
        rs.Fields("NAZIONE").Value = cessionarioCommittente.DatiAnagrafici.IdFiscaleIVA.IdPaese


        ' The third-party or issuing subject uses the same Denominazione or first-and-last-name
        ' choice, stored in the fields ending in SE.
        rs.Fields("TITOLOSE").Value = Fattura.FatturaElettronicaHeader.TerzoIntermediarioOSoggettoEmittente.DatiAnagrafici.Anagrafica.Titolo
        rs.Fields("RAGIONESOCIALESE").Value = ""
        rs.Fields("NOMESE").Value = ""
        rs.Fields("COGNOMESE").Value = ""
        If (Fattura.FatturaElettronicaHeader.TerzoIntermediarioOSoggettoEmittente.DatiAnagrafici.Anagrafica.ItemsElementName(0)).ToString = "Denominazione" Then
            rs.Fields("RAGIONESOCIALESE").Value = Fattura.FatturaElettronicaHeader.TerzoIntermediarioOSoggettoEmittente.DatiAnagrafici.Anagrafica.Items(0).ToString
        Else
            rs.Fields("NOMESE").Value = Fattura.FatturaElettronicaHeader.TerzoIntermediarioOSoggettoEmittente.DatiAnagrafici.Anagrafica.Items(0).ToString
            rs.Fields("COGNOMESE").Value = Fattura.FatturaElettronicaHeader.TerzoIntermediarioOSoggettoEmittente.DatiAnagrafici.Anagrafica.Items(1).ToString
        End If
        rs.Fields("CODEORISE").Value = Fattura.FatturaElettronicaHeader.TerzoIntermediarioOSoggettoEmittente.DatiAnagrafici.Anagrafica.CodEORI


        rs.Fields("PARTITAIVASE").Value = Fattura.FatturaElettronicaHeader.TerzoIntermediarioOSoggettoEmittente.DatiAnagrafici.IdFiscaleIVA.IdCodice


        rs.Fields("NAZIONESE").Value = Fattura.FatturaElettronicaHeader.TerzoIntermediarioOSoggettoEmittente.DatiAnagrafici.IdFiscaleIVA.IdPaese

        rs.Fields("CODICEFISCALESE").Value = Fattura.FatturaElettronicaHeader.TerzoIntermediarioOSoggettoEmittente.DatiAnagrafici.CodiceFiscale
        ' Stores the header's SoggettoEmittente value unchanged.
        rs.Fields("tiposogg").Value = Fattura.FatturaElettronicaHeader.SoggettoEmittente
        rs.Fields("CODICEDESTINATARIOPA").Value = Fattura.FatturaElettronicaHeader.DatiTrasmissione.CodiceDestinatario

        rs.Fields("PEC").Value = Fattura.FatturaElettronicaHeader.DatiTrasmissione.PECDestinatario

        ' Copied from the vendor section, the same source the AZIENDE row uses, not from the
        ' customer.
        rs.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = Fattura.FatturaElettronicaHeader.CedentePrestatore.RiferimentoAmministrazione

        rs.Fields("INDIRIZZOSTABILE").Value = cessionarioCommittente.StabileOrganizzazione.Indirizzo
        rs.Fields("NUMEROCIVICOSTABILE").Value = cessionarioCommittente.StabileOrganizzazione.NumeroCivico
        rs.Fields("CAPSTABILE").Value = cessionarioCommittente.StabileOrganizzazione.CAP
        rs.Fields("COMUNESTABILE").Value = cessionarioCommittente.StabileOrganizzazione.Comune
        rs.Fields("PROVINCIASTABILE").Value = cessionarioCommittente.StabileOrganizzazione.Provincia
        rs.Fields("NAZIONESTABILE").Value = cessionarioCommittente.StabileOrganizzazione.Nazione

        rs.Fields("NAZIONERF").Value = cessionarioCommittente.RappresentanteFiscale.IdFiscaleIVA.IdPaese
        rs.Fields("PARTITAIVARF").Value = cessionarioCommittente.RappresentanteFiscale.IdFiscaleIVA.IdCodice
        rs.Fields("RAGIONESOCIALERF").Value = ""
        rs.Fields("NOMERF").Value = ""
        rs.Fields("COGNOMERF").Value = ""

        ' The customer's fiscal representative carries its Items and ItemsElementName arrays
        ' directly, without an Anagrafica level. The split between company name and personal name
        ' is the same.
        If (cessionarioCommittente.RappresentanteFiscale.ItemsElementName(0)).ToString = "Denominazione" Then
            rs.Fields("RAGIONESOCIALERF").Value = cessionarioCommittente.RappresentanteFiscale.Items(0).ToString
        Else
            rs.Fields("NOMERF").Value = cessionarioCommittente.RappresentanteFiscale.Items(0).ToString
            rs.Fields("COGNOMERF").Value = cessionarioCommittente.RappresentanteFiscale.Items(1).ToString
        End If

        CONTROLLOSTRINGENULLE(rs)
        rs.Update()

        rs.Close()
        rs = Nothing

L0:
        ' Normal end after the customer row is saved: restores the cursor and reports success.
        Cursor.Current = Cursors.Default
        ImportaFileXmlNew = True
        Exit Function


L1:
        ' Errors 5, 13 and 91 are skipped silently. Any other error, such as a missing file or a
        ' failing database update, is reported through GestioneErroreNet and ends the import
        ' with False.
        Select Case Err.Number
            Case 5
                Err.Number = 0
                Resume Next
            Case 13, 91
                Err.Number = 0
                Resume Next

        End Select

        ' The error is reported under the name ImportaFileXml. The result stays False, as set at
        ' the start, and rows already saved by earlier Update calls are not undone by this
        ' handler.
        GestioneErroreNet(Err.Number, Err.Description, "ImportaFileXml", False)
        Err.Number = 0

        Cursor.Current = Cursors.Default
        Exit Function

    End Function

End Class
