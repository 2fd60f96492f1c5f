' The licence release tool (007 ElteRo): its release step for FatturaElettronica, as frmStart's Disattiva
' button calls it, against the local licence service (stubs/Servizi), which refuses every release.
Public Class ElteRoTest
    Implements IDisposable
    Private ReadOnly Servizi As New ServiziLocali
    Private ReadOnly Licenza As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ZallaFen", "backupftpa.xml")

    ' The licence file and the registry value as they were before the test; they are put back afterwards.
    Private ReadOnly LicenzaPrima As String = If(File.Exists(Licenza), File.ReadAllText(Licenza), Nothing)
    Private ReadOnly ConnessionePrima As String = GetSetting("FatturaPAUI", "Costanti", "Connessione", Chr(0))

    <Fact>
    Public Sub UnaDisattivazioneRifiutataDalServizioLasciaLaLicenzaSulComputer()
        Registrazione.My.MySettings.Default("ElteRo_WBFE_ServizioFattElettronica") = Servizi.Url & "ServizioFattElettronica.asmx"
        Directory.CreateDirectory(Path.GetDirectoryName(Licenza))
        File.WriteAllText(Licenza, "<ZallaFen><FatturaElettronica><Codbackup>A1B2</Codbackup><Ripristino>GUID-PROVA</Ripristino><Codripristino>C3D4</Codripristino></FatturaElettronica></ZallaFen>")
        ' a local (not network) installation, where FatturaPA puts its database on its first start
        SaveSetting("FatturaPAUI", "Costanti", "Connessione", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZallaFen\FatturaPA\Dati.mdb")
        Dim esito As Boolean
        ' Disattiva's connection check first: with no wininet it lets the service call decide
        Assert.True(ElteRo.basVerConnessioneInternet.ConnessioneInternet())
        Using r As New Risposte("OK")
            esito = ElteRo.basFE.DisabilitaLicenzaFE()
            Assert.Equal(0, r.Restanti)
            ' the refusal's message ("Impossibile disabilitare la licenza, errore 1") has no title: the program's name shows
            Assert.StartsWith("ElteRo:", r.Visti.Single())
        End Using
        Assert.False(esito)
        Assert.True(File.Exists(Licenza))
        Assert.Contains("|DisattivazioneLicenza|GUID-PROVA", File.ReadAllText(Path.Combine(Servizi.Cartella, "licenze.log")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Servizi.Dispose()
        If LicenzaPrima Is Nothing Then File.Delete(Licenza) Else File.WriteAllText(Licenza, LicenzaPrima)
        If ConnessionePrima <> Chr(0) Then
            SaveSetting("FatturaPAUI", "Costanti", "Connessione", ConnessionePrima)
        Else
            DeleteSetting("FatturaPAUI", "Costanti", "Connessione")
        End If
    End Sub
End Class

' The local stand-in of the remote services (stubs/Servizi), started on a free port for one test.
Public Class ServiziLocali
    Implements IDisposable
    Public ReadOnly Cartella As String = Path.Combine(Path.GetTempPath(), "servizi" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Url As String
    Private ReadOnly Server As Diagnostics.Process

    Public Sub New()
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Url = "http://127.0.0.1:" & CType(l.LocalEndpoint, Net.IPEndPoint).Port & "/"
        l.Stop()
        Dim exe = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(ServiziLocali).Assembly.Location), "..", "..", "..", "stubs", "Servizi", "bin", "Debug", "Servizi.exe"))
        Server = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" {2}", exe, Cartella, New Uri(Url).Port)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim limite = Date.Now.AddSeconds(20)
        Do
            Try
                Using w As New Net.WebClient
                    w.DownloadString(Url)
                End Using
                Exit Do
            Catch ex As Net.WebException When Date.Now < limite
                Threading.Thread.Sleep(200)
            End Try
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill()
        Server.WaitForExit()
        Server.Dispose()
        If Directory.Exists(Cartella) Then Directory.Delete(Cartella, True)
    End Sub
End Class
