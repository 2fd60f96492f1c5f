' GallaLor (011) ends its process (End) after every backup or restore, as the hub expects. So each job runs in a
' child run of the calling test (xunit console, -method), which does what the program's frmStart does on its timer
' (Programma from the command line, then StartBackup or AvviaRipristino) and answers its dialogs.
Public Class GallaLorTest
    Implements IDisposable
    Private Shared ReadOnly Lavoro As String = Environment.GetEnvironmentVariable("GALLALOR_LAVORO")
    Private ReadOnly Radice As String = Path.Combine(Path.GetTempPath(), "gallalor" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Dati As String = Path.Combine(Radice, "dati")
    Private ReadOnly Archivio As String = Path.Combine(Radice, "backup.zip")

    <Fact>
    Public Sub BackupPoiRipristinoRidannoGliStessiFile()
        If Lavoro IsNot Nothing Then Figlio() : Return
        Prepara()
        Dim prima = Contenuto(Dati)
        SaveSetting("FatturaPAUI", "Costanti", "UltimoBKP", "")
        Esegui(NameOf(BackupPoiRipristinoRidannoGliStessiFile), "BACKUP")
        Assert.True(File.Exists(Archivio))
        ' the time of the backup is kept for the hub's reminder
        Assert.NotEqual("", GetSetting("FatturaPAUI", "Costanti", "UltimoBKP", ""))
        ' the data changes after the backup
        File.WriteAllText(Path.Combine(Dati, "Dati.mdb"), "cambiato")
        File.Delete(Path.Combine(Dati, "Allegati", "f1.xml"))
        File.WriteAllText(Path.Combine(Dati, "nuovo.txt"), "dopo")
        Dim cambiato = Contenuto(Dati)
        Esegui(NameOf(BackupPoiRipristinoRidannoGliStessiFile), "RIPRISTINO")
        Assert.Equal(prima, Contenuto(Dati))
        ' the replaced data is kept beside, under the folder name and a time stamp
        Dim accanto = Directory.GetDirectories(Radice, "dati*").Where(Function(d) d <> Dati).Single()
        Assert.Equal(cambiato, Contenuto(accanto))
    End Sub

    <Fact>
    Public Sub UnRipristinoSenzaIlDatabaseRimetteLaCartellaDiPrima()
        If Lavoro IsNot Nothing Then Figlio() : Return
        Prepara()
        Dim prima = Contenuto(Dati)
        Dim altro = Path.Combine(Radice, "altro")
        Directory.CreateDirectory(altro)
        File.WriteAllText(Path.Combine(altro, "note.txt"), "senza database")
        Dim z As New Chilkat.Zip
        z.NewZip(Archivio)
        z.AppendFiles(altro, True)
        z.WriteZipAndClose()
        Esegui(NameOf(UnRipristinoSenzaIlDatabaseRimetteLaCartellaDiPrima), "RIPRISTINO")
        Assert.Equal(prima, Contenuto(Dati))
        Dim scartata = Directory.GetDirectories(Radice, "dati*err").Single()
        Assert.Equal(New List(Of String) From {"note.txt=senza database"}, Contenuto(scartata))
        ' the same for a program whose database is the file named in its setting
        Directory.Delete(scartata, True)
        Esegui(NameOf(UnRipristinoSenzaIlDatabaseRimetteLaCartellaDiPrima), "RIPRISTINO", "CU2019")
        Assert.Equal(prima, Contenuto(Dati))
        Assert.Single(Directory.GetDirectories(Radice, "dati*err"))
    End Sub

    <Fact>
    Public Sub UnRipristinoDaUnArchivioGuastoRimetteLaCartellaDiPrima()
        If Lavoro IsNot Nothing Then Figlio() : Return
        Prepara()
        Dim prima = Contenuto(Dati)
        ' a backup whose index reads but whose data was damaged in the copy
        Dim altro = Path.Combine(Radice, "altro")
        Directory.CreateDirectory(altro)
        File.WriteAllText(Path.Combine(altro, "Dati.mdb"), String.Join(",", Enumerable.Range(0, 20000)))
        Dim z As New Chilkat.Zip
        z.NewZip(Archivio)
        z.AppendFiles(altro, True)
        z.WriteZipAndClose()
        Dim b = File.ReadAllBytes(Archivio)
        Array.Clear(b, 100, 300)
        File.WriteAllBytes(Archivio, b)
        Esegui(NameOf(UnRipristinoDaUnArchivioGuastoRimetteLaCartellaDiPrima), "RIPRISTINO")
        Assert.Equal(prima, Contenuto(Dati))
    End Sub

    ' The program's registry values as they were before the test (Chr(0): absent); they are put back afterwards.
    Private ReadOnly Prima As New Dictionary(Of String, String)

    ' An installed program's data: Dati.mdb and an attachments folder, named in the registry as the hub names it.
    Private Sub Prepara()
        Directory.CreateDirectory(Path.Combine(Dati, "Allegati"))
        File.WriteAllText(Path.Combine(Dati, "Dati.mdb"), "database")
        File.WriteAllText(Path.Combine(Dati, "Allegati", "f1.xml"), "<a/>")
        For Each chiave In {"FatturaPAUI|TipoServer", "FatturaPAUI|Versione", "FatturaPAUI|Connessione", "FatturaPAUI|UltimoBKP", "CU2019|Connessione"}
            Prima(chiave) = GetSetting(chiave.Split("|"c)(0), "Costanti", chiave.Split("|"c)(1), Chr(0))
        Next
        SaveSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        SaveSetting("FatturaPAUI", "Costanti", "Versione", "3")
        SaveSetting("FatturaPAUI", "Costanti", "Connessione", Dati & "\Dati.mdb")
        SaveSetting("CU2019", "Costanti", "Connessione", Path.Combine(Dati, "DatiCU2019.mdb"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Lavoro IsNot Nothing Then Return
        For Each v In Prima
            Dim sezione = v.Key.Split("|"c)(0), chiave = v.Key.Split("|"c)(1)
            If v.Value <> Chr(0) Then
                SaveSetting(sezione, "Costanti", chiave, v.Value)
            ElseIf GetSetting(sezione, "Costanti", chiave, Chr(0)) <> Chr(0) Then
                DeleteSetting(sezione, "Costanti", chiave)
            End If
        Next
        If Directory.Exists(Radice) Then Directory.Delete(Radice, True)
    End Sub

    Private Shared Function Contenuto(cartella As String) As List(Of String)
        Return Directory.GetFiles(cartella, "*", SearchOption.AllDirectories).
            Select(Function(f) f.Substring(cartella.Length + 1) & "=" & File.ReadAllText(f)).OrderBy(Function(s) s).ToList()
    End Function

    ' Runs the job in a child run of the test and waits for the program to end it.
    Private Sub Esegui(test As String, azione As String, Optional programma As String = "PAUI")
        Dim psi As New Diagnostics.ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" -noshadow -method ""{2}.{3}""",
            Environment.GetCommandLineArgs()(0), GetType(GallaLorTest).Assembly.Location, GetType(GallaLorTest).FullName, test))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.EnvironmentVariables("GALLALOR_LAVORO") = azione & "|" & Archivio & "|" & programma
        Using p = Diagnostics.Process.Start(psi)
            Dim errori = p.StandardError.ReadToEndAsync()
            Dim uscita = p.StandardOutput.ReadToEndAsync()
            Assert.True(p.WaitForExit(120000), "GallaLor " & azione & " non è finito")
            Assert.True(p.ExitCode = 0, "GallaLor " & azione & ": " & uscita.Result & errori.Result)
        End Using
    End Sub

    ' In the child: the program's job, then End. Returning means the job stopped on an error (shown in the failure).
    Private Shared Sub Figlio()
        Dim parti = Lavoro.Split("|"c)
        GallaLor.StartupModule.Programma = parti(2)
        Using r As New Risposte("OK"), s As New SceltaFile(parti(1))
            If parti(0) = "BACKUP" Then
                GallaLor.StartupModule.StartBackup(New GallaLor.frmStart)
            Else
                GallaLor.StartupModule.AvviaRipristino(New GallaLor.frmStart)
            End If
            Throw New Exception(parti(0) & " tornato senza finire il programma; finestre: " & String.Join(" / ", r.Visti))
        End Using
    End Sub

    ' Answers the next save/open file dialog with the given file (its name box, then its Save/Open button).
    Private Class SceltaFile
        Implements IDisposable
        Private WithEvents Orologio As New Timer With {.Interval = 100}
        Private ReadOnly File As String

        Public Sub New(nomeFile As String)
            File = nomeFile
            Orologio.Start()
        End Sub

        Private Sub Orologio_Tick(sender As Object, e As EventArgs) Handles Orologio.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If Not f.Visible OrElse Not f.Modal Then Continue For
                Dim nome = Tutti(f).OfType(Of ComboBox).FirstOrDefault(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle <> ComboBoxStyle.DropDownList)
                Dim b = Tutti(f).OfType(Of Button).FirstOrDefault(Function(x) {"Save", "Open"}.Contains(x.Text.Replace("&", "")))
                If nome Is Nothing OrElse b Is Nothing Then Continue For
                Orologio.Stop()
                nome.Text = File
                b.PerformClick()
                Return
            Next
        End Sub

        Private Shared Function Tutti(c As Control) As IEnumerable(Of Control)
            Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Tutti(x)))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Orologio.Dispose()
        End Sub
    End Class
End Class
