' Copies sales documents from a billing program's database into the local electronic-invoice
' tables, and opens the invoice module's print, send, receive and company forms for that program.
' Two connections are used: BaseMAG, a class field opened on the source database, and Base, a
' shared connection not declared here that holds the local tables. Most public entry points begin
' the same way: they set GuidWB, call RiapriDTB and then VerificaAziendaMAParcellazione with the
' company code. Only after that do they query tables filtered by CodAnaAzienda. Source rows are
' keyed by the numeric CodiceAzG. Local rows are keyed by the quoted string CodAnaAzienda and a
' local header number, and NTESTATAABACO links each local header to its source document. The
' private lookup helpers read BaseMAG and CodiceAzG, so they work only while the import has that
' connection open.
Imports System.IO
Public Class clsImportEsternoParcellazione
    ''' <summary>
    ''' Connection string for the source database. It is rebuilt from
    ''' CostruisciConnessioneZallaFenParcellazione each time the import or
    ''' RestituisciDescrizioneConto opens BaseMAG.
    ''' </summary>
    Private ConnessioneMAG As String
    ''' <summary>
    ''' Source-database connection shared by the import and its helpers TrovaNatura,
    ''' AliquotaCassaPacellazione, TipoCalcoloRitenutaConPrevidenza, DescrizioneTipoDocAzienda and
    ''' TrovaDescrizioneIVA. The import opens it, and it is closed before the formal check and bulk
    ''' form run. RestituisciDescrizioneConto replaces it with its own connection and sets it to
    ''' Nothing afterwards. VerificaCreazioneFatture declares a local variable of the same name, so
    ''' it never touches this field.
    ''' </summary>
    Private BaseMAG As New ADODB.Connection
    ''' <summary>
    ''' Numeric company code in the source database. The import and RestituisciNrTestataVendite set
    ''' it, and every private lookup helper filters by it. RestituisciDescrizioneConto has a
    ''' parameter with the same name, which hides this field inside that method.
    ''' </summary>
    Private CodiceAzG As Long
    ''' <summary>
    ''' Prepares the shared environment before other calls. It records the program origin and the
    ''' Windows user, and decides the TsPlus mode from a marker file. It makes sure the attachment
    ''' and xml folders exist under the configured local folder. It then refreshes temporary data,
    ''' reopens the local database, updates the stylesheet and runs conversions, passing
    ''' ForzaConversioni through. It finishes by closing and releasing Base, so later calls must
    ''' reopen it themselves. Any failure is reported through GestioneErroreNet under the method
    ''' name and is not rethrown.
    ''' </summary>
    Public Sub InizializzaAmbiente(ByVal Demo As Boolean, ByVal GuidProgramma As String, Optional ForzaConversioni As Boolean = False)
        Dim CartellaAllegati As String
        Try
            VerificaConnessioneDTBPrecedente()
            PROGRAMMADIORIGINE = "PARCELLAZIONE"
            Try
                ' GetCurrent can throw where no Windows identity is available. The catch puts a
                ' fixed name in UtenteUI instead, so UtenteUI is never left unset.
                UtenteUI = System.Security.Principal.WindowsIdentity.GetCurrent.Name
            Catch es As Exception
                UtenteUI = "ZallaFen"
            End Try
            UtenteDemo = Demo
            CodiceGuid = GuidProgramma
            ' TsPlus is True only when a TsPlus.xml file exists in a fixed subfolder of the common
            ' application data folder. The file's content is never read; only its presence counts.
            TsPlus = System.IO.File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\WelvaNor\JalvevioAziendale\TsPlus.xml")
            ' In TsPlus mode GuidWB keeps whatever value it already had, and VerifcaPosizioneDTB
            ' on the next line is skipped. Otherwise GuidWB takes the caller's GUID.
            If TsPlus = False Then
                GuidWB = CodiceGuid
            End If
            If TsPlus = False Then VerifcaPosizioneDTB()
            CartellaAllegati = ""
            ' GetSetting reads the per-user VB settings area and returns the empty default when
            ' the key is missing.
            CartellaAllegati = GetSetting("FatturaPAUI", "Costanti", "CartellaLocale", "")
            ' File.Exists is False for a folder, so CreateDirectory runs every time. It does
            ' nothing when the folder exists. With an empty setting the paths become "\Allegati"
            ' and "\Filexml" on the current drive.
            If File.Exists(CartellaAllegati & "\Allegati") = False Then System.IO.Directory.CreateDirectory(CartellaAllegati & "\Allegati")
            ' CreateDirectory does nothing for a folder that already exists, so this line is
            ' harmless on repeated calls.
            If Directory.Exists(CartellaAllegati & "\Filexml") = False Then System.IO.Directory.CreateDirectory(CartellaAllegati & "\Filexml")

            ' Temporary data is refreshed first, then the database is reopened. The stylesheet
            ' update and conversions run afterwards against the reopened Base.
            AggiornaTMP(False)
            RiapriDTB()
            AggiornaFoglioDiStile()
            Conversioni(ForzaConversioni)
            ' Close and release sit in separate Try blocks, so Base is still set to Nothing when
            ' Close fails, for example when it was never opened.
            Try
                Base.Close()
            Catch ex As Exception

            End Try
            Try
                Base = Nothing
            Catch ex As Exception

            End Try
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "InizializzaAmbiente", False)
        End Try
    End Sub
    ''' <summary>
    ''' Prints an electronic invoice file, plain xml or signed .p7m, through the company's
    ''' stylesheet. The stylesheet name comes from Aziende.FOGLIOSTILE for CodAnaAzienda and stays
    ''' empty when the row or value is missing. A signed file is first unpacked, and the xml is
    ''' deserialized only to read the transmission format. That format and the stylesheet are handed
    ''' to ConvertiFileStampa, whose PDF goes to StampaXml. An empty file name shows a message box
    ''' instead, and errors are reported without rethrowing.
    ''' </summary>
    Public Sub StampaFatturaElettronica(ByVal NomeFilexml As String, ByVal GuiDGestionale As String, ByVal CodiceAz As Long)
        Try
            GuidWB = GuiDGestionale
            PROGRAMMADIORIGINE = "PARCELLAZIONE"
            RiapriDTB()
            VerificaAziendaMAParcellazione(CodiceAz, False)
            PrimoControlloLicenza()

            Dim NomeFilexmlDaStampare As String
            NomeFilexmlDaStampare = ""
            Dim PdfGenerato As String
            PdfGenerato = ""
            Dim Rs1 As New ADODB.Recordset
            Dim FogliodiStile As String
            Dim TipoDoc As String
            FogliodiStile = ""
            TipoDoc = ""
            Rs1 = New ADODB.Recordset
            ' Keyset cursor (1) with optimistic lock (3), though the row is only read.
            ' CodAnaAzienda is quoted as a string here.
            Rs1.Open("SELECT * FROM Aziende WHERE CodiceAZ='" & CodAnaAzienda & "'", Base, 1, 3)
            If Rs1.EOF = False Then
                If IsDBNull(Rs1.Fields("FOGLIOSTILE").Value) = False Then
                    FogliodiStile = Rs1.Fields("FOGLIOSTILE").Value
                End If
            End If
            Rs1.Close()
            Rs1 = Nothing

            ' Len of an empty or Nothing string is 0, so both cases reach the message box and
            ' nothing is printed.
            If Len(NomeFilexml) > 0 Then
                ' LCase makes the match case-insensitive; for example "Fattura.P7M" is treated as
                ' signed.
                Dim Estensione As String = LCase(System.IO.Path.GetExtension(NomeFilexml))
                Select Case Estensione
                    Case ".p7m"
                        Dim ClsFatture As New quaviRel.clsFIleFattureXml
                        ' EstraiFileFirmato returns the path of the extracted xml, which is
                        ' printed. The original .p7m name is still passed to StampaXml as its
                        ' third argument.
                        NomeFilexmlDaStampare = ClsFatture.EstraiFileFirmato(NomeFilexml)
                        ClsFatture = Nothing
                    Case Else
                        NomeFilexmlDaStampare = NomeFilexml
                End Select
                Try
                    ' Any failure here falls back to format "FSM10" and printing continues: an
                    ' unreadable file, a different root element, or a missing header or
                    ' transmission section (null reference).
                    Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))
                    Dim InfoFattura As FatturaElettronicaType
                    Using fileStream As System.IO.StreamReader = New StreamReader(NomeFilexmlDaStampare)
                        InfoFattura = serializer.Deserialize(fileStream)
                        fileStream.Close()
                    End Using
                    TipoDoc = InfoFattura.FatturaElettronicaHeader.DatiTrasmissione.FormatoTrasmissione.ToString
                Catch ex As Exception
                    TipoDoc = "FSM10"
                End Try

                ' The format read from the file, or the fallback, chooses how ConvertiFileStampa
                ' renders. Its returned path is what StampaXml receives.
                PdfGenerato = ConvertiFileStampa(NomeFilexmlDaStampare, TipoDoc, FogliodiStile)
                StampaXml(PdfGenerato, FogliodiStile, NomeFilexml)
            Else
                MsgBox("Generare il file xml prima di stampare", vbInformation Or vbOKOnly, "Controllo:")
            End If
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Builds or rebuilds the local electronic invoice for one source sales document. It reads the
    ''' source header (TESTATEDOC), lines (RIGHIDOC) and installments (SCADENZEDOC). It then writes
    ''' the buyer, the general data, the pension fund, goods lines with their code, discount and
    ''' intent rows, VAT summary, payments and attachment. A local header already linked through
    ''' NTESTATAABACO with TIPOAV 'V' is reused, so re-importing overwrites the same local number.
    ''' If that document is archived, nothing is changed. The result is the local header number, or
    ''' 0 when no link was found or created. Optional flags then trigger the CIG/CUP dialog, xml
    ''' creation, formal check and bulk-send form.
    ''' </summary>
    Public Function ImportaDaJalvevioParcellazione(ByVal CodiceAzAE As Long, ByVal NTestataJalvevio As Long, ByVal CreazioneFileXml As Boolean, ByVal Invia As Boolean, ByVal Stampa As Boolean, ByVal ApriformMassivo As Boolean, ByVal EseguiControlloFormale As Boolean, ByVal GuiDParcellazione As String, ByVal NomeFileAllegato As String, ByVal ApriCIGGUP As Boolean) As Long
        ' Stage marker appended to the error text in the final catch, so a failure report names
        ' the section reached, e.g. "ImportaDaJalvevioParcellazione RIEPILOGO".
        Dim TestoControllo As String = "Inizio"
        ' NRigo starts at 0 (Integer default). In the line loop it numbers the side rows for
        ' article codes, discounts and intents. It is reset to 1 for the VAT summary rows.
        Dim NRigo As Integer
        ImportaDaJalvevioParcellazione = 0
        Try
            GuidWB = GuiDParcellazione
            RiapriDTB()

            Dim Traspetazione As String = ""

            Dim Rs3 As New ADODB.Recordset
            Dim Rs1 As New ADODB.Recordset
            Dim RsCessionario As New ADODB.Recordset
            Dim RsCliente As New ADODB.Recordset
            Dim RsGenerali As New ADODB.Recordset
            Dim Codicedestinatario As String = ""
            Dim NumeroLinea As Integer
            Dim Coll As New Collection
            Dim RsPagamento As New ADODB.Recordset
            Dim CondizioniPA As String
            Dim x As Short
            Dim ModalitaPA As String
            Dim Rs9 As New ADODB.Recordset
            Dim Impnimpon As Decimal
            Dim NLinea As Long
            Dim CodiceAz As String
            Dim CodiceFiscaleAzienda As String = ""
            Dim PAEsteroCliente As Boolean = False
            Dim PecCliente As String = ""
            Dim CodiceCessionatio As String = ""
            Dim NOtaNaturaSpedienzo As Boolean = False
            Dim AnagAziendaEstero As Boolean = False
            Dim CausaleCassaprev As String = ""
            Dim CausaleFatture As Boolean = False
            Dim CausaleVendite As Boolean = False
            Dim CausaleAcquisti As Boolean = False
            Dim CausaleAcquistiComplessivo As Boolean = False
            Dim CausaleVenditeComplessivo As Boolean = False
            Dim IVAPubblicaEstera As String = ""
            Dim DivPubblicaEstera As Boolean = False
            Dim CausaleAcquistiDA As String = ""
            Dim NOrmaPrevidenziale As String = ""
            Dim SpesePrevisionaliMaggiorazioni As Boolean
            Dim IniziodaRagioneSociale As String = ""
            Dim RitPrevidenza As Boolean
            Dim TipoCassaGestionale As String = ""
            Dim RitenutaGestionale As String = ""
            Dim CodiceCedente As String = ""
            Dim AnagraficaSoggettoOpposizioneFE As Boolean = False
            Dim OpposizioneCliente As Boolean = False
            Dim IdFiscaleIvaCedente As String = ""

            Dim Pec As String = ""
            Dim PersonaFisica As Boolean = False
            Dim Nome As String = ""
            Dim Cognome As String = ""
            Dim EsigibilitàIVA As String = ""
            Dim ConvenzioneIntento As String = ""
            Dim DataConvenzione As Date
            Dim ScissionePagamenti As Boolean = False
            Dim Guid As String = ""
            Dim ImponibileCassaPrevidenza As Decimal
            Dim NRigoBA As Integer

            Dim BoolNaturaImporto0 As Boolean = False
            TestoControllo = "1"
            ' The field is set before any helper runs, because every helper filters by CodiceAzG.
            CodiceAzG = CodiceAzAE
            VerificaAziendaMAParcellazione(CodiceAzG, False)
            ' BaseMAG must stay open until the line, summary and payment sections finish, since
            ' TrovaNatura and the other helpers query through it. It is closed on the normal path
            ' after xml creation, and by the catch when an error occurs.
            ConnessioneMAG = CostruisciConnessioneZallaFenParcellazione()
            BaseMAG = New ADODB.Connection
            BaseMAG.ConnectionString = ConnessioneMAG
            BaseMAG.Open()

            ' An empty fund type means the company has no pension fund, and the
            ' R_Cassa_previdenziale block below is skipped.
            CausaleCassaprev = TipoCassaPacellazione(CodiceAzG, BaseMAG)

            RitenutaGestionale = TipoRitenutaGestionale(CodiceAzG, BaseMAG)
            ' When the company has no withholding type configured, "RT02" is used. It is written
            ' only when the source header has a nonzero withholding amount.
            If Len(RitenutaGestionale) = 0 Then RitenutaGestionale = "RT02"


            VerificaAziendaMAParcellazione(CodiceAzG, False)


            Dim Rs2 As New ADODB.Recordset
            Dim Rs4 As New ADODB.Recordset
            Dim Rs9_SC As New ADODB.Recordset
            Dim Rs7 As New ADODB.Recordset
            Dim Rs7_Sconto As New ADODB.Recordset
            Dim RsRigoContratto As ADODB.Recordset
            Dim RsRigoConvenzione As ADODB.Recordset
            Dim RsRigoFattureCollegate As ADODB.Recordset
            Dim Rs8 As ADODB.Recordset
            Dim CodiceDestinatarioCliente As String = ""
            Dim RsScadenza As ADODB.Recordset
            TestoControllo = "2"

            Rs1 = New ADODB.Recordset
            Rs4 = New ADODB.Recordset
            Rs9 = New ADODB.Recordset
            Rs9_SC = New ADODB.Recordset
            Rs7 = New ADODB.Recordset
            Rs7_Sconto = New ADODB.Recordset
            RsScadenza = New ADODB.Recordset

            ' Read-only keyset cursors on the source: Rs1 is the header (only its first row is
            ' used), Rs4 the lines, RsScadenza the installments. Rs1 stays open until after the
            ' main block because its fields are read throughout.
            Rs1.Open("SELECT * FROM TESTATEDOC WHERE NTESTATA=" & NTestataJalvevio & " AND CODICEAZ=" & CodiceAzG & "", BaseMAG, 1, ADODB.LockTypeEnum.adLockReadOnly)
            Rs4.Open("SELECT * FROM RIGHIDOC WHERE NTESTATA=" & NTestataJalvevio & " AND CODICEAZ=" & CodiceAzG & "", BaseMAG, 1, ADODB.LockTypeEnum.adLockReadOnly)
            RsScadenza.Open("SELECT * FROM SCADENZEDOC WHERE NTESTATA=" & NTestataJalvevio & " AND CODICEAZ=" & CodiceAzG & "", BaseMAG, 1, ADODB.LockTypeEnum.adLockReadOnly)
            Dim NTestataGenerali As Long = -1

            Rs8 = New ADODB.Recordset
            RsRigoContratto = New ADODB.Recordset
            RsRigoConvenzione = New ADODB.Recordset
            RsRigoFattureCollegate = New ADODB.Recordset

            Dim ProgrInvio As Long
            NTestataGenerali = -1
            Rs8 = New ADODB.Recordset
            ' Finds an existing local sales header linked to this source document. If several
            ' match, only the first one is used. Its number and send progressive drive the reuse
            ' and archive checks below.
            Rs8.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATAABACO=" & NTestataJalvevio & "  AND TIPOAV='V' AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 1)

            If Not Rs8.EOF Then NTestataGenerali = Rs8.Fields("NTESTATA").Value
            If Not Rs8.EOF Then ProgrInvio = Rs8.Fields("ProgressivoInvio").Value
            ' The existing number is returned at once, so even the early exit for an archived
            ' document reports which local header it is.
            If Not Rs8.EOF Then ImportaDaJalvevioParcellazione = NTestataGenerali
            Rs8.Close()
            Rs8 = Nothing

            ' ProgrInvio stays 0 when no local header exists, so the archive check runs only for
            ' headers already given a send progressive. An archived document closes both
            ' connections and exits, leaving local data untouched. Otherwise the FILECREATI rows
            ' for that progressive are deleted so the file can be regenerated.
            If ProgrInvio > 0 Then
                If DocumentoArchiviato(ProgrInvio) = True Then
                    Try
                        ' Both closes share one Try, so if BaseMAG.Close throws, Base.Close is
                        ' skipped. Both references are released either way.
                        BaseMAG.Close()
                        Base.Close()
                    Catch ex As Exception
                    End Try
                    Base = Nothing
                    BaseMAG = Nothing
                    Exit Function
                Else
                    Base.Execute(ConvSQL("DELETE * FROM FILECREATI WHERE ProgressivoInvio=" & ProgrInvio & " AND CODICEAZ='" & CodAnaAzienda & "'", True, False), , -1)
                End If
            End If

            ' Everything down to the attachments runs only when the source header exists. Without
            ' it, the steps after this block still run with NTestataGenerali as found, which is -1
            ' when no local link exists.
            If Not Rs1.EOF Then

                Dim RsNatura As New ADODB.Recordset
                ' The ledger's SIGLA is appended to the invoice number later: number "15" with
                ' SIGLA "/A" becomes "15/A". A header without ledger puts the literal NULL into
                ' the comparison, which matches no row in SQL, so the suffix stays empty.
                RsNatura.Open("SELECT * FROM SEZIONALI WHERE CodiceAz=" & CodiceAzG & " AND CodiceSezionale=" & If(IsDBNull(Rs1.Fields("SEZIONALE").Value), "NULL", Rs1.Fields("SEZIONALE").Value) & "", BaseMAG, 1, 1)
                Dim SiglaSezionale As String = ""
                If Not RsNatura.EOF Then
                    If IsDBNull(RsNatura.Fields("SIGLA").Value) = False Then
                        If Len(RsNatura.Fields("SIGLA").Value) > 0 Then
                            SiglaSezionale = RsNatura.Fields("SIGLA").Value
                        End If
                    End If
                End If
                RsNatura.Close()
                RsNatura = Nothing
                ' PEC and CODICEPA from the document header take priority. The customer registry
                ' fills them only when these stay empty.
                If IsDBNull(Rs1.Fields("PEC").Value) = False Then Pec = Rs1.Fields("PEC").Value
                If IsDBNull(Rs1.Fields("CODICEPA").Value) = False Then Codicedestinatario = Rs1.Fields("CODICEPA").Value
                Dim SoggettoArchivioGestion As String
                ' The registry defaults to CLIENTI. The listed TIPODOCFE codes switch it to
                ' FORNITORI, and "TD21" switches it to no registry at all. Both cases set
                ' AnagraficaSoggettoOpposizioneFE, which blocks the foreign placeholder code
                ' below.
                SoggettoArchivioGestion = "CLIENTI"
                If Rs1.EOF = False Then
                    If IsDBNull(Rs1.Fields("TIPODOCFE").Value) = False Then
                        If Len(Rs1.Fields("TIPODOCFE").Value) > 0 Then
                            Select Case Rs1.Fields("TIPODOCFE").Value
                                Case "TD16", "TD17", "TD18", "TD19", "TD20", "TD22", "TD23", "TD28", "TD29"
                                    SoggettoArchivioGestion = "FORNITORI"
                                    AnagraficaSoggettoOpposizioneFE = True
                                Case "TD21"
                                    SoggettoArchivioGestion = ""
                                    AnagraficaSoggettoOpposizioneFE = True
                            End Select
                        End If
                    End If
                End If

                ' Only when the header gives no destination code: a country code other than "IT"
                ' sets "XXXXXXX", unless the type switched the registry above. The same value
                ' later fills an empty VAT number with "99999999999".
                If Len(Codicedestinatario) = 0 Then
                    If Rs1.EOF = False Then
                        If IsDBNull(Rs1.Fields("SIGLAESTERO").Value) = False Then
                            If Len(Rs1.Fields("SIGLAESTERO").Value) > 0 Then

                                If Rs1.Fields("SIGLAESTERO").Value <> "IT" Then
                                    If AnagraficaSoggettoOpposizioneFE = False Then Codicedestinatario = "XXXXXXX"
                                End If
                            End If
                        End If
                    End If
                End If
                TestoControllo = "cess"
                Rs8 = New ADODB.Recordset
                RsRigoContratto = New ADODB.Recordset
                RsRigoConvenzione = New ADODB.Recordset
                RsRigoFattureCollegate = New ADODB.Recordset
                RsCessionario = New ADODB.Recordset
                RsCliente = New ADODB.Recordset
                ' When no local header exists yet, NTestataGenerali is still -1, so this finds no
                ' row and a new buyer row is added. Its NTESTATA is assigned after numbering.
                RsCessionario.Open("SELECT * FROM T_CESSIONARIO WHERE NTESTATA=" & NTestataGenerali & "", Base, 1, 3)

                If SoggettoArchivioGestion <> "" Then
                    ' With the registry set to "" (type TD21) this lookup is skipped.
                    ' PersonaFisica then stays False, so the company name is used for the buyer.
                    RsCliente.Open("SELECT * FROM " & SoggettoArchivioGestion & " WHERE CODICEAZ=" & CodiceAzG & " AND CODICEANA=" & Rs1.Fields("CODICEANA").Value & "", BaseMAG, 1, 1)
                    If RsCliente.EOF = False Then
                        If IsDBNull(RsCliente.Fields("PF").Value) = False Then PersonaFisica = RsCliente.Fields("PF").Value
                        If IsDBNull(RsCliente.Fields("nome").Value) = False Then Nome = RsCliente.Fields("nome").Value
                        If IsDBNull(RsCliente.Fields("Cognome").Value) = False Then Cognome = RsCliente.Fields("Cognome").Value
                        ' For customers, the destination code, foreign VAT code, its description
                        ' and the opposition flag are read only when the header gave no
                        ' destination code. A header carrying CODICEPA therefore leaves all four
                        ' at their defaults.
                        If SoggettoArchivioGestion = "CLIENTI" Then
                            If Len(Codicedestinatario) = 0 Then
                                If IsDBNull(RsCliente.Fields("CODICEPA").Value) = False Then Codicedestinatario = RsCliente.Fields("CODICEPA").Value
                                If IsDBNull(RsCliente.Fields("CODICEIVAES").Value) = False Then IVAPubblicaEstera = RsCliente.Fields("CODICEIVAES").Value
                                If IsDBNull(RsCliente.Fields("DESCIVAES").Value) = False Then CausaleAcquistiDA = RsCliente.Fields("DESCIVAES").Value
                                If IsDBNull(RsCliente.Fields("OPPOSIZIONE").Value) = False Then OpposizioneCliente = RsCliente.Fields("OPPOSIZIONE").Value
                            End If
                            ' Intent protocol and date are read whenever the customer has a
                            ' non-empty foreign VAT code, whatever the destination code. They are
                            ' used only on zero-rate N3.5 lines.
                            If IsDBNull(RsCliente.Fields("CODICEIVAES").Value) = False Then
                                If Len(RsCliente.Fields("CODICEIVAES").Value) > 0 Then
                                    If IsDBNull(RsCliente.Fields("PROTOCOLLOINTENTO").Value) = False Then ConvenzioneIntento = RsCliente.Fields("PROTOCOLLOINTENTO").Value
                                    If IsDBNull(RsCliente.Fields("DATARICINTENTO").Value) = False Then DataConvenzione = RsCliente.Fields("DATARICINTENTO").Value
                                End If
                            End If
                        End If
                        If Len(Pec) = 0 Then
                            If IsDBNull(RsCliente.Fields("PEC").Value) = False Then
                                Pec = RsCliente.Fields("PEC").Value
                            End If
                        End If
                    End If

                    RsCliente.Close()

                    RsCliente = Nothing
                End If

                ' NumeraTestata assigns a new local number only when no linked header was found.
                ' The result is returned even if later steps fail.
                If NTestataGenerali = -1 Then NTestataGenerali = NumeraTestata()
                ImportaDaJalvevioParcellazione = NTestataGenerali
                ImponibileCassaPrevidenza = 0

                'T_CESSIONARIO
                If RsCessionario.EOF = True Then
                    ' A new buyer row gets empty strings in its optional text columns. For an
                    ' existing row those columns keep their stored values, unless they are
                    ' reassigned below.
                    RsCessionario.AddNew()
                    RsCessionario.Fields("NOME").Value = ""
                    RsCessionario.Fields("COGNOME").Value = ""
                    RsCessionario.Fields("CODEORI").Value = ""
                    RsCessionario.Fields("TITOLOSE").Value = ""
                    RsCessionario.Fields("RAGIONESOCIALESE").Value = ""
                    RsCessionario.Fields("NOMESE").Value = ""
                    RsCessionario.Fields("COGNOMESE").Value = ""
                    RsCessionario.Fields("PARTITAIVASE").Value = ""
                    RsCessionario.Fields("CODICEFISCALESE").Value = ""
                    RsCessionario.Fields("NAZIONESE").Value = ""
                    RsCessionario.Fields("CODEORISE").Value = ""
                    RsCessionario.Fields("tiposogg").Value = ""
                End If
                RsCessionario.Fields("NTESTATA").Value = NTestataGenerali
                RsCessionario.Fields("CODICEAZ").Value = CodAnaAzienda
                RsCessionario.Fields("PROGRESSIVOINVIO").Value = 0
                RsCessionario.Fields("INVIATO").Value = False
                RsCessionario.Fields("TITOLO").Value = Rs1.Fields("TITOLO").Value
                ' Name fields are cleared first, then refilled. A company name is cut to the
                ' column's DefinedSize (a 100-character name in an 80 column keeps 80), while a
                ' natural person gets name and surname from the registry.
                RsCessionario.Fields("NOME").Value = ""
                RsCessionario.Fields("COGNOME").Value = ""
                RsCessionario.Fields("RAGIONESOCIALE").Value = ""
                If PersonaFisica = False Then
                    RsCessionario.Fields("RAGIONESOCIALE").Value = Mid(Rs1.Fields("RAGIONESOCIALE").Value, 1, RsCessionario.Fields("RAGIONESOCIALE").DefinedSize)
                Else
                    RsCessionario.Fields("NOME").Value = Nome
                    RsCessionario.Fields("COGNOME").Value = Cognome
                End If
                RsCessionario.Fields("PARTITAIVA").Value = Trim(Rs1.Fields("PARTITAIVA").Value)
                If Codicedestinatario = "XXXXXXX" Then
                    If Len(RsCessionario.Fields("PARTITAIVA").Value) = 0 Then RsCessionario.Fields("PARTITAIVA").Value = "99999999999"
                End If
                RsCessionario.Fields("CODICEFISCALE").Value = Trim(Rs1.Fields("CODICEFISCALE").Value)
                RsCessionario.Fields("CODEORI").Value = ""
                RsCessionario.Fields("INDIRIZZO").Value = Rs1.Fields("INDIRIZZO").Value
                RsCessionario.Fields("NUMEROCIVICO").Value = Rs1.Fields("NUMEROCIVICO").Value
                RsCessionario.Fields("COMUNE").Value = Rs1.Fields("COMUNE").Value
                RsCessionario.Fields("CAP").Value = Rs1.Fields("CAP").Value
                RsCessionario.Fields("PROVINCIA").Value = Rs1.Fields("PROVINCIA").Value
                ' Country defaults to "IT" and is replaced only by a non-empty SIGLAESTERO.
                RsCessionario.Fields("NAZIONE").Value = "IT"
                If IsDBNull(Rs1.Fields("SIGLAESTERO").Value) = False Then
                    If Len(Rs1.Fields("SIGLAESTERO").Value) > 0 Then RsCessionario.Fields("NAZIONE").Value = Rs1.Fields("SIGLAESTERO").Value
                End If
                RsCessionario.Fields("CODICEDESTINATARIOPA").Value = Codicedestinatario
                RsCessionario.Fields("PEC").Value = Pec
                ' Both branches give the same result: whenever the destination code is empty, the
                ' stored code becomes "0000000", with or without PEC. The PEC column still keeps
                ' whatever address was found.
                If Len(Pec) > 0 And Len(Codicedestinatario) = 0 Then
                    RsCessionario.Fields("CODICEDESTINATARIOPA").Value = "0000000"
                ElseIf Len(Pec) = 0 And Len(Codicedestinatario) = 0 Then
                    RsCessionario.Fields("CODICEDESTINATARIOPA").Value = "0000000"
                End If
                RsCessionario.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""
                If IsDBNull(Rs1.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) = False Then RsCessionario.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = Rs1.Fields("RIFERIMENTOAMMINISTRAZIONE").Value
                ' The buyer row is saved and released before the general data is built, so only
                ' NTestataGenerali carries forward.
                RsCessionario.Update()
                RsCessionario.Close()
                RsCessionario = Nothing

                If IsDBNull(Rs1.Fields("ESIGIBILITA").Value) = False Then EsigibilitàIVA = Rs1.Fields("ESIGIBILITA").Value

                Dim RsAziende As New ADODB.Recordset
                Dim Causale As String = ""
                Rs9 = New ADODB.Recordset
                ' The company's CausaleFE from the source AZIENDE row becomes the header's
                ' CAUSALE. It is empty when the row or value is missing.
                RsAziende.Open("SELECT * FROM AZIENDE WHERE CodiceAna=" & CodiceAzG & "", BaseMAG, 1, 1)
                If RsAziende.EOF = False Then
                    If IsDBNull(RsAziende.Fields("CausaleFE").Value) = False Then Causale = RsAziende.Fields("CausaleFE").Value
                End If
                RsAziende.Close()
                RsAziende = Nothing

                TestoControllo = "T_DatiGenerali"

                ' The discount tables for this local header are emptied before the lines are
                ' rebuilt, so discounts from a previous import cannot survive.
                Base.Execute(ConvSQL("DELETE * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NTestataGenerali & " AND CODICEAZ='" & CodAnaAzienda & "'", True, False))
                Base.Execute(ConvSQL("DELETE * FROM R_SCONTI WHERE NTESTATA=" & NTestataGenerali & " AND CODICEAZ='" & CodAnaAzienda & "'", True, False))
                'Cancello sempre lo riaggiungo
                RsGenerali = New ADODB.Recordset
                ' A new header gets empty defaults and LETTO True. A reused header keeps its other
                ' columns and has only the fields below reassigned.
                RsGenerali.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATA=" & NTestataGenerali & " AND CodiceAz='" & CodAnaAzienda & "'", Base, 1, 3)
                If RsGenerali.EOF = True Then
                    RsGenerali.AddNew()
                    RsGenerali.Fields("FORZATURATOTDOC").Value = 0
                    RsGenerali.Fields("NTESTATA").Value = NTestataGenerali
                    RsGenerali.Fields("CODICEAZ").Value = CodAnaAzienda
                    RsGenerali.Fields("PROGRESSIVOINVIO").Value = 0
                    RsGenerali.Fields("TIPORITENUTA").Value = ""
                    RsGenerali.Fields("IMPORTORITENUTA").Value = ""
                    RsGenerali.Fields("ALIQUOTARITENUTA").Value = ""
                    RsGenerali.Fields("CAUSALEPAGAMENTO").Value = ""
                    RsGenerali.Fields("NUMEROBOLLO").Value = ""
                    RsGenerali.Fields("ARROTONDAMENTO").Value = ""
                    RsGenerali.Fields("CAUSALE").Value = ""
                    RsGenerali.Fields("CAUSALE1").Value = ""
                    RsGenerali.Fields("CAUSALE2").Value = ""
                    RsGenerali.Fields("CAUSALE3").Value = ""
                    RsGenerali.Fields("CAUSALE4").Value = ""
                    RsGenerali.Fields("CAUSALE5").Value = ""
                    RsGenerali.Fields("CAUSALE6").Value = ""
                    RsGenerali.Fields("CAUSALE7").Value = ""
                    RsGenerali.Fields("CAUSALE8").Value = ""
                    RsGenerali.Fields("CAUSALE9").Value = ""
                    RsGenerali.Fields("ART73").Value = ""
                    RsGenerali.Fields("NUMEROFATTURAPRINCIPALE").Value = ""
                    RsGenerali.Fields("DATAFATTURAPRINCIPALE").Value = ""
                    RsGenerali.Fields("NORMADIRIFERIMENTO").Value = ""
                    RsGenerali.Fields("RIFERIMENTOFASE1").Value = ""
                    RsGenerali.Fields("RIFERIMENTOFASE2").Value = ""
                    RsGenerali.Fields("RIFERIMENTOFASE3").Value = ""
                    RsGenerali.Fields("RIFERIMENTOFASE4").Value = ""
                    RsGenerali.Fields("RIFERIMENTOFASE5").Value = ""
                    RsGenerali.Fields("RIFERIMENTOFASE6").Value = ""
                    RsGenerali.Fields("VEICOLODATA").Value = ""
                    RsGenerali.Fields("VEICOLOTOTALEPERCORSO").Value = ""
                    RsGenerali.Fields("LETTO").Value = True
                End If
                RsGenerali.Fields("CAUSALE").Value = Causale
                RsGenerali.Fields("TIPOAV").Value = "V"

                ' TIPODOC "2" in the source gives "TD04". Any other value takes
                ' DescrizioneTipoDocAzienda ("TD01" or "TD06"). A non-empty TIPODOCFE then
                ' overrides either choice.
                If Rs1.Fields("TIPODOC").Value = "2" Then
                    RsGenerali.Fields("TIPODOC").Value = "TD04"
                Else
                    RsGenerali.Fields("TIPODOC").Value = DescrizioneTipoDocAzienda()
                End If
                If IsDBNull(Rs1.Fields("TIPODOCFE").Value) = False Then
                    If Len(Rs1.Fields("TIPODOCFE").Value) > 0 Then
                        RsGenerali.Fields("TIPODOC").Value = Rs1.Fields("TIPODOCFE").Value
                    End If
                End If
                RsGenerali.Fields("IMPORTOBOLLO").Value = ""
                RsGenerali.Fields("NUMEROBOLLO").Value = ""
                ' The stamp amount and fixed reference text are written only when BOLLO is above
                ' 0. Otherwise both are cleared so a reused header loses any old stamp.
                If IsDBNull(Rs1.Fields("BOLLO").Value) = False Then
                    If Rs1.Fields("BOLLO").Value > 0 Then
                        RsGenerali.Fields("IMPORTOBOLLO").Value = Rs1.Fields("BOLLO").Value
                        RsGenerali.Fields("NUMEROBOLLO").Value = "DM-17-GIU-2014"
                    End If
                End If
                RsGenerali.Fields("DIVISA").Value = "EUR"
                ' DATA takes the raw source value, DATAREALE its CDate conversion, and
                ' DATARICEZIONE copies DATAREALE.
                RsGenerali.Fields("DATA").Value = Rs1.Fields("DATAFATTURA").Value
                RsGenerali.Fields("DATAREALE").Value = CDate(Rs1.Fields("DATAFATTURA").Value)
                RsGenerali.Fields("DATARICEZIONE").Value = RsGenerali.Fields("DATAREALE").Value
                RsGenerali.Fields("NUMERO").Value = Rs1.Fields("NUMEROFATTURA").Value & SiglaSezionale
                RsGenerali.Fields("IMPORTOTOTALEDOCUMENTO").Value = Rs1.Fields("TOTALEDOCUMENTO").Value
                RsGenerali.Fields("ERRORI").Value = 0
                ' Withholding fields are written only for a nonzero IMPRITENUTA. On a reused
                ' header with zero withholding, the values stored by an earlier import stay as
                ' they were.
                If Rs1.Fields("IMPRITENUTA").Value <> 0 Then
                    RsGenerali.Fields("TIPORITENUTA").Value = RitenutaGestionale
                    RsGenerali.Fields("IMPORTORITENUTA").Value = Rs1.Fields("IMPRITENUTA").Value
                    RsGenerali.Fields("ALIQUOTARITENUTA").Value = Rs1.Fields("PERCRITACCONTO").Value
                    RsGenerali.Fields("CAUSALEPAGAMENTO").Value = "A"
                End If
                ' This link to the source document is what the lookups in this class search by.
                RsGenerali.Fields("NTESTATAABACO").Value = NTestataJalvevio
                RsGenerali.Fields("ANNOABACO").Value = ""
                RsGenerali.Update()
                RsGenerali.Close()
                RsGenerali = Nothing


                'C.P.
                If Len(CausaleCassaprev) > 0 Then
                    ' Runs only for companies with a fund type. An existing fund row for the
                    ' header is reused; otherwise one is added with NRIGO 1. IMPONIBILECASSA is
                    ' set to "0" here and filled after the line loop with the sum of the flagged
                    ' lines.
                    RsGenerali = New ADODB.Recordset
                    RsGenerali.Open("SELECT * FROM R_Cassa_previdenziale WHERE NTESTATA=" & NTestataGenerali & " AND CodiceAz='" & CodAnaAzienda & "'", Base, 1, 3)


                    If RsGenerali.EOF = True Then
                        ImponibileCassaPrevidenza = 0
                        RsGenerali.AddNew()
                        RsGenerali.Fields("NTESTATA").Value = NTestataGenerali
                        RsGenerali.Fields("CODICEAZ").Value = CodAnaAzienda
                        RsGenerali.Fields("NRIGO").Value = 1
                        RsGenerali.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""
                    End If
                    RsGenerali.Fields("TIPOCASSA").Value = CausaleCassaprev
                    RsGenerali.Fields("ALIQUOTA").Value = Rs1.Fields("PERCPREVIDENZA").Value
                    RsGenerali.Fields("IMPORTOCASSA").Value = Rs1.Fields("TOTPREVIDENZA").Value
                    RsGenerali.Fields("IMPONIBILECASSA").Value = "0"
                    ' Rate and nature both come from the fund's source VAT code. An unknown code
                    ' gives empty strings.
                    RsGenerali.Fields("ALIQUOTAIVA").Value = AliquotaCassaPacellazione(Rs1.Fields("CODICEIVAPREVIDENZA").Value)

                    ' RITENUTA is True only when the company's AZIENDE row has TIPODOCP 1 and a
                    ' positive PERCCASSAPREVIDENZA.
                    RsGenerali.Fields("RITENUTA").Value = TipoCalcoloRitenutaConPrevidenza()
                    RsGenerali.Fields("NATURA").Value = TrovaNatura(Rs1.Fields("CODICEIVAPREVIDENZA").Value)
                    RsGenerali.Update()
                    RsGenerali.Close()
                    RsGenerali = Nothing
                End If
                ' All goods lines of the header are removed before the rebuild. Base is closed and
                ' reopened after this delete, as after the other bulk deletes in this method,
                ' before new recordsets are opened on it.
                Base.Execute(ConvSQL("DELETE * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestataGenerali & " AND CODICEAZ='" & CodAnaAzienda & "'", True, False))


                Base.Close()
                Base.Open()
                ' NLinea numbers only the lines actually written. Blank lines and the
                ' split-payment marker line do not advance it.
                NLinea = 1

                Dim NatureFissaImportoZero As Boolean = False
                Dim RigoPrinciapleeBen As Integer = 0

                ' Each source line with a non-blank description produces one R_DATIBENISERVIZI
                ' row. The exact split-payment text is the exception: it only raises
                ' ScissionePagamenti, which adds the header text later.
                Do Until Rs4.EOF

                    If Len(Trim(Rs4.Fields("DescrizioneArt").Value)) > 0 Then

                        If Rs4.Fields("DescrizioneArt").Value = "Scissione dei pagamenti art. 17ter DPR 633/72" Then
                            ScissionePagamenti = True
                        Else


                            rs9 = New ADODB.Recordset

                            ' All existing lines of the header are opened only to append one. The
                            ' saved row's NRIGO is read back after Update and links the side rows
                            ' below through NRIGOPRINCIPALE.
                            Rs9.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestataGenerali & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)

                            Rs9.AddNew()
                            Rs9.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""
                            Rs9.Fields("RITENUTA").Value = ""
                            Rs9.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""
                            Rs9.Fields("DATAINIZIOPERIODO").Value = ""
                            Rs9.Fields("DATAFINEPERIODO").Value = ""
                            Rs9.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""
                            Rs9.Fields("NTESTATA").Value = NTestataGenerali
                            Rs9.Fields("codiceaz").Value = CodAnaAzienda
                            Rs9.Fields("NUMEROLINEA").Value = NLinea
                            ' The description is cut to the column's DefinedSize and passed
                            ' through ControlloCaratteri.
                            Rs9.Fields("DESCRIZIONE").Value = ControlloCaratteri(Mid(Rs4.Fields("DescrizioneArt").Value, 1, Rs9.Fields("DESCRIZIONE").DefinedSize), False)
                            Rs9.Fields("PREZZOUNITARIO").Value = Rs4.Fields("Prezzo").Value
                            Rs9.Fields("PREZZOTOTALE").Value = Rs4.Fields("ImportoNetto").Value
                            Rs9.Fields("ALIQUOTAIVA").Value = Rs4.Fields("Aliquota").Value
                            If Rs1.Fields("IMPRITENUTA").Value <> 0 Then Rs9.Fields("RITENUTA").Value = "SI"
                            ' Nature comes from the source VAT code. Codes "CMV", "CMX" and "FOR"
                            ' set flags that add fixed legal texts to CAUSALE4, CAUSALE5/6 and
                            ' CAUSALE3. A code equal to the customer's foreign VAT code sets
                            ' CausaleAcquistiComplessivo, which copies its description into
                            ' CAUSALE7/8.
                            Rs9.Fields("NATURA").Value = TrovaNatura(Rs4.Fields("CodiceIVA").Value)
                            If Rs4.Fields("CodiceIVA").Value = "CMV" Then
                                CausaleVendite = True
                            End If
                            If Rs4.Fields("CodiceIVA").Value = "CMX" Then CausaleVenditeComplessivo = True
                            If Rs4.Fields("CodiceIVA").Value = "FOR" Then CausaleAcquisti = True

                            If Len(IVAPubblicaEstera) > 0 Then
                                If IVAPubblicaEstera = Rs4.Fields("CodiceIVA").Value Then
                                    CausaleAcquistiComplessivo = True
                                End If
                            End If
                            ' Quantity is handled as text and cut to the column size with Mid.
                            Rs9.Fields("QTA").Value = Mid(Rs4.Fields("qta").Value, 1, Rs9.Fields("qta").DefinedSize)
                            Rs9.Fields("UM").Value = Rs4.Fields("um").Value
                            ' A zero rate with no nature defaults to "N2.2".
                            If Rs9.Fields("ALIQUOTAIVA").Value = 0 Then
                                If Len(Rs9.Fields("NATURA").Value) = 0 Then
                                    Rs9.Fields("NATURA").Value = "N2.2"
                                End If
                            End If

                            ' Net amounts of lines flagged PREVIDENZA are summed into the fund
                            ' taxable amount: flagged lines of 1000 and 500 give 1500, written to
                            ' the fund rows after the loop.
                            If Rs4.Fields("PREVIDENZA").Value = True Then ImponibileCassaPrevidenza = ImponibileCassaPrevidenza + CDec(Rs4.Fields("ImportoNetto").Value)

                            If Rs9.Fields("ALIQUOTAIVA").Value = 0 Then
                                If Rs9.Fields("NATURA").Value = "N2.2" Then
                                    NatureFissaImportoZero = True
                                End If
                            End If
                            Rs9.Update()

                            ' Reset for each line. It is True only for a zero rate with nature
                            ' "N3.5", and together with an intent protocol it adds an INTENTO row
                            ' for this line.
                            BoolNaturaImporto0 = False
                            If Rs9.Fields("ALIQUOTAIVA").Value = 0 Then
                                If Rs9.Fields("NATURA").Value = "N3.5" Then
                                    BoolNaturaImporto0 = True
                                End If
                            End If

                            NRigoBA = Rs9.Fields("NRIGO").Value


                            Rs9.Close()
                            Rs9 = Nothing
                            ' An article code adds or updates one CODICE row keyed by the line's
                            ' NRIGOPRINCIPALE. NRIGO takes the current counter.
                            If IsDBNull(Rs4.Fields("CODICEART").Value) = False Then
                                If Len(Rs4.Fields("CODICEART").Value) > 0 Then
                                    rs9 = New ADODB.Recordset
                                    Rs9.Open("SELECT * FROM R_Articolifornitore WHERE NTESTATA=" & NTestataGenerali & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoBA & "", Base, 1, 3)
                                    If Rs9.EOF = True Then
                                        Rs9.AddNew()
                                        Rs9.Fields("CODICEAZ").Value = CodAnaAzienda
                                        Rs9.Fields("NTESTATA").Value = NTestataGenerali
                                        Rs9.Fields("NRIGOPRINCIPALE").Value = NRigoBA
                                    End If
                                    Rs9.Fields("NRIGO").Value = NRigo
                                    Rs9.Fields("CODICETIPO").Value = "CODICE"
                                    Rs9.Fields("CODICEVALORE").Value = Rs4.Fields("CODICEART").Value
                                    Rs9.Update()
                                    Rs9.Close()
                                    Rs9 = Nothing
                                End If
                            End If
                            ' A nonzero discount percentage adds or updates one SC row for the
                            ' line. IMPORTOSCONTO comes from ConvertiScontoAPrezzoUnitario with
                            ' the unit price and the percentage.
                            If Rs4.Fields("PSc").Value <> 0 Then
                                Rs9 = New ADODB.Recordset
                                Rs9.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NTestataGenerali & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoBA & "", Base, 1, 3)
                                If Rs9.EOF = True Then
                                    Rs9.AddNew()
                                End If
                                Rs9.Fields("CODICEAZ").Value = CodAnaAzienda
                                Rs9.Fields("NTESTATA").Value = NTestataGenerali
                                Rs9.Fields("NRIGOPRINCIPALE").Value = NRigoBA
                                Rs9.Fields("NRIGO").Value = NRigo
                                Rs9.Fields("TIPOSCONTO").Value = "SC"
                                Rs9.Fields("PERCENTUALESCONTO").Value = Rs4.Fields("PSc").Value
                                Rs9.Fields("IMPORTOSCONTO").Value = ConvertiScontoAPrezzoUnitario(Rs4.Fields("Prezzo").Value, Rs4.Fields("PSc").Value)
                                Rs9.Update()
                                Rs9.Close()
                                Rs9 = Nothing
                            End If

                            ' With a counter of 0 on the first line, the code, discount and intent
                            ' rows all get NRIGO 0. The counter then reaches 2, so the next line's
                            ' side rows use 2.
                            If Len(ConvenzioneIntento) > 0 And BoolNaturaImporto0 = True Then
                                Rs9 = New ADODB.Recordset

                                Rs9.Open("SELECT * FROM R_altriDatiGestionali WHERE NTESTATA=" & NTestataGenerali & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoBA & "", Base, 1, 3)
                                Rs9.AddNew()
                                Rs9.Fields("CODICEAZ").Value = CodAnaAzienda
                                Rs9.Fields("NTESTATA").Value = NTestataGenerali
                                Rs9.Fields("NRIGOPRINCIPALE").Value = NRigoBA
                                Rs9.Fields("NRIGO").Value = NRigo
                                Rs9.Fields("TIPODATO").Value = "INTENTO"
                                Rs9.Fields("RIFERIMENTOTESTO").Value = ConvenzioneIntento
                                Rs9.Fields("RIFERIMENTONUMERO").Value = ""
                                Rs9.Fields("RIFERIMENTODATA").Value = DataConvenzione
                                Rs9.Update()
                                Rs9.Close()
                                Rs9 = Nothing
                                NRigo = NRigo + 1
                            End If
                            NRigo = NRigo + 1

                            NLinea = NLinea + 1
                        End If
                    End If
                    Rs4.MoveNext()
                Loop



                ' Every fund row of the header receives the summed taxable amount. With no fund
                ' row the loop does nothing.
                RsGenerali = New ADODB.Recordset
                RsGenerali.Open("SELECT * FROM R_Cassa_previdenziale WHERE NTESTATA=" & NTestataGenerali & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)

                Do Until RsGenerali.EOF
                    RsGenerali.Fields("IMPONIBILECASSA").Value = ImponibileCassaPrevidenza
                    RsGenerali.Update()
                    RsGenerali.MoveNext()
                Loop
                RsGenerali.Close()
                RsGenerali = Nothing


                'T_DATIGENERALI


                RsGenerali = New ADODB.Recordset
                ' Only CAUSALE2 to CAUSALE9 are cleared and refilled; CAUSALE and CAUSALE1 keep
                ' the values set earlier. Later assignments win. CAUSALE3 can be overwritten by
                ' the opposition text, and CAUSALE4 by the split-payment or opposition text.
                RsGenerali.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATA=" & NTestataGenerali & " AND CodiceAz='" & CodAnaAzienda & "'", Base, 1, 3)
                If RsGenerali.EOF = False Then
                    RsGenerali.Fields("CAUSALE2").Value = ""
                    RsGenerali.Fields("CAUSALE3").Value = ""
                    RsGenerali.Fields("CAUSALE4").Value = ""
                    RsGenerali.Fields("CAUSALE5").Value = ""
                    RsGenerali.Fields("CAUSALE6").Value = ""
                    RsGenerali.Fields("CAUSALE7").Value = ""
                    RsGenerali.Fields("CAUSALE8").Value = ""
                    RsGenerali.Fields("CAUSALE9").Value = ""
                    If CausaleVendite = True Then
                        ' Text is filtered by ControlloCaratteri and then cut to 200 characters;
                        ' CAUSALE5 on the next branch allows 255 and CAUSALE6 is not cut.
                        RsGenerali.Fields("CAUSALE4").Value = Mid(ControlloCaratteri("Operazione effettuata ai sensi dell articolo 1, comma 100, della legge finanziaria per il 2008", False), 1, 200)
                    End If
                    If CausaleVenditeComplessivo = True Then
                        RsGenerali.Fields("CAUSALE5").Value = Mid(ControlloCaratteri("Prestazione svolta in regime fiscale di vantaggio ex art.1, commi 96-117, legge 244/2007, come modificata da articolo 27, Dl 98/2011 e pertanto non soggetta a Iva ne a ritenuta ai sensi", False), 1, 255)
                        RsGenerali.Fields("CAUSALE6").Value = ControlloCaratteri("del provvedimento del direttore dell Agenzia delle Entrate n.185820", False)
                    End If
                    If CausaleAcquisti = True Then
                        RsGenerali.Fields("CAUSALE3").Value = Mid(ControlloCaratteri("Operazione effettuata ai sensi dell’art. 1, commi da 54 a 89 della Legge n. 190/2014, così come modificato dalla Legge numero 208/2015 e dalla Legge 145/2018. – Regime forfetario", False), 1, 200)
                    End If
                    If CausaleAcquistiComplessivo = True Then
                        ' The customer's foreign VAT description is split: characters 1 to 200 go
                        ' to CAUSALE7, 201 to 400 (trimmed) to CAUSALE8. A 250-character text
                        ' gives 200 and 50.
                        CausaleAcquistiDA = ControlloCaratteri(CausaleAcquistiDA, False)

                        If Len(Trim(CausaleAcquistiDA)) > 0 Then
                            RsGenerali.Fields("CAUSALE7").Value = Mid(ControlloCaratteri(CausaleAcquistiDA, False), 1, 200)
                            RsGenerali.Fields("CAUSALE8").Value = ""
                            If Len(CausaleAcquistiDA) > 200 Then
                                RsGenerali.Fields("CAUSALE8").Value = Trim(ControlloCaratteri(Mid(CausaleAcquistiDA, 201, 200), False))
                            End If
                        End If
                    End If

                    ' The source note fills CAUSALE9, cut to 200 characters, when it holds any
                    ' non-blank text.
                    If IsDBNull(Rs1.Fields("NOTE1").Value) = False Then
                        If Len(Trim(Rs1.Fields("NOTE1").Value)) > 0 Then
                            RsGenerali.Fields("CAUSALE9").Value = Mid(ControlloCaratteri(Rs1.Fields("NOTE1").Value, False), 1, 200)
                        End If
                    End If

                    ' CAUSALE2 was cleared above, so the split-payment text goes there.
                    If ScissionePagamenti = True Then
                        If Len(RsGenerali.Fields("CAUSALE2").Value) = 0 Then
                            RsGenerali.Fields("CAUSALE2").Value = "Scissione dei pagamenti art. 17ter DPR 633/72"
                        ElseIf Len(RsGenerali.Fields("CAUSALE4").Value) = 0 Then
                            RsGenerali.Fields("CAUSALE4").Value = "Scissione dei pagamenti art. 17ter DPR 633/72"
                        End If
                    End If
                    ' The opposition texts replace whatever CAUSALE3 and CAUSALE4 held.
                    If OpposizioneCliente = True Then
                        RsGenerali.Fields("CAUSALE3").Value = ControlloCaratteri("FATTURA NON TRASMESSA AL SISTEMA TESSERA SANITARIA AI FINI DELLA PREDISPOSIZIONE DEL 730 PRECOMPILATO, PER OPPOSIZIONE DELL’ASSISTITO", False)
                        RsGenerali.Fields("CAUSALE4").Value = ControlloCaratteri("AI SENSI DELL’ART. 3 D.M. 31/07/2015 E DELL’ART. 7 D.LGS. N.196/2003 E SS.MM.II.", False)
                    End If
                    RsGenerali.Update()
                End If
                RsGenerali.Close()
                RsGenerali = Nothing

                TestoControllo = "RIEPILOGO"

                'R_DATIRIEPILOGO
                Base.Execute(ConvSQL("DELETE * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & NTestataGenerali & " AND CODICEAZ='" & CodAnaAzienda & "'", True, False))
                Base.Close()
                Base.Open()
                NRigo = 1
                RsGenerali = New ADODB.Recordset

                RsGenerali.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & NTestataGenerali & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)
                If IsDBNull(Rs1.Fields("CodIVA1").Value) = False Then

                    If Len(Rs1.Fields("CodIVA1").Value) > 0 Then
                        RsGenerali.AddNew()
                        RsGenerali.Fields("NTESTATA").Value = NTestataGenerali
                        RsGenerali.Fields("CODICEAZ").Value = CodAnaAzienda
                        RsGenerali.Fields("NRIGO").Value = NRigo
                        RsGenerali.Fields("ALIQUOTAIVA").Value = Rs1.Fields("ALIQUOTA1").Value
                        RsGenerali.Fields("NATURA").Value = TrovaNatura(Rs1.Fields("CodIVA1").Value)
                        RsGenerali.Fields("SPESEACCESSORIE").Value = "0"
                        RsGenerali.Fields("ARROTONDAMENTO").Value = "0"
                        RsGenerali.Fields("IMPONIBILEIMPORTO").Value = Rs1.Fields("IMPONIBILE1").Value
                        RsGenerali.Fields("IMPOSTA").Value = Rs1.Fields("IMPOSTA1").Value
                        RsGenerali.Fields("ESIGIBILITAIVA").Value = EsigibilitàIVA
                        ' The normative reference is the VAT code description, filled only when
                        ' that code has an explicit nature.
                        RsGenerali.Fields("RIFERIMENTONORMATIVO").Value = TrovaDescrizioneIVA(Rs1.Fields("CodIVA1").Value)

                        RsGenerali.Fields("FORZATURA").Value = False
                        RsGenerali.Update()
                        If RsGenerali.Fields("ALIQUOTAIVA").Value = 0 Then
                            If RsGenerali.Fields("NATURA").Value = "N2.2" Then
                                NatureFissaImportoZero = False
                            End If
                        End If
                        NRigo = NRigo + 1
                    End If
                End If
                ' Same handling as slot 1, using the slot-2 fields.
                If IsDBNull(Rs1.Fields("CodIVA2").Value) = False Then
                    If Len(Rs1.Fields("CodIVA2").Value) > 0 Then
                        RsGenerali.AddNew()
                        RsGenerali.Fields("NTESTATA").Value = NTestataGenerali
                        RsGenerali.Fields("CODICEAZ").Value = CodAnaAzienda
                        RsGenerali.Fields("NRIGO").Value = NRigo

                        RsGenerali.Fields("ALIQUOTAIVA").Value = Rs1.Fields("ALIQUOTA2").Value
                        RsGenerali.Fields("NATURA").Value = TrovaNatura(Rs1.Fields("CodIVA2").Value)

                        RsGenerali.Fields("SPESEACCESSORIE").Value = "0"
                        RsGenerali.Fields("ARROTONDAMENTO").Value = "0"
                        RsGenerali.Fields("IMPONIBILEIMPORTO").Value = Rs1.Fields("IMPONIBILE2").Value
                        RsGenerali.Fields("IMPOSTA").Value = Rs1.Fields("IMPOSTA2").Value
                        RsGenerali.Fields("ESIGIBILITAIVA").Value = EsigibilitàIVA

                        RsGenerali.Fields("RIFERIMENTONORMATIVO").Value = TrovaDescrizioneIVA(Rs1.Fields("CodIVA2").Value)

                        RsGenerali.Fields("FORZATURA").Value = False
                        RsGenerali.Update()
                        If RsGenerali.Fields("ALIQUOTAIVA").Value = 0 Then
                            If RsGenerali.Fields("NATURA").Value = "N2.2" Then
                                NatureFissaImportoZero = False
                            End If
                        End If
                        NRigo = NRigo + 1
                    End If
                End If
                ' Same handling as slot 1, using the slot-3 fields.
                If IsDBNull(Rs1.Fields("CodIVA3").Value) = False Then
                    If Len(Rs1.Fields("CodIVA3").Value) > 0 Then
                        RsGenerali.AddNew()
                        RsGenerali.Fields("NTESTATA").Value = NTestataGenerali
                        RsGenerali.Fields("CODICEAZ").Value = CodAnaAzienda
                        RsGenerali.Fields("NRIGO").Value = NRigo

                        RsGenerali.Fields("ALIQUOTAIVA").Value = Rs1.Fields("ALIQUOTA3").Value
                        RsGenerali.Fields("NATURA").Value = TrovaNatura(Rs1.Fields("CodIVA3").Value)

                        RsGenerali.Fields("SPESEACCESSORIE").Value = "0"
                        RsGenerali.Fields("ARROTONDAMENTO").Value = "0"
                        RsGenerali.Fields("IMPONIBILEIMPORTO").Value = Rs1.Fields("IMPONIBILE3").Value
                        RsGenerali.Fields("IMPOSTA").Value = Rs1.Fields("IMPOSTA3").Value
                        RsGenerali.Fields("ESIGIBILITAIVA").Value = EsigibilitàIVA

                        RsGenerali.Fields("RIFERIMENTONORMATIVO").Value = TrovaDescrizioneIVA(Rs1.Fields("CodIVA3").Value)

                        RsGenerali.Fields("FORZATURA").Value = False
                        RsGenerali.Update()
                        If RsGenerali.Fields("ALIQUOTAIVA").Value = 0 Then
                            If RsGenerali.Fields("NATURA").Value = "N2.2" Then
                                NatureFissaImportoZero = False
                            End If
                        End If
                        NRigo = NRigo + 1
                    End If
                End If
                ' Same handling as slot 1, using the slot-4 fields.
                If IsDBNull(Rs1.Fields("CodIVA4").Value) = False Then
                    If Len(Rs1.Fields("CodIVA4").Value) > 0 Then
                        RsGenerali.AddNew()
                        RsGenerali.Fields("NTESTATA").Value = NTestataGenerali
                        RsGenerali.Fields("CODICEAZ").Value = CodAnaAzienda
                        RsGenerali.Fields("NRIGO").Value = NRigo

                        RsGenerali.Fields("ALIQUOTAIVA").Value = Rs1.Fields("ALIQUOTA4").Value
                        RsGenerali.Fields("NATURA").Value = TrovaNatura(Rs1.Fields("CodIVA4").Value)

                        RsGenerali.Fields("SPESEACCESSORIE").Value = "0"
                        RsGenerali.Fields("ARROTONDAMENTO").Value = "0"
                        RsGenerali.Fields("IMPONIBILEIMPORTO").Value = Rs1.Fields("IMPONIBILE4").Value
                        RsGenerali.Fields("IMPOSTA").Value = Rs1.Fields("IMPOSTA4").Value
                        RsGenerali.Fields("ESIGIBILITAIVA").Value = EsigibilitàIVA

                        RsGenerali.Fields("RIFERIMENTONORMATIVO").Value = TrovaDescrizioneIVA(Rs1.Fields("CodIVA4").Value)

                        RsGenerali.Fields("FORZATURA").Value = False
                        RsGenerali.Update()
                        If RsGenerali.Fields("ALIQUOTAIVA").Value = 0 Then
                            If RsGenerali.Fields("NATURA").Value = "N2.2" Then
                                NatureFissaImportoZero = False
                            End If
                        End If
                        NRigo = NRigo + 1
                    End If
                End If
                ' Same handling as slot 1, using the slot-5 fields.
                If IsDBNull(Rs1.Fields("CodIVA5").Value) = False Then
                    If Len(Rs1.Fields("CodIVA5").Value) > 0 Then
                        RsGenerali.AddNew()
                        RsGenerali.Fields("NTESTATA").Value = NTestataGenerali
                        RsGenerali.Fields("CODICEAZ").Value = CodAnaAzienda
                        RsGenerali.Fields("NRIGO").Value = NRigo

                        RsGenerali.Fields("ALIQUOTAIVA").Value = Rs1.Fields("ALIQUOTA5").Value
                        RsGenerali.Fields("NATURA").Value = TrovaNatura(Rs1.Fields("CodIVA5").Value)

                        RsGenerali.Fields("SPESEACCESSORIE").Value = "0"
                        RsGenerali.Fields("ARROTONDAMENTO").Value = "0"
                        RsGenerali.Fields("IMPONIBILEIMPORTO").Value = Rs1.Fields("IMPONIBILE5").Value
                        RsGenerali.Fields("IMPOSTA").Value = Rs1.Fields("IMPOSTA5").Value
                        RsGenerali.Fields("ESIGIBILITAIVA").Value = EsigibilitàIVA

                        RsGenerali.Fields("RIFERIMENTONORMATIVO").Value = TrovaDescrizioneIVA(Rs1.Fields("CodIVA5").Value)

                        RsGenerali.Fields("FORZATURA").Value = False
                        RsGenerali.Update()
                        If RsGenerali.Fields("ALIQUOTAIVA").Value = 0 Then
                            If RsGenerali.Fields("NATURA").Value = "N2.2" Then
                                NatureFissaImportoZero = False
                            End If
                        End If
                        NRigo = NRigo + 1
                    End If
                End If
                ' The extra zero-amount N2.2 summary row is added only while the flag is still
                ' set. Any imported line with rate 0 and nature N2.2 sets it. A rate 0, N2.2
                ' entry in slots 1 to 5 clears it.
                If NatureFissaImportoZero = True Then
                    ' The extra summary row carries zero taxable and tax, no normative reference,
                    ' and the next free NRIGO.
                    RsGenerali.AddNew()
                    RsGenerali.Fields("NTESTATA").Value = NTestataGenerali
                    RsGenerali.Fields("CODICEAZ").Value = CodAnaAzienda
                    RsGenerali.Fields("NRIGO").Value = NRigo
                    RsGenerali.Fields("ALIQUOTAIVA").Value = 0
                    RsGenerali.Fields("NATURA").Value = "N2.2"

                    RsGenerali.Fields("SPESEACCESSORIE").Value = "0"
                    RsGenerali.Fields("ARROTONDAMENTO").Value = "0"
                    RsGenerali.Fields("IMPONIBILEIMPORTO").Value = "0"
                    RsGenerali.Fields("IMPOSTA").Value = "0"
                    RsGenerali.Fields("ESIGIBILITAIVA").Value = EsigibilitàIVA
                    RsGenerali.Fields("RIFERIMENTONORMATIVO").Value = ""
                    RsGenerali.Fields("FORZATURA").Value = False
                    RsGenerali.Update()
                    NRigo = NRigo + 1
                End If
                RsGenerali.Close()
                RsGenerali = Nothing


                TestoControllo = "PAGAMENTO"

                'INIZIO - PAGAMENTO PACELLAZIONE
                Base.Execute(ConvSQL("DELETE * FROM T_DatiPagamento WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestataGenerali & "", True, False))
                ' Payment rows are rebuilt: after the delete, each installment becomes one row
                ' with NRIGO 0, 1, 2 and so on. The lookup by NRIGO normally finds nothing, so
                ' blank defaults are seeded.
                Dim NrLinee As Integer = 0
                Do Until RsScadenza.EOF
                    RsGenerali = New ADODB.Recordset
                    RsGenerali.Open("SELECT * FROM T_DATIPAGAMENTO WHERE NTESTATA=" & NTestataGenerali & " AND CODICEAZ='" & CodAnaAzienda & "' AND NRIGO=" & NrLinee & "", Base, 1, 3)
                    If RsGenerali.EOF = True Then
                        RsGenerali.AddNew()
                        RsGenerali.Fields("BENEFICIARIO").Value = ""
                        RsGenerali.Fields("DATARIFPAGAMENTO").Value = ""
                        RsGenerali.Fields("CODUFFPOSTALE").Value = ""
                        RsGenerali.Fields("COGNOMEQ").Value = ""
                        RsGenerali.Fields("NOMEQ").Value = ""
                        RsGenerali.Fields("CFQ").Value = ""
                        RsGenerali.Fields("TITOLOQ").Value = ""
                        RsGenerali.Fields("ISTITUTOFINANZIARIO").Value = ""
                        RsGenerali.Fields("IBAN").Value = ""
                        RsGenerali.Fields("ABI").Value = ""
                        RsGenerali.Fields("CAB").Value = ""
                        RsGenerali.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value = ""
                        RsGenerali.Fields("DATADECORRENZAPENALE").Value = ""
                        RsGenerali.Fields("CODICEPAGAMENTO").Value = ""
                    End If

                    RsGenerali.Fields("CODICEAZ").Value = CodAnaAzienda
                    RsGenerali.Fields("NTESTATA").Value = NTestataGenerali
                    RsGenerali.Fields("NRIGO").Value = NrLinee

                    CondizioniPA = ""
                    ModalitaPA = ""

                    ' The installment's payment code is looked up in CodiciPagamento for this
                    ' company. Missing codes leave conditions and method empty.
                    If Len(RsScadenza.Fields("CODICE").Value) > 0 Then
                        rs9 = New ADODB.Recordset

                        rs9.Open("SELECT * FROM CodiciPagamento WHERE Codice='" & RsScadenza.Fields("CODICE").Value & "' AND CodiceAz=" & CodiceAzG & "", BaseMAG, 1, 1)
                        If rs9.EOF = False Then
                            If IsDBNull(rs9.Fields("CONDIZIONIPA").Value) = False Then CondizioniPA = rs9.Fields("CONDIZIONIPA").Value
                            If IsDBNull(rs9.Fields("MODALITAPA").Value) = False Then ModalitaPA = rs9.Fields("MODALITAPA").Value
                        End If
                        rs9.Close()
                        rs9 = Nothing
                    End If
                    If Len(CondizioniPA) > 0 Then
                        ' Only the text before the first space is kept: "TP02 pagamento completo"
                        ' gives "TP02". Text without spaces is kept whole.
                        x = InStr(1, CondizioniPA, " ")
                        If x > 0 Then
                            CondizioniPA = Trim(Mid(CondizioniPA, 1, x))
                        End If
                    End If
                    If Len(ModalitaPA) > 0 Then
                        x = InStr(1, ModalitaPA, " ")
                        If x > 0 Then
                            ModalitaPA = Trim(Mid(ModalitaPA, 1, x))
                        End If
                    End If
                    RsGenerali.Fields("CONDIZIONIPAGAMENTO").Value = CondizioniPA
                    RsGenerali.Fields("MODALITAPAGAMENTO").Value = ModalitaPA
                    RsGenerali.Fields("GGTERMINIPAG").Value = 0
                    ' Due date and amount come from the installment. The payment term in days is
                    ' always 0.
                    RsGenerali.Fields("DATASCADPAGAMENTO").Value = RsScadenza.Fields("DATASCAD").Value
                    RsGenerali.Fields("IMPORTOPAG").Value = RsScadenza.Fields("IMPORTO").Value


                    rs9 = New ADODB.Recordset
                    'Non sapendo quale banca, prendo la prima
                    rs9.Open("SELECT * FROM TESTATEDOCBANCA WHERE NTESTATA=" & Rs1.Fields("NTESTATA").Value & " AND TIPODOC='" & Rs1.Fields("TIPODOC").Value & "' AND CODICEAZ=" & CodiceAzG & "", BaseMAG, 1, 1)

                    If rs9.EOF = False Then
                        ' Bank name is DESCABI and DESCCAB joined with a space and trimmed. It and
                        ' the other bank values are cut to each column's DefinedSize.
                        RsGenerali.Fields("ISTITUTOFINANZIARIO").Value = Mid(Trim(rs9.Fields("DESCABI").Value & " " & rs9.Fields("DESCCAB").Value), 1, RsGenerali.Fields("ISTITUTOFINANZIARIO").DefinedSize)
                        RsGenerali.Fields("IBAN").Value = Mid(rs9.Fields("IBANAZIENDA").Value, 1, RsGenerali.Fields("IBAN").DefinedSize)
                        RsGenerali.Fields("ABI").Value = Mid(rs9.Fields("ABI").Value, 1, RsGenerali.Fields("ABI").DefinedSize)
                        RsGenerali.Fields("CAB").Value = Mid(rs9.Fields("CAB").Value, 1, RsGenerali.Fields("CAB").DefinedSize)
                    End If
                    rs9.Close()
                    rs9 = Nothing
                    ' BIC is cleared and then looked up in FilialiBanche by the ABI and CAB just
                    ' written. When no bank row was found those are empty.
                    RsGenerali.Fields("BIC").Value = ""
                    rs9 = New ADODB.Recordset
                    rs9.Open("SELECT * FROM FilialiBanche WHERE ABI = '" & RsGenerali.Fields("ABI").Value & "' AND CAB = '" & RsGenerali.Fields("CAB").Value & "'", BaseMAG, 1, 1)
                    If rs9.EOF = False Then
                        If IsDBNull(rs9.Fields("BIC").Value) = False Then RsGenerali.Fields("BIC").Value = Mid(rs9.Fields("BIC").Value, 1, RsGenerali.Fields("BIC").DefinedSize)
                    End If
                    rs9.Close()
                    rs9 = Nothing
                    ' Early-payment discount and penalty are always 0.
                    RsGenerali.Fields("SCONTOPAGAMENTOANTICIPATO").Value = 0
                    RsGenerali.Fields("PENALITA").Value = 0
                    RsGenerali.Update()
                    RsGenerali.Close()
                    RsGenerali = Nothing
                    NrLinee = NrLinee + 1

                    RsScadenza.MoveNext()
                Loop

                RsScadenza.Close()
                RsScadenza = Nothing
                'FINE - PAGAMENTO PACELLAZIONE


                TestoControllo = "ALLEGATI"

                ' Attachment rows are deleted by NTESTATA alone, without a company filter. A
                ' source file that does not exist leaves the document with no attachment.
                Base.Execute(ConvSQL("DELETE * FROM ALLEGATIDOC WHERE NTESTATA=" & NTestataGenerali & "", True, False))
                Base.Close()
                Base.Open()
                If Len(NomeFileAllegato) > 0 Then
                    If File.Exists(NomeFileAllegato) Then
                        Dim NomeFile As String
                        NomeFile = Path.GetFileName(NomeFileAllegato)
                        ' A same-named file in the attachment folder is deleted and replaced, so
                        ' the copy always reflects the current source file.
                        If File.Exists(PathAllegati & "\" & NomeFile) Then
                            Kill(PathAllegati & "\" & NomeFile)
                        End If
                        File.Copy(NomeFileAllegato, PathAllegati & "\" & NomeFile)
                        Base.Execute(ConvSQL("DELETE * FROM ALLEGATIDOC WHERE NTESTATA=" & NTestataGenerali & "", True, False))
                        Base.Close()
                        Base.Open()
                        Rs7 = New ADODB.Recordset
                        ' CHIAVE -1 is used as a filter here so the recordset opens with no rows,
                        ' only for adding the attachment row.
                        Rs7.Open("SELECT * FROM ALLEGATIDOC WHERE CHIAVE=-1", Base, 1, 3)
                        Rs7.AddNew()
                        Rs7.Fields("NTESTATA").Value = NTestataGenerali
                        Rs7.Fields("NOMEFILE").Value = NomeFile
                        Rs7.Update()
                        Rs7.Close()
                        Rs7 = Nothing
                    End If
                End If
            End If

            Rs1.Close()
            Rs1 = Nothing


            Rs4.Close()
            Rs4 = Nothing

            ' Decimal adjustment runs on the local header after the source recordsets are closed.
            SistemaDecimaliRigheImportate(NTestataGenerali)

            ' The CIG/CUP form opens modally on tab 2 with its check button hidden, and the import
            ' waits until it is closed.
            If ApriCIGGUP = True Then
                Dim formFatturaCEDev As New frmFatturadev
                formFatturaCEDev.NTestata = NTestataGenerali
                formFatturaCEDev.NumeratoriAggiornati = True
                formFatturaCEDev.tabFattura.SelectedIndex = 2
                formFatturaCEDev.cmdControlla.Visible = False
                formFatturaCEDev.ShowDialog()
            End If

            ' The xml is created with send progressive 0, and the Stampa flag is passed through.
            If CreazioneFileXml = True Then
                CreaFileXML(NTestataGenerali, 0, Stampa, False, False)
            End If

            ' BaseMAG is closed here, so none of the source-lookup helpers can be used after this
            ' point.
            BaseMAG.Close()
            BaseMAG = Nothing
            If EseguiControlloFormale = True Then
                ControlloFormale(NTestataGenerali, False, True, False)
            End If

            ' The bulk-send form opens modeless and is preset with the source header number when
            ' that number is positive.
            If ApriformMassivo = True Then

                PrimoControlloLicenza()
                Dim frmInvioMass As New frmInvioMassivoXMLDEV
                If NTestataJalvevio > 0 Then
                    frmInvioMass.NTestataJalvevio = NTestataJalvevio
                    frmInvioMass.AnnoJalvevio = ""

                End If
                frmInvioMass.Show()

            End If
        Catch ex As Exception
            ' On error BaseMAG is closed if still open. The function returns whatever local number
            ' had been assigned so far.
            Try
                If BaseMAG IsNot Nothing AndAlso BaseMAG.State <> ADODB.ObjectStateEnum.adStateClosed Then BaseMAG.Close()
            Catch
            End Try
            GestioneErroreNet(0, ex.Message, "ImportaDaJalvevioParcellazione " & TestoControllo, False)
        End Try
    End Function

    ''' <summary>
    ''' Nature code for a source VAT code. An explicit NATURA wins; otherwise the Tipo text maps
    ''' "Escluso" to N1, "Non IVA" to N2.2, "Non imponibile" to N3.1 and "Esente" to N4. Other
    ''' types, unknown codes and errors give "".
    ''' </summary>
    Private Function TrovaNatura(ByVal CodIVA As String) As String
        Dim Rs1 As ADODB.Recordset
        TrovaNatura = ""
        Try
            Rs1 = New ADODB.Recordset
            Rs1.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & CodIVA & "' AND CODICEAZ=" & CodiceAzG & "", BaseMAG, 1, 1)
            If Rs1.EOF = False Then
                If IsDBNull(Rs1.Fields("NATURA").Value) = False Then
                    TrovaNatura = Rs1.Fields("NATURA").Value
                End If
                If Len(TrovaNatura) = 0 Then
                    Select Case Rs1.Fields("Tipo").Value
                        Case "Escluso"
                            TrovaNatura = "N1"
                        Case "Non IVA"
                            TrovaNatura = "N2.2"
                        Case "Non imponibile"
                            TrovaNatura = "N3.1"
                        Case "Esente"
                            TrovaNatura = "N4"
                    End Select
                End If

            End If
            Rs1.Close()
            Rs1 = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "TrovaNatura", False)
        End Try
    End Function
    ''' <summary>
    ''' Rate of the given source VAT code as text, used for the fund row. It is "" when the code is
    ''' missing or has no rate, or after an error.
    ''' </summary>
    Private Function AliquotaCassaPacellazione(ByVal CodiceIVA As String) As String
        Dim Rs1 As ADODB.Recordset


        AliquotaCassaPacellazione = ""
        Try
            Rs1 = New ADODB.Recordset

            Rs1.Open("SELECT * FROM CodiciIva WHERE CODICEAZ=" & CodiceAzG & " AND CodiceIVA='" & CodiceIVA & "'", BaseMAG, 1, 1)
            If Rs1.EOF = False Then
                If IsDBNull(Rs1.Fields("Aliquota").Value) = False Then
                    AliquotaCassaPacellazione = Rs1.Fields("Aliquota").Value
                End If
            End If
            Rs1.Close()
            Rs1 = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "AliquotaCassaPacellazione", False)
        End Try
    End Function
    ''' <summary>
    ''' Filters on CodiceAzG and TIPODOCP 1. Returns True only when PERCCASSAPREVIDENZA is above
    ''' 0.
    ''' </summary>
    Private Function TipoCalcoloRitenutaConPrevidenza() As Boolean
        Dim Rs1 As ADODB.Recordset
        TipoCalcoloRitenutaConPrevidenza = False

        ' Errors are reported and the result stays False.
        Try
            Rs1 = New ADODB.Recordset


            Rs1 = New ADODB.Recordset

            Rs1.Open("SELECT PERCCASSAPREVIDENZA FROM AZIENDE WHERE CODICEANA=" & CodiceAzG & " AND TIPODOCP=1", BaseMAG, 1, 1)
            If Rs1.EOF = False Then
                If IsDBNull(Rs1.Fields("PERCCASSAPREVIDENZA").Value) = False Then
                    If Rs1.Fields("PERCCASSAPREVIDENZA").Value > 0 Then
                        TipoCalcoloRitenutaConPrevidenza = True
                    End If
                End If
            End If
            Rs1.Close()
            Rs1 = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "TipoCalcoloRitenutaConPrevidenza", False)
        End Try
    End Function

    ''' <summary>
    ''' Runs the usual prologue (with True as second argument), then opens the company form modeless
    ''' with CodAnaAzienda in its code box.
    ''' </summary>
    Public Sub ApriAnagraficaAzienda(ByVal CodiceAzienda As Long, ByVal GuiDParcellazione As String)

        GuidWB = GuiDParcellazione
        RiapriDTB()

        VerificaAziendaMAParcellazione(CodiceAzienda, True)
        Dim FrmCedente As New frmAziendaCedente
        FrmCedente.txtCodiceAz.Text = CodAnaAzienda
        FrmCedente.Show()
    End Sub
    ''' <summary>
    ''' Opens the given local invoice modally on tab 2 with the check button hidden, like the
    ''' optional dialog in the import.
    ''' </summary>
    Public Sub ApriFatturaCIGCUP(ByVal NtestataPA As Long, ByVal CodiceAzienda As Long, ByVal GuiDParcellazione As String, ByVal TipoAV As String)

        GuidWB = GuiDParcellazione
        RiapriDTB()

        VerificaAziendaMAParcellazione(CodiceAzienda, True)
        Dim formFatturaCEDev As New frmFatturadev
        formFatturaCEDev.NTestata = NtestataPA
        formFatturaCEDev.NumeratoriAggiornati = True
        formFatturaCEDev.tabFattura.SelectedIndex = 2
        formFatturaCEDev.cmdControlla.Visible = False
        formFatturaCEDev.ShowDialog()
    End Sub
    ''' <summary>
    ''' Shows the send-invoices window, reusing one shared instance. Stato chooses the tab and list:
    ''' 1 shows the first tab and all invoices, 2 or 3 the second tab with invoices to sign and
    ''' send, and 4 the third tab with sent invoices, plus a receipt check when requested. Other
    ''' values leave the tab unchanged.
    ''' </summary>
    Public Sub ApriInviMassivoXML(ByVal NtestataJalvevio As Long, ByVal CodiceAz As Long, ByVal Stato As Short, ByVal GuiDParcellazione As String, ByVal VerificaRicevute As Boolean)

        GuidWB = GuiDParcellazione
        RiapriDTB()

        VerificaAziendaMAParcellazione(CodiceAz, True)
        PrimoControlloLicenza()

        Try
            ' Show throws when the reference is Nothing or the form is disposed. The catch then
            ' clears it, so one path covers both the first call and a closed window.
            frmFattInviodev.Show()
        Catch ex As Exception
            frmFattInviodev = Nothing
        End Try
        If frmFattInviodev Is Nothing Then

            frmFattInviodev = New frmEmesseDEV
            ' AttivaGestione runs only for a new instance. A reused window keeps its earlier mode,
            ' but its tab and list are still switched below.
            frmFattInviodev.FrmInvioMassivo.AttivaGestione(Stato)

        End If
        If NtestataJalvevio > 0 Then
            frmFattInviodev.FrmInvioMassivo.NTestataJalvevio = NtestataJalvevio
            frmFattInviodev.FrmInvioMassivo.AnnoJalvevio = ""

        End If

        frmFattInviodev.Focus()
        Try
            frmFattInviodev.Show()
        Catch
        End Try

        Select Case Stato
            Case 1
                frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.SelectedItem = frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.Items(0)
                frmFattInviodev.FrmInvioMassivo.ElencaFatture()
            Case 2, 3
                frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.SelectedItem = frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.Items(1)
                frmFattInviodev.FrmInvioMassivo.ElencaFattureFirmaInviare()
            Case 4
                frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.SelectedItem = frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.Items(2)
                frmFattInviodev.FrmInvioMassivo.ElencaFattureInviate()
                If VerificaRicevute = True Then frmFattInviodev.FrmInvioMassivo.VerificaRicevute()
        End Select
    End Sub
    ''' <summary>
    ''' Deletes every local table row of the sales document linked to the source number, across the
    ''' listed tables. It returns False without deleting when the document is archived, and True
    ''' otherwise. There is no Try here, so database errors reach the caller. When no link is found,
    ''' NTestata stays 0 and the progressive -1, so DocumentoArchiviato(-1) decides and the deletes
    ''' target rows with NTESTATA 0.
    ''' </summary>
    Public Function EliminaDocumento(ByVal NtestataJalvevio As Long, ByVal CodiceAz As Long, ByVal TIPOAV As String) As Boolean
        EliminaDocumento = True
        Dim RsNumeroDoc As ADODB.Recordset
        RiapriDTB()
        VerificaAziendaMAParcellazione(CodiceAz, False)

        RsNumeroDoc = New ADODB.Recordset
        Dim NTestata As Long
        Dim ProgresInvio As Long = -1
        RsNumeroDoc.Open("SELECT * FROM T_DATIGENERALI WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATAABACO=" & NtestataJalvevio & "  AND TIPOAV='V'", Base, 1, 1)
        If RsNumeroDoc.EOF = False Then
            NTestata = RsNumeroDoc.Fields("NTESTATA").Value
            ProgresInvio = RsNumeroDoc.Fields("ProgressivoInvio").Value
        End If
        RsNumeroDoc.Close()
        RsNumeroDoc = Nothing

        If DocumentoArchiviato(ProgresInvio) = True Then
            EliminaDocumento = False
            Exit Function
        End If

        ' Detail tables are emptied before the header tables T_Cessionario, T_DatiGenerali,
        ' T_DatiPagamento and T_TRASPORTO.
        Base.Execute(ConvSQL("DELETE * FROM R_altriDatiGestionali WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
        Base.Execute(ConvSQL("DELETE * FROM R_ArticoliFornitore WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
        Base.Execute(ConvSQL("DELETE * FROM R_Cassa_previdenziale WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
        Base.Execute(ConvSQL("DELETE * FROM R_Contratti WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
        Base.Execute(ConvSQL("DELETE * FROM R_Convenzioni WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
        Base.Execute(ConvSQL("DELETE * FROM R_DatiBeniServizi WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))

        Base.Execute(ConvSQL("DELETE * FROM R_DATIRIEPILOGO WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))

        Base.Execute(ConvSQL("DELETE * FROM R_DDT WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
        Base.Execute(ConvSQL("DELETE * FROM R_Fatturecollegate WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
        Base.Execute(ConvSQL("DELETE * FROM R_LineaDDT WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
        Base.Execute(ConvSQL("DELETE * FROM R_Ordini WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
        Base.Execute(ConvSQL("DELETE * FROM R_Ricezioni WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))

        Base.Execute(ConvSQL("DELETE * FROM R_Sconti WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
        Base.Execute(ConvSQL("DELETE * FROM R_ScontiMaggiorazione WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))

        Base.Execute(ConvSQL("DELETE * FROM T_Cessionario WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
        Base.Execute(ConvSQL("DELETE * FROM T_DatiGenerali WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
        Base.Execute(ConvSQL("DELETE * FROM T_DatiPagamento WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
        Base.Execute(ConvSQL("DELETE * FROM T_TRASPORTO WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
    End Function
    ''' <summary>
    ''' True when the linked local document may still be changed, i.e. DocumentoArchiviato is False
    ''' for its progressive. The progressive stays -1 when no header matches. On error the initial
    ''' True is returned after reporting.
    ''' </summary>
    Public Function VerificaModificaDocumento(ByVal NTestataJalvevio As Long, ByVal CodiceAz As Long, ByVal TIPOAV As String) As Boolean
        VerificaModificaDocumento = True
        Try
            Dim Rs1 As ADODB.Recordset
            Rs1 = New ADODB.Recordset
            Dim ProgresInvio As Long = -1
            RiapriDTB()
            VerificaAziendaMAParcellazione(CodiceAz, False)
            Dim Cmd As New ADODB.Command
            Cmd.ActiveConnection = Base
            Cmd.CommandText = "SELECT * FROM T_DATIGENERALI WHERE NTESTATAABACO=" & NTestataJalvevio & " AND CODICEAZ='" & CodAnaAzienda & "' AND TIPOAV=?"
            ' TIPOAV goes in as a parameter, and Nothing becomes "". The source number and company
            ' are still concatenated into the text.
            Cmd.Parameters.Append(Cmd.CreateParameter("TipoAV", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, If(TIPOAV, "")))
            Rs1.Open(Cmd, , 1, 1)
            If Rs1.EOF = False Then
                ProgresInvio = Rs1.Fields("ProgressivoInvio").Value
            End If
            Rs1.Close()
            Rs1 = Nothing

            VerificaModificaDocumento = Not DocumentoArchiviato(ProgresInvio)
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaModificaDocumento", False)
        End Try
    End Function
    ''' <summary>
    ''' Returns "TD01" when the company's AZIENDE row has TIPODOC 'Fattura', otherwise "TD06". An
    ''' error also leaves "TD06".
    ''' </summary>
    Private Function DescrizioneTipoDocAzienda() As String
        DescrizioneTipoDocAzienda = "TD06"
        Try
            Dim RsTipoDoc As ADODB.Recordset
            RsTipoDoc = New ADODB.Recordset

            RsTipoDoc.Open("SELECT TIPODOC FROM AZIENDE WHERE CODICEANA=" & CodiceAzG & " AND TIPODOC='Fattura'", BaseMAG, 1, 1)
            If RsTipoDoc.EOF = False Then
                DescrizioneTipoDocAzienda = "TD01"
            End If
            RsTipoDoc.Close()
            RsTipoDoc = Nothing
            Return DescrizioneTipoDocAzienda

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "DescrizioneTipoDocAzienda", False)
        End Try
    End Function

    ''' <summary>
    ''' Clears the source link of purchase headers (TIPOAV 'A') with the given number, across all
    ''' companies, since no company filter is applied. Base is closed and reopened afterwards.
    ''' </summary>
    Public Sub ScollegaFatturaAcquisto(ByVal Ntestata As Long)
        Try
            RiapriDTB()
            Base.Execute("UPDATE T_DATIGENERALI SET NTESTATAABACO=0 WHERE NTESTATAABACO=" & Ntestata & " AND TIPOAV='A'")
            Base.Close()
            Base.Open()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ScollegaFatturaAcquisto", False)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the received-invoices window, reusing one shared instance as in ApriInviMassivoXML. A
    ''' new instance is activated and given the company code. Only an already open window runs the
    ''' SDI import command when VerificaSdi is True.
    ''' </summary>
    Public Sub ApriElencoFattureRegistrazione(ByVal CodiceAz As Long, ByVal GuiDParcellazione As String, ByVal VerificaSdi As Boolean)
        GuidWB = GuiDParcellazione
        RiapriDTB()
        VerificaAziendaMAParcellazione(CodiceAz, False)
        PrimoControlloLicenza()
        Try
            frmFattRicezione.Show()
        Catch ex As Exception
            frmFattRicezione = Nothing
        End Try
        If frmFattRicezione Is Nothing Then

            frmFattRicezione = New frmRicevuteDev
            frmFattRicezione.FrmElencoFattureContabilita.AttivaGestione()
            frmFattRicezione.FrmElencoFattureContabilita.CodiceAzEsterno = CodiceAz

        Else
            If VerificaSdi = True Then
                frmFattRicezione.FrmElencoFattureContabilita.ComandiMenu("Importa fatture da sistema SDI")
            End If
        End If

        frmFattRicezione.Focus()
        Try
            frmFattRicezione.Show()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Disposes both shared windows, ignoring errors such as a Nothing reference, and clears the
    ''' references. The next open call then builds fresh instances.
    ''' </summary>
    Public Sub ChiudiForm()
        Try
            frmFattInviodev.Dispose()
        Catch ex As Exception

        End Try
        frmFattInviodev = Nothing

        Try
            frmFattRicezione.Dispose()
        Catch ex As Exception

        End Try
        frmFattRicezione = Nothing
    End Sub
    ''' <summary>
    ''' Runs the usual prologue and licence check, then shows the privacy notice modally.
    ''' </summary>
    Public Sub ApriFormContratto(ByVal CodiceAz As Long, ByVal GuiDParcellazione As String)
        Try
            GuidWB = GuiDParcellazione
            PROGRAMMADIORIGINE = "PARCELLAZIONE"
            RiapriDTB()
            VerificaAziendaMAParcellazione(CodiceAz, False)
            PrimoControlloLicenza()


            Dim FrmPrivacy As New frmAvvisoPrivacy
            FrmPrivacy.ShowDialog()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "", False)
        End Try

    End Sub


    ''' <summary>
    ''' Runs the usual prologue and licence check, then shows the storage form modally.
    ''' </summary>
    Public Sub ApriFormConservazione(ByVal CodiceAz As Long, ByVal GuiDParcellazione As String)
        Try
            GuidWB = GuiDParcellazione
            PROGRAMMADIORIGINE = "PARCELLAZIONE"
            RiapriDTB()
            VerificaAziendaMAParcellazione(CodiceAz, False)
            PrimoControlloLicenza()


            Dim FrmCons As New frmConservazioneGratuita
            FrmCons.ShowDialog()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "", False)
        End Try
    End Sub


    ''' <summary>
    ''' Description of a source VAT code, returned only when that code has a non-empty nature;
    ''' otherwise "". Errors are reported under the name "TrovaNatura".
    ''' </summary>
    Private Function TrovaDescrizioneIVA(ByVal CodIVA As String) As String
        Dim Rs1 As ADODB.Recordset
        TrovaDescrizioneIVA = ""
        Try
            Rs1 = New ADODB.Recordset
            Rs1.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & CodIVA & "' AND CODICEAZ=" & CodiceAzG & "", BaseMAG, 1, 1)
            If Rs1.EOF = False Then
                If IsDBNull(Rs1.Fields("NATURA").Value) = False Then
                    If Len(Rs1.Fields("NATURA").Value) > 0 Then
                        If IsDBNull(Rs1.Fields("Descrizione").Value) = False Then
                            TrovaDescrizioneIVA = Rs1.Fields("Descrizione").Value
                        End If
                    End If

                End If

            End If
            Rs1.Close()
            Rs1 = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "TrovaNatura", False)
        End Try
    End Function
    ''' <summary>
    ''' Description of an account for the given company, or "" when not found. The CodiceAzG
    ''' parameter here hides the class field. The method opens its own BaseMAG on the string from
    ''' CostruisciConnessioneZallaFenParcellazione, passes the account code as a parameter (Nothing
    ''' becomes ""), and releases the connection before returning.
    ''' </summary>
    Public Function RestituisciDescrizioneConto(ByVal Conto As String, ByVal CodiceAzG As Long) As String
        Dim Rs1 As ADODB.Recordset
        RestituisciDescrizioneConto = ""
        Try
            Dim Connessione As String
            Rs1 = New ADODB.Recordset

            BaseMAG = New ADODB.Connection
            Connessione = GetSetting("ParcellazioneUI", "Costanti", "Connessione", "")
            Dim WkConnessione As String = ""
            WkConnessione = GetSetting("ParcellazioneUI", "Costanti", "RETE", "")

            If Len(WkConnessione) > 0 Then
                Connessione = WkConnessione
            End If
            ConnessioneMAG = CostruisciConnessioneZallaFenParcellazione()
            BaseMAG.ConnectionString = ConnessioneMAG
            BaseMAG.Open()


            Dim Cmd As New ADODB.Command
            Cmd.ActiveConnection = BaseMAG
            Cmd.CommandText = "SELECT * FROM CONTI WHERE CODICEAZ=" & CodiceAzG & " AND CODICE=?"
            Cmd.Parameters.Append(Cmd.CreateParameter("Codice", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, If(Conto, "")))
            Rs1.Open(Cmd, , 1, 1)
            If Rs1.EOF = False Then
                If IsDBNull(Rs1.Fields("DESCRIZIONE").Value) = False Then
                    RestituisciDescrizioneConto = Rs1.Fields("DESCRIZIONE").Value
                End If

            End If
            Rs1.Close()
            Rs1 = Nothing
            BaseMAG.Close()
            BaseMAG = Nothing
            Exit Function

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "", False)
        End Try
    End Function

    ''' <summary>
    ''' Only reopens the local database and runs the company check with True.
    ''' </summary>
    Public Sub VerificaUltimoAccessoASdi(ByVal CodiceAz As String)
        RiapriDTB()
        VerificaAziendaMAParcellazione(CodiceAz, True)

    End Sub

    ''' <summary>
    ''' Scans source sales documents dated from Da to A inclusive, for the company stored in the
    ''' registry setting. It stops at the first one of type 1 or 2 on an electronic-invoice ledger
    ''' (ANNO up to Da's year) that lacks a local link, a FILECREATI row, an xml file in the Filexml
    ''' folder, or a file that passes ControlloDataNumerFIle. For that document it shows the message
    ''' form and ends the scan. The local BaseMAG is separate from the class field.
    ''' </summary>
    Public Sub VerificaCreazioneFatture(ByVal Da As Date, ByVal A As Date)
        Dim BaseMAG As New ADODB.Connection
        Try
            RiapriDTB()
            Dim ConnessioneMAG As String
            Dim Rs1 As ADODB.Recordset
            Dim Rs2 As ADODB.Recordset
            Dim ProgrInvio As Long

            Dim AnnoSezionale As String
            Dim TestoFattura As String
            Dim WkNomeFilexml As String
            Dim PathFIlexml As String = ""
            Dim Messaggio As String = ""
            Dim WkCodiceAz As String
            PathFIlexml = CartellaDtb & "\Filexml"

            WkCodiceAz = GetSetting("Parcellazione", "Costanti", "Azienda", "")
            VerificaAziendaMAParcellazione(WkCodiceAz, False)
            ConnessioneMAG = CostruisciConnessioneZallaFenParcellazione()
            BaseMAG.ConnectionString = ConnessioneMAG
            BaseMAG.Open()


            Rs1 = New ADODB.Recordset
            ' DQ formats both dates as MM/dd/yyyy, and both bounds are inclusive.
            Rs1.Open(ConvSQL("SELECT * FROM TESTATEDOC WHERE DATAFATTURA>=" & DQ(Da, "MM/dd/yyyy", "") & " AND DATAFATTURA<=" & DQ(A, "MM/dd/yyyy", "") & " AND CODICEAZ=" & WkCodiceAz & "", False, False), BaseMAG, 1, 1)
            Do Until Rs1.EOF = True
                ProgrInvio = 0
                TestoFattura = ""
                ' Types other than "1" and "2" jump straight to the next record.
                Select Case CStr(Rs1.Fields("tipodoc").Value)
                    Case "1", "2"
                    Case Else
                        GoTo PassoSuccessivo2
                End Select
                AnnoSezionale = ""
                If IsDBNull(Rs1.Fields("SEZIONALE").Value) = False Then
                    AnnoSezionale = Rs1.Fields("SEZIONALE").Value
                End If
                ' A document without ledger yields the literal NULL in the comparison, which
                ' matches no row, so it is skipped.
                If AnnoSezionale = "" Then AnnoSezionale = "NULL"
                Rs2 = New ADODB.Recordset
                Rs2.Open("SELECT * FROM SEZIONALI WHERE CODICEAZ=" & WkCodiceAz & " AND CODICESEZIONALE=" & AnnoSezionale & " AND TIPO='Fatture elettroniche' AND ANNO<=" & Year(Da) & "", BaseMAG, 1, 1)

                If Rs2.EOF = True Then
                    Rs2.Close()
                    Rs2 = Nothing
                Else
                    Rs2.Close()
                    Rs2 = Nothing

                    Rs2 = New ADODB.Recordset
                    ' The link lookup here does not filter on TIPOAV.
                    Rs2.Open("SELECT * FROM T_DATIGENERALI WHERE NTESTATAABACO=" & Rs1.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 1)
                    If Rs2.EOF = True Then

                        TestoFattura = "Fattura nr " & Rs1.Fields("numeroFattura").Value & " del " & Rs1.Fields("DATAFATTURA").Value & " " & Rs1.Fields("RAGIONESOCIALE").Value
                    Else
                        If Not IsDBNull(Rs2.Fields("PROGRESSIVOINVIO").Value) Then
                            ProgrInvio = Rs2.Fields("PROGRESSIVOINVIO").Value
                        End If
                    End If
                    Rs2.Close()
                    Rs2 = Nothing

                    ' Without a progressive the document is reported only through the missing-link
                    ' text. With one, the file record, its presence on disk and its date and
                    ' number are checked in turn.
                    If ProgrInvio > 0 Then
                        Rs2 = New ADODB.Recordset
                        Rs2.Open("SELECT * FROM FILECREATI WHERE PROGRESSIVOINVIO=" & ProgrInvio & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 1)
                        If Rs2.EOF = True Then
                            TestoFattura = "Fattura nr " & Rs1.Fields("numeroFattura").Value & " del " & Rs1.Fields("DATAFATTURA").Value & " " & Rs1.Fields("RAGIONESOCIALE").Value
                        Else
                            Dim FileEsiste As Boolean = False
                            If Not IsDBNull(Rs2.Fields("NOMEFILEXML").Value) Then
                                If Len(Rs2.Fields("NOMEFILEXML").Value) > 0 Then
                                    FileEsiste = File.Exists(PathFIlexml & "\" & Rs2.Fields("NOMEFILEXML").Value)
                                End If
                            End If
                            If FileEsiste = False Then
                                TestoFattura = "Fattura nr " & Rs1.Fields("numeroFattura").Value & " del " & Rs1.Fields("DATAFATTURA").Value & " " & Rs1.Fields("RAGIONESOCIALE").Value
                            Else
                                If ControlloDataNumerFIle(PathFIlexml & "\" & Rs2.Fields("NOMEFILEXML").Value, Rs1.Fields("DATAFATTURA").Value, Rs1.Fields("numeroFattura").Value) = False Then
                                    TestoFattura = "Fattura nr " & Rs1.Fields("numeroFattura").Value & " del " & Rs1.Fields("DATAFATTURA").Value & " " & Rs1.Fields("RAGIONESOCIALE").Value & " File generato ma non corretto"
                                End If
                            End If
                        End If
                        Rs2.Close()
                        Rs2 = Nothing
                    End If

                    ' The first document that fails any check opens the message form on top of
                    ' other windows and ends the loop.
                    If Len(TestoFattura) > 0 Then
                        Dim Frmmes As New frmMessaggiofattsenzaml
                        Frmmes.TopMost = True
                        Frmmes.Show()
                        Exit Do
                    End If
                End If
PassoSuccessivo2:
                Rs1.MoveNext()
            Loop
            Rs1.Close()
            Rs1 = Nothing
            BaseMAG.Close()
            Rs1 = Nothing

        Catch ex As Exception
            Try
                If BaseMAG.State <> ADODB.ObjectStateEnum.adStateClosed Then BaseMAG.Close()
            Catch
            End Try
            GestioneErroreNet(0, ex.Message, "VerificaCreazioneFatture", False)
        End Try


    End Sub
    ''' <summary>
    ''' A nonzero Stampa value means print after creating the xml.
    ''' </summary>
    Public Sub CreaFilexmlDaGestionale(ByVal Ntestata As Long, ByVal ProgressivoInvio As Long, ByVal Stampa As Long)
        Try

            CreaFileXML(Ntestata, ProgressivoInvio, Stampa <> 0, False, False)
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CreaFilexmlDaGestionale", False)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the local sales header number linked to the source number, or 0. It also sets
    ''' CodiceAzG and uses Base without reopening it, so on a closed connection the error is
    ''' reported and 0 is returned.
    ''' </summary>
    Public Function RestituisciNrTestataVendite(ByVal CodiceAzAE As String, ByVal NTestataJalvevio As Long) As Long

        RestituisciNrTestataVendite = 0
        Dim Rs8 As New ADODB.Recordset
        Try
            CodiceAzG = CodiceAzAE

            VerificaAziendaMAParcellazione(CodiceAzG, False)


            Rs8 = New ADODB.Recordset
            Rs8.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATAABACO=" & NTestataJalvevio & " AND TIPOAV='V' AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 1)

            If Rs8.EOF = False Then RestituisciNrTestataVendite = Rs8.Fields("NTESTATA").Value

            Rs8.Close()
            Rs8 = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "RestituisciNrTestata", False)
        End Try

    End Function

    ''' <summary>
    ''' Type of the pension fund (TC01...) of the Parcellazione company CodiceAzienda, from its
    ''' AZIENDE.TIPOCASSA; empty when the company has none, and then no fund row is written.
    ''' </summary>
    Private Function TipoCassaPacellazione(ByVal CodiceAzienda As Object, ByVal Connessione As ADODB.Connection) As String
        TipoCassaPacellazione = ""
        Try
            Dim Cmd As New ADODB.Command
            Cmd.ActiveConnection = Connessione
            Cmd.CommandText = "SELECT TIPOCASSA FROM AZIENDE WHERE CodiceAna=?"
            ' CLng converts the company code. A non-numeric value throws here, and the result
            ' stays "" after the error is reported.
            Cmd.Parameters.Append(Cmd.CreateParameter("CodiceAna", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 4, CLng(CodiceAzienda)))
            Dim Rs As New ADODB.Recordset
            Rs.Open(Cmd, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                If IsDBNull(Rs.Fields("TIPOCASSA").Value) = False Then TipoCassaPacellazione = Rs.Fields("TIPOCASSA").Value
            End If
            Rs.Close()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "TipoCassaPacellazione", False)
        End Try
    End Function

End Class
