' FatturaPA (003), received invoices: the download from the relay service (stubs/Servizi, started on a free port
' with the invoices in inbox/<VAT number>/) through clsScaricaFatture, the service entry point a calling program
' uses (it starts past the licence check, as a licensed caller), and the list frmRicevuteDev that the hub opens.
Public Class RicevuteTest
    Implements IDisposable

    ''' <summary>
    ''' Beta Spa's VAT number, which the tests also use as its tax code; it names the relay's inbox
    ''' folder, and every invoice names it as the buyer.
    ''' </summary>
    Private Const PIva As String = "09876543210"
    Private ReadOnly Cartella As String = Path.Combine(Path.GetTempPath(), "ricevute_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Inbox As String
    Private ReadOnly Connessione As String
    Private ReadOnly Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
    ''' <summary>
    ''' Saved so that Dispose can put TEMP back after the constructor points it inside the test
    ''' folder.
    ''' </summary>
    Private ReadOnly Temp As String = Environment.GetEnvironmentVariable("TEMP")
    Private ReadOnly Servizi As Diagnostics.Process

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        Directory.CreateDirectory(Path.Combine(Cartella, "temp"))
        ' With TEMP redirected, the program's temporary files land in the test folder and are
        ' removed with it.
        Environment.SetEnvironmentVariable("TEMP", Path.Combine(Cartella, "temp"))
        Dim dati = DatiMdb.Crea(Cartella)
        Connessione = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dati
        ' Beta Spa, the company that buys; the program copies tmp.mdb from the common folder as the installer leaves it
        DatiMdb.Riga(Connessione, "AZIENDE", "CODICEAZ", "1", "RAGIONESOCIALE", "Beta Spa", "PARTITAIVA", PIva, "CODICEFISCALE", PIva)
        ' the counter of the headers, as the program's Conversioni starts it
        DatiMdb.Riga(Connessione, "CONTATORETESTATA", "NTESTATA", 1)
        ' tmp.mdb lives in the machine-wide data folder and outlives the test folder; it is built
        ' from Tmp.sql only when missing, so later runs reuse the existing file untouched.
        Dim comune = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ZallaFen", "FatturaPA")
        If Not File.Exists(Path.Combine(comune, "tmp.mdb")) Then
            Directory.CreateDirectory(comune)
            ' The database file path is passed as the argument to sqlite3, and the SQL script is
            ' written to its standard input; closing that input ends the script so the process can
            ' exit.
            Dim psi As New Diagnostics.ProcessStartInfo("sqlite3", """" & Path.Combine(comune, "tmp.mdb") & """") With {.RedirectStandardInput = True, .UseShellExecute = False}
            Using p = Diagnostics.Process.Start(psi)
                p.StandardInput.Write(File.ReadAllText(Path.Combine(DatiMdb.Radice, "003_FatturaPA", "src", "Database", "Tmp.sql")))
                p.StandardInput.Close()
                p.WaitForExit()
            End Using
        End If
        SaveSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        SaveSetting("FatturaPAUI", "Costanti", "Connessione", dati)
        ' CartellaLocale is where the program keeps its files; the first test finds the downloaded
        ' XML under FilexmlACQ in this folder.
        SaveSetting("FatturaPAUI", "Costanti", "CartellaLocale", Cartella)

        ' the relay service with its own folder, on a free port the program's settings point at
        Dim servizi = Path.Combine(Cartella, "servizi")
        ' The relay serves the files in inbox/<VAT number>, so invoices written here are offered
        ' to the company with code 1.
        Inbox = Path.Combine(servizi, "inbox", PIva)
        Directory.CreateDirectory(Inbox)
        ' Port 0 makes the system pick a free port; the listener is stopped right away so the
        ' relay can bind the same number.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim porta = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        ' The relay is started with its data folder and port as arguments; the process is kept so
        ' Dispose can kill it.
        Me.Servizi = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", """" & Path.Combine(DatiMdb.Radice, "stubs", "Servizi", "bin", "Debug", "Servizi.exe") & """ """ & servizi & """ " & porta) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim limite = Now.AddSeconds(20)
        ' The loop tries to connect every 100 ms until one succeeds, and the constructor fails
        ' with "Servizi non risponde" once 20 seconds have passed.
        Do
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", porta)
                End Using
                Exit Do
            Catch ex As Exception
                Assert.True(Now < limite, "Servizi non risponde")
                Threading.Thread.Sleep(100)
            End Try
        Loop
        ' FatturaPA's settings class is not reachable by name from here, so its Default instance
        ' is fetched by reflection and its web service addresses are changed in memory, pointing
        ' at the relay.
        Dim impostazioni = GetType(FatturaPA.clsScaricaFatture).Assembly.GetType("FatturaPA.My.MySettings")
        Dim predefinite As Object = impostazioni.GetProperty("Default").GetValue(Nothing)
        predefinite.Item("FatturaPA_ScaricaRicevutaMAJ_ScaricaRicevutaMA") = "http://127.0.0.1:" & porta & "/ScaricaRicevutaMA.asmx"
        predefinite.Item("IndirizzoSdI") = "http://127.0.0.1:" & porta & "/"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' The relay may already have exited, and cleanup must not fail because of it.
            Servizi.Kill()
        Catch ex As Exception
        End Try
        Threading.Thread.CurrentThread.CurrentCulture = Culture
        Environment.SetEnvironmentVariable("TEMP", Temp)
        Try
            ' A file still held open would make the delete throw, and the exception is swallowed
            ' here.
            Directory.Delete(Cartella, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>A calling program's download of the company's received invoices (clsScaricaFatture).</summary>
    Private Function Scarica() As Boolean
        Dim s As New FatturaPA.clsScaricaFatture
        ' The licence GUID is passed in directly, so the download runs without the licence wizard.
        s.InizializzaAmbiente(False, "GUID-PROVA")
        ' The argument 1 is the company code written in AZIENDE by the constructor.
        Return s.VerificaFattureAcqusti(1)
    End Function

    ''' <summary>An invoice to Beta Spa (the company) from a supplier, as SDI delivers it.</summary>
    Private Sub Fattura(nome As String, fornitore As String, pivaFornitore As String, numero As String, totale As String, righe As String())
        Dim linee = String.Join("", righe.Select(Function(d, i) "<DettaglioLinee><NumeroLinea>" & (i + 1) & "</NumeroLinea><Descrizione>" & d & "</Descrizione><Quantita>1.00</Quantita>" &
            "<PrezzoUnitario>50.00</PrezzoUnitario><PrezzoTotale>50.00</PrezzoTotale><AliquotaIVA>22.00</AliquotaIVA></DettaglioLinee>"))
        ' The file name is the one the relay offers, and the buyer block carries PIva, which
        ' matches the downloading company.
        File.WriteAllText(Path.Combine(Inbox, nome), "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<p:FatturaElettronica versione=""FPR12"" xmlns:p=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2""><FatturaElettronicaHeader>" &
            "<DatiTrasmissione><IdTrasmittente><IdPaese>IT</IdPaese><IdCodice>" & pivaFornitore & "</IdCodice></IdTrasmittente><ProgressivoInvio>00009</ProgressivoInvio>" &
            "<FormatoTrasmissione>FPR12</FormatoTrasmissione><CodiceDestinatario>ABC1234</CodiceDestinatario></DatiTrasmissione>" &
            "<CedentePrestatore><DatiAnagrafici><IdFiscaleIVA><IdPaese>IT</IdPaese><IdCodice>" & pivaFornitore & "</IdCodice></IdFiscaleIVA><CodiceFiscale>" & pivaFornitore & "</CodiceFiscale>" &
            "<Anagrafica><Denominazione>" & fornitore & "</Denominazione></Anagrafica><RegimeFiscale>RF01</RegimeFiscale></DatiAnagrafici>" &
            "<Sede><Indirizzo>Via Roma</Indirizzo><NumeroCivico>1</NumeroCivico><CAP>00100</CAP><Comune>Roma</Comune><Provincia>RM</Provincia><Nazione>IT</Nazione></Sede></CedentePrestatore>" &
            "<CessionarioCommittente><DatiAnagrafici><IdFiscaleIVA><IdPaese>IT</IdPaese><IdCodice>" & PIva & "</IdCodice></IdFiscaleIVA><CodiceFiscale>" & PIva & "</CodiceFiscale>" &
            "<Anagrafica><Denominazione>Beta Spa</Denominazione></Anagrafica></DatiAnagrafici>" &
            "<Sede><Indirizzo>Via Milano</Indirizzo><NumeroCivico>2</NumeroCivico><CAP>20100</CAP><Comune>Milano</Comune><Provincia>MI</Provincia><Nazione>IT</Nazione></Sede></CessionarioCommittente>" &
            "</FatturaElettronicaHeader><FatturaElettronicaBody><DatiGenerali><DatiGeneraliDocumento><TipoDocumento>TD01</TipoDocumento><Divisa>EUR</Divisa><Data>2026-11-20</Data>" &
            "<Numero>" & numero & "</Numero><ImportoTotaleDocumento>" & totale & "</ImportoTotaleDocumento></DatiGeneraliDocumento></DatiGenerali>" &
            "<DatiBeniServizi>" & linee & "<DatiRiepilogo><AliquotaIVA>22.00</AliquotaIVA><ImponibileImporto>50.00</ImponibileImporto><Imposta>11.00</Imposta><EsigibilitaIVA>I</EsigibilitaIVA></DatiRiepilogo></DatiBeniServizi>" &
            "</FatturaElettronicaBody></p:FatturaElettronica>")
    End Sub

    Private Sub DueFatture()
        Fattura("IT01234567890_00001.xml", "Alfa Srl", "01234567890", "A/15", "61.00", {"Manutenzione"})
        ' Gamma Sas gets two lines so that the detail grid test has more than one row.
        Fattura("IT05555555555_00002.xml", "Gamma Sas", "05555555555", "G/7", "122.00", {"Carta", "Toner"})
    End Sub

    ''' <summary>The check that the relay is on line, as the send makes it without the relay's authorisation.</summary>
    <Fact>
    Public Sub IlServizioInLineaEQuelloSceltoPerLAzienda()
        ' the company works with the second relay service, and the first one does not answer
        Dim impostazioni As Object = GetType(FatturaPA.clsScaricaFatture).Assembly.GetType("FatturaPA.My.MySettings").GetProperty("Default").GetValue(Nothing)
        ' The working address is copied into the second relay's setting before the first is sent
        ' to port 1, where the connection is expected to fail.
        impostazioni.Item("FatturaPA_ScaricaRIcevutaMAJ2_ScaricaRicevutaMA") = impostazioni.Item("FatturaPA_ScaricaRicevutaMAJ_ScaricaRicevutaMA")
        impostazioni.Item("FatturaPA_ScaricaRicevutaMAJ_ScaricaRicevutaMA") = "http://127.0.0.1:1/ScaricaRicevutaMA.asmx"
        Dim modulo = GetType(FatturaPA.clsScaricaFatture).Assembly.GetType("FatturaPA.basModulo")
        ' NumeroWB is a shared Short field that selects the relay; 1 picks the second one, and the
        ' Finally block puts it back to 0 so later tests use the first relay again.
        modulo.GetField("NumeroWB").SetValue(Nothing, 1S)
        Try
            Assert.True(CBool(modulo.GetMethod("ServerInLinea").Invoke(Nothing, Nothing)))
        Finally
            modulo.GetField("NumeroWB").SetValue(Nothing, 0S)
        End Try
    End Sub

    ' The preview turns the invoice into HTML with the style sheets beside the program (Application.StartupPath), which
    ' under the test runner is the runner's folder: the tests that show the list answer the error notice "Si" (go on).

    ''' <summary>The hub's "Gestisci fatture ricevute": frmRicevuteDev with its list started.</summary>
    Private Shared Function Lista() As FatturaPA.frmRicevuteDev
        Dim f As New FatturaPA.frmRicevuteDev
        ' The inner list's AttivaGestione runs before Show, and DoEvents lets the messages queued
        ' by showing the form run before the test reads the grid.
        CObj(Elenco(f)).AttivaGestione()
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>A control of a form by its field name (the designer's fields are Friend).</summary>
    Private Shared Function Campo(o As Object, nome As String) As Object
        ' Designer controls declared WithEvents are properties over a hidden field in VB, so
        ' GetProperty with NonPublic finds them even though they are Friend.
        Return o.GetType().GetProperty(nome, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).GetValue(o)
    End Function

    Private Shared Function Elenco(f As FatturaPA.frmRicevuteDev) As Object
        Return Campo(f, "FrmElencoFattureContabilita")
    End Function

    Private Shared Function Righe(f As FatturaPA.frmRicevuteDev) As List(Of DataRowView)
        Dim v = Campo(Elenco(f), "GridListaView")
        ' Rows are read through the view by index, from 0 to RowCount - 1, so a filter applied on
        ' the grid changes what this returns.
        Return Enumerable.Range(0, CInt(v.RowCount)).Select(Function(i) CType(v.GetRow(i), DataRowView)).ToList()
    End Function

    <Fact>
    Public Sub OgniFatturaRicevutaSiScaricaUnaVolta()
        DueFatture()
        Assert.True(Scarica())
        ' Both files are recorded for company 1, and both headers are stored as purchases (TIPOAV
        ' "A").
        Assert.Equal("2", CStr(DatiMdb.Valore(Connessione, "SELECT COUNT(*) FROM FILECREATIACQ WHERE CODICEAZ=?", "1")))
        Assert.Equal("2", CStr(DatiMdb.Valore(Connessione, "SELECT COUNT(*) FROM T_DATIGENERALI WHERE TIPOAV=?", "A")))
        Dim nome = CStr(DatiMdb.Valore(Connessione, "SELECT NOMEFILE FROM FILECREATIACQ WHERE NOMEFILE LIKE ?", "IT05555555555%"))
        Assert.True(File.Exists(Path.Combine(Cartella, "FilexmlACQ", nome)))
        ' both are marked downloaded on the relay
        Assert.Empty(Directory.GetFiles(Inbox))
        ' the relay offers one of them again: it is not stored a second time
        File.Copy(Path.Combine(Inbox, "scaricate", "IT01234567890_00001.xml"), Path.Combine(Inbox, "IT01234567890_00001.xml"))
        Assert.True(Scarica())
        ' The header count stays at 2, so the repeated file is recognised and not inserted again,
        ' while the relay still empties its inbox.
        Assert.Equal("2", CStr(DatiMdb.Valore(Connessione, "SELECT COUNT(*) FROM T_DATIGENERALI WHERE TIPOAV=?", "A")))
        Assert.Empty(Directory.GetFiles(Inbox))
    End Sub

    <Fact>
    Public Sub LaListaMostraLeRicevuteEFiltraPerFornitore()
        DueFatture()
        Scarica()
        ' Risposte.Tutte runs the body and gives "Si" to the message boxes shown meanwhile; the
        ' form is disposed in Finally so a failed assertion does not leave it open.
        Risposte.Tutte(Sub()
        Dim f = Lista()
        Try
            ' Rows are sorted by supplier first, because only their content is checked, not the
            ' grid's own order.
            Dim r = Righe(f).OrderBy(Function(x) CStr(x("CEDENTE"))).ToList()
            Assert.Equal({"Alfa Srl", "Gamma Sas"}, r.Select(Function(x) CStr(x("CEDENTE"))))
            Assert.Equal({"A/15", "G/7"}, r.Select(Function(x) CStr(x("NUMERO"))))
            ' The totals come from ImportoTotaleDocumento, 61.00 and 122.00.
            Assert.Equal({61D, 122D}, r.Select(Function(x) CDec(x("TOTALEDOC"))))
            Assert.Equal(New Date(2026, 11, 20), CDate(r(0)("DATA")))
            ' the find panel of the list, searching for a supplier
            CObj(Campo(Elenco(f), "GridListaView")).ShowFindPanel()
            Dim griglia As Control = Campo(Elenco(f), "GridListaControl")
            Dim cerca As Object = griglia.Controls.Cast(Of Control).Single(Function(c) c.GetType().Name = "FindControl")
            cerca.FindText = "Gamma"
            Assert.Equal({"Gamma Sas"}, Righe(f).Select(Function(x) CStr(x("CEDENTE"))))
        Finally
            f.Dispose()
        End Try
                       End Sub, "Si")
    End Sub

    <Fact>
    Public Sub UnaRicevutaSiVedeESiApronoLeSueRighe()
        DueFatture()
        Scarica()
        Risposte.Tutte(Sub()
        Dim f = Lista()
        Try
            Dim vista As Object = Campo(Elenco(f), "GridListaView")
            Dim griglia As Object = Campo(Elenco(f), "GridListaControl")
            Dim i = Righe(f).FindIndex(Function(x) CStr(x("CEDENTE")) = "Gamma Sas")
            ' a click on the row shows it in the preview panel and marks it read
            Dim dgv As DataGridView = griglia.InnerGrid
            ' The row's first visible cell is made current, and the protected OnClick is called by
            ' reflection, as a click on the row would raise it.
            dgv.CurrentCell = dgv.Rows(i).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(dgv, {EventArgs.Empty})
            ' No sort or filter is applied, so the row handle the view focuses equals the index
            ' found in the list.
            Assert.Equal(i, CInt(vista.FocusedRowHandle))
            Assert.StartsWith("TD01 fattura nr. G/7 del", CStr(Campo(Elenco(f), "DockPanel2").Text))
            ' Clicking the row marks the stored header as read in the database, not just in the
            ' grid.
            Assert.True(CBool(DatiMdb.Valore(Connessione, "SELECT LETTO FROM T_DATIGENERALI WHERE NUMERO=?", "G/7")))
            ' its detail lines
            vista.ExpandMasterRow(i)
            ' The expanded detail rows show Gamma's two descriptions in line order.
            Dim dettaglio = CType(griglia.DetailGrid.DataSource, Collections.IEnumerable).Cast(Of DataRowView)().ToList()
            Assert.Equal({"Carta", "Toner"}, dettaglio.Select(Function(x) CStr(x("Descrizione"))))
        Finally
            f.Dispose()
        End Try
                       End Sub, "Si")
    End Sub

    <Fact>
    Public Sub UnaRicevutaHaLaNotificaDiEsitoEEliminataSiScaricaDiNuovo()
        DueFatture()
        Scarica()
        Dim visti = Risposte.Tutte(Sub()
        Dim f = Lista()
        Try
            ' The notification applies to the focused row, so Alfa's row is focused before the
            ' menu command is chosen and its button pressed.
            Campo(Elenco(f), "GridListaView").FocusedRowHandle = Righe(f).FindIndex(Function(x) CStr(x("CEDENTE")) = "Alfa Srl")
            CObj(Elenco(f)).ComandiMenu("Invia notifica di esito committente")
            Campo(Elenco(f), "BarButtonItem14").PerformClick()
        Finally
            f.Dispose()
        End Try
                       End Sub, "Si", "Chiudi", "Yes", "OK")
        Assert.Contains(visti, Function(v) v.StartsWith("Notifica di esito committente"))
        ' Only one file record is left, so Alfa's invoice was removed after its notification.
        Assert.Equal("1", CStr(DatiMdb.Valore(Connessione, "SELECT COUNT(*) FROM FILECREATIACQ WHERE CODICEAZ=?", "1")))
        ' the relay offers the deleted invoice again: it is stored again
        File.Copy(Path.Combine(Inbox, "scaricate", "IT01234567890_00001.xml"), Path.Combine(Inbox, "IT01234567890_00001.xml"))
        Assert.True(Scarica())
        ' Once deleted, the same file offered again is stored again, which brings the header count
        ' back to 2.
        Assert.Equal("2", CStr(DatiMdb.Valore(Connessione, "SELECT COUNT(*) FROM T_DATIGENERALI WHERE TIPOAV=?", "A")))
    End Sub

    <Fact>
    Public Sub DueDetraibilitaDiverseSiVedonoInDettaglio()
        Fattura("IT01234567890_00001.xml", "Alfa Srl", "01234567890", "A/15", "61.00", {"Manutenzione"})
        Scarica()
        ' its summary row not deductible, and a second one fully deductible
        DatiMdb.Cambia(Connessione, "R_DATIRIEPILOGO", "DETRAIBILE", "0")
        ' NTESTATA is looked up from the stored header of A/15, so the new summary row joins the
        ' same invoice.
        DatiMdb.Riga(Connessione, "R_DATIRIEPILOGO", "CODICEAZ", "1", "NTESTATA", DatiMdb.Valore(Connessione, "SELECT NTESTATA FROM T_DATIGENERALI WHERE NUMERO=?", "A/15"), "NRIGO", 2, "DETRAIBILE", "100")
        Risposte.Tutte(Sub()
        Dim f = Lista()
        Try
            Assert.Equal("Vedi dettaglio", CStr(Righe(f).Single()("DETRAIBILETESTATA")))
        Finally
            f.Dispose()
        End Try
                       End Sub, "Si")
    End Sub

    <Fact>
    Public Sub UnaRicevutaSemplificataSiLeggeCon004()
        ' A simplified invoice (FSM10, TD07) has no ImportoTotaleDocumento and no detail lines;
        ' its single amount sits directly under DatiBeniServizi.
        File.WriteAllText(Path.Combine(Inbox, "IT01234567890_00012.xml"), "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<p:FatturaElettronicaSemplificata versione=""FSM10"" xmlns:p=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.0"">" &
            "<FatturaElettronicaHeader><DatiTrasmissione><IdTrasmittente><IdPaese>IT</IdPaese><IdCodice>01234567890</IdCodice></IdTrasmittente>" &
            "<ProgressivoInvio>00012</ProgressivoInvio><FormatoTrasmissione>FSM10</FormatoTrasmissione><CodiceDestinatario>0000000</CodiceDestinatario></DatiTrasmissione>" &
            "<CedentePrestatore><IdFiscaleIVA><IdPaese>IT</IdPaese><IdCodice>01234567890</IdCodice></IdFiscaleIVA><Denominazione>Alfa Srl</Denominazione>" &
            "<Sede><Indirizzo>Via Roma</Indirizzo><CAP>00100</CAP><Comune>Roma</Comune><Nazione>IT</Nazione></Sede><RegimeFiscale>RF01</RegimeFiscale></CedentePrestatore>" &
            "<CessionarioCommittente><IdentificativiFiscali><IdFiscaleIVA><IdPaese>IT</IdPaese><IdCodice>" & PIva & "</IdCodice></IdFiscaleIVA></IdentificativiFiscali>" &
            "<AltriDatiIdentificativi><Denominazione>Beta Spa</Denominazione><Sede><Indirizzo>Via Milano</Indirizzo><CAP>20100</CAP><Comune>Milano</Comune><Nazione>IT</Nazione></Sede></AltriDatiIdentificativi>" &
            "</CessionarioCommittente></FatturaElettronicaHeader>" &
            "<FatturaElettronicaBody><DatiGenerali><DatiGeneraliDocumento><TipoDocumento>TD07</TipoDocumento><Divisa>EUR</Divisa><Data>2026-12-01</Data><Numero>S/3</Numero></DatiGeneraliDocumento></DatiGenerali>" &
            "<DatiBeniServizi><Descrizione>Riparazione</Descrizione><Importo>122.00</Importo><DatiIVA><Imposta>22.00</Imposta></DatiIVA></DatiBeniServizi></FatturaElettronicaBody>" &
            "</p:FatturaElettronicaSemplificata>")
        Scarica()
        Risposte.Tutte(Sub()
        Dim f = Lista()
        Try
            Dim r = Righe(f).Single()
            Assert.Equal("FSM10", CStr(r("FormatoTrasmissione")))
            Assert.Equal("TD07 fattura semplificata", CStr(r("TIPO")))
            Assert.Equal("Alfa Srl", CStr(r("CEDENTE")))
            Assert.Equal("S/3", CStr(r("NUMERO")))
            ' A newly downloaded invoice is not yet registered in the accounts.
            Assert.False(CBool(r("Registrata")))
        Finally
            f.Dispose()
        End Try
                       End Sub, "Si")
    End Sub

    <Fact>
    Public Sub LaNotificaDiEsitoNominaLaFatturaColSuoIdentificativoSdI()
        ' the outcome file of the invoice that SDI numbered 4321, sent with the company's send progressive 7
        Dim ec = Path.Combine(Cartella, "IT" & PIva & "_EC_001.xml")
        File.WriteAllText(ec, "<NotificaEsitoCommittente/>")
        Using r As New Risposte("OK")
            ' The SDI identifier 4321 and the progressive 7 are passed apart from the file; the
            ' single "OK" answers the message the send shows.
            Assert.True(New FatturaPA.clsInvioSDI().InviaNotificaASDI(ec, "4321", 7))
        End Using
        ' The relay logs each notification it receives; the identifier between pipes shows that
        ' the invoice was named by its SDI number.
        Assert.Contains("|4321|", File.ReadAllText(Path.Combine(Cartella, "servizi", "notifiche", "notifiche.log")))
    End Sub
End Class
