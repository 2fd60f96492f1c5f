' FatturaPA (003), issued invoices and the exchange system: the hub's "Elenco fatture" (frmEmesseDEV hosting
' frmInvioMassivoXMLDEV), the send through the relay (clsInvioSDI), the receipts and the export, against the local
' services (stubs/Servizi on a free port). The program keeps its state in globals and ends its process when the hub
' closes, so each test runs in a child run of itself (xunit console, -method) started at the program's start
' (frmStartNew) on a database and a services folder made by the parent. Without a licence the program is a demo,
' which cannot send: the sends of these tests start behind that check, at clsInvioSDI.InviaDocumentoASdiMA.
Public Class EmesseTest
    ''' <summary>
    ''' Set only in the child, by the parent through the environment; in the parent it is Nothing,
    ''' so each test skips its steps there and only calls Esegui.
    ''' </summary>
    Private Shared ReadOnly Lavoro As String = Environment.GetEnvironmentVariable("EMESSE_LAVORO")
    ''' <summary>
    ''' Used for the file names ("IT" + the number + "_" + the five-digit send number) and written
    ''' into AZIENDE.
    ''' </summary>
    Private Const PIva As String = "01234567897"

    <Fact>
    Public Sub LaListaMostraOgniFatturaNelSuoStato()
        ' In the child, Fine ends the process, so the Esegui call below runs only in the parent.
        If Lavoro IsNot Nothing Then
            Dim lista = Apri()
            ' the third invoice was sent and has its delivery receipt
            Dati("UPDATE FILECREATI SET IDENTIFICATIVOSDI='77', NOMEFILERICEVUTA='IT01234567897_00007_RC_001.xml' WHERE PROGRESSIVOINVIO=7")
            Naviga(lista, "NavigationBarItemXml")
            ' Invoice 1 has no FILECREATI row, so it is still compiled; invoice 2 has its XML
            ' file; invoice 3 now shows only among the sent ones.
            Assert.Equal({"1|1 - Compilata", "2|2 - Xml"}, Righe(lista).Select(Function(r) r("NTESTATA") & "|" & r("Stato")))
            Naviga(lista, "NavigationBarItemInvia")
            ' The page of invoices to send lists only the invoice in state 2.
            Assert.Equal({"2|2 - Xml"}, Righe(lista).Select(Function(r) r("NTESTATA") & "|" & r("Stato")))
            Naviga(lista, "NavigationBarItemInviati")
            Dim inviata = Righe(lista).Single()
            ' Under the it-IT culture set in Apri, CDec's text is "366,00".
            Assert.Equal("3|5 - Ricevuta|Verdi Snc|F/3|366,00", inviata("NTESTATA") & "|" & inviata("Stato") & "|" & inviata("Cessionario") & "|" & inviata("Numero") & "|" & CDec(inviata("TOTALEDOC")))
            ' The references begin with the id; the date that follows is not checked.
            Assert.StartsWith("Id 77 del", CStr(inviata("RIFERIMENTISDI")))
            Fine()
        End If
        Esegui(NameOf(LaListaMostraOgniFatturaNelSuoStato))
    End Sub

    <Fact>
    Public Sub LaFirmaLasciaIlFileP7mEFirmataLaFattura()
        If Lavoro IsNot Nothing Then
            Dim lista = Apri()
            ' Send number 2 for invoice 1 brings it onto the page of invoices to send.
            CreaXml(2, 1)
            ' the signing program of the options: the stand-in of the devices' programs
            Dati("UPDATE OPZIONI SET ALTRO='" & Path.Combine(DatiMdb.Radice, "stubs", "Firma", "firma.sh") & "'")
            Naviga(lista, "NavigationBarItemInvia")
            Dim vista As Object = Campo(lista, "rptcElencoView")
            ' The row index is looked up by NTESTATA, since the test does not fix the grid's row
            ' order.
            vista.SelectRow(Righe(lista).FindIndex(Function(x) CLng(x("NTESTATA")) = 1))
            Using r As New Risposte("OK")
                Clic(lista, "cmdFirma")
                Assert.Equal(0, r.Restanti)
            End Using
            ' Dati returns sqlite3's trimmed output, so a single value comes back as bare text.
            Assert.Equal("IT01234567897_00002.xml.p7m", Dati("SELECT NOMEFILEFIRMATO FROM FILECREATI WHERE PROGRESSIVOINVIO=2"))
            Assert.True(IO.File.Exists(Path.Combine(Lavoro, "Filexml", "IT01234567897_00002.xml.p7m")))
            Assert.Equal("3 - Firmata", CStr(Righe(lista).Single(Function(x) CLng(x("NTESTATA")) = 1)("Stato")))
            Fine()
        End If
        Esegui(NameOf(LaFirmaLasciaIlFileP7mEFirmataLaFattura))
    End Sub

    <Fact>
    Public Sub SenzaLicenzaIlComandoDiInvioNonInvia()
        If Lavoro IsNot Nothing Then
            Dim lista = Apri()
            ' Invoice 1 gets its XML file, so it appears on the page of invoices to send.
            CreaXml(2, 1)
            Naviga(lista, "NavigationBarItemInvia")
            Using r As New Risposte("OK")
                Clic(lista, "cmdInvia")
                Assert.Equal(0, r.Restanti)
                ' the demo version's notice
                Assert.StartsWith("Versione demo: ", r.Visti.Single())
            End Using
            Assert.False(Directory.Exists(Path.Combine(Lavoro, "servizi", "inviati")))
            ' IFNULL maps a NULL id to "", so the check accepts both NULL and an empty id.
            Assert.Equal("", Dati("SELECT IFNULL(IDENTIFICATIVOSDI,'') FROM FILECREATI WHERE PROGRESSIVOINVIO=2"))
            Fine()
        End If
        Esegui(NameOf(SenzaLicenzaIlComandoDiInvioNonInvia))
    End Sub

    <Fact>
    Public Sub UnInvioTramiteIlRelayScriveLIdentificativo()
        If Lavoro IsNot Nothing Then
            Dim lista = Apri()
            Dim file = CreaXml(2, 1)
            ' The method is called directly, starting past the demo check; the arguments are the
            ' file, send number 2 and header 1.
            Assert.True(New FatturaPA.clsInvioSDI().InviaDocumentoASdiMA(file, 2, 1))
            ' In SQLite, || with a NULL gives NULL, so "1" comes back only when the id is 1;
            ' IFNULL keeps a missing error from emptying the result.
            Assert.Equal("1", Dati("SELECT IDENTIFICATIVOSDI || IFNULL(ERRORESDI,'') FROM FILECREATI WHERE PROGRESSIVOINVIO=2"))
            ' Files received are found under servizi/inviati in the work folder.
            Assert.True(IO.File.Exists(Path.Combine(Lavoro, "servizi", "inviati", "IT01234567897_00002.xml")))
            Naviga(lista, "NavigationBarItemInviati")
            Dim r = Righe(lista).Single()
            ' "4 - Inviata" means sent with no receipt yet.
            Assert.Equal("1|4 - Inviata", r("NTESTATA") & "|" & r("Stato"))
            Assert.StartsWith("Id 1 del", CStr(r("RIFERIMENTISDI")))
            Fine()
        End If
        Esegui(NameOf(UnInvioTramiteIlRelayScriveLIdentificativo))
    End Sub

    <Fact>
    Public Sub UnFileRifiutatoDalloScambioResta_DaInviareConIlSuoErrore()
        If Lavoro IsNot Nothing Then
            Dim lista = Apri()
            Dim file = CreaXml(2, 1)
            ' An emptied file, which the exchange rejects with EI01.
            IO.File.WriteAllBytes(file, {})
            Using r As New Risposte("OK")
                Assert.False(New FatturaPA.clsInvioSDI().InviaDocumentoASdiMA(file, 2, 1))
                Assert.Equal(0, r.Restanti)
            End Using
            ' No id and the error code EI01.
            Assert.Equal("|EI01", Dati("SELECT IFNULL(IDENTIFICATIVOSDI,'') || '|' || ERRORESDI FROM FILECREATI WHERE PROGRESSIVOINVIO=2"))
            Naviga(lista, "NavigationBarItemInvia")
            Dim riga = Righe(lista).Single(Function(x) CLng(x("NTESTATA")) = 1)
            ' The invoice stays in state 2 on the page to send, and its error shows in the grid.
            Assert.Equal("1|2 - Xml|EI01", riga("NTESTATA") & "|" & riga("Stato") & "|" & riga("ERRORESDI"))
            Fine()
        End If
        Esegui(NameOf(UnFileRifiutatoDalloScambioResta_DaInviareConIlSuoErrore))
    End Sub

    <Fact>
    Public Sub LeRicevuteSiScaricanoUnaVoltaSola()
        If Lavoro IsNot Nothing Then
            Dim lista = Apri()
            ' The invoice is sent first, so a receipt exists for it.
            Assert.True(New FatturaPA.clsInvioSDI().InviaDocumentoASdiMA(CreaXml(2, 1), 2, 1))
            Naviga(lista, "NavigationBarItemInviati")
            Using r As New Risposte("OK")
                ' The receipt check ends with a message shown later, so Attendi pumps messages
                ' until the queued OK has been used.
                Clic(lista, "cmbVerifica")
                Attendi(Function() r.Restanti = 0)
            End Using
            Assert.Equal("IT01234567897_00002_RC_001.xml", Dati("SELECT NOMEFILERICEVUTA FROM FILECREATI WHERE PROGRESSIVOINVIO=2"))
            ' Receipts are filed under a folder named after the send number, padded to ten digits:
            ' 2 becomes 0000000002.
            Assert.True(IO.File.Exists(Path.Combine(Lavoro, "Allegati", "RicevuteSDI", "0000000002", "IT01234567897_00002_RC_001.xml")))
            Assert.Equal("5 - Ricevuta", CStr(Righe(lista).Single()("Stato")))
            ' the relay was told it was collected; a second check finds nothing new
            Assert.True(IO.File.Exists(Path.Combine(Lavoro, "servizi", "ricevute", "ritirate", "IT01234567897_00002_RC_001.xml")))
            Using r As New Risposte("OK")
                Clic(lista, "cmbVerifica")
                Attendi(Function() r.Restanti = 0)
            End Using
            ' After the second check there is still exactly one receipt file, with no duplicate.
            Assert.Equal({"IT01234567897_00002_RC_001.xml"}, Directory.GetFiles(Path.Combine(Lavoro, "Allegati", "RicevuteSDI", "0000000002")).Select(Function(f) Path.GetFileName(f)))
            ' GetFiles does not look into subfolders, so this checks that no loose receipt is left
            ' beside the ritirate folder.
            Assert.Empty(Directory.GetFiles(Path.Combine(Lavoro, "servizi", "ricevute")))
            Assert.Equal("0", Dati("SELECT COUNT(*) FROM ALTRERICEVUTE"))
            Fine()
        End If
        Esegui(NameOf(LeRicevuteSiScaricanoUnaVoltaSola))
    End Sub

    <Fact>
    Public Sub LEsportazioneZipContieneIFileXmlDelleFatture()
        If Lavoro IsNot Nothing Then
            Dim lista = Apri()
            ' "Crea file XML" on invoices 1 and 3 of the page of documents to create
            Naviga(lista, "NavigationBarItemXml")
            Dim vista As Object = Campo(lista, "rptcElencoView")
            Dim r0 = Righe(lista)
            ' Invoices 1 and 3 have send numbers 2 and 7; both rows are selected.
            vista.SelectRow(r0.FindIndex(Function(x) CLng(x("NTESTATA")) = 1))
            vista.SelectRow(r0.FindIndex(Function(x) CLng(x("NTESTATA")) = 3))
            Using r As New Risposte("OK")
                ' On the page of invoices to create, this command makes their XML files.
                Clic(lista, "cmdInvia")
                ' the formal check passed ("Controllo superato")
                Assert.Equal(0, r.Restanti)
            End Using
            ' Sorting by the concatenated text puts 2, 5 and 7 in order; sqlite3 separates rows
            ' with line feeds, which are turned into spaces here.
            Assert.Equal("2|IT01234567897_00002.xml 5|IT01234567897_00005.xml 7|IT01234567897_00007.xml", Dati("SELECT PROGRESSIVOINVIO || '|' || NOMEFILEXML FROM FILECREATI ORDER BY 1").Replace(vbLf, " "))
            Naviga(lista, "NavigationBarItemInvia")
            r0 = Righe(lista)
            ' The page has changed, so the earlier selection is cleared and the row indexes are
            ' looked up again.
            vista.ClearSelection()
            vista.SelectRow(r0.FindIndex(Function(x) CLng(x("NTESTATA")) = 1))
            vista.SelectRow(r0.FindIndex(Function(x) CLng(x("NTESTATA")) = 3))
            Dim zip = Path.Combine(Lavoro, "commercialista.zip")
            ' The answers are Yes, then OK, while Salvataggio types the zip's name into the save
            ' dialog.
            Using r As New Risposte("Yes", "OK")
                Using s As New Salvataggio(zip)
                    Clic(lista, "cmdEsporta")
                    Attendi(Function() r.Restanti = 0)
                End Using
            End Using
            ' the archive read with the framework's ZipArchive (late bound: the test project does not reference it)
            Dim tipo = Reflection.Assembly.Load("System.IO.Compression, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089").GetType("System.IO.Compression.ZipArchive")
            Using flusso = IO.File.OpenRead(zip)
                ' ZipArchive's constructor that takes only a stream opens it for reading.
                Dim archivio As Object = Activator.CreateInstance(tipo, flusso)
                Dim voci As New Dictionary(Of String, String)
                For Each voce As Object In archivio.Entries
                    Using lettore As New StreamReader(CType(voce.Open(), Stream))
                        ' An entry's Name has no folder part, so the keys are bare file names.
                        voci(CStr(voce.Name)) = lettore.ReadToEnd()
                    End Using
                Next
                archivio.Dispose()
                ' Only the files of invoices 1 and 3, sorted by name.
                Assert.Equal({"IT01234567897_00002.xml", "IT01234567897_00007.xml"}, voci.Keys.OrderBy(Function(n) n))
                ' The archived content must equal the file on disk.
                Assert.Equal(IO.File.ReadAllText(Path.Combine(Lavoro, "Filexml", "IT01234567897_00007.xml")), voci("IT01234567897_00007.xml"))
            End Using
            Fine()
        End If
        Esegui(NameOf(LEsportazioneZipContieneIFileXmlDelleFatture))
    End Sub

    '--- the child: the program started up to the hub, the hub's "Elenco fatture" ---------------------------

    ''' <summary>Starts the program, picks the company in the hub and clicks "Elenco fatture"; returns frmInvioMassivoXMLDEV.</summary>
    Private Shared Function Apri() As Object
        ' A one-shot watchdog: after 90 s it writes the open forms and their controls' texts to
        ' standard error and ends the child with code 3, so an unanswered dialog cannot stall the
        ' run.
        Guardia = New Threading.Timer(Sub()
                                          Console.Error.WriteLine("bloccato; finestre: " & String.Join(" / ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType().Name & ":" & f.Text & " " & String.Join(" ", Salvataggio.Tutti(f).Select(Function(c) c.Text)))))
                                          Environment.Exit(3)
                                      End Sub, Nothing, 90000, Threading.Timeout.Infinite)
        ' Under the Italian culture, decimals use a comma, matching values such as "122,00"
        ' written by the parent.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        SaveSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        ' The program reads its database and local folder from these settings at start; both point
        ' at the work folder.
        SaveSetting("FatturaPAUI", "Costanti", "Connessione", Path.Combine(Lavoro, "Dati.mdb"))
        SaveSetting("FatturaPAUI", "Costanti", "CartellaLocale", Lavoro)
        ' the relay's addresses on the port of the parent's services
        Dim impostazioni As Object = GetType(FatturaPA.clsInvioSDI).Assembly.GetType("FatturaPA.My.MySettings").GetProperty("Default").GetValue(Nothing)
        Dim porta = Environment.GetEnvironmentVariable("EMESSE_PORTA")
        For Each s In {"ScaricaRicevutaMAJ_ScaricaRicevutaMA|ScaricaRicevutaMA", "ScaricaRIcevutaMAJ2_ScaricaRicevutaMA|ScaricaRicevutaMA2", "TESTScaricaRicevutaMAJ_ScaricaRicevutaMA|ScaricaRicevutaMA", "SdIRiceviFileMA_SdIRiceviFileMA|SdIRiceviFileMA", "SdIRiceviFileMA2_SdIRiceviFileMA|SdIRiceviFileMA2"}
            impostazioni.Item("FatturaPA_" & s.Split("|"c)(0)) = "http://127.0.0.1:" & porta & "/" & s.Split("|"c)(1) & ".asmx"
        Next
        ' The program starts normally, and the test waits, for up to 60 s, until the company form
        ' is visible.
        Dim avvio As New FatturaPA.frmStartNew
        avvio.Show()
        Dim hub As Form = Nothing
        Attendi(Function()
                    hub = Application.OpenForms.OfType(Of FatturaPA.frmInputAzienda).FirstOrDefault(Function(x) x.Visible)
                    Return hub IsNot Nothing
                End Function)
        ' the company's code for the exchange, and invoices 2 and 3 with their XML file (state 2), on the converted database
        Dati("UPDATE AZIENDE SET IDCODICE='" & PIva & "'")
        ' the empty text fields of the invoices as the invoice form saves them ("", not NULL)
        For Each tabella In {"T_CESSIONARIO", "T_DATIGENERALI", "R_DATIBENISERVIZI", "R_DATIRIEPILOGO"}
            For Each colonna In Dati("SELECT name FROM pragma_table_info('" & tabella & "') WHERE type LIKE 'TEXT%'").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dati("UPDATE " & tabella & " SET " & colonna.Trim() & "='' WHERE " & colonna.Trim() & " IS NULL")
            Next
        Next
        ' Rows for send numbers 5 and 7 with their XML names, under company '1'.
        Dati("INSERT INTO FILECREATI (CODICEAZ, PROGRESSIVOINVIO, NOMEFILEXML, PINVIONOME, MC) VALUES ('1', 5, 'IT01234567897_00005.xml', '00005', 0), ('1', 7, 'IT01234567897_00007.xml', '00007', 0)")
        ' Selects the first company in the hub's list, then opens the invoice list.
        CObj(hub.Controls.Find("GridListaControl", True).Single()).MainView.SelectRow(0)
        CObj(hub.Controls.Find("cmdGestioneFattureElettroniche", True).Single()).PerformClick()
        ' Single fails unless exactly one issued-invoices form is open.
        Dim emesse = Application.OpenForms.OfType(Of FatturaPA.frmEmesseDEV).Single()
        Application.DoEvents()
        Return Campo(emesse, "FrmInvioMassivo")
    End Function

    ''' <summary>
    ''' Held in a shared field, since a System.Threading.Timer with no reference left can be
    ''' collected and then never fire.
    ''' </summary>
    Private Shared Guardia As Threading.Timer

    ''' <summary>The invoice's XML file made as the program makes it (002: CreaFile, then CreaFileFattureXML), recorded in FILECREATI.</summary>
    Private Shared Function CreaXml(progressivo As Long, testata As Long) As String
        Dim c = Apri002()
        ' Send number 2, for example, gives Filexml/IT01234567897_00002.xml.
        Dim nome = Path.Combine(Lavoro, "Filexml", "IT" & PIva & "_" & Format(progressivo, "00000") & ".xml")
        Directory.CreateDirectory(Path.GetDirectoryName(nome))
        Assert.True(c.CreaFile("IT" & PIva, CStr(progressivo), False, nome))
        ' CreaFileFattureXML must return the same path that CreaFile was given.
        Assert.Equal(nome, c.CreaFileFattureXML(progressivo, Format(progressivo, "00000"), testata))
        Return nome
    End Function

    Private Shared Function Apri002() As quaviRel.clsFIleFattureXml
        Dim c As New quaviRel.clsFIleFattureXml
        ' The Jet connection to the work database, company "1", the work folder, the attachments
        ' folder and a user name.
        c.ApriFileXML("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(Lavoro, "Dati.mdb"), "1", Lavoro, Path.Combine(Lavoro, "Allegati"), "utente")
        Return c
    End Function

    Private Shared Sub Naviga(lista As Object, voce As String)
        ' DoEvents lets the list reload for the chosen page before the grid is read.
        CObj(Campo(lista, "OfficeNavigationBarMenu")).PerformClick(Campo(lista, voce))
        Application.DoEvents()
    End Sub

    Private Shared Sub Clic(lista As Object, voce As String)
        CObj(Campo(lista, voce)).PerformClick()
        Application.DoEvents()
    End Sub

    Private Shared Function Righe(lista As Object) As List(Of DataRowView)
        Dim v As Object = Campo(lista, "rptcElencoView")
        ' Rows are read through the view, in the order it shows them.
        Return Enumerable.Range(0, CInt(v.RowCount)).Select(Function(i) CType(v.GetRow(i), DataRowView)).ToList()
    End Function

    ''' <summary>A field of a form (the designer's fields are Friend properties).</summary>
    Private Shared Function Campo(o As Object, nome As String) As Object
        ' NonPublic lets GetProperty find Friend properties; a name with no matching property
        ' makes GetValue throw on Nothing.
        Return o.GetType().GetProperty(nome, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).GetValue(o)
    End Function

    Private Shared Sub Attendi(condizione As Func(Of Boolean))
        ' The 60 s limit; on timeout the failure lists the open forms.
        Dim limite = Now.AddSeconds(60)
        Do Until condizione()
            Assert.True(Now < limite, "tempo scaduto; finestre: " & String.Join(" / ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType().Name & ":" & f.Text)))
            ' Pumping every 20 ms lets the UI's handlers and WinForms timers, Salvataggio's among
            ' them, run on this thread while the test waits.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>The test's database through sqlite3 (a query's text, or a statement).</summary>
    Private Shared Function Dati(sql As String) As String
        ' The file named Dati.mdb here was created by sqlite3 from Dati.sql; the SQL is passed as
        ' a quoted argument, and several rows come back separated by line feeds.
        Dim psi As New Diagnostics.ProcessStartInfo("sqlite3", """" & Path.Combine(Lavoro, "Dati.mdb") & """ """ & sql & """") With {.RedirectStandardOutput = True, .UseShellExecute = False}
        Using p = Diagnostics.Process.Start(psi)
            Dim s = p.StandardOutput.ReadToEnd().Trim()
            p.WaitForExit()
            Return s
        End Using
    End Function

    ''' <summary>Marks the child's end and ends it (the hub would be disposed with the list it owns).</summary>
    Private Shared Sub Fine()
        ' The "fine" file tells the parent that the child reached its end; the parent's check
        ' requires it.
        IO.File.WriteAllText(Path.Combine(Lavoro, "fine"), "")
        Environment.Exit(0)
    End Sub

    ''' <summary>Answers the next save dialog with a file name.</summary>
    Private Class Salvataggio
        Implements IDisposable
        ''' <summary>
        ''' A WinForms timer, so its ticks run on the UI thread, where the dialog can be touched.
        ''' </summary>
        Private WithEvents Orologio As New Timer With {.Interval = 100}
        Private ReadOnly Nome As String
        Public Sub New(nome As String)
            Me.Nome = nome
            Orologio.Start()
        End Sub
        Private Sub Orologio_Tick(sender As Object, e As EventArgs) Handles Orologio.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                ' Only visible modal forms can be the save dialog.
                If Not f.Visible OrElse Not f.Modal Then Continue For
                ' The dialog is recognised by its controls: an editable combo box and a button
                ' whose text, without the mnemonic's ampersand, is "Save".
                Dim nomeFile = Tutti(f).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                Dim salva = Tutti(f).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save")
                If nomeFile Is Nothing OrElse salva Is Nothing Then Continue For
                ' Stopped before the click, so it answers one dialog only.
                Orologio.Stop()
                nomeFile.Text = Nome
                salva.PerformClick()
                Return
            Next
        End Sub
        Public Shared Function Tutti(c As Control) As IEnumerable(Of Control)
            ' Depth-first: each child, then all of its descendants.
            Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Tutti(x)))
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
            Orologio.Dispose()
        End Sub
    End Class

    '--- the parent ------------------------------------------------------------------------------------------

    ''' <summary>
    ''' The company Rossi Forniture srl with three invoices (1 to Bianchi, 2 to Neri, 3 to Verdi, send numbers 2, 5, 7),
    ''' the local services on a free port, then the child run of the test.
    ''' </summary>
    Private Shared Sub Sqlite3(file As String, script As String)
        ' The script from 003's Database folder is fed to sqlite3 on standard input, which builds
        ' the file.
        Dim psi As New Diagnostics.ProcessStartInfo("sqlite3", """" & file & """") With {.RedirectStandardInput = True, .UseShellExecute = False}
        Using p = Diagnostics.Process.Start(psi)
            p.StandardInput.Write(IO.File.ReadAllText(Path.Combine(DatiMdb.Radice, "003_FatturaPA", "src", "Database", script)))
            p.StandardInput.Close()
            p.WaitForExit()
        End Using
    End Sub

    Private Shared Sub Esegui(test As String)
        ' Only the parent prepares the data; in the child, the test body has already run.
        If Lavoro IsNot Nothing Then Return
        Dim dati = Path.Combine(Path.GetTempPath(), "emesse" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dati)
        ' the database as the installer leaves it (the program's Conversioni brings it to its release at the start)
        Sqlite3(Path.Combine(dati, "Dati.mdb"), "Dati.sql")
        Dim cn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(dati, "Dati.mdb")
        Dim comune = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ZallaFen", "FatturaPA")
        ' tmp.mdb lives in the machine-wide folder and is made only once, then kept across runs.
        If Not IO.File.Exists(Path.Combine(comune, "tmp.mdb")) Then
            Directory.CreateDirectory(comune)
            Sqlite3(Path.Combine(comune, "tmp.mdb"), "Tmp.sql")
        End If
        DatiMdb.Riga(cn, "AZIENDE", "CODICEAZ", "1", "RAGIONESOCIALE", "Rossi Forniture srl", "PARTITAIVA", PIva, "CODICEFISCALE", PIva,
                     "NAZIONE", "IT", "REGIMEFISCALE", "RF01", "INDIRIZZO", "Via Roma", "NUMEROCIVICO", "12", "CAP", "00100", "COMUNE", "ROMA", "PROVINCIA", "RM", "PROGRESSIVOINVIO", 7)
        Dim oggi = Now.ToString("dd/MM/yyyy")
        ' Each entry is NTESTATA|send number|customer|VAT number|number|total|taxable|tax; in the
        ' third, 300,00 + 66,00 (22%) = 366,00.
        For Each f In {"1|2|Bianchi Spa|09876543217|F/1|122,00|100,00|22,00", "2|5|Neri Srl|05555555555|F/2|244,00|200,00|44,00", "3|7|Verdi Snc|07777777777|F/3|366,00|300,00|66,00"}
            Dim v = f.Split("|"c)
            DatiMdb.Riga(cn, "T_CESSIONARIO", "CODICEAZ", "1", "NTESTATA", CLng(v(0)), "PROGRESSIVOINVIO", CLng(v(1)), "RAGIONESOCIALE", v(2), "PARTITAIVA", v(3),
                         "NAZIONE", "IT", "CODICEDESTINATARIOPA", "ABC1234", "INDIRIZZO", "Via Milano", "NUMEROCIVICO", "2", "CAP", "20100", "COMUNE", "Milano", "PROVINCIA", "MI")
            DatiMdb.Riga(cn, "T_DATIGENERALI", "CODICEAZ", "1", "NTESTATA", CLng(v(0)), "PROGRESSIVOINVIO", CLng(v(1)), "TIPODOC", "TD01", "DIVISA", "EUR",
                         "DATA", oggi, "NUMERO", v(4), "IMPORTOTOTALEDOCUMENTO", v(5))
            Dim imponibile = v(6)
            ' One line with quantity 1, so the unit price and the line total both equal the
            ' taxable amount.
            DatiMdb.Riga(cn, "R_DATIBENISERVIZI", "CODICEAZ", "1", "NTESTATA", CLng(v(0)), "NRIGO", 1, "NUMEROLINEA", "1", "DESCRIZIONE", "Consulenza",
                         "QTA", "1,00", "PREZZOUNITARIO", imponibile, "PREZZOTOTALE", imponibile, "ALIQUOTAIVA", "22,00")
            DatiMdb.Riga(cn, "R_DATIRIEPILOGO", "CODICEAZ", "1", "NTESTATA", CLng(v(0)), "NRIGO", 1, "ALIQUOTAIVA", "22,00", "IMPONIBILEIMPORTO", imponibile,
                         "IMPOSTA", v(7), "ESIGIBILITAIVA", "I")
        Next

        Dim servizi = Path.Combine(dati, "servizi")
        Directory.CreateDirectory(servizi)
        ' Port 0 lets the system pick a free port, which is read and then handed to Servizi.exe
        ' once the listener stops.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim porta = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Using server = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", """" & Path.Combine(DatiMdb.Radice, "stubs", "Servizi", "bin", "Debug", "Servizi.exe") & """ """ & servizi & """ " & porta) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Try
                Dim limite = Now.AddSeconds(20)
                ' Waits for up to 20 s until the services accept a TCP connection.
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
                ' The child reruns the same runner (argument 0) on this assembly with -noshadow
                ' and -method on this test's full name.
                Dim psi As New Diagnostics.ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" -noshadow -method ""{2}.{3}""",
                    Environment.GetCommandLineArgs()(0), GetType(EmesseTest).Assembly.Location, GetType(EmesseTest).FullName, test))
                psi.UseShellExecute = False
                psi.RedirectStandardOutput = True
                psi.RedirectStandardError = True
                psi.EnvironmentVariables("EMESSE_LAVORO") = dati
                psi.EnvironmentVariables("EMESSE_PORTA") = porta.ToString()
                ' The child gets a fresh HOME folder inside the work folder.
                psi.EnvironmentVariables("HOME") = Directory.CreateDirectory(Path.Combine(dati, "home")).FullName
                Using p = Diagnostics.Process.Start(psi)
                    ' Both streams are read asynchronously, so neither pipe can fill and block the
                    ' child.
                    Dim errori = p.StandardError.ReadToEndAsync()
                    Dim uscita = p.StandardOutput.ReadToEndAsync()
                    ' A child still running after 180 s is killed; the second wait lets ExitCode
                    ' be read.
                    If Not p.WaitForExit(180000) Then p.Kill()
                    p.WaitForExit()
                    ' a child that reached its end mark with no failed assertion and then did not end (Mono may hang unloading the
                    ' test domain) was stopped: it passed
                    Assert.True((p.ExitCode = 0 OrElse Not uscita.Result.Contains("[FAIL]")) AndAlso IO.File.Exists(Path.Combine(dati, "fine")), test & ": " & uscita.Result & errori.Result)
                End Using
            Finally
                ' In Finally, so the services are stopped even when an assertion fails.
                server.Kill()
            End Try
        End Using
    End Sub
End Class
