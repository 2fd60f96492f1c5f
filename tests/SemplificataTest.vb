' 004_clsSemplificataFSM10: reading a simplified invoice (FSM10) through clsFatturaSemplificata, as the
' program's lists and 002's import call it.
Public Class SemplificataTest
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own folder, named with a GUID in the "N" format (32 hex digits, no
    ''' hyphens), so one test's XML and database never meet another's.
    ''' </summary>
    Private ReadOnly Cartella As String = Path.Combine(Path.GetTempPath(), "fsm10_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The field is read as it is initialised, before the constructor body changes the culture, so
    ''' it holds the runner's culture and Dispose can put it back.
    ''' </summary>
    Private ReadOnly Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
    Private ReadOnly NomeFile As String

    Public Sub New()
        ' With it-IT, Date.ToString gives the Italian date and time format. The DataDoc assertion
        ' formats its expected date under this same culture, so both sides agree.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        Directory.CreateDirectory(Cartella)
        ' The progressive 00012 is both in the file name and in ProgressivoInvio, so the
        ' IdentificativoSDI assertion holds whichever of the two is read.
        NomeFile = Path.Combine(Cartella, "IT01234567890_00012.xml")
        ' Alfa Srl sells to Mario Rossi with a simplified invoice.
        File.WriteAllText(NomeFile, "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<p:FatturaElettronicaSemplificata versione=""FSM10"" xmlns:p=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.0"">" &
            "<FatturaElettronicaHeader><DatiTrasmissione><IdTrasmittente><IdPaese>IT</IdPaese><IdCodice>01234567890</IdCodice></IdTrasmittente>" &
            "<ProgressivoInvio>00012</ProgressivoInvio><FormatoTrasmissione>FSM10</FormatoTrasmissione><CodiceDestinatario>0000000</CodiceDestinatario></DatiTrasmissione>" &
            "<CedentePrestatore><IdFiscaleIVA><IdPaese>IT</IdPaese><IdCodice>01234567890</IdCodice></IdFiscaleIVA><Denominazione>Alfa Srl</Denominazione>" &
            "<Sede><Indirizzo>Via Roma</Indirizzo><CAP>00100</CAP><Comune>Roma</Comune><Nazione>IT</Nazione></Sede><RegimeFiscale>RF01</RegimeFiscale></CedentePrestatore>" &
            "<CessionarioCommittente><IdentificativiFiscali><IdFiscaleIVA><IdPaese>IT</IdPaese><IdCodice>05555555555</IdCodice></IdFiscaleIVA></IdentificativiFiscali>" &
            "<AltriDatiIdentificativi><Nome>Mario</Nome><Cognome>Rossi</Cognome><Sede><Indirizzo>Via Po</Indirizzo><CAP>10100</CAP><Comune>Torino</Comune><Nazione>IT</Nazione></Sede></AltriDatiIdentificativi>" &
            "</CessionarioCommittente></FatturaElettronicaHeader>" &
            "<FatturaElettronicaBody><DatiGenerali><DatiGeneraliDocumento><TipoDocumento>TD07</TipoDocumento><Divisa>EUR</Divisa><Data>2026-12-01</Data><Numero>S/3</Numero></DatiGeneraliDocumento></DatiGenerali>" &
            "<DatiBeniServizi><Descrizione>Riparazione</Descrizione><Importo>122.00</Importo><DatiIVA><Imposta>22.00</Imposta></DatiIVA></DatiBeniServizi></FatturaElettronicaBody>" &
            "</p:FatturaElettronicaSemplificata>")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = Culture
        ' Deletion errors are swallowed, so a file still locked at this point does not make
        ' Dispose throw after a passing test.
        Try
            Directory.Delete(Cartella, True)
        Catch ex As Exception
        End Try
    End Sub

    <Fact>
    Public Sub SiLeggonoIDatiDiTestataDiUnaFatturaSemplificata()
        ' Each reader method takes the file path itself, so no load call is needed between the
        ' constructor and the assertions.
        Dim f As New clsSemplificataFSM10.clsFatturaSemplificata
        Assert.True(f.ValidaFile(NomeFile))
        Assert.Equal("00012", f.IdentificativoSDI(NomeFile))
        Assert.Equal("Alfa Srl", f.RagioneSocialeCedentePrestatore(NomeFile))
        Assert.Equal("01234567890", f.PartitaIVACedentePrestatore(NomeFile))
        ' a person: name and surname joined in their order in the file
        Assert.Equal("Mario Rossi", f.RagioneSocialeCessionarioCommittente(NomeFile))
        Assert.Equal("05555555555", f.PartitaIVACessionarioCommittente(NomeFile))
        Assert.Equal("TD07", f.TipoDoc(NomeFile))
        Assert.Equal("S/3", f.NumeroDoc(NomeFile))
        Assert.Equal(New Date(2026, 12, 1).ToString(), f.DataDoc(NomeFile))
    End Sub

    <Fact>
    Public Sub UnaFatturaSemplificataIntestataAllAziendaEUnAcquisto()
        Dim dati = DatiMdb.Crea(Cartella)
        Dim cn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dati
        ' Company 000002 carries the buyer's VAT number from the XML, while its name is stored
        ' surname first, the reverse of the order in the file.
        DatiMdb.Riga(cn, "AZIENDE", "CODICEAZ", "000002", "RAGIONESOCIALE", "Rossi Mario", "PARTITAIVA", "05555555555", "CODICEFISCALE", "RSSMRA80A01H501U")
        Dim f As New clsSemplificataFSM10.clsFatturaSemplificata
        ' A is expected for the company that is the buyer of the invoice, which the test name
        ' calls a purchase.
        Assert.Equal("A", f.VerificaTipoAV(NomeFile, "000002", cn))
        ' another company of the same database matches neither party
        Assert.Equal("", f.VerificaTipoAV(NomeFile, "000003", cn))
    End Sub
End Class
