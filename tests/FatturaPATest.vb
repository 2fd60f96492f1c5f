' FatturaPA (003): the start chain up to the hub and the hub's company jobs. The program ends its process (End)
' whenever the hub closes or an error is refused, and keeps its state in globals, so each test runs the program in
' a child run of itself (xunit console, -method), on a new database in a temporary folder named in the registry as
' the installer names it (Costanti\Connessione), with a HOME of its own (registry, no licence file). The child writes
' a mark when it reaches its end; the parent wants the mark and a passed run.
Public Class FatturaPATest
    Private Shared ReadOnly Lavoro As String = Environment.GetEnvironmentVariable("FATTURAPA_LAVORO")
    Private Shared ReadOnly Cartella003 As String = CercaCartella003()
    Private Shared ReadOnly Comune As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ZallaFen", "FatturaPA")

    <Fact>
    Public Sub AvvioFinoAllHubSuUnDatabaseNuovo()
        If Lavoro IsNot Nothing Then
            Dim hub = Avvia()
            ' Conversioni brought the new database to the program's release and created its tables
            Assert.Equal("004|005|003", Sql("SELECT Major || '|' || Minor || '|' || Revision FROM Release"))
            Assert.Equal("1", Sql("SELECT COUNT(*) FROM sqlite_master WHERE name='NUMERATORI'"))
            Assert.Equal(0, Aziende(hub).Rows.Count)
            Assert.False(Trova(Of Button)(hub, "cmdModifica").Enabled)
            Fine()
        End If
        Esegui(NameOf(AvvioFinoAllHubSuUnDatabaseNuovo))
    End Sub

    <Fact>
    Public Sub UnaNuovaAziendaSiSalvaSiRiapreUgualeESiElimina()
        If Lavoro IsNot Nothing Then
            Dim hub = Avvia()
            Compila(hub, AddressOf DatiAzienda)
            Assert.Equal(1, Aziende(hub).Rows.Count)
            Assert.Equal("01234567897", Aziende(hub).Rows(0)("Partita IVA"))
            Assert.Equal("Rossi Forniture srl", Trim(Aziende(hub).Rows(0)("Azienda")))
            Assert.Equal("RF19|Via Roma|12|00100|RM|ROMA|MI|123456|LN|RSSMRA80A01H501U", Sql("SELECT REGIMEFISCALE || '|' || INDIRIZZO || '|' || NUMEROCIVICO || '|' || CAP || '|' || PROVINCIA || '|' || COMUNE || '|' || UFFICIOREA || '|' || NUMEROREA || '|' || STATOLIQUIDAZIONE || '|' || IDCODICE FROM AZIENDE"))
            Assert.Equal("41", Sql("SELECT NRPROGRESSIVOINVIO FROM PROGRESSIVOINVIO WHERE CODICEFISCALE='RSSMRA80A01H501U'"))

            ' Modifica Azienda opens the form and then names the company; it shows the saved values
            Trova(Of Button)(hub, "cmdModifica").PerformClick()
            Dim frm = Application.OpenForms.OfType(Of FatturaPA.frmAziendaCedente).Single()
            For Each v In Valori
                Assert.Equal(v.Value, CStr(CObj(Trova(Of Control)(frm, v.Key)).Text))
            Next
            Assert.Equal("RF19", CStr(CObj(Trova(Of Control)(frm, "cmbRegimeFiscale")).EditValue))
            Assert.Equal("41", Trova(Of Control)(frm, "txtProgressivoInvio").Text)
            Assert.True(Trova(Of RadioButton)(frm, "optNumerazione2").Checked)
            frm.Close()

            Using r As New Risposte("Yes")
                Trova(Of Button)(hub, "cmdEliminaAzienda").PerformClick()
                Assert.Equal(0, r.Restanti)
            End Using
            Assert.Equal(0, Aziende(hub).Rows.Count)
            Assert.Equal("-1", Sql("SELECT ELIMINATA FROM AZIENDE"))
            Fine()
        End If
        Esegui(NameOf(UnaNuovaAziendaSiSalvaSiRiapreUgualeESiElimina))
    End Sub

    <Fact>
    Public Sub PartitaIVAOCodiceFiscaleErratiNonSiSalvano()
        If Lavoro IsNot Nothing Then
            Dim hub = Avvia()
            Dim salvate As New List(Of String)
            Compila(hub, Sub(f)
                             DatiAzienda(f)
                             ' each wrong code alone stops the save with a notice and leaves the form open
                             For Each errato In {"txtPARTITAIVA=01234567891", "txtCODICEFISCALE=RSSMRA80A01H501X"}
                                 Dim campo = errato.Split("="c)
                                 Dim giusto = Trova(Of Control)(f, campo(0)).Text
                                 Trova(Of Control)(f, campo(0)).Text = campo(1)
                                 Using r As New Risposte("OK")
                                     Trova(Of Button)(f, "cmdCambioAzienda").PerformClick()
                                     Attendi(Function() r.Restanti = 0)
                                 End Using
                                 Assert.True(f.Visible, campo(0))
                                 salvate.Add(Sql("SELECT COUNT(*) FROM AZIENDE"))
                                 Trova(Of Control)(f, campo(0)).Text = giusto
                             Next
                         End Sub)
            Assert.Equal({"0", "0"}, salvate)
            ' with both codes right the same data is saved
            Assert.Equal("01234567897", Sql("SELECT PARTITAIVA FROM AZIENDE"))
            Fine()
        End If
        Esegui(NameOf(PartitaIVAOCodiceFiscaleErratiNonSiSalvano))
    End Sub

    <Fact>
    Public Sub SenzaLicenzaMultiaziendaLaSecondaAziendaERifiutata()
        If Lavoro IsNot Nothing Then
            Dim hub = Avvia()
            Compila(hub, AddressOf DatiAzienda)
            Assert.Equal(1, Aziende(hub).Rows.Count)
            ' without a licence file the hub shows the licence notice instead of the company form
            Using r As New Risposte("Chiudi")
                Trova(Of Button)(hub, "cmdCreaNuova").PerformClick()
                Assert.Equal(0, r.Restanti)
                Assert.Contains("multiaziendale", r.Visti.Single())
            End Using
            Assert.Empty(Application.OpenForms.OfType(Of FatturaPA.frmAziendaCedente))
            Assert.Equal("1", Sql("SELECT COUNT(*) FROM AZIENDE"))
            Fine()
        End If
        Esegui(NameOf(SenzaLicenzaMultiaziendaLaSecondaAziendaERifiutata))
    End Sub

    ' The fields of a company as a user types them, and the values they keep.
    Private Shared ReadOnly Valori As New Dictionary(Of String, String) From {
        {"txtRAGIONESOCIALE", "Rossi Forniture srl"}, {"txtPARTITAIVA", "01234567897"}, {"txtCODICEFISCALE", "RSSMRA80A01H501U"},
        {"txtINDIRIZZO", "Via Roma"}, {"txtNUMEROCIVICO", "12"}, {"txtCAP", "00100"}, {"txtCOMUNE", "ROMA"}, {"txtPROVINCIA", "RM"},
        {"txtNAZIONE", "IT"}, {"txtEMAIL", "info@rossi.example"}, {"txtUFFICIOREA", "MI"}, {"txtNUMEROREA", "123456"},
        {"txtIDCodice", "RSSMRA80A01H501U"}}

    Private Shared Sub DatiAzienda(f As Form)
        For Each v In Valori
            Trova(Of Control)(f, v.Key).Text = v.Value
        Next
        CObj(Trova(Of Control)(f, "cmbRegimeFiscale")).EditValue = "RF19"
        CObj(Trova(Of Control)(f, "cmbStatoLiquodazione")).EditValue = "LN"
        Trova(Of Control)(f, "txtProgressivoInvio").Text = "41"
        Trova(Of RadioButton)(f, "optNumerazione2").Checked = True
    End Sub

    ' Crea Nuova Azienda: the hub opens the company form as a dialog; lavoro fills it, then it is saved if still open.
    Private Shared Sub Compila(hub As Form, lavoro As Action(Of Form))
        Dim fatto = False
        Dim orologio As New Timer With {.Interval = 100}
        AddHandler orologio.Tick, Sub()
                                      Dim f = Application.OpenForms.OfType(Of FatturaPA.frmAziendaCedente).FirstOrDefault(Function(x) x.Visible)
                                      If f Is Nothing Then Return
                                      orologio.Stop()
                                      lavoro(f)
                                      If f.Visible Then Trova(Of Button)(f, "cmdCambioAzienda").PerformClick()
                                      fatto = True
                                  End Sub
        orologio.Start()
        Trova(Of Button)(hub, "cmdCreaNuova").PerformClick()
        orologio.Dispose()
        Assert.True(fatto, "la scheda azienda non si è aperta")
    End Sub

    ' The program's start as the application framework makes it: frmStartNew, then frmStart's timer, up to the hub.
    Private Shared Function Avvia() As Form
        Dim dati = Lavoro
        ' A dialog that no test answers would wait forever: the child then ends, telling what is open.
        Guardia = New Threading.Timer(Sub()
                                          Console.Error.WriteLine("bloccato; finestre: " & String.Join(" / ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType().Name & ":" & f.Text)))
                                          Environment.Exit(3)
                                      End Sub, Nothing, 120000, Threading.Timeout.Infinite)
        SaveSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        SaveSetting("FatturaPAUI", "Costanti", "Connessione", dati & "\Dati.mdb")
        SaveSetting("FatturaPAUI", "Costanti", "CartellaLocale", dati)
        Dim avvio As New FatturaPA.frmStartNew
        avvio.Show()
        Dim hub As Form = Nothing
        Attendi(Function()
                    hub = Application.OpenForms.OfType(Of FatturaPA.frmInputAzienda).FirstOrDefault(Function(x) x.Visible)
                    Return hub IsNot Nothing
                End Function)
        Return hub
    End Function

    Private Shared Guardia As Threading.Timer

    Private Shared Function Aziende(hub As Form) As DataTable
        Return CObj(Trova(Of Control)(hub, "GridListaControl")).DataSource.Tables("AZIENDE")
    End Function

    Private Shared Sub Attendi(condizione As Func(Of Boolean))
        Dim limite = Now.AddSeconds(60)
        Do Until condizione()
            Assert.True(Now < limite, "tempo scaduto; finestre: " & String.Join(" / ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType().Name & ":" & f.Text)))
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Private Shared Function Trova(Of T As Control)(f As Control, nome As String) As T
        Return DirectCast(f.Controls.Find(nome, True).Single(), T)
    End Function

    ' Reads the test's database with sqlite3.
    Private Shared Function Sql(query As String) As String
        Dim psi As New Diagnostics.ProcessStartInfo("sqlite3", """" & Path.Combine(Lavoro, "Dati.mdb") & """ """ & query & """") With {.RedirectStandardOutput = True, .UseShellExecute = False}
        Using p = Diagnostics.Process.Start(psi)
            Dim s = p.StandardOutput.ReadToEnd().Trim()
            p.WaitForExit()
            Return s
        End Using
    End Function

    Private Shared Sub Fine()
        File.WriteAllText(Path.Combine(Lavoro, "fine"), "")
    End Sub

    ' The parent: a new database where the registry will name it, tmp.mdb where the program copies it from, then the
    ' child run of the test.
    Private Shared Sub Esegui(test As String)
        If Lavoro IsNot Nothing Then Return
        Dim dati = Path.Combine(Path.GetTempPath(), "fatturapa" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dati)
        Sqlite3(Path.Combine(dati, "Dati.mdb"), "Dati.sql")
        If Not File.Exists(Path.Combine(Comune, "tmp.mdb")) Then
            Directory.CreateDirectory(Comune)
            Sqlite3(Path.Combine(Comune, "tmp.mdb"), "Tmp.sql")
        End If
        Dim psi As New Diagnostics.ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" -noshadow -method ""{2}.{3}""",
            Environment.GetCommandLineArgs()(0), GetType(FatturaPATest).Assembly.Location, GetType(FatturaPATest).FullName, test))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.EnvironmentVariables("FATTURAPA_LAVORO") = dati
        ' its own HOME: a registry and a licence file (none) that the other tests don't touch
        psi.EnvironmentVariables("HOME") = Directory.CreateDirectory(Path.Combine(dati, "home")).FullName
        Using p = Diagnostics.Process.Start(psi)
            Dim errori = p.StandardError.ReadToEndAsync()
            Dim uscita = p.StandardOutput.ReadToEndAsync()
            If Not p.WaitForExit(180000) Then p.Kill()
            p.WaitForExit()
            ' a child that reached its end mark with no failed assertion and then did not end (Mono may hang unloading the
            ' test domain) was stopped: it passed
            Assert.True((p.ExitCode = 0 OrElse Not uscita.Result.Contains("[FAIL]")) AndAlso File.Exists(Path.Combine(dati, "fine")), test & ": " & uscita.Result & errori.Result)
        End Using
    End Sub

    Private Shared Function CercaCartella003() As String
        Dim d = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until Directory.Exists(Path.Combine(d.FullName, "003_FatturaPA"))
            d = d.Parent
        Loop
        Return Path.Combine(d.FullName, "003_FatturaPA")
    End Function

    Private Shared Sub Sqlite3(file As String, script As String)
        Dim psi As New Diagnostics.ProcessStartInfo("sqlite3", """" & file & """") With {.RedirectStandardInput = True, .UseShellExecute = False}
        Using p = Diagnostics.Process.Start(psi)
            p.StandardInput.Write(IO.File.ReadAllText(Path.Combine(Cartella003, "src", "Database", script)))
            p.StandardInput.Close()
            p.WaitForExit()
        End Using
    End Sub
End Class
