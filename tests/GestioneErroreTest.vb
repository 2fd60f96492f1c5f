' The error report of every part (005 GestioneErrorePA): the error shows in frmGestioneErrore and the
' user's answers decide whether it goes to the error service (stubs/Servizi here) and what
' GestioneErrore returns. The callers in 001-004 call it as below.
Public Class GestioneErroreTest
    Implements IDisposable

    ''' <summary>
    ''' Each instance has its own folder, passed to the stub as its first argument. Segnalazioni
    ''' looks for reports in its "mail" subfolder, and Dispose deletes the folder.
    ''' </summary>
    Private ReadOnly Cartella As String = Path.Combine(Path.GetTempPath(), "gestioneerrore-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Server As Diagnostics.Process

    ' Starts stubs/Servizi on a free port and points the part's service address at it.
    Public Sub New()
        ' Binding to port 0 lets the system pick a free port. The listener is stopped at once so
        ' the stub can take that port.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim Porta As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Dim Radice = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(GestioneErroreTest).Assembly.Location), "..", "..", ".."))
        Dim Exe = Path.Combine(Radice, "stubs", "Servizi", "bin", "Debug", "Servizi.exe")
        Assert.True(File.Exists(Exe), "stubs/Servizi is not built: " & Exe)
        ' The stub runs under mono with the folder and the port as its arguments.
        Server = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", """" & Exe & """ """ & Cartella & """ " & Porta) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Url = "http://127.0.0.1:" & Porta & "/ServizioErroriZallaFen.asmx"
        ' The service URL is polled every 200 ms until it answers. Once the 20 seconds pass, the
        ' When filter stops catching the WebException, so the constructor fails instead of looping
        ' forever.
        Dim Pronto = Date.Now.AddSeconds(20)
        Do
            Try
                Using w As New Net.WebClient
                    w.DownloadString(Url)
                End Using
                Exit Do
            Catch ex As Net.WebException When Date.Now < Pronto
                Threading.Thread.Sleep(200)
            End Try
        Loop
        ' The part's settings class is reached by reflection through its full name. Writing the
        ' entry on the shared Default instance sends every clsGestioneErrore in this process to
        ' the stub.
        Dim Impostazioni = GetType(GestioneErrorePA.clsGestioneErrore).Assembly.GetType("GestioneErrorePA.My.MySettings")
        Dim s = CType(Impostazioni.GetProperty("Default").GetValue(Nothing), Configuration.SettingsBase)
        s("GestioneErrorePA_ServizioErroriZallafen_ServizioErroriZallaFen") = Url
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The stub is killed and awaited before the folder is deleted, so the process no longer
        ' holds it.
        Server.Kill()
        Server.WaitForExit()
        Server.Dispose()
        If Directory.Exists(Cartella) Then Directory.Delete(Cartella, True)
    End Sub

    Private Function Segnalazioni() As String()
        Dim Posta = Path.Combine(Cartella, "mail")
        ' Returns an empty array when no report arrived, so tests can use Assert.Empty.
        Return If(Directory.Exists(Posta), Directory.GetFiles(Posta, "*.eml"), New String() {})
    End Function

    ' Answers frmGestioneErrore once it shows: sets "Invia segnalazione errore" and clicks the button.
    Private Function Rispondi(Invia As Boolean, Pulsante As String) As Timer
        ' A Windows Forms timer ticks only while a message loop runs, such as the loop of the form
        ' GestioneErrore shows, so the answer is given from inside that call.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick,
            Sub()
                Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Name = "frmGestioneErrore" AndAlso x.Visible)
                If f Is Nothing Then Return
                ' The timer is stopped before acting so a later tick cannot answer a second time.
                t.Stop()
                CType(f.Controls.Find("chkInvia", True)(0), CheckBox).Checked = Invia
                ' The button is searched by its text among the direct children of
                ' TableLayoutPanel1. First throws if no button has that text.
                f.Controls.Find("TableLayoutPanel1", True)(0).Controls.Cast(Of Control).OfType(Of Button).First(Function(b) b.Text = Pulsante).PerformClick()
            End Sub
        t.Start()
        ' Returned so the caller's Using disposes the timer after GestioneErrore returns.
        Return t
    End Function

    <Fact>
    Public Sub UnErroreInviatoConSiArrivaAlServizioEDiceDiContinuare()
        Dim Esito As Boolean
        Using Rispondi(True, "Si")
            Esito = New GestioneErrorePA.clsGestioneErrore().GestioneErrore("11", "Divisione per zero.", "Calcolo", False, "Errore: 11, Divisione per zero., Calcolo 1.0.0 Provenienza:FatturaPA", True)
        End Using
        ' Answering "Si" makes GestioneErrore return True, and the report records that answer as
        ' "Risposta: SI".
        Assert.True(Esito)
        Dim Arrivate = Segnalazioni()
        Assert.Single(Arrivate)
        Dim Testo = File.ReadAllText(Arrivate(0))
        Assert.Contains("Errore: 11, Divisione per zero., Calcolo 1.0.0 Provenienza:FatturaPA", Testo)
        Assert.Contains("Risposta: SI", Testo)
    End Sub

    <Fact>
    Public Sub UnErroreNonInviatoConNoNonArrivaEDiceDiFermarsi()
        Dim Esito As Boolean
        Using Rispondi(False, "No")
            Esito = New GestioneErrorePA.clsGestioneErrore().GestioneErrore("11", "Divisione per zero.", "Calcolo", False, "Errore: 11, Divisione per zero.", False)
        End Using
        Assert.False(Esito)
        Assert.Empty(Segnalazioni())
    End Sub

    <Fact>
    Public Sub SenzaMessaggioNonMostraNullaNonInviaEContinua()
        ' With the fourth argument True no answer timer is armed. The call must return True on its
        ' own and send nothing.
        Dim Esito = New GestioneErrorePA.clsGestioneErrore().GestioneErrore("11", "Divisione per zero.", "Calcolo", True, "Errore: 11, Divisione per zero.", False)
        Assert.True(Esito)
        Assert.Empty(Segnalazioni())
    End Sub
End Class
