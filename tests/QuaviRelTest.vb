' 002_quaviRel: writing, reading, importing and zipping FatturaPA files, driven through clsFIleFattureXml
' the way the program's lists call it (ApriFileXML first, then the job), on a Dati.mdb made in a
' temporary folder from the shipped schema.
Public Class QuaviRelTest
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder under the system temp path, because xUnit builds a new
    ''' instance of the class for every test. The "N" format gives 32 hex digits with no hyphens, so
    ''' the folder name is safe to use in a path. The constructor fills the folder and Dispose
    ''' deletes it.
    ''' </summary>
    Private ReadOnly Cartella As String = Path.Combine(Path.GetTempPath(), "quavirel_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Dati As String
    Private ReadOnly Connessione As String
    ''' <summary>
    ''' Field initializers run before the constructor body, so this captures the caller's culture
    ''' before it is switched to it-IT, and Dispose can restore it.
    ''' </summary>
    Private ReadOnly Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
    ''' <summary>
    ''' Captured before the constructor redirects TEMP. If TEMP was unset, Dispose passes Nothing
    ''' back, which removes the variable again.
    ''' </summary>
    Private ReadOnly Temp As String = Environment.GetEnvironmentVariable("TEMP")

    Public Sub New()
        ' The program's start (frmStart) runs on the Italian culture; the XML number formatting relies on it.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        Directory.CreateDirectory(Cartella)
        ' TEMP points at the test folder only for this process, so any path the code under test
        ' builds from TEMP falls inside the folder that Dispose deletes.
        Environment.SetEnvironmentVariable("TEMP", Cartella)
        ' The folder must exist first, because Crea writes Dati.mdb inside it. Jet 4.0 OLE DB is a
        ' 32-bit-only provider, so these tests need a 32-bit process.
        Dati = DatiMdb.Crea(Cartella)
        Connessione = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Dati
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Culture and TEMP are restored before the delete. Any exception from the recursive delete
        ' is swallowed, so cleanup never turns a passing test into a failure; in that case the
        ' folder stays in temp.
        Threading.Thread.CurrentThread.CurrentCulture = Culture
        Environment.SetEnvironmentVariable("TEMP", Temp)
        Try
            Directory.Delete(Cartella, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fresh instance opened on the test database. "000001" is the CODICEAZ that every
    ''' helper row carries and that the queries below filter on. Cartella and its Allegati subfolder
    ''' are the third and fourth arguments, and "utente" is the folder name that reappears in the
    ''' zip test's expected path.
    ''' </summary>
    Private Function Apri() As quaviRel.clsFIleFattureXml
        Dim c As New quaviRel.clsFIleFattureXml
        c.ApriFileXML(Connessione, "000001", Cartella, Path.Combine(Cartella, "Allegati"), "utente")
        Return c
    End Function

    ''' <summary>
    ''' Deserializes into the generated FatturaElettronicaType, so the assertions compare typed
    ''' values (Decimal, Date, enum) instead of text. A file that is not valid XML, or that does not
    ''' fit the type, makes Deserialize throw.
    ''' </summary>
    Private Shared Function Leggi(file As String) As quaviRel.FatturaElettronicaType
        Using sr As New StreamReader(file)
            Return CType(New Xml.Serialization.XmlSerializer(GetType(quaviRel.FatturaElettronicaType)).Deserialize(sr), quaviRel.FatturaElettronicaType)
        End Using
    End Function

    ''' <summary>The issuing company and one invoice (progressive 5, header 1) with one line at 22%.</summary>
    Private Sub UnaFattura()
        ' Worked numbers: 2 hours at 100,00 give PREZZOTOTALE 200,00; 22% of 200 gives IMPOSTA
        ' 44,00; 200 + 44 gives the document total of 244,00. Amounts use the Italian decimal
        ' comma, matching the it-IT culture set in the constructor.
        DatiMdb.Riga(Connessione, "AZIENDE", "CODICEAZ", "000001", "RAGIONESOCIALE", "Alfa Srl", "PARTITAIVA", "01234567890",
                     "CODICEFISCALE", "01234567890", "IDCODICE", "01234567890", "NAZIONE", "IT", "REGIMEFISCALE", "RF01",
                     "INDIRIZZO", "Via Roma", "NUMEROCIVICO", "1", "CAP", "00100", "COMUNE", "Roma", "PROVINCIA", "RM")
        ' CODICEDESTINATARIOPA "ABC1234" has seven characters, so the file is expected to be
        ' FPR12. The test that swaps in the six-character "UFABCD" expects FPA12.
        DatiMdb.Riga(Connessione, "T_CESSIONARIO", "CODICEAZ", "000001", "NTESTATA", 1, "PROGRESSIVOINVIO", 5,
                     "RAGIONESOCIALE", "Beta Spa", "PARTITAIVA", "09876543210", "NAZIONE", "IT", "CODICEDESTINATARIOPA", "ABC1234",
                     "INDIRIZZO", "Via Milano", "NUMEROCIVICO", "2", "CAP", "20100", "COMUNE", "Milano", "PROVINCIA", "MI")
        ' Under it-IT the date "10/12/2026" is day first, which is why the assertion expects 10
        ' December 2026.
        DatiMdb.Riga(Connessione, "T_DATIGENERALI", "CODICEAZ", "000001", "NTESTATA", 1, "PROGRESSIVOINVIO", 5,
                     "TIPODOC", "TD01", "DIVISA", "EUR", "DATA", "10/12/2026", "NUMERO", "7", "IMPORTOTOTALEDOCUMENTO", "244,00")
        DatiMdb.Riga(Connessione, "R_DATIBENISERVIZI", "CODICEAZ", "000001", "NTESTATA", 1, "NRIGO", 1, "NUMEROLINEA", "1",
                     "DESCRIZIONE", "Consulenza", "QTA", "2,00", "UM", "ore", "PREZZOUNITARIO", "100,00", "PREZZOTOTALE", "200,00", "ALIQUOTAIVA", "22,00")
        DatiMdb.Riga(Connessione, "R_DATIRIEPILOGO", "CODICEAZ", "000001", "NTESTATA", 1, "NRIGO", 1, "ALIQUOTAIVA", "22,00",
                     "IMPONIBILEIMPORTO", "200,00", "IMPOSTA", "44,00", "ESIGIBILITAIVA", "I")
    End Sub

    <Fact>
    Public Sub LeRigheDiUnaFatturaDiventanoUnFileFatturaPA121CheSiRilegge()
        UnaFattura()
        Dim c = Apri()
        ' The FatturaPA naming pattern: country code and IdCodice, an underscore, then the
        ' progressive padded to five digits, so 5 becomes "00005".
        Dim nome = Path.Combine(Cartella, "IT01234567890_00005.xml")
        Using r As New Risposte()
            ' CreaFile takes the sender id, the progressive as text and the output path.
            ' CreaFileFattureXML then takes the progressive as a number, its five-digit padded
            ' form and header 1, and returns the path it wrote. Visti must stay empty, so no
            ' message may appear during either call.
            Assert.True(c.CreaFile("IT01234567890", "5", False, nome))
            Assert.Equal(nome, c.CreaFileFattureXML(5, "00005", 1))
            Assert.Empty(r.Visti)
        End Using
        Dim f = Leggi(nome)
        Assert.Equal(quaviRel.FormatoTrasmissioneType.FPR12, f.FatturaElettronicaHeader.DatiTrasmissione.FormatoTrasmissione)
        Assert.Equal("5", f.FatturaElettronicaHeader.DatiTrasmissione.ProgressivoInvio)
        Assert.Equal("01234567890", f.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.IdFiscaleIVA.IdCodice)
        Assert.Equal("09876543210", f.FatturaElettronicaHeader.CessionarioCommittente.DatiAnagrafici.IdFiscaleIVA.IdCodice)
        Dim corpo = f.FatturaElettronicaBody.Single()
        ' The expected 244 traces back to the "244,00" stored in IMPORTOTOTALEDOCUMENTO, so the
        ' comma amount is read correctly and written as a decimal number.
        Assert.Equal(244D, corpo.DatiGenerali.DatiGeneraliDocumento.ImportoTotaleDocumento)
        Assert.Equal("7", corpo.DatiGenerali.DatiGeneraliDocumento.Numero)
        Assert.Equal(New Date(2026, 12, 10), corpo.DatiGenerali.DatiGeneraliDocumento.Data)
        Dim linea = corpo.DatiBeniServizi.DettaglioLinee.Single()
        Assert.Equal(2D, linea.Quantita)
        Assert.Equal(200D, linea.PrezzoTotale)
        Dim riepilogo = corpo.DatiBeniServizi.DatiRiepilogo.Single()
        Assert.Equal(200D, riepilogo.ImponibileImporto)
        Assert.Equal(44D, riepilogo.Imposta)
        ' the file is recorded as created for the company and progressive
        Assert.Equal("IT01234567890_00005.xml", DatiMdb.Valore(Connessione, "SELECT NOMEFILEXML FROM FILECREATI WHERE PROGRESSIVOINVIO=?", 5))
    End Sub

    ''' <summary>An invoice file as SDI delivers it: Alfa Srl (the company) sells to Beta Spa.</summary>
    Private Shared Function FileFattura(numero As String, Optional testata As String = Nothing, Optional tipo As String = "TD01") As String
        ' Worked numbers: 1 × 50.00 = 50.00; 22% gives 11.00; the document total is 61.00. Amounts
        ' use the XML decimal dot, unlike the database rows. If testata is not Nothing, If() puts
        ' it in place of the whole standard header. The tipo argument fills TipoDocumento. Child
        ' elements carry no namespace prefix; only the root uses "p:".
        Return "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<p:FatturaElettronica versione=""FPR12"" xmlns:ds=""http://www.w3.org/2000/09/xmldsig#"" xmlns:p=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2"">" &
            If(testata, "<FatturaElettronicaHeader>" &
            "<DatiTrasmissione><IdTrasmittente><IdPaese>IT</IdPaese><IdCodice>01234567890</IdCodice></IdTrasmittente><ProgressivoInvio>00009</ProgressivoInvio>" &
            "<FormatoTrasmissione>FPR12</FormatoTrasmissione><CodiceDestinatario>ABC1234</CodiceDestinatario></DatiTrasmissione>" &
            "<CedentePrestatore><DatiAnagrafici><IdFiscaleIVA><IdPaese>IT</IdPaese><IdCodice>01234567890</IdCodice></IdFiscaleIVA><CodiceFiscale>01234567890</CodiceFiscale>" &
            "<Anagrafica><Denominazione>Alfa Srl</Denominazione></Anagrafica><RegimeFiscale>RF01</RegimeFiscale></DatiAnagrafici>" &
            "<Sede><Indirizzo>Via Roma</Indirizzo><NumeroCivico>1</NumeroCivico><CAP>00100</CAP><Comune>Roma</Comune><Provincia>RM</Provincia><Nazione>IT</Nazione></Sede></CedentePrestatore>" &
            "<CessionarioCommittente><DatiAnagrafici><IdFiscaleIVA><IdPaese>IT</IdPaese><IdCodice>09876543210</IdCodice></IdFiscaleIVA>" &
            "<Anagrafica><Denominazione>Beta Spa</Denominazione></Anagrafica></DatiAnagrafici>" &
            "<Sede><Indirizzo>Via Milano</Indirizzo><NumeroCivico>2</NumeroCivico><CAP>20100</CAP><Comune>Milano</Comune><Provincia>MI</Provincia><Nazione>IT</Nazione></Sede></CessionarioCommittente>" &
            "</FatturaElettronicaHeader>") &
            "<FatturaElettronicaBody><DatiGenerali><DatiGeneraliDocumento><TipoDocumento>" & tipo & "</TipoDocumento><Divisa>EUR</Divisa><Data>2026-11-20</Data>" &
            "<Numero>" & numero & "</Numero><ImportoTotaleDocumento>61.00</ImportoTotaleDocumento></DatiGeneraliDocumento></DatiGenerali>" &
            "<DatiBeniServizi><DettaglioLinee><NumeroLinea>1</NumeroLinea><Descrizione>Manutenzione</Descrizione><Quantita>1.00</Quantita>" &
            "<PrezzoUnitario>50.00</PrezzoUnitario><PrezzoTotale>50.00</PrezzoTotale><AliquotaIVA>22.00</AliquotaIVA></DettaglioLinee>" &
            "<DatiRiepilogo><AliquotaIVA>22.00</AliquotaIVA><ImponibileImporto>50.00</ImponibileImporto><Imposta>11.00</Imposta><EsigibilitaIVA>I</EsigibilitaIVA></DatiRiepilogo></DatiBeniServizi>" &
            "<DatiPagamento><CondizioniPagamento>TP02</CondizioniPagamento><DettaglioPagamento><ModalitaPagamento>MP05</ModalitaPagamento><ImportoPagamento>61.00</ImportoPagamento></DettaglioPagamento></DatiPagamento>" &
            "</FatturaElettronicaBody></p:FatturaElettronica>"
    End Function

    ''' <summary>The company is Beta Spa, the buyer of the file.</summary>
    Private Sub LAziendaCheCompra()
        ' Seeds the company with the buyer's VAT number (09876543210). The tests that use it
        ' expect an imported file to be filed with TIPOAV "A".
        DatiMdb.Riga(Connessione, "AZIENDE", "CODICEAZ", "000001", "RAGIONESOCIALE", "Beta Spa", "PARTITAIVA", "09876543210",
                     "CODICEFISCALE", "09876543210", "IDCODICE", "09876543210", "NAZIONE", "IT", "ELIMINATA", False)
    End Sub

    ''' <summary>
    ''' Seeds the company with the seller's VAT number (01234567890), so FileFattura is an invoice
    ''' that this company issued.
    ''' </summary>
    Private Sub LaSolaAzienda()
        DatiMdb.Riga(Connessione, "AZIENDE", "CODICEAZ", "000001", "RAGIONESOCIALE", "Alfa Srl", "PARTITAIVA", "01234567890",
                     "CODICEFISCALE", "01234567890", "IDCODICE", "01234567890", "NAZIONE", "IT", "ELIMINATA", False)
    End Sub

    <Fact>
    Public Sub UnFileFatturaSiImportaNelleTabelleDelleFatture()
        LaSolaAzienda()
        Dim entrata = Path.Combine(Cartella, "entrata")
        Directory.CreateDirectory(entrata)
        File.WriteAllText(Path.Combine(entrata, "IT01234567890_00009.xml"), FileFattura("FT/31"))
        Dim c = Apri()
        ' Called right after Apri and before every ImportazioneFatture run in these tests.
        c.CancellaCollTestateImportEmesse()
        Using r As New Risposte("OK", "OK")
            c.ImportazioneFatture(New Form, False, "", entrata, True, "import.txt")
            ' Both answers must be used up. Restanti is checked inside the Using block, before the
            ' block ends.
            Assert.Equal(0, r.Restanti)
        End Using
        Assert.Equal(1L, c.ContaFatture)
        Assert.Equal("FT/31", DatiMdb.Valore(Connessione, "SELECT NUMERO FROM T_DATIGENERALI WHERE CODICEAZ=?", "000001"))
        ' Valore returns Object, hence CDec. The value 61 comes from "61.00" in the file, so the
        ' dot decimal is read correctly even under the it-IT culture.
        Assert.Equal(61D, CDec(DatiMdb.Valore(Connessione, "SELECT IMPORTOTOTALEDOCUMENTO FROM T_DATIGENERALI WHERE CODICEAZ=?", "000001")))
        Assert.Equal("Manutenzione", DatiMdb.Valore(Connessione, "SELECT DESCRIZIONE FROM R_DATIBENISERVIZI WHERE CODICEAZ=?", "000001"))
        Assert.Equal(11D, CDec(DatiMdb.Valore(Connessione, "SELECT IMPOSTA FROM R_DATIRIEPILOGO WHERE CODICEAZ=?", "000001")))
        ' The company is the seller here, so the counterpart row holds the buyer, Beta Spa.
        Assert.Equal("Beta Spa", DatiMdb.Valore(Connessione, "SELECT RAGIONESOCIALE FROM T_CESSIONARIO WHERE CODICEAZ=?", "000001"))
        ' No log file is created when every file imports. Compare the rejected-header test, where
        ' the same relative name "import.txt" appears inside Cartella with one line.
        Assert.False(File.Exists(Path.Combine(Cartella, "import.txt")))
    End Sub

    <Fact>
    Public Sub UnaSolaFaseSalNonRiempieLeAltre()
        LaSolaAzienda()
        Dim entrata = Path.Combine(Cartella, "entrata")
        Directory.CreateDirectory(entrata)
        ' A DatiSAL block is placed right after DatiGeneraliDocumento, carrying a single
        ' RiferimentoFase of 1.
        File.WriteAllText(Path.Combine(entrata, "IT01234567890_00009.xml"), FileFattura("FT/31").Replace("</DatiGeneraliDocumento>", "</DatiGeneraliDocumento><DatiSAL><RiferimentoFase>1</RiferimentoFase></DatiSAL>"))
        Dim c = Apri()
        c.CancellaCollTestateImportEmesse()
        ' Unlike the Using form, Tutte here is not checked for unused answers. The test only looks
        ' at the resulting columns.
        Risposte.Tutte(Sub() c.ImportazioneFatture(New Form, False, "", entrata, True, "import.txt"), "OK", "Si")
        Assert.Equal("1", DatiMdb.Valore(Connessione, "SELECT RIFERIMENTOFASE1 FROM T_DATIGENERALI WHERE NUMERO=?", "FT/31"))
        ' Appending "" turns the Object result into a String for the comparison.
        Assert.Equal("", DatiMdb.Valore(Connessione, "SELECT RIFERIMENTOFASE2 FROM T_DATIGENERALI WHERE NUMERO=?", "FT/31") & "")
    End Sub

    <Fact>
    Public Sub UnFileConLaTestataRovinataVieneRifiutato()
        LaSolaAzienda()
        Dim entrata = Path.Combine(Cartella, "entrata")
        Directory.CreateDirectory(entrata)
        ' The replacement header has only a DatiTrasmissione with FormatoTrasmissione "XX99", and
        ' none of the seller or buyer data.
        File.WriteAllText(Path.Combine(entrata, "rotto.xml"), FileFattura("FT/32", "<FatturaElettronicaHeader><DatiTrasmissione><FormatoTrasmissione>XX99</FormatoTrasmissione></DatiTrasmissione></FatturaElettronicaHeader>"))
        Dim c = Apri()
        c.CancellaCollTestateImportEmesse()
        Using r As New Risposte("OK", "OK")
            c.ImportazioneFatture(New Form, False, "", entrata, True, "import.txt")
            Assert.Equal(0, r.Restanti)
        End Using
        Assert.Equal(0L, c.ContaFatture)
        ' Valore returns Nothing when the query yields no row, so Assert.Null means T_DATIGENERALI
        ' stayed empty.
        Assert.Null(DatiMdb.Valore(Connessione, "SELECT NUMERO FROM T_DATIGENERALI"))
        ' No number or date was read, so the message has two spaces after "nr" and ends with "del
        ' ". Exactly one line is expected.
        Assert.Equal("Il file rotto.xml non è stato importato Fattura nr  del ", File.ReadAllLines(Path.Combine(Cartella, "import.txt")).Single())
    End Sub

    <Fact>
    Public Sub ImportaFileXmlNewSaltaLeSezioniAssentiERifiutaUnFileMancanteORovinato()
        ' This test calls ImportaFileXmlNew directly: no company is seeded and
        ' CancellaCollTestateImportEmesse is not called first.
        Dim c = Apri()
        Dim buono = Path.Combine(Cartella, "IT01234567890_00009.xml")
        File.WriteAllText(buono, FileFattura("FT/31"))
        ' The first 300 characters cut the XML off inside the header, so the file is not
        ' well-formed.
        File.WriteAllText(Path.Combine(Cartella, "rotto.xml"), FileFattura("FT/32").Substring(0, 300))
        Dim esito As Boolean
        ' the sections the file leaves out raise no error notice
        Assert.Empty(Risposte.Tutte(Sub() esito = c.ImportaFileXmlNew(buono), "Si"))
        Assert.True(esito)
        Assert.Empty(Risposte.Tutte(Sub() esito = c.ImportaFileXmlNew(Path.Combine(Cartella, "rotto.xml")), "Si"))
        Assert.False(esito)
        ' The missing file yields exactly one notice, which must contain "Errore: 53", and a False
        ' result.
        Assert.Contains("Errore: 53", Risposte.Tutte(Sub() esito = c.ImportaFileXmlNew(Path.Combine(Cartella, "manca.xml")), "Si").Single())
        Assert.False(esito)
        ' only the good file made a supplier and a customer
        Assert.Equal(1, CInt(DatiMdb.Valore(Connessione, "SELECT COUNT(*) FROM AZIENDE")))
        Assert.Equal(1, CInt(DatiMdb.Valore(Connessione, "SELECT COUNT(*) FROM T_CESSIONARIO")))
    End Sub

    <Fact>
    Public Sub UnoZipDiFattureSiCreaESiEstrae()
        Dim esporta = Path.Combine(Cartella, "esporta")
        Directory.CreateDirectory(esporta)
        File.WriteAllText(Path.Combine(esporta, "IT01234567890_00001.xml"), FileFattura("1"))
        File.WriteAllText(Path.Combine(esporta, "IT01234567890_00002.xml"), FileFattura("2"))
        ' the user's working folder, which the program's start makes
        Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ZallaFen", "utente"))
        Dim c = Apri()
        ' CreaFileZIP takes the folder holding the XML files and returns the full path of the
        ' archive it wrote.
        Dim zip = c.CreaFileZIP(esporta)
        Assert.Equal("Fatturexmlexport.zip", Path.GetFileName(zip))
        Dim estratti = c.EstraiFileZIP(New Form, zip)
        ' The files are extracted under Mafatturexml in Cartella, inside a subfolder named after
        ' the "utente" argument given to ApriFileXML. Replacing backslashes makes the comparison
        ' hold on any directory separator.
        Assert.Equal(Path.Combine(Cartella, "Mafatturexml", "utente"), estratti.Replace("\", Path.DirectorySeparatorChar))
        ' Directory.GetFiles does not guarantee any order, so both names are sorted before the
        ' comparison.
        Assert.Equal({"IT01234567890_00001.xml", "IT01234567890_00002.xml"}, Directory.GetFiles(estratti).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        ' The extracted text must match the original string exactly, not just parse to the same
        ' invoice.
        Assert.Equal(FileFattura("2"), File.ReadAllText(Path.Combine(estratti, "IT01234567890_00002.xml")))
    End Sub

    ''' <summary>A signed invoice (CAdES .p7m, DER) as a signing device makes it: FT/40 by Alfa Srl.</summary>
    Private Const FirmataP7m As String =
        "MIIGhwYJKoZIhvcNAQcCoIIGeDCCBnQCAQExDTALBglghkgBZQMEAgEwggMQBgkqhkiG9w0BBwGgggMBBIIC/Tw/eG1sIHZlcnNpb249IjEuMCIgZW5jb2Rpbmc9IlVURi04Ij8+PHA6RmF0dHVyYU" &
        "VsZXR0cm9uaWNhIHZlcnNpb25lPSJGUFIxMiIgeG1sbnM6cD0iaHR0cDovL2l2YXNlcnZpemkuYWdlbnppYWVudHJhdGUuZ292Lml0L2RvY3MveHNkL2ZhdHR1cmUvdjEuMiI+PEZhdHR1cmFFbGV0" &
        "dHJvbmljYUhlYWRlcj48RGF0aVRyYXNtaXNzaW9uZT48SWRUcmFzbWl0dGVudGU+PElkUGFlc2U+SVQ8L0lkUGFlc2U+PElkQ29kaWNlPjAxMjM0NTY3ODkwPC9JZENvZGljZT48L0lkVHJhc21pdH" &
        "RlbnRlPjxQcm9ncmVzc2l2b0ludmlvPjAwMDQwPC9Qcm9ncmVzc2l2b0ludmlvPjxGb3JtYXRvVHJhc21pc3Npb25lPkZQUjEyPC9Gb3JtYXRvVHJhc21pc3Npb25lPjxDb2RpY2VEZXN0aW5hdGFy" &
        "aW8+QUJDMTIzNDwvQ29kaWNlRGVzdGluYXRhcmlvPjwvRGF0aVRyYXNtaXNzaW9uZT48L0ZhdHR1cmFFbGV0dHJvbmljYUhlYWRlcj48RmF0dHVyYUVsZXR0cm9uaWNhQm9keT48RGF0aUdlbmVyYW" &
        "xpPjxEYXRpR2VuZXJhbGlEb2N1bWVudG8+PFRpcG9Eb2N1bWVudG8+VEQwMTwvVGlwb0RvY3VtZW50bz48RGl2aXNhPkVVUjwvRGl2aXNhPjxEYXRhPjIwMjYtMTEtMjA8L0RhdGE+PE51bWVybz5G" &
        "VC80MDwvTnVtZXJvPjxJbXBvcnRvVG90YWxlRG9jdW1lbnRvPjYxLjAwPC9JbXBvcnRvVG90YWxlRG9jdW1lbnRvPjwvRGF0aUdlbmVyYWxpRG9jdW1lbnRvPjwvRGF0aUdlbmVyYWxpPjwvRmF0dH" &
        "VyYUVsZXR0cm9uaWNhQm9keT48L3A6RmF0dHVyYUVsZXR0cm9uaWNhPqCCAggwggIEMIIBbaADAgECAhRKkbEVlZoTwRuCYRzXMcTIGLOnODANBgkqhkiG9w0BAQsFADATMREwDwYDVQQDDAhBbGZh" &
        "IFNybDAgFw0yNjEyMTUwMzM1MDhaGA8yMTI2MTEyMTAzMzUwOFowEzERMA8GA1UEAwwIQWxmYSBTcmwwgZ8wDQYJKoZIhvcNAQEBBQADgY0AMIGJAoGBANMYnpiemSIG05sy2UsIwPu22mpHEQlE3P" &
        "zJuv1jfayBl4aL2lXR6Ea3kOlc4HbpfyZ9lJ6nmS8fazQLO6B/iio/94OpMFwkcXkEpbr9C8F4r1GGQOBSZq3EghNHrHrJM8MZ20b7cjSFX6/mxPBIOKAA6hslAftlgsb423AOYygZAgMBAAGjUzBR" &
        "MB0GA1UdDgQWBBQfD0HyccBh7PXehBK4GCSBphPkEzAfBgNVHSMEGDAWgBQfD0HyccBh7PXehBK4GCSBphPkEzAPBgNVHRMBAf8EBTADAQH/MA0GCSqGSIb3DQEBCwUAA4GBACOWb44CIx3/AXcfry" &
        "Nq5Ybd7QkV9zDDVAsbi2/ob64/IFd+YkdgZDmKLQ7LGwA2BzGydmaHvveXfNOKG1o/928he2t5jPeUg6aPuDKLMJiW3Qk4LLzgHQoclVx9Ml5CWwVxNPXmhemZbodyx8W0L22QNQ9TvQ4Oy6HZ0yuc" &
        "kSMoMYIBPjCCAToCAQEwKzATMREwDwYDVQQDDAhBbGZhIFNybAIUSpGxFZWaE8EbgmEc1zHEyBizpzgwCwYJYIZIAWUDBAIBoGkwGAYJKoZIhvcNAQkDMQsGCSqGSIb3DQEHATAcBgkqhkiG9w0BCQ" &
        "UxDxcNMjYxMjE1MDMzNTEzWjAvBgkqhkiG9w0BCQQxIgQg1ZYw6yFUs1ZlUwLBU0G2tO5sZGmd8lvq1OhgVX3ty9MwDQYJKoZIhvcNAQEBBQAEgYCCpgCgXDwXVv4yz+46YMANjmwwaqWD/FKS5R5F" &
        "o0gUZaB3S/5CM22O86XlImfHuyXKOAKSI7CjYdMcznRYSuG36ZbPEKH5lZp08JQ3KgUYROoNs+SlvpzSaM+xusfuB1UNu9zIuaps44UxVmKPUWWyHc3CyVKZvKuBsqCfxdvKtQ=="
    <Fact>
    Public Sub UnaFatturaFirmataP7mRestituisceIlSuoXml()
        Dim p7m = Path.Combine(Cartella, "IT01234567890_00040.xml.p7m")
        ' Written as raw DER bytes under a ".xml.p7m" name, the form in which a signed invoice
        ' arrives.
        File.WriteAllBytes(p7m, Convert.FromBase64String(FirmataP7m))
        Dim c = Apri()
        Dim estratto = c.EstraiFileFirmato(p7m)
        ' The returned path is built from the p7m name lower-cased and stripped of ".xml.p7m":
        ' "IT01234567890_00040.xml.p7m" becomes the folder "it01234567890_00040" in Cartella,
        ' holding "it01234567890_00040.xml".
        Assert.Equal(Path.Combine(Cartella, "it01234567890_00040", "it01234567890_00040.xml"), estratto.Replace("\", Path.DirectorySeparatorChar))
        Assert.Equal("FT/40", Leggi(estratto).FatturaElettronicaBody(0).DatiGenerali.DatiGeneraliDocumento.Numero)
    End Sub

    <Fact>
    Public Sub UnaFatturaRicevutaDallAziendaSiImportaTraGliAcquisti()
        LAziendaCheCompra()
        Dim entrata = Path.Combine(Cartella, "entrata")
        Directory.CreateDirectory(entrata)
        File.WriteAllText(Path.Combine(entrata, "IT01234567890_00009.xml"), FileFattura("FT/31"))
        Dim c = Apri()
        c.CancellaCollTestateImportEmesse()
        Using r As New Risposte("OK", "OK")
            c.ImportazioneFatture(New Form, False, "", entrata, True, "import.txt")
            Assert.Equal(0, r.Restanti)
        End Using
        Assert.Equal(1L, c.ContaFatture)
        ' The company matches the buyer (09876543210), so the invoice is stored with TIPOAV "A".
        Assert.Equal("A", DatiMdb.Valore(Connessione, "SELECT TIPOAV FROM T_DATIGENERALI WHERE NUMERO=?", "FT/31"))
        ' the supplier is kept on the invoice's counterpart row
        Assert.Equal("01234567890", DatiMdb.Valore(Connessione, "SELECT PARTITAIVA FROM T_CESSIONARIO WHERE CODICEAZ=?", "000001"))
    End Sub

    <Fact>
    Public Sub DueAllegatiSenzaEstensioneConLoStessoNomeRestanoDue()
        LAziendaCheCompra()
        Dim entrata = Path.Combine(Cartella, "entrata")
        Directory.CreateDirectory(entrata)
        ' The folder is created beforehand, matching the fourth argument that Apri passes to
        ' ApriFileXML.
        Directory.CreateDirectory(Path.Combine(Cartella, "Allegati"))
        For Each n In {"31", "32"}
            ' Both files carry an attachment named "documento", with no extension, of format PDF.
            ' The contents are the ASCII text "31" and "32" in base64, so each saved file can be
            ' recognised after import.
            File.WriteAllText(Path.Combine(entrata, "IT01234567890_000" & n & ".xml"), FileFattura("FT/" & n).Replace("</FatturaElettronicaBody>",
                "<Allegati><NomeAttachment>documento</NomeAttachment><FormatoAttachment>PDF</FormatoAttachment><Attachment>" & Convert.ToBase64String(Text.Encoding.ASCII.GetBytes(n)) & "</Attachment></Allegati></FatturaElettronicaBody>"))
        Next
        Dim c = Apri()
        c.CancellaCollTestateImportEmesse()
        Risposte.Tutte(Sub() c.ImportazioneFatture(New Form, False, "", entrata, True, "import.txt"), "OK")
        ' Two files must remain, holding "31" and "32". The second attachment must not replace the
        ' first even though the names are the same.
        Assert.Equal({"31", "32"}, Directory.GetFiles(Path.Combine(Cartella, "Allegati")).Select(Function(f) File.ReadAllText(f)).OrderBy(Function(t) t))
    End Sub

    <Fact>
    Public Sub UnaFatturaGiaPresenteSovrascrittaRestaUnaSola()
        LaSolaAzienda()
        Dim entrata = Path.Combine(Cartella, "entrata")
        Directory.CreateDirectory(entrata)
        File.WriteAllText(Path.Combine(entrata, "IT01234567890_00009.xml"), FileFattura("FT/31"))
        Dim c = Apri()
        c.CancellaCollTestateImportEmesse()
        ' Five answers span the two imports. Restanti is checked inside the block, so all five
        ' must be used.
        Using r As New Risposte("OK", "OK", "OK", "Sovrascrivi", "OK")
            c.ImportazioneFatture(New Form, False, "", entrata, True, "import.txt")
            c.ImportazioneFatture(New Form, False, "", entrata, True, "import.txt")
            Assert.Equal(0, r.Restanti)
            ' Visti is zero-based, so Visti(3) is the fourth message, the one at the same position
            ' as the "Sovrascrivi" answer. The file date 2026-11-20 appears as 20/11/2026.
            Assert.Contains("Il documento nr. FT/31 del 20/11/2026", r.Visti(3))
        End Using
        ' After overwriting, one header row and one line row remain, so the earlier rows were
        ' replaced, not duplicated.
        Assert.Equal(1, CInt(DatiMdb.Valore(Connessione, "SELECT COUNT(*) FROM T_DATIGENERALI WHERE NUMERO=?", "FT/31")))
        Assert.Equal(1, CInt(DatiMdb.Valore(Connessione, "SELECT COUNT(*) FROM R_DATIBENISERVIZI")))
    End Sub

    <Fact>
    Public Sub UnCarattereDiControlloNonLasciaUnPuntoEVirgolaNelFile()
        UnaFattura()
        ' Cambia sets every row, and UnaFattura wrote only one line. The character inserted is
        ' U+001F, a control character.
        DatiMdb.Cambia(Connessione, "R_DATIBENISERVIZI", "DESCRIZIONE", "Consu" & ChrW(&H1F) & "lenza")
        Dim c = Apri()
        Dim nome = Path.Combine(Cartella, "IT01234567890_00005.xml")
        c.CreaFile("IT01234567890", "5", False, nome)
        c.CreaFileFattureXML(5, "00005", 1)
        ' XML 1.0 forbids U+001F even as a character reference, so Leggi would fail if the
        ' character reached the file in any form. The expected text is the description with the
        ' character dropped.
        Assert.Equal("Consulenza", Leggi(nome).FatturaElettronicaBody(0).DatiBeniServizi.DettaglioLinee.Single().Descrizione)
    End Sub

    <Fact>
    Public Sub UnCodiceDestinatarioDiSeiCaratteriDaUnaFatturaPA()
        UnaFattura()
        ' Six characters instead of the seven seeded by UnaFattura.
        DatiMdb.Cambia(Connessione, "T_CESSIONARIO", "CODICEDESTINATARIOPA", "UFABCD")
        Dim c = Apri()
        Dim nome = Path.Combine(Cartella, "IT01234567890_00005.xml")
        c.CreaFile("IT01234567890", "5", False, nome)
        c.CreaFileFattureXML(5, "00005", 1)
        Dim f = Leggi(nome)
        Assert.Equal(quaviRel.FormatoTrasmissioneType.FPA12, f.FatturaElettronicaHeader.DatiTrasmissione.FormatoTrasmissione)
        Assert.Equal("UFABCD", f.FatturaElettronicaHeader.DatiTrasmissione.CodiceDestinatario)
    End Sub

    <Fact>
    Public Sub UnDocumentoTD07DiventaUnaFatturaSemplificataFSM10()
        UnaFattura()
        DatiMdb.Cambia(Connessione, "T_DATIGENERALI", "TIPODOC", "TD07")
        Dim c = Apri()
        Dim nome = Path.Combine(Cartella, "IT01234567890_00005.xml")
        Using r As New Risposte()
            c.CreaFile("IT01234567890", "5", False, nome)
            c.CreaFileFattureXML(5, "00005", 1)
            Assert.Empty(r.Visti)
        End Using
        ' The FSM10 output is checked as raw text and through the clsFatturaSemplificata readers,
        ' which take the file path, instead of through Leggi.
        Assert.Contains("<FormatoTrasmissione>FSM10</FormatoTrasmissione>", File.ReadAllText(nome))
        Dim s As New clsSemplificataFSM10.clsFatturaSemplificata
        Assert.Equal("Alfa Srl", s.RagioneSocialeCedentePrestatore(nome))
        Assert.Equal("Beta Spa", s.RagioneSocialeCessionarioCommittente(nome))
        Assert.Equal("TD07", s.TipoDoc(nome))
        Assert.Equal("7", s.NumeroDoc(nome))
    End Sub

    <Fact>
    Public Sub UnaNotaSemplificataTD08PortaLaFatturaRettificataEUnRiepilogoSenzaAliquota()
        UnaFattura()
        DatiMdb.Cambia(Connessione, "T_DATIGENERALI", "TIPODOC", "TD08")
        DatiMdb.Cambia(Connessione, "T_DATIGENERALI", "NUMEROFR", "FT/3")
        DatiMdb.Cambia(Connessione, "T_DATIGENERALI", "ELEMENTIRETTIFICATI", "Prezzo")
        ' The summary row loses its VAT rate. The expected Imposta 44.00 still comes from the
        ' "44,00" IMPOSTA column.
        DatiMdb.Cambia(Connessione, "R_DATIRIEPILOGO", "ALIQUOTAIVA", DBNull.Value)
        Dim c = Apri()
        Dim nome = Path.Combine(Cartella, "IT01234567890_00005.xml")
        ' silent, as the program's API callers run it: an error is not shown, and the checks below see its result
        c.ImpostaSilenteApi(True)
        ' Finally resets the silent flag even if CreaFile or CreaFileFattureXML throws.
        Try
            c.CreaFile("IT01234567890", "5", False, nome)
            c.CreaFileFattureXML(5, "00005", 1)
        Finally
            c.ImpostaSilenteApi(False)
        End Try
        Dim x As New Xml.XmlDocument
        x.Load(nome)
        ' Unprefixed XPath names match only elements in no namespace, so these lookups also
        ' require DatiFatturaRettificata and DatiIVA to be written without one.
        Assert.Equal("FT/3", x.SelectSingleNode("//DatiFatturaRettificata/NumeroFR").InnerText)
        Assert.Equal("Prezzo", x.SelectSingleNode("//DatiFatturaRettificata/ElementiRettificati").InnerText)
        ' The Italian "44,00" must come out with a decimal dot, as "44.00".
        Assert.Equal("44.00", x.SelectSingleNode("//DatiBeniServizi/DatiIVA/Imposta").InnerText)
    End Sub

    <Fact>
    Public Sub UnaFatturaSemplificataAUnPrivatoPortaIlSuoCodiceFiscale()
        UnaFattura()
        DatiMdb.Cambia(Connessione, "T_DATIGENERALI", "TIPODOC", "TD07")
        ' An empty VAT number and a filled tax code describe a private buyer.
        DatiMdb.Cambia(Connessione, "T_CESSIONARIO", "PARTITAIVA", "")
        DatiMdb.Cambia(Connessione, "T_CESSIONARIO", "CODICEFISCALE", "RSSMRA80A01H501U")
        Dim c = Apri()
        Dim nome = Path.Combine(Cartella, "IT01234567890_00005.xml")
        c.CreaFile("IT01234567890", "5", False, nome)
        c.CreaFileFattureXML(5, "00005", 1)
        Dim x As New Xml.XmlDocument
        x.Load(nome)
        Assert.Equal("RSSMRA80A01H501U", x.SelectSingleNode("//CessionarioCommittente/IdentificativiFiscali/CodiceFiscale").InnerText)
        ' The "//" search covers every depth under CessionarioCommittente, so no IdFiscaleIVA may
        ' appear anywhere in it.
        Assert.Null(x.SelectSingleNode("//CessionarioCommittente//IdFiscaleIVA"))
    End Sub

    <Fact>
    Public Sub UnAutofatturaChiedeSeEVenditaOAcquisto()
        ' a self-billing document (TD17) that the company, the buyer, issues: the code asks which side it is
        LAziendaCheCompra()
        Dim entrata = Path.Combine(Cartella, "entrata")
        Directory.CreateDirectory(entrata)
        File.WriteAllText(Path.Combine(entrata, "IT01234567890_00010.xml"), FileFattura("AF/1", tipo:="TD17"))
        Dim c = Apri()
        c.CancellaCollTestateImportEmesse()
        ' Three answers are given and all must be used: the second is the "Acquisto" choice, given
        ' at the same position as the message checked at Visti(1).
        Using r As New Risposte("OK", "Acquisto", "OK")
            c.ImportazioneFatture(New Form, False, "", entrata, True, "import.txt")
            Assert.Equal(0, r.Restanti)
            Assert.Contains("Documento nr. AF/1 del 20/11/2026", r.Visti(1))
        End Using
        ' The "Acquisto" answer files the self-billed document as a purchase, TIPOAV "A".
        Assert.Equal("A", DatiMdb.Valore(Connessione, "SELECT TIPOAV FROM T_DATIGENERALI WHERE NUMERO=?", "AF/1"))
    End Sub
End Class

''' <summary>Makes Dati.mdb in a folder from the shipped schema, as the program's first run does.</summary>
Public Module DatiMdb
    Public ReadOnly Property Radice As String
        Get
            ' Walks up from the test binaries' folder until a directory contains 003_FatturaPA. If
            ' no ancestor has it, Parent becomes Nothing at the root and the next FullName access
            ' throws.
            Dim d = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            While Not Directory.Exists(Path.Combine(d.FullName, "003_FatturaPA"))
                d = d.Parent
            End While
            Return d.FullName
        End Get
    End Property

    ''' <summary>sqlite3 Dati.mdb &lt; Dati.sql, then the schema steps of the program's Conversioni
    ''' (003 basConversioni.vb: its CREATE TABLE / ALTER TABLE statements, in order).</summary>
    Public Function Crea(cartella As String) As String
        Dim file = Path.Combine(cartella, "Dati.mdb")
        ' The path is quoted so a folder with spaces reaches sqlite3 as one argument. Redirecting
        ' standard input requires UseShellExecute to be False.
        Dim psi As New Diagnostics.ProcessStartInfo("sqlite3", """" & file & """") With {.RedirectStandardInput = True, .UseShellExecute = False}
        Using p = Diagnostics.Process.Start(psi)
            p.StandardInput.Write(IO.File.ReadAllText(Path.Combine(Radice, "003_FatturaPA", "src", "Database", "Dati.sql")))
            ' Closing standard input ends the script for sqlite3, and WaitForExit makes sure the
            ' file is complete before Jet opens it.
            p.StandardInput.Close()
            p.WaitForExit()
        End Using
        Dim cn As New ADODB.Connection
        cn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & file)
        Dim sorgente = IO.File.ReadAllText(Path.Combine(Radice, "003_FatturaPA", "src", "basConversioni.vb"))
        ' Matches each Base.Execute call whose argument is a single string literal. The group
        ' accepts any character except a quote, or a doubled quote (VB's escape), so a literal
        ' with embedded quotes is captured whole. A call built with & or a variable does not match
        ' and is skipped.
        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(sorgente, "Base\.Execute\(""((?:[^""]|"""")*)""\)")
            ' Undoes VB's quote doubling: a captured DEFAULT ""A"" becomes DEFAULT "A". The
            ' statements run in the order they appear in the source file.
            Dim sql = m.Groups(1).Value.Replace("""""", """")
            ' Only schema statements run, and the test is case-insensitive. A statement with
            ' leading whitespace would not match.
            If sql.StartsWith("CREATE TABLE", StringComparison.OrdinalIgnoreCase) OrElse sql.StartsWith("ALTER TABLE", StringComparison.OrdinalIgnoreCase) Then
                Try
                    cn.Execute(sql)
                Catch ex As Exception
                    ' a step already applied (the code checks for the table or column first)
                End Try
            End If
        Next
        cn.Close()
        Return file
    End Function

    ''' <summary>Adds a row through an updatable recordset: name, value, name, value, ...</summary>
    Public Sub Riga(connessione As String, tabella As String, ParamArray campi() As Object)
        ' Arguments come in name and value pairs. An odd count makes campi(i + 1) run past the end
        ' and throw IndexOutOfRangeException. Every call opens and closes its own connection.
        Dim cn As New ADODB.Connection
        cn.Open(connessione)
        Dim rs As New ADODB.Recordset
        ' A keyset cursor with optimistic locking is updatable, which AddNew and Update need. The
        ' SELECT only serves to open the table for writing.
        rs.Open("SELECT * FROM " & tabella, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        rs.AddNew()
        For i = 0 To campi.Length - 1 Step 2
            rs.Fields(CStr(campi(i))).Value = campi(i + 1)
        Next
        rs.Update()
        rs.Close()
        cn.Close()
    End Sub

    ''' <summary>Sets a field on every row of a table, through an updatable recordset.</summary>
    Public Sub Cambia(connessione As String, tabella As String, campo As String, valore As Object)
        ' With no rows the loop does nothing. In these tests the tables hold the single row from
        ' UnaFattura, so it changes that one row.
        Dim cn As New ADODB.Connection
        cn.Open(connessione)
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT * FROM " & tabella, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        While Not rs.EOF
            rs.Fields(campo).Value = valore
            ' Update is called on each row before MoveNext, so every change is saved.
            rs.Update()
            rs.MoveNext()
        End While
        rs.Close()
        cn.Close()
    End Sub

    ''' <summary>The first field of the first row of a query whose values travel as ? parameters.</summary>
    Public Function Valore(connessione As String, sql As String, ParamArray valori() As Object) As Object
        Dim cn As New ADODB.Connection
        cn.Open(connessione)
        Dim cmd As New ADODB.Command With {.ActiveConnection = cn, .CommandText = sql}
        For Each v In valori
            ' Values bind to the ? marks by position, all as wide-character text, numbers
            ' included. Math.Max keeps the size at 1 or more, so an empty string or Nothing still
            ' gets a valid parameter size.
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(v)), v))
        Next
        Dim rs As New ADODB.Recordset
        rs.Open(cmd, Nothing, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        ' Returns Nothing when there is no row. Otherwise it returns the field's raw value, which
        ' may be DBNull for an empty column.
        Dim r As Object = If(rs.EOF, Nothing, rs.Fields(0).Value)
        rs.Close()
        cn.Close()
        Return r
    End Function
End Module
