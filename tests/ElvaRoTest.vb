' The update notifier (008 ElvaRo): frmStartClient, as the program shows it, asks the LiveUpdate service (the local
' stand-in, stubs/Servizi, answering from its update/Release.txt) for the releases of the installed program.
Public Class ElvaRoTest
    Implements IDisposable
    Private ReadOnly Servizi As New ServiziLocali

    <Fact>
    Public Sub UnaReleasePiuNuovaDiQuellaInstallataMostraIlFumetto()
        Directory.CreateDirectory(Path.Combine(Servizi.Cartella, "update"))
        File.WriteAllLines(Path.Combine(Servizi.Cartella, "update", "Release.txt"), {
            "NomeProgramma;DataInizioValitida;Priorita;RelDisponibile;URLAggiornamento",
            "FatturaPA;2020-01-01;10;2025002000;http://127.0.0.1/vecchio.exe",
            "FatturaPA;2020-01-01;10;2025003001;http://127.0.0.1/nuovo.exe",
            "FatturaPA;2099-01-01;10;2099001000;http://127.0.0.1/futuro.exe",
            "AltroProgramma;2020-01-01;10;2099001000;http://127.0.0.1/altro.exe"})
        SaveSetting("ElvaRo", "InfoProgramma", "NomeProgramma", "FatturaPA")
        SaveSetting("ElvaRo", "InfoProgramma", "RelProgramma", "2025002000")
        SaveSetting("ElvaRo", "FatturaPA", "Priorità", "5")
        Dim url = Servizi.Url & "LiveUpdate/ServizioLiveUpdate.asmx"
        ElvaRo.My.MySettings.Default("ElvaRo_WebServiceLiveUpdate_ServizioLiveUpdate") = url
        ' Load ends the process (End) on any error of the service: the program's client asks once first (late bound:
        ' the tests do not reference System.Web.Services), so that a broken service fails this test alone.
        Dim cliente As Object = Activator.CreateInstance(GetType(ElvaRo.frmStartClient).Assembly.GetType("ElvaRo.WebServiceLiveUpdate.ServizioLiveUpdate"))
        Assert.NotNull(cliente.RestituisciDataset("SELECT * FROM Release;", "Release"))
        Using f As New ElvaRo.frmStartClient
            f.Show()
            Assert.True(f.NotifyIcon.Visible)
            Assert.Equal("Aggiornamento FatturaPA disponibile", f.NotifyIcon.Text)
            Assert.Equal("FatturaPA", f.NotifyIcon.BalloonTipTitle)
            Assert.Equal("FatturaPA Versione 2025.3.1", f.lblMessaggio.Text)
            f.Close()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Servizi.Dispose()
    End Sub
End Class
