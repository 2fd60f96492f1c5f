''' <summary>
''' Writes a backup XML file holding a Codbackup value into the per-user ZallaFen folder under
''' LocalApplicationData, then runs ControlloLicenza on a new LicenzaFattEl. It expects all four
''' licence flags to read False and the detected machine code to be non-empty. The seeded file is
''' deleted afterwards.
''' </summary>
Public Class LicenzaTest
    Private ReadOnly Cartella As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ZallaFen")

    <Fact>
    Public Sub UnCodiceNonFattoPerQuestaMacchinaLasciaSpentaOgniLicenza()
        Directory.CreateDirectory(Cartella)
        File.WriteAllText(Path.Combine(Cartella, "backupftpa.xml"),
            "<?xml version=""1.0"" encoding=""utf-8""?><ZallaFen><FatturaElettronica><Codbackup>7A3F0C11D2E4B5</Codbackup><Ripristino></Ripristino><Codripristino></Codripristino></FatturaElettronica></ZallaFen>")
        Dim l As New Licenza.LicenzaFattEl
        Using r As New Risposte("OK")
            l.ControlloLicenza()
            Assert.Equal(0, r.Restanti)
        End Using
        Assert.False(l.RestuiscimLicenza())
        Assert.False(l.RestuisciM30GG())
        Assert.False(l.RestuiscimLicenzaMultiAz())
        Assert.False(l.RestuiscimProfessionalPlus())
        ' the machine code came from the code's own fallback and was kept
        Assert.NotEqual("", l.CodiceMacchinaRilevato())
        File.Delete(Path.Combine(Cartella, "backupftpa.xml"))
    End Sub
End Class
