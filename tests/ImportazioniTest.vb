' FatturaPA (003) imports: the CSV files from the hub's "Importa fatture", the XML and ZIP invoice files and an
' invoice of the Parcellazione program read from its database, as that program calls the import. The program keeps
' its state in globals and may End, so each test runs in a child run of itself (xunit console, -method) on a new
' database in a temporary folder named in the registry; the child writes a mark when it reaches its end.
Public Class ImportazioniTest
    ''' <summary>
    ''' This is set only in a child run, where Esegui has put the temporary data folder in it. When
    ''' it is set, a test drives the program; when it is absent, a test only launches its child.
    ''' </summary>
    Private Shared ReadOnly Lavoro As String = Environment.GetEnvironmentVariable("IMPORTAZIONI_LAVORO")
    ''' <summary>
    ''' Esegui places tmp.mdb in this shared folder. It is created once and kept for later runs.
    ''' </summary>
    Private Shared ReadOnly Comune As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ZallaFen", "FatturaPA")

    <Fact>
    Public Sub DueFattureDaiFileCsvDiEsempioSiImportanoDalHub()
        ' The body runs only in the child. After Fine, the child also reaches Esegui, which
        ' returns at once there.
        If Lavoro IsNot Nothing Then
            ' Avvia seeds one company and returns the hub once it is visible.
            Dim hub = Avvia()
            Dim cartella = Path.Combine(Lavoro, "csv")
            Directory.CreateDirectory(cartella)
            ' The sample files are expected to appear in the folder stored here.
            SaveSetting("FatturaPAUI", "Costanti", "UltimaPath", cartella)
            Dim esempio As New List(Of String), visti As New List(Of String)
            ' The handlers are armed before the hub's button is clicked, so they fire inside the
            ' loops of the forms that click opens. The second handler waits for the CSV form that
            ' the first one's button opens.
            Quando(Of FatturaPA.frmImportIniziale)(Sub(f)
                                                       Trova(Of Button)(f, "cmdImportCSV").PerformClick()
                                                       f.Close()
                                                   End Sub)
            Quando(Of FatturaPA.frmImportaCSV)(Sub(f)
                                                   ' Genera file di esempio (the four required files), in the folder proposed
                                                   visti.AddRange(Rispondi(Sub() Trova(Of Button)(f, "cmdGeneraFileEsempio").PerformClick()))
                                                   ' The ordinal sort makes the later comparison with
                                                   ' the four expected names independent of culture.
                                                   esempio.AddRange(Directory.GetFiles(cartella).Select(Function(x) Path.GetFileName(x)).OrderBy(Function(x) x, StringComparer.Ordinal))
                                                   ' the user fills them with two invoices: 1 with two lines, 2 with one
                                                   Aggiungi(cartella, "Cessionario.csv", Ieri & ";1;Beta Spa;09876543217;;Via Milano;2;Milano;20100;MI;IT;ABC1234",
                                                                                        Oggi & ";2;Gamma Srl;01234567897;;Via Po;3;Torino;10100;TO;IT;XYZ9876")
                                                   ' Totals use a comma decimal: 183,00 is 150,00
                                                   ' taxable plus 33,00 VAT (22% of 100 + 50), and
                                                   ' 61,00 is 50,00 plus 11,00.
                                                   Aggiungi(cartella, "DatiGenerali.csv", Ieri & ";1;TD01;EUR;;;;;;;183,00", Oggi & ";2;TD01;EUR;;;;;;;61,00")
                                                   Aggiungi(cartella, "DatiRiepilogo.csv", Ieri & ";1;22,00;;;;150,00;33,00;I", Oggi & ";2;22,00;;;;50,00;11,00;I")
                                                   ' The third field is the line number: 1 and 2 for
                                                   ' invoice 1, and 1 for invoice 2. The next test
                                                   ' leaves it empty to cause its error.
                                                   Aggiungi(cartella, "DatibeniServizi.csv", Ieri & ";1;1;;Consulenza;100,00;100,00;22,00;;;;1,00;ore",
                                                                                            Ieri & ";1;2;;Trasferta;50,00;50,00;22,00;;;;1,00;",
                                                                                            Oggi & ";2;1;;Manutenzione;50,00;50,00;22,00;;;;1,00;")
                                                   ' The import's dialogs are collected last, so the
                                                   ' final entry in visti is the import's closing
                                                   ' message.
                                                   visti.AddRange(Rispondi(Sub() Trova(Of Button)(f, "cmdImporta").PerformClick()))
                                                   f.Close()
                                               End Sub)
            ' This click opens the chooser, and the two armed handlers carry the rest of the job.
            Trova(Of Button)(hub, "cmbImporta").PerformClick()
            Assert.Equal({"Cessionario.csv", "DatiGenerali.csv", "DatiRiepilogo.csv", "DatibeniServizi.csv"}, esempio)
            ' The generated Cessionario.csv header has 34 columns. This checks the sample layout,
            ' not the rows the test added.
            Assert.Equal(34, File.ReadAllLines(Path.Combine(cartella, "Cessionario.csv"))(0).Split(";"c).Length)
            Assert.True(visti.Last().Contains("Importazione terminata."), String.Join(" / ", visti))
            ' two issued invoices of the company, each with its customer and its lines, under new header numbers
            Assert.Equal("1|Beta Spa|2;2|Gamma Srl|1", Sql("SELECT G.NUMERO || '|' || C.RAGIONESOCIALE || '|' || (SELECT COUNT(*) FROM R_DATIBENISERVIZI R WHERE R.NTESTATA=G.NTESTATA) FROM T_DATIGENERALI G JOIN T_CESSIONARIO C ON C.NTESTATA=G.NTESTATA WHERE G.CODICEAZ='1' AND G.TIPOAV='V' ORDER BY G.NUMERO").Replace(vbLf, ";"))
            ' The line descriptions of invoice 1 are joined in NUMEROLINEA order, so the CSV line
            ' order must be preserved.
            Assert.Equal("Consulenza|Trasferta", Sql("SELECT group_concat(DESCRIZIONE, '|') FROM (SELECT R.DESCRIZIONE FROM R_DATIBENISERVIZI R JOIN T_DATIGENERALI G ON G.NTESTATA=R.NTESTATA WHERE G.NUMERO='1' ORDER BY R.NUMEROLINEA)"))
            ' There is one summary row per invoice, since each invoice has a single VAT rate.
            Assert.Equal("2", Sql("SELECT COUNT(*) FROM R_DATIRIEPILOGO WHERE CODICEAZ='1'"))
            ' and they are in the issued invoices' list (Elenco fatture)
            CObj(Trova(Of Control)(hub, "GridListaControl")).MainView.SelectRow(0)
            Trova(Of Button)(hub, "cmdGestioneFattureElettroniche").PerformClick()
            ' DoEvents lets the form opened by the click appear before it is looked up.
            Application.DoEvents()
            ' Single fails if the click opened no list form or more than one.
            Dim emesse = Application.OpenForms.OfType(Of FatturaPA.frmEmesseDEV).Single()
            ' Campo reaches the designer's Friend properties, first the embedded list and then its
            ' grid view.
            Dim lista As Object = Campo(emesse, "FrmInvioMassivo")
            Dim vista As Object = Campo(lista, "rptcElencoView")
            ' Rows are read as DataRowView. The number|customer pairs are sorted, so the view's
            ' own order does not matter.
            Assert.Equal({"1|Beta Spa", "2|Gamma Srl"}, Enumerable.Range(0, CInt(vista.RowCount)).Select(Function(i) CType(vista.GetRow(i), DataRowView)).Select(Function(r) r("Numero") & "|" & r("Cessionario")).OrderBy(Function(x) x))
            emesse.Close()
            emesse.Dispose()
            ' Fine writes the mark the parent requires. An assertion failing above skips it, so
            ' the parent fails too.
            Fine()
        End If
        ' In the parent this launches the child run of this test.
        Esegui(NameOf(DueFattureDaiFileCsvDiEsempioSiImportanoDalHub))
    End Sub

    <Fact>
    Public Sub UnaRigaSenzaNumeroLineaFermaLImportazioneCsv()
        If Lavoro IsNot Nothing Then
            Avvia()
            Dim cartella = Path.Combine(Lavoro, "csv")
            Directory.CreateDirectory(cartella)
            ' Each file has a header row and one data row. In DatibeniServizi.csv the line number
            ' field is empty, which is the case under test.
            File.WriteAllText(Path.Combine(cartella, "Cessionario.csv"), "DATA;NUMERO" & vbCrLf & "2024-01-15;1;Beta Spa;09876543217" & vbCrLf)
            File.WriteAllText(Path.Combine(cartella, "DatiGenerali.csv"), "DATA;NUMERO" & vbCrLf & "2024-01-15;1;TD01;EUR" & vbCrLf)
            File.WriteAllText(Path.Combine(cartella, "DatiRiepilogo.csv"), "DATA;NUMERO" & vbCrLf & "2024-01-15;1;22,00;;;;100,00;22,00;I" & vbCrLf)
            File.WriteAllText(Path.Combine(cartella, "DatibeniServizi.csv"), "DATA;NUMERO" & vbCrLf & "2024-01-15;1;;;Consulenza;100,00;100,00;22,00" & vbCrLf)
            ' the folder import, as the program's Importatore runs it
            Dim frm As New FatturaPA.frmImportaCSV
            frm.Show()
            ' ImportaDaCSV is called directly on a shown form, without the hub.
            Dim visti = Rispondi(Sub() frm.ImportaDaCSV(cartella))
            ' Exactly one dialog is expected. "riga1" is the first data row after the header.
            Assert.Equal("Controllo:: Non è stato indicato il numero linea nel file DatibeniServizi.csv riga1. L'importazione non è andata a buon fine.", visti.Single().Trim())
            frm.Close()
            ' No header was written, so the failure stops the whole import, not only the faulty
            ' file.
            Assert.Equal("0", Sql("SELECT COUNT(*) FROM T_DATIGENERALI"))
            Fine()
        End If
        Esegui(NameOf(UnaRigaSenzaNumeroLineaFermaLImportazioneCsv))
    End Sub

    <Fact>
    Public Sub LaLineaDiUnDdtSiImportaColSuoDdtDaiFileCsv()
        If Lavoro IsNot Nothing Then
            Avvia()
            Dim cartella = Path.Combine(Lavoro, "csv")
            Directory.CreateDirectory(cartella)
            File.WriteAllText(Path.Combine(cartella, "Cessionario.csv"), "DATA;NUMERO" & vbCrLf & "2024-01-15;1;Beta Spa;09876543217" & vbCrLf)
            File.WriteAllText(Path.Combine(cartella, "DatiGenerali.csv"), "DATA;NUMERO" & vbCrLf & "2024-01-15;1;TD01;EUR" & vbCrLf)
            File.WriteAllText(Path.Combine(cartella, "DatiRiepilogo.csv"), "DATA;NUMERO" & vbCrLf & "2024-01-15;1;22,00;;;;100,00;22,00;I" & vbCrLf)
            File.WriteAllText(Path.Combine(cartella, "DatibeniServizi.csv"), "DATA;NUMERO" & vbCrLf & "2024-01-15;1;1;;Consulenza;100,00;100,00;22,00" & vbCrLf)
            ' the delivery note 5 of 10 January, and line 1 of the invoice that refers to it (the columns of DescImport.rtf)
            File.WriteAllText(Path.Combine(cartella, "DDT.csv"), "DATA;NUMERO" & vbCrLf & "2024-01-15;1;5;2024-01-10" & vbCrLf)
            ' The line row repeats the note's number (5) and date so it can be matched to the
            ' note, and ends with the invoice line it refers to (1).
            File.WriteAllText(Path.Combine(cartella, "LineaDDT.csv"), "DATA;NUMERO" & vbCrLf & "2024-01-15;1;5;2024-01-10;1" & vbCrLf)
            Dim frm As New FatturaPA.frmImportaCSV
            frm.Show()
            ' The form is closed only after all dialogs are answered and their texts collected.
            Dim visti = Rispondi(Sub() frm.ImportaDaCSV(cartella))
            frm.Close()
            Assert.True(visti.Single().Contains("Importazione terminata."), String.Join(" / ", visti))
            ' The join on IDDDT and NTESTATA checks that the stored line points at the stored note
            ' of the same invoice.
            Assert.Equal("5|2024-01-10|1", Sql("SELECT D.NUMERODDT || '|' || D.DATADDT || '|' || L.RIFERIMENTONUMEROLINEADDT FROM R_LINEADDT L JOIN R_DDT D ON D.IDDDT=L.IDDDT AND D.NTESTATA=L.NTESTATA"))
            Fine()
        End If
        Esegui(NameOf(LaLineaDiUnDdtSiImportaColSuoDdtDaiFileCsv))
    End Sub

    <Fact>
    Public Sub SenzaLicenzaLImportXmlDalHubERifiutato()
        If Lavoro IsNot Nothing Then
            Dim hub = Avvia()
            Dim visti As New List(Of String)
            Quando(Of FatturaPA.frmImportIniziale)(Sub(f)
                                                       ' The child's HOME holds no licence file, so the XML
                                                       ' import button only shows the demo notice.
                                                       visti.AddRange(Rispondi(Sub() Trova(Of Button)(f, "cmbImportXML").PerformClick()))
                                                       f.Close()
                                                   End Sub)
            Trova(Of Button)(hub, "cmbImporta").PerformClick()
            ' Trim drops surrounding whitespace from the dialog text.
            Assert.Equal("Versione demo: Funzione non disponibile nella versione dimostrativa.", visti.Single().Trim())
            Fine()
        End If
        Esegui(NameOf(SenzaLicenzaLImportXmlDalHubERifiutato))
    End Sub

    <Fact>
    Public Sub UnaFatturaDelDatabaseDellaParcellazioneSiImporta()
        If Lavoro IsNot Nothing Then
            ' Parcellazione creates the other program's database and returns the initialised
            ' import object.
            Dim parc = Parcellazione()
            ' Company 1 and header 7 match CODICEAZ and NTESTATA of the seeded invoice. The GUID
            ' is the one given to InizializzaAmbiente, and a positive result means success.
            Dim visti = Rispondi(Sub() Assert.True(parc.ImportaDaJalvevioParcellazione(1, 7, False, False, False, False, False, "GUID-PARC", "", False) > 0))
            ' the company of the other program became the current company, with the invoice, its two lines and its payment
            Assert.Equal("Studio Delta|04567890126", Sql("SELECT RAGIONESOCIALE || '|' || PARTITAIVA FROM AZIENDE"))
            ' Number '15' with the sectional '/A' gives '15/A', and NTESTATAABACO keeps the source
            ' header 7. The source gives the customer no code, so seven zeros are expected.
            Assert.Equal("15/A|TD01|V|7|Beta Spa|0000000", Sql("SELECT G.NUMERO || '|' || G.TIPODOC || '|' || G.TIPOAV || '|' || G.NTESTATAABACO || '|' || C.RAGIONESOCIALE || '|' || C.CODICEDESTINATARIOPA FROM T_DATIGENERALI G JOIN T_CESSIONARIO C ON C.NTESTATA=G.NTESTATA"))
            Assert.Equal("Consulenza fiscale;Pratica", Sql("SELECT DESCRIZIONE FROM R_DATIBENISERVIZI ORDER BY NRIGO").Replace(vbLf, ";"))
            ' Payment code BB30 has condition and mode texts that start with TP02 and MP05. Only
            ' these codes are expected in the invoice.
            Assert.Equal("TP02|MP05", Sql("SELECT CONDIZIONIPAGAMENTO || '|' || MODALITAPAGAMENTO FROM T_DATIPAGAMENTO"))
            ' The ',00' is stripped, so the rate matches whether it is stored as 22 or 22,00.
            Assert.Equal("22", Sql("SELECT ALIQUOTAIVA FROM R_DATIRIEPILOGO").Replace(",00", ""))
            ' The whole import must run without any dialog.
            Assert.Empty(visti)
            Fine()
        End If
        Esegui(NameOf(UnaFatturaDelDatabaseDellaParcellazioneSiImporta))
    End Sub

    <Fact>
    Public Sub UnaSecondaFatturaNonIvaSiImportaConUnSoloRiepilogo()
        If Lavoro IsNot Nothing Then
            ' This builds the same base as the previous test, then adds invoice 8 to it.
            Dim parc = Parcellazione()
            ' invoice 8 (number 16): one line and one VAT slot of the code NI, rate 0, "Non IVA" (nature N2.2)
            Sqlite3(Path.Combine(Lavoro, "parcellazione", "DatiParcNET.mdb"), "INSERT INTO CODICIIVA VALUES (1,'NI','Non IVA',0,NULL,'Non IVA');" &
                "INSERT INTO TESTATEDOC (CODICEAZ, NTESTATA, TIPODOC, SEZIONALE, CODICEANA, TITOLO, RAGIONESOCIALE, PARTITAIVA, CODICEFISCALE, INDIRIZZO, NUMEROCIVICO, COMUNE, CAP, PROVINCIA, SIGLAESTERO, ESIGIBILITA, BOLLO, DATAFATTURA, NUMEROFATTURA, TOTALEDOCUMENTO, IMPRITENUTA, PERCRITACCONTO, PERCPREVIDENZA, TOTPREVIDENZA, CODIVA1, ALIQUOTA1, IMPONIBILE1, IMPOSTA1) " &
                "VALUES (1,8,'1',1,100,'','Beta Spa','09876543217','09876543217','Via Milano','2','Milano','20100','MI','IT','I',0,'2024-03-11 00:00:00','16',20,0,0,0,0,'NI',0,20,0);" &
                "INSERT INTO RIGHIDOC VALUES (1,8,1,'Rimborso',NULL,'NI',0,20,20,'1','',0,0);")
            ' the program imports invoice 7, then invoice 8, through the same instance
            Dim visti = Rispondi(Sub()
                                     ' The two invoices go through the same instance, so any state
                                     ' left by the first import must not disturb the second.
                                     Assert.True(parc.ImportaDaJalvevioParcellazione(1, 7, False, False, False, False, False, "GUID-PARC", "", False) > 0)
                                     Assert.True(parc.ImportaDaJalvevioParcellazione(1, 8, False, False, False, False, False, "GUID-PARC", "", False) > 0)
                                 End Sub)
            Assert.Empty(visti)
            ' The source's NI code has no nature (NULL), so N2.2 must come from the import.
            ' Stripping ',00' and joining rows with ';' means a second summary row for header 8
            ' would break the equality.
            Assert.Equal("16/A|0|N2.2|20", Sql("SELECT G.NUMERO || '|' || R.ALIQUOTAIVA || '|' || R.NATURA || '|' || R.IMPONIBILEIMPORTO FROM R_DATIRIEPILOGO R JOIN T_DATIGENERALI G ON G.NTESTATA=R.NTESTATA WHERE G.NTESTATAABACO=8").Replace(",00", "").Replace(vbLf, ";"))
            Fine()
        End If
        Esegui(NameOf(UnaSecondaFatturaNonIvaSiImportaConUnSoloRiepilogo))
    End Sub

    <Fact>
    Public Sub TreScontiInCascataDelGestionaleSiImportanoSulPrezzoGiaScontato()
        If Lavoro IsNot Nothing Then
            ' the Gestionale program's start of the environment: its database named in its settings, then InizializzaAmbiente
            Dim cartella = Path.Combine(Lavoro, "gestionale")
            Directory.CreateDirectory(cartella)
            Sqlite3(Path.Combine(cartella, "DatiNet.mdb"), DatiGestionale)
            ' Impostazioni arms the guard and points FatturaPA's own settings at this child's
            ' folder.
            Impostazioni()
            ' Like the other program's Connessione, this setting names the folder, not the
            ' database file.
            SaveSetting("FatturazioneUI", "Costanti", "Connessione", cartella)
            ' The culture is set before the import, as Parcellazione does.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
            Dim gest As New FatturaPA.clsImportEsternoGestionale
            ' The GUID given here is passed again to the import call below.
            gest.InizializzaAmbiente(False, "GUID-GEST")
            ' Company 1 and header 9 match the seeded invoice. The line has PSC, PSC2 and PSC3 all
            ' at 10, and its net 72,9 is 100 less 10, 9 and 8,1.
            Dim visti = Rispondi(Sub() Assert.True(gest.ImportaDaJalvevioGestionale(1, 9, False, False, False, False, False, "GUID-GEST", "", False, 0, 0) > 0))
            ' The dialog texts are the failure message, so any unexpected dialog shows in the
            ' result.
            Assert.True(visti.Count = 0, String.Join(" / ", visti))
            ' 10% of 100, then 10% of 90, then 10% of 81
            Assert.Equal("10;9;8,1", Sql("SELECT IMPORTOSCONTO FROM R_SCONTIMAGGIORAZIONE ORDER BY NRIGO").Replace(vbLf, ";"))
            Fine()
        End If
        Esegui(NameOf(TreScontiInCascataDelGestionaleSiImportanoSulPrezzoGiaScontato))
    End Sub

    <Fact>
    Public Sub UnFileXmlSiImportaTraLeEmesse()
        If Lavoro IsNot Nothing Then
            ' the calling program's environment and company (as its ApriInviMassivoXML sets them before the list's import)
            Parcellazione()
            ' The call reaches basModulo by reflection and runs its company method with company 1
            ' before the list's import.
            Programma("VerificaAziendaMAParcellazione", 1, False)
            ' The file name is the transmitter's country and code followed by the progressive in
            ' the header.
            Dim file = Path.Combine(Lavoro, "IT04567890126_00009.xml")
            ' IO.File is written in full because the local variable file hides File.
            IO.File.WriteAllText(file, FileFattura("FT/31"))
            ' ImportDaXmlForm receives a new blank form, the file path and False.
            Dim visti = Rispondi(Sub() Programma("ImportDaXmlForm", New Form, file, False))
            ' the code's closing notices only, no error
            Assert.True(visti(0).StartsWith("Controllo:: Import terminato. Sono stati importati nr. 1 documenti.") AndAlso visti.Skip(1).All(Function(v) v.Trim() = "Controllo:: Controllo superato"), String.Join(" / ", visti))
            ' Assert.True with the dialog texts as its message shows what the program said when
            ' the row differs.
            Assert.True("FT/31|V|Beta Spa|Manutenzione" = Sql("SELECT G.NUMERO || '|' || G.TIPOAV || '|' || C.RAGIONESOCIALE || '|' || R.DESCRIZIONE FROM T_DATIGENERALI G JOIN T_CESSIONARIO C ON C.NTESTATA=G.NTESTATA JOIN R_DATIBENISERVIZI R ON R.NTESTATA=G.NTESTATA"), String.Join(" / ", visti))
            Fine()
        End If
        Esegui(NameOf(UnFileXmlSiImportaTraLeEmesse))
    End Sub

    <Fact>
    Public Sub UnoZipDiDueFattureSiImporta()
        If Lavoro IsNot Nothing Then
            ' the calling program's environment and company (as its ApriInviMassivoXML sets them before the list's import)
            Parcellazione()
            Programma("VerificaAziendaMAParcellazione", 1, False)
            ' the ZIP as the program makes it (Esporta: clsFIleFattureXml.CreaFileZIP)
            Dim esporta = Path.Combine(Lavoro, "esporta")
            Directory.CreateDirectory(esporta)
            ' Both files come from FileFattura, so only their number differs: FT/41 and FT/42.
            For Each n In {"41", "42"}
                File.WriteAllText(Path.Combine(esporta, "IT04567890126_000" & n & ".xml"), FileFattura("FT/" & n))
            Next
            Dim c As New quaviRel.clsFIleFattureXml
            ' The connection, company and user are read from basModulo's fields, so the ZIP is
            ' built with the program's current settings.
            c.ApriFileXML(Programma("StrConnessione"), Programma("CodAnaAzienda"), Lavoro, Path.Combine(Lavoro, "Allegati"), Programma("UtenteUI"))
            ' CreaFileZIP returns the path of the ZIP it built from the folder's files.
            Dim zip = c.CreaFileZIP(esporta)
            Dim visti = Rispondi(Sub() Programma("ImportDaXmlForm", New Form, zip, False))
            ' Two documents must be reported imported, with only passed checks after that.
            Assert.True(visti(0).StartsWith("Controllo:: Import terminato. Sono stati importati nr. 2 documenti.") AndAlso visti.Skip(1).All(Function(v) v.Trim() = "Controllo:: Controllo superato"), String.Join(" / ", visti))
            ' The text ordering of NUMERO gives FT/41 before FT/42.
            Assert.True("FT/41;FT/42" = Sql("SELECT NUMERO FROM T_DATIGENERALI WHERE TIPOAV='V' ORDER BY NUMERO").Replace(vbLf, ";"), String.Join(" / ", visti))
            Fine()
        End If
        Esegui(NameOf(UnoZipDiDueFattureSiImporta))
    End Sub

    ' The invoices' dates: yesterday and today (the issued list shows the invoices up to today).
    Private Shared ReadOnly Ieri As String = Format(Today.AddDays(-1), "yyyy-MM-dd")
    ''' <summary>
    ''' The yyyy-MM-dd format gives the dates the CSV rows use.
    ''' </summary>
    Private Shared ReadOnly Oggi As String = Format(Today, "yyyy-MM-dd")

    ' An invoice file of the company Studio Delta (the Parcellazione company) to Beta Spa.
    Private Shared Function FileFattura(numero As String) As String
        ' Everything but the number is fixed. The total 61.00 is 50.00 taxable plus 11.00 VAT at
        ' 22%.
        Return "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<p:FatturaElettronica versione=""FPR12"" xmlns:ds=""http://www.w3.org/2000/09/xmldsig#"" xmlns:p=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2"">" &
            "<FatturaElettronicaHeader>" &
            "<DatiTrasmissione><IdTrasmittente><IdPaese>IT</IdPaese><IdCodice>04567890126</IdCodice></IdTrasmittente><ProgressivoInvio>00009</ProgressivoInvio>" &
            "<FormatoTrasmissione>FPR12</FormatoTrasmissione><CodiceDestinatario>ABC1234</CodiceDestinatario></DatiTrasmissione>" &
            "<CedentePrestatore><DatiAnagrafici><IdFiscaleIVA><IdPaese>IT</IdPaese><IdCodice>04567890126</IdCodice></IdFiscaleIVA><CodiceFiscale>04567890126</CodiceFiscale>" &
            "<Anagrafica><Denominazione>Studio Delta</Denominazione></Anagrafica><RegimeFiscale>RF01</RegimeFiscale></DatiAnagrafici>" &
            "<Sede><Indirizzo>Via Roma</Indirizzo><NumeroCivico>1</NumeroCivico><CAP>00100</CAP><Comune>Roma</Comune><Provincia>RM</Provincia><Nazione>IT</Nazione></Sede></CedentePrestatore>" &
            "<CessionarioCommittente><DatiAnagrafici><IdFiscaleIVA><IdPaese>IT</IdPaese><IdCodice>09876543217</IdCodice></IdFiscaleIVA>" &
            "<Anagrafica><Denominazione>Beta Spa</Denominazione></Anagrafica></DatiAnagrafici>" &
            "<Sede><Indirizzo>Via Milano</Indirizzo><NumeroCivico>2</NumeroCivico><CAP>20100</CAP><Comune>Milano</Comune><Provincia>MI</Provincia><Nazione>IT</Nazione></Sede></CessionarioCommittente>" &
            "</FatturaElettronicaHeader>" &
            "<FatturaElettronicaBody><DatiGenerali><DatiGeneraliDocumento><TipoDocumento>TD01</TipoDocumento><Divisa>EUR</Divisa><Data>2026-11-20</Data>" &
            "<Numero>" & numero & "</Numero><ImportoTotaleDocumento>61.00</ImportoTotaleDocumento></DatiGeneraliDocumento></DatiGenerali>" &
            "<DatiBeniServizi><DettaglioLinee><NumeroLinea>1</NumeroLinea><Descrizione>Manutenzione</Descrizione><Quantita>1.00</Quantita>" &
            "<PrezzoUnitario>50.00</PrezzoUnitario><PrezzoTotale>50.00</PrezzoTotale><AliquotaIVA>22.00</AliquotaIVA></DettaglioLinee>" &
            "<DatiRiepilogo><AliquotaIVA>22.00</AliquotaIVA><ImponibileImporto>50.00</ImponibileImporto><Imposta>11.00</Imposta><EsigibilitaIVA>I</EsigibilitaIVA></DatiRiepilogo></DatiBeniServizi>" &
            "</FatturaElettronicaBody></p:FatturaElettronica>"
    End Function

    ' The database of the Parcellazione program, as its SQL reads it: the company 1 (Studio Delta), its sectional, VAT
    ' code, payment code and customer, and invoice 7 (number 15, sectional "/A") with two lines and one due date.
    Private Const DatiParcellazione As String =
        "CREATE TABLE AZIENDE (CODICEANA LONG, RAGIONESOCIALE TEXT(255), PARTITAIVA TEXT(11), CODICEFISCALE TEXT(16), INDIRIZZO TEXT(255), NUMEROCIVICO TEXT(8), COMUNE TEXT(60), CAP TEXT(5), PROVINCIA TEXT(2), REGIMEFISCALE TEXT(4), CAUSALERA TEXT(255), DESCRIZIONEBOLLO TEXT(255), CAUSALERAENA TEXT(255), TIPORITENUTA TEXT(4), TIPOCASSA TEXT(4), TIPODOC TEXT(20), TIPODOCP LONG, PERCCASSAPREVIDENZA DOUBLE, CAUSALEFE TEXT(200));" &
        "INSERT INTO AZIENDE VALUES (1,'Studio Delta','04567890126','04567890126','Via Roma','1','Roma','00100','RM','RF01',NULL,NULL,NULL,NULL,NULL,'Fattura',0,0,NULL);" &
        "CREATE TABLE SEZIONALI (CODICEAZ LONG, CODICESEZIONALE LONG, SIGLA TEXT(10), TIPO TEXT(50), ANNO LONG);" &
        "INSERT INTO SEZIONALI VALUES (1,1,'/A','Fatture elettroniche',2024);" &
        "CREATE TABLE CODICIIVA (CODICEAZ LONG, CODICEIVA TEXT(6), DESCRIZIONE TEXT(255), ALIQUOTA DOUBLE, NATURA TEXT(5), TIPO TEXT(20));" &
        "INSERT INTO CODICIIVA VALUES (1,'22','Iva 22%',22,NULL,'Imponibile');" &
        "CREATE TABLE CODICIPAGAMENTO (CODICEAZ LONG, CODICE TEXT(10), CONDIZIONIPA TEXT(100), MODALITAPA TEXT(100));" &
        "INSERT INTO CODICIPAGAMENTO VALUES (1,'BB30','TP02 pagamento completo','MP05 bonifico');" &
        "CREATE TABLE CLIENTI (CODICEAZ LONG, CODICEANA LONG, PF BIT, NOME TEXT(60), COGNOME TEXT(60), CODICEPA TEXT(7), CODICEIVAES TEXT(6), DESCIVAES TEXT(255), OPPOSIZIONE BIT, PROTOCOLLOINTENTO TEXT(50), DATARICINTENTO DATETIME, PEC TEXT(255));" &
        "INSERT INTO CLIENTI VALUES (1,100,0,NULL,NULL,NULL,NULL,NULL,0,NULL,NULL,NULL);" &
        "CREATE TABLE FORNITORI (CODICEAZ LONG, CODICEANA LONG, PF BIT, NOME TEXT(60), COGNOME TEXT(60), PEC TEXT(255));" &
        "CREATE TABLE TESTATEDOC (CODICEAZ LONG, NTESTATA LONG, TIPODOC TEXT(2), TIPODOCFE TEXT(4), SEZIONALE LONG, CODICEANA LONG, TITOLO TEXT(20), RAGIONESOCIALE TEXT(255), PARTITAIVA TEXT(11), CODICEFISCALE TEXT(16), INDIRIZZO TEXT(255), NUMEROCIVICO TEXT(8), COMUNE TEXT(60), CAP TEXT(5), PROVINCIA TEXT(2), SIGLAESTERO TEXT(2), PEC TEXT(255), CODICEPA TEXT(7), RIFERIMENTOAMMINISTRAZIONE TEXT(20), ESIGIBILITA TEXT(1), BOLLO DOUBLE, DATAFATTURA DATETIME, NUMEROFATTURA TEXT(20), TOTALEDOCUMENTO DOUBLE, IMPRITENUTA DOUBLE, PERCRITACCONTO DOUBLE, PERCPREVIDENZA DOUBLE, TOTPREVIDENZA DOUBLE, CODICEIVAPREVIDENZA TEXT(6), NOTE1 TEXT(255), " &
            "CODIVA1 TEXT(6), ALIQUOTA1 DOUBLE, IMPONIBILE1 DOUBLE, IMPOSTA1 DOUBLE, CODIVA2 TEXT(6), ALIQUOTA2 DOUBLE, IMPONIBILE2 DOUBLE, IMPOSTA2 DOUBLE, CODIVA3 TEXT(6), ALIQUOTA3 DOUBLE, IMPONIBILE3 DOUBLE, IMPOSTA3 DOUBLE, CODIVA4 TEXT(6), ALIQUOTA4 DOUBLE, IMPONIBILE4 DOUBLE, IMPOSTA4 DOUBLE, CODIVA5 TEXT(6), ALIQUOTA5 DOUBLE, IMPONIBILE5 DOUBLE, IMPOSTA5 DOUBLE);" &
        "INSERT INTO TESTATEDOC (CODICEAZ, NTESTATA, TIPODOC, SEZIONALE, CODICEANA, TITOLO, RAGIONESOCIALE, PARTITAIVA, CODICEFISCALE, INDIRIZZO, NUMEROCIVICO, COMUNE, CAP, PROVINCIA, SIGLAESTERO, ESIGIBILITA, BOLLO, DATAFATTURA, NUMEROFATTURA, TOTALEDOCUMENTO, IMPRITENUTA, PERCRITACCONTO, PERCPREVIDENZA, TOTPREVIDENZA, CODIVA1, ALIQUOTA1, IMPONIBILE1, IMPOSTA1) " &
            "VALUES (1,7,'1',1,100,'','Beta Spa','09876543217','09876543217','Via Milano','2','Milano','20100','MI','IT','I',0,'2024-03-10 00:00:00','15',183,0,0,0,0,'22',22,150,33);" &
        "CREATE TABLE RIGHIDOC (CODICEAZ LONG, NTESTATA LONG, NRIGO LONG, DESCRIZIONEART TEXT(255), CODICEART TEXT(20), CODICEIVA TEXT(6), ALIQUOTA DOUBLE, PREZZO DOUBLE, IMPORTONETTO DOUBLE, QTA TEXT(20), UM TEXT(10), PSC DOUBLE, PREVIDENZA BIT);" &
        "INSERT INTO RIGHIDOC VALUES (1,7,1,'Consulenza fiscale',NULL,'22',22,100,100,'1','',0,0);" &
        "INSERT INTO RIGHIDOC VALUES (1,7,2,'Pratica',NULL,'22',22,50,50,'1','',0,0);" &
        "CREATE TABLE SCADENZEDOC (CODICEAZ LONG, NTESTATA LONG, CODICE TEXT(10), DATASCAD TEXT(10), IMPORTO DOUBLE);" &
        "INSERT INTO SCADENZEDOC VALUES (1,7,'BB30','2024-04-10',183);" &
        "CREATE TABLE TESTATEDOCBANCA (CODICEAZ LONG, NTESTATA LONG, TIPODOC TEXT(2), DESCABI TEXT(100), DESCCAB TEXT(100), IBANAZIENDA TEXT(34), ABI TEXT(5), CAB TEXT(5));" &
        "CREATE TABLE FILIALIBANCHE (ABI TEXT(5), CAB TEXT(5), BIC TEXT(11));" &
        "CREATE TABLE CONTI (CODICEAZ LONG, CODICE TEXT(18), DESCRIZIONE TEXT(255));"

    ' The database of the Gestionale program, as its SQL reads it: the company 1 (Studio Delta) with its sectional, VAT
    ' code and customer, and invoice 9 (number 20, sectional "/A") with one line of price 100 and three discounts of 10%.
    Private Const DatiGestionale As String =
        "CREATE TABLE AZIENDE (CODICEANA LONG, RAGIONESOCIALE TEXT(255), PARTITAIVA TEXT(11), CODICEFISCALE TEXT(16), INDIRIZZO TEXT(255), NUMEROCIVICO TEXT(8), COMUNE TEXT(60), CAP TEXT(5), PROVINCIA TEXT(2), REGIMEFISCALE TEXT(4), CAUSALERA TEXT(255), DESCRIZIONEBOLLO TEXT(255), CAUSALERAENA TEXT(255), TIPORITENUTA TEXT(4), TIPOCASSA TEXT(4), TIPODOC TEXT(20), TIPODOCP LONG, PERCCASSAPREVIDENZA DOUBLE, CAUSALEFE TEXT(200), TIPOSCORPORO LONG, DICITURAALIMENTARE TEXT(255), DICITURAECOBONUS TEXT(255));" &
        "INSERT INTO AZIENDE VALUES (1,'Studio Delta','04567890126','04567890126','Via Roma','1','Roma','00100','RM','RF01',NULL,NULL,NULL,NULL,NULL,'Fattura',0,0,NULL,0,NULL,NULL);" &
        "CREATE TABLE SEZIONALI (CODICEAZ LONG, CODICESEZIONALE LONG, SIGLA TEXT(10), TIPO TEXT(50), ANNO LONG);" &
        "INSERT INTO SEZIONALI VALUES (1,1,'/A','Fatture elettroniche',2024);" &
        "CREATE TABLE CODICIIVA (CODICEAZ LONG, CODICEIVA TEXT(6), DESCRIZIONE TEXT(255), ALIQUOTA DOUBLE, NATURA TEXT(5), TIPO TEXT(20));" &
        "INSERT INTO CODICIIVA VALUES (1,'22','Iva 22%',22,'','Imponibile');" &
        "CREATE TABLE CLIENTI (CODICEAZ LONG, CODICEANA LONG, PF BIT, NOME TEXT(60), COGNOME TEXT(60), CODICEPA TEXT(7), CODICEIVAES TEXT(6), DESCIVAES TEXT(255), PROTOCOLLOINTENTO TEXT(50), DATARICINTENTO DATETIME, PEC TEXT(255), SIGLAESTERO TEXT(2));" &
        "INSERT INTO CLIENTI VALUES (1,100,0,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'IT');" &
        "CREATE TABLE TESTATEDOC (CODICEAZ LONG, NTESTATA LONG, TIPODOC TEXT(2), SEZIONALE LONG, ANNO LONG, CODICEANA LONG, TITOLO TEXT(20), RAGIONESOCIALE TEXT(255), PARTITAIVA TEXT(11), CODICEFISCALE TEXT(16), INDIRIZZO TEXT(255), NUMEROCIVICO TEXT(8), COMUNE TEXT(60), CAP TEXT(5), PROVINCIA TEXT(2), DATAFATTURA DATETIME, NUMEROFATTURA TEXT(20), TOTALEDOCUMENTO DOUBLE, IMPRITENUTA DOUBLE, PERCRITACCONTO DOUBLE, IMPENASARCO DOUBLE, PERCENASARCO DOUBLE, NOTE1 TEXT(255), " &
            "CODIVA1 TEXT(6), ALIQUOTA1 DOUBLE, IMPONIBILE1 DOUBLE, IMPOSTA1 DOUBLE, CODIVA2 TEXT(6), ALIQUOTA2 DOUBLE, IMPONIBILE2 DOUBLE, IMPOSTA2 DOUBLE, CODIVA3 TEXT(6), ALIQUOTA3 DOUBLE, IMPONIBILE3 DOUBLE, IMPOSTA3 DOUBLE, CODIVA4 TEXT(6), ALIQUOTA4 DOUBLE, IMPONIBILE4 DOUBLE, IMPOSTA4 DOUBLE, CODIVA5 TEXT(6), ALIQUOTA5 DOUBLE, IMPONIBILE5 DOUBLE, IMPOSTA5 DOUBLE);" &
        "INSERT INTO TESTATEDOC (CODICEAZ, NTESTATA, TIPODOC, SEZIONALE, ANNO, CODICEANA, TITOLO, RAGIONESOCIALE, PARTITAIVA, CODICEFISCALE, INDIRIZZO, NUMEROCIVICO, COMUNE, CAP, PROVINCIA, DATAFATTURA, NUMEROFATTURA, TOTALEDOCUMENTO, IMPRITENUTA, PERCRITACCONTO, IMPENASARCO, PERCENASARCO, CODIVA1, ALIQUOTA1, IMPONIBILE1, IMPOSTA1) " &
            "VALUES (1,9,'1',1,2024,100,'','Beta Spa','09876543217','09876543217','Via Milano','2','Milano','20100','MI','2024-03-10 00:00:00','20',88.94,0,0,0,0,'22',22,72.9,16.04);" &
        "CREATE TABLE TESTATEDOC1 (NTESTATA LONG, AZALIMENTARE BIT, BOLLO DOUBLE, CAMBIO DOUBLE, CODICEPA TEXT(7), CODICEVALUTA TEXT(3), ESIGIBILITA TEXT(1), PEC TEXT(255), RIFERIMENTOAMMINISTRAZIONE TEXT(20), SIGLAESTERO TEXT(2), SP BIT, SPESEBANCA DOUBLE, TIPODOCFE TEXT(4));" &
        "INSERT INTO TESTATEDOC1 VALUES (9,0,0,NULL,'0000000',NULL,'I',NULL,NULL,'IT',0,0,'TD01');" &
        "CREATE TABLE RIGHIDOC (CODICEAZ LONG, NTESTATA LONG, RIGO LONG, DESCRIZIONEART TEXT(255), CODICEART TEXT(20), CODICEIVA TEXT(6), ALIQUOTA DOUBLE, PREZZO DOUBLE, IMPORTONETTO DOUBLE, IMPORTOIVATO DOUBLE, QTA TEXT(20), UM TEXT(10), PSC DOUBLE, PSC2 DOUBLE, PSC3 DOUBLE, IMPORTOSC DOUBLE, DESCLOTTO TEXT(50), TAGLIA TEXT(50), COLORE TEXT(50));" &
        "INSERT INTO RIGHIDOC VALUES (1,9,1,'Consulenza',NULL,'22',22,100,72.9,88.94,'1','',10,10,10,0,NULL,NULL,NULL);" &
        "CREATE TABLE RIGHINETTI (CODICEAZ LONG, NTESTATA LONG, RIGO LONG, PREZZO DOUBLE, IMPORTONETTO DOUBLE, IMPORTOSC DOUBLE);" &
        "CREATE TABLE SCADENZEDOC (CODICEAZ LONG, NTESTATA LONG, CODICE TEXT(10), DATASCAD TEXT(10), IMPORTO DOUBLE);" &
        "CREATE TABLE TESTATEDOCBANCA (CODICEAZ LONG, NTESTATA LONG, TIPODOC TEXT(2), DESCABI TEXT(100), DESCCAB TEXT(100), IBANAZIENDA TEXT(34), ABI TEXT(5), CAB TEXT(5));" &
        "CREATE TABLE TESTATEDOCDDT (CODICEAZ LONG, NTESTATA LONG, NUMEROFATTURACOL TEXT(20), ANNO LONG, SEZIONALE LONG, NUMEROFATTURA TEXT(20), DATAFATTURA DATETIME);" &
        "CREATE TABLE R_LINEADDT (NTESTATAVEN LONG, NTESTATADDT LONG, NRIGOVEN LONG);" &
        "CREATE TABLE CODICIPAGAMENTO (CODICEAZ LONG, CODICE TEXT(10), CONDIZIONIPA TEXT(100), MODALITAPA TEXT(100));" &
        "CREATE TABLE VALUTE (CODICE TEXT(3), NDECIMALE LONG);" &
        "CREATE TABLE FILIALIBANCHE (ABI TEXT(5), CAB TEXT(5), BIC TEXT(11));" &
        "CREATE TABLE CONTI (CODICEAZ LONG, CODICE TEXT(18), DESCRIZIONE TEXT(255));"

    ' The Parcellazione program's start of the environment: its database named in its settings, then InizializzaAmbiente.
    Private Shared Function Parcellazione() As FatturaPA.clsImportEsternoParcellazione
        Dim cartella = Path.Combine(Lavoro, "parcellazione")
        Directory.CreateDirectory(cartella)
        ' sqlite3 creates the file and runs the script on it. The import reads it as a SQLite
        ' database despite its .mdb name.
        Sqlite3(Path.Combine(cartella, "DatiParcNET.mdb"), DatiParcellazione)
        Impostazioni()
        ' This setting names the folder, while FatturaPAUI's Connessione names the file.
        SaveSetting("ParcellazioneUI", "Costanti", "Connessione", cartella)
        ' the calling program runs on the Italian culture, as the program's own start does
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        Dim parc As New FatturaPA.clsImportEsternoParcellazione
        ' The GUID given here must match the one later passed to ImportaDaJalvevioParcellazione.
        parc.InizializzaAmbiente(False, "GUID-PARC")
        Return parc
    End Function

    ' A member of the program's module basModulo (Friend in FatturaPA.exe): a field's value, or a method's run, as the
    ' program's own import jobs (Importatore, the workspaces' import commands) call them.
    Private Shared Function Programma(nome As String, ParamArray argomenti() As Object) As Object
        ' basModulo is looked up in the assembly that holds frmImportaCSV.
        Dim modulo = GetType(FatturaPA.frmImportaCSV).Assembly.GetType("FatturaPA.basModulo")
        ' Fields are tried first. GetField and GetMethod find only public members, so a name that
        ' matches neither makes Invoke throw on Nothing.
        Dim campo = modulo.GetField(nome)
        If campo IsNot Nothing Then Return campo.GetValue(Nothing)
        ' The arguments are passed as given, so their count and types must fit the method's
        ' signature.
        Return modulo.GetMethod(nome).Invoke(Nothing, argomenti)
    End Function

    ' Runs a job answering every dialog it opens with OK or Si; returns what the dialogs said.
    Private Shared Function Rispondi(lavoro As Action) As List(Of String)
        Return Risposte.Tutte(lavoro, "OK", "Si")
    End Function

    ' A field of a form (the designer's fields are Friend properties).
    Private Shared Function Campo(o As Object, nome As String) As Object
        ' NonPublic is needed to reach Friend properties. A name that is not a property gives
        ' Nothing, and GetValue then throws.
        Return o.GetType().GetProperty(nome, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).GetValue(o)
    End Function

    Private Shared Function Testi(c As Control) As IEnumerable(Of String)
        ' It collects the texts of all nested controls except buttons and their children, and
        ' drops blanks. The guard uses it to describe a blocked window.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) If(TypeOf x Is Button, {}, {x.Text}.Concat(Testi(x)))).Where(Function(t) t <> "")
    End Function

    ' Appends rows to a CSV file.
    Private Shared Sub Aggiungi(cartella As String, nome As String, ParamArray righe() As String)
        ' Rows are joined with CRLF and end with one, so a later append starts on a new line. The
        ' text is written in code page 1252.
        File.AppendAllText(Path.Combine(cartella, nome), String.Join(vbCrLf, righe) & vbCrLf, Text.Encoding.GetEncoding(1252))
    End Sub

    ' Runs lavoro on the first visible form of type T, once it opens (also inside a dialog's loop).
    Private Shared Sub Quando(Of T As Form)(lavoro As Action(Of T))
        ' A Windows Forms timer ticks on the UI thread whenever messages are pumped, including
        ' inside a dialog's loop. The action therefore runs even while another call waits in a
        ' modal form.
        Dim orologio As New Timer With {.Interval = 100}
        AddHandler orologio.Tick, Sub()
                                      Dim f = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible)
                                      If f Is Nothing Then Return
                                      ' The timer stops before lavoro runs, because lavoro may
                                      ' open its own modal loop, where further ticks would run it
                                      ' again.
                                      orologio.Stop()
                                      lavoro(f)
                                  End Sub
        orologio.Start()
    End Sub

    ' In the child: a dialog that no test answers would wait forever, so the child then ends, telling what is open.
    Private Shared Guardia As Threading.Timer

    Private Shared Sub Impostazioni()
        ' A threading timer runs on a pool thread, so it fires even when the UI thread is stuck in
        ' a dialog. It fires once, after 120 seconds.
        Guardia = New Threading.Timer(Sub()
                                          ' Standard error is captured by the parent and appears
                                          ' in its failure message.
                                          Console.Error.WriteLine("bloccato; finestre: " & String.Join(" / ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType().Name & ":" & f.Text & " " & String.Join(" ", Testi(f)))))
                                          ' Exit code 3 without the end mark makes the parent's
                                          ' assertion fail.
                                          Environment.Exit(3)
                                      End Sub, Nothing, 120000, Threading.Timeout.Infinite)
        SaveSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        ' The connection names Dati.mdb in the folder the parent created.
        SaveSetting("FatturaPAUI", "Costanti", "Connessione", Lavoro & "\Dati.mdb")
        SaveSetting("FatturaPAUI", "Costanti", "CartellaLocale", Lavoro)
    End Sub

    ' The program's start as the application framework makes it, up to the hub, on a database with one company.
    Private Shared Function Avvia() As Form
        ' This seeds company '1', which later queries filter on by CODICEAZ.
        Sqlite3(Path.Combine(Lavoro, "Dati.mdb"), "INSERT INTO AZIENDE (CODICEAZ, RAGIONESOCIALE, PARTITAIVA, CODICEFISCALE, NAZIONE, PROGRESSIVOINVIO) VALUES ('1', 'Alfa Srl', '01234567890', '01234567890', 'IT', 0);")
        Impostazioni()
        ' The start form is shown without blocking, and messages are pumped until frmInputAzienda
        ' is visible.
        Dim avvio As New FatturaPA.frmStartNew
        avvio.Show()
        Dim hub As Form = Nothing
        Attendi(Function()
                    hub = Application.OpenForms.OfType(Of FatturaPA.frmInputAzienda).FirstOrDefault(Function(x) x.Visible)
                    Return hub IsNot Nothing
                End Function)
        Return hub
    End Function

    Private Shared Sub Attendi(condizione As Func(Of Boolean))
        Dim limite = Now.AddSeconds(60)
        Do Until condizione()
            ' The assertion fails only after 60 seconds, and its message lists the open forms.
            Assert.True(Now < limite, "tempo scaduto; finestre: " & String.Join(" / ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType().Name & ":" & f.Text)))
            ' DoEvents lets timers, and the forms opened by the start, make progress while
            ' waiting.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Private Shared Function Trova(Of T As Control)(f As Control, nome As String) As T
        ' Single requires exactly one control of that name anywhere below f, and DirectCast throws
        ' on the wrong type.
        Return DirectCast(f.Controls.Find(nome, True).Single(), T)
    End Function

    ' Reads the test's database with sqlite3.
    Private Shared Function Sql(query As String) As String
        ' The query is passed in double quotes, so it may contain only single quotes. sqlite3
        ' prints one line per row, which is why callers replace vbLf.
        Dim psi As New Diagnostics.ProcessStartInfo("sqlite3", """" & Path.Combine(Lavoro, "Dati.mdb") & """ """ & query & """") With {.RedirectStandardOutput = True, .UseShellExecute = False}
        Using p = Diagnostics.Process.Start(psi)
            ' Output is read to the end before waiting, so a full pipe cannot block the process.
            ' Trim removes the final newline.
            Dim s = p.StandardOutput.ReadToEnd().Trim()
            p.WaitForExit()
            Return s
        End Using
    End Function

    Private Shared Sub Fine()
        ' The empty file "fine" is the mark the parent checks for.
        File.WriteAllText(Path.Combine(Lavoro, "fine"), "")
    End Sub

    ' The parent: a new database where the registry will name it, tmp.mdb where the program copies it from, then the
    ' child run of the test (which ends the process when the program does).
    Private Shared Sub Esegui(test As String)
        ' This guard makes the child's own call after its test body a no-op.
        If Lavoro IsNot Nothing Then Return
        ' A new folder per test gives each child a fresh database and registry.
        Dim dati = Path.Combine(Path.GetTempPath(), "importazioni" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dati)
        ' The program's own schema script builds the database the child will use.
        Sqlite3(Path.Combine(dati, "Dati.mdb"), File.ReadAllText(Path.Combine(DatiMdb.Radice, "003_FatturaPA", "src", "Database", "Dati.sql")))
        ' tmp.mdb is built only when absent, so it is shared by all tests and runs.
        If Not File.Exists(Path.Combine(Comune, "tmp.mdb")) Then
            Directory.CreateDirectory(Comune)
            Sqlite3(Path.Combine(Comune, "tmp.mdb"), File.ReadAllText(Path.Combine(DatiMdb.Radice, "003_FatturaPA", "src", "Database", "Tmp.sql")))
        End If
        ' The same test assembly is run again through mono with the xunit console that launched
        ' this process. -method selects only this test, and -noshadow loads it from its real
        ' location.
        Dim psi As New Diagnostics.ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" -noshadow -method ""{2}.{3}""",
            Environment.GetCommandLineArgs()(0), GetType(ImportazioniTest).Assembly.Location, GetType(ImportazioniTest).FullName, test))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.EnvironmentVariables("IMPORTAZIONI_LAVORO") = dati
        ' its own HOME: a registry and a licence file (none) that the other tests don't touch
        psi.EnvironmentVariables("HOME") = Directory.CreateDirectory(Path.Combine(dati, "home")).FullName
        Using p = Diagnostics.Process.Start(psi)
            ' Both streams are read asynchronously before waiting, so neither pipe can fill and
            ' stall the child.
            Dim errori = p.StandardError.ReadToEndAsync()
            Dim uscita = p.StandardOutput.ReadToEndAsync()
            ' After 180 seconds the child is killed. The second wait lets the kill complete so
            ' ExitCode can be read.
            If Not p.WaitForExit(180000) Then p.Kill()
            p.WaitForExit()
            ' a child that reached its end mark with no failed assertion and then did not end (Mono may hang unloading the
            ' test domain) was stopped: it passed
            Assert.True((p.ExitCode = 0 OrElse Not uscita.Result.Contains("[FAIL]")) AndAlso File.Exists(Path.Combine(dati, "fine")), test & ": " & uscita.Result & errori.Result)
        End Using
    End Sub

    Private Shared Sub Sqlite3(file As String, script As String)
        Dim psi As New Diagnostics.ProcessStartInfo("sqlite3", """" & file & """") With {.RedirectStandardInput = True, .UseShellExecute = False}
        Using p = Diagnostics.Process.Start(psi)
            ' Closing standard input gives sqlite3 end of input, so it runs the script and exits.
            p.StandardInput.Write(script)
            p.StandardInput.Close()
            p.WaitForExit()
        End Using
    End Sub
End Class
