' Preview (010): clsAnteprima opens frmAnteprima on an invoice; choosing the layout in cmbModulo turns
' the invoice into HTML with the stylesheet that fits it (the stylesheets shipped in 003's FogliStile).
' Under Mono the WebBrowser may show nothing: the HTML file is the result checked.
Public Class AnteprimaTest
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own folder, named with a hyphen-free GUID, so that runs never share
    ''' the invoice or the HTML produced from it.
    ''' </summary>
    Private ReadOnly Cartella As String = Path.Combine(Path.GetTempPath(), "anteprima-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Resolved from the test assembly's folder, three levels up and then into 003's sources;
    ''' moving the build output changes where the stylesheets are looked for.
    ''' </summary>
    Private ReadOnly FogliStile As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(AnteprimaTest).Assembly.Location), "..", "..", "..", "003_FatturaPA", "src", "FogliStile"))
    ''' <summary>
    ''' Read before the constructor replaces TEMP, so that Dispose can put the old value back; it is
    ''' Nothing when TEMP was unset, and setting Nothing removes the variable.
    ''' </summary>
    Private ReadOnly TempPrima As String = Environment.GetEnvironmentVariable("TEMP")

    Public Sub New()
        Directory.CreateDirectory(Cartella)
        ' With TEMP pointing here, anything the preview writes under TEMP lands in the test folder
        ' and is deleted with it.
        Environment.SetEnvironmentVariable("TEMP", Cartella)
    End Sub

    <Fact>
    Public Sub LAnteprimaDiUnaFatturaDaLHtmlConNumeroSoggettiETotale()
        Dim xml = Path.Combine(Cartella, "IT01234567890_00017.xml")
        File.WriteAllText(xml,
"<?xml version=""1.0"" encoding=""UTF-8""?>
<p:FatturaElettronica versione=""FPR12"" xmlns:p=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2"">
  <FatturaElettronicaHeader>
    <DatiTrasmissione><IdTrasmittente><IdPaese>IT</IdPaese><IdCodice>01234567890</IdCodice></IdTrasmittente>
      <ProgressivoInvio>00017</ProgressivoInvio><FormatoTrasmissione>FPR12</FormatoTrasmissione><CodiceDestinatario>0000000</CodiceDestinatario></DatiTrasmissione>
    <CedentePrestatore><DatiAnagrafici><IdFiscaleIVA><IdPaese>IT</IdPaese><IdCodice>01234567890</IdCodice></IdFiscaleIVA>
      <Anagrafica><Denominazione>Azienda Alfa Srl</Denominazione></Anagrafica><RegimeFiscale>RF01</RegimeFiscale></DatiAnagrafici>
      <Sede><Indirizzo>Via Roma</Indirizzo><CAP>00100</CAP><Comune>Roma</Comune><Nazione>IT</Nazione></Sede></CedentePrestatore>
    <CessionarioCommittente><DatiAnagrafici><CodiceFiscale>RSSMRA80A01H501U</CodiceFiscale>
      <Anagrafica><Nome>Mario</Nome><Cognome>Rossi</Cognome></Anagrafica></DatiAnagrafici>
      <Sede><Indirizzo>Via Po</Indirizzo><CAP>10100</CAP><Comune>Torino</Comune><Nazione>IT</Nazione></Sede></CessionarioCommittente>
  </FatturaElettronicaHeader>
  <FatturaElettronicaBody>
    <DatiGenerali><DatiGeneraliDocumento><TipoDocumento>TD01</TipoDocumento><Divisa>EUR</Divisa><Data>2024-03-01</Data>
      <Numero>2024/17</Numero><ImportoTotaleDocumento>122.00</ImportoTotaleDocumento></DatiGeneraliDocumento></DatiGenerali>
    <DatiBeniServizi>
      <DettaglioLinee><NumeroLinea>1</NumeroLinea><Descrizione>Consulenza</Descrizione><Quantita>1.00</Quantita>
        <PrezzoUnitario>100.00</PrezzoUnitario><PrezzoTotale>100.00</PrezzoTotale><AliquotaIVA>22.00</AliquotaIVA></DettaglioLinee>
      <DatiRiepilogo><AliquotaIVA>22.00</AliquotaIVA><ImponibileImporto>100.00</ImponibileImporto><Imposta>22.00</Imposta></DatiRiepilogo>
    </DatiBeniServizi>
    <DatiPagamento><CondizioniPagamento>TP02</CondizioniPagamento><DettaglioPagamento><ModalitaPagamento>MP05</ModalitaPagamento>
      <ImportoPagamento>122.00</ImportoPagamento><IBAN>IT60X0542811101000000123456</IBAN></DettaglioPagamento></DatiPagamento>
  </FatturaElettronicaBody>
</p:FatturaElettronica>")

        Dim anteprima As New clsAnteprimaStampa.clsAnteprima
        ' The form is found afterwards among the open forms, so this call has to leave exactly one
        ' preview form open.
        anteprima.AttivaAnteprima(xml, "Ministeriale", FogliStile, xml)
        ' Single throws when no preview form, or more than one, is open.
        Dim frm = Application.OpenForms.OfType(Of clsAnteprimaStampa.frmAnteprima).Single()
        Try
            ' the user picks the layout in cmbModulo and closes its list
            GetType(clsAnteprimaStampa.frmAnteprima).GetMethod("cmbModulo_DropDownClosed", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {Nothing, EventArgs.Empty})
        Finally
            ' The form is closed in Finally, so a handler that throws does not leave it open for
            ' later tests.
            frm.Close()
        End Try

        ' The expected HTML name is the invoice's base name in lower case; on a case-sensitive
        ' file system an uppercase name would not be found.
        Dim html = File.ReadAllText(Path.Combine(Cartella, "it01234567890_00017.html"))
        ' Each value comes from a different part of the invoice (number, seller, buyer, tax code,
        ' line, total, payment method) and must appear verbatim in the HTML.
        For Each atteso In {"2024/17", "Azienda Alfa Srl", "Mario", "Rossi", "RSSMRA80A01H501U", "Consulenza", "122.00", "MP05"}
            Assert.Contains(atteso, html)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' TEMP is restored before the folder is deleted, so later tests see the original value
        ' again.
        Environment.SetEnvironmentVariable("TEMP", TempPrima)
        Directory.Delete(Cartella, True)
    End Sub
End Class
