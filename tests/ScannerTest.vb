''' <summary>
''' Runs the scanner program end to end. The test writes two solid-colour PNG pages and points the
''' program's saved settings at the pages folder and at an attachments folder, then calls Main. It
''' then reads the file name the program stored and checks that it is a two-page TIFF in the
''' attachments folder. Each instance has its own root folder, which Dispose deletes.
''' </summary>
Public Class ScannerTest
    Implements IDisposable
    Private ReadOnly Radice As String = Path.Combine(Path.GetTempPath(), "scanner" & Guid.NewGuid().ToString("N"))

    <Fact>
    Public Sub DuePagineDelloScannerDiventanoUnTiffDiDuePagineNegliAllegati()
        Dim pagine = Path.Combine(Radice, "pagine"), allegati = Path.Combine(Radice, "allegati")
        Directory.CreateDirectory(pagine)
        Directory.CreateDirectory(allegati)
        ' the scanner's two pages: red, then blue
        For Each c In {Drawing.Color.Red, Drawing.Color.Blue}
            Using b As New Drawing.Bitmap(40, 60)
                Using g = Drawing.Graphics.FromImage(b)
                    g.Clear(c)
                End Using
                ' The name counts the files already present, so red becomes pagina1.png and blue
                ' pagina2.png.
                b.Save(Path.Combine(pagine, "pagina" & Directory.GetFiles(pagine).Length + 1 & ".png"), Drawing.Imaging.ImageFormat.Png)
            End Using
        Next
        SaveSetting("ScannerZallaFen", "Scanner", "Cartella", pagine)
        ' what the attachments control writes before starting the program
        SaveSetting("ScannerZallaFen", "Scan", "NomeFile", "")
        SaveSetting("ScannerZallaFen", "Scan", "PathAllegati", allegati)
        SaveSetting("ScannerZallaFen", "Scan", "Opzioni", "")
        ScannerZallaFen.Avvio.Main()
        Dim nomeFile = GetSetting("ScannerZallaFen", "Scan", "NomeFile", "")
        Assert.Equal(allegati, Path.GetDirectoryName(nomeFile))
        Assert.Equal(".tif", Path.GetExtension(nomeFile))
        Using tiff = Drawing.Image.FromFile(nomeFile)
            Assert.Equal(2, tiff.GetFrameCount(Drawing.Imaging.FrameDimension.Page))
            ' Frame indexes start at zero, so 1 selects the second page, which must be the blue
            ' one.
            tiff.SelectActiveFrame(Drawing.Imaging.FrameDimension.Page, 1)
            Assert.Equal(Drawing.Color.Blue.ToArgb(), DirectCast(tiff, Drawing.Bitmap).GetPixel(10, 10).ToArgb())
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(Radice) Then Directory.Delete(Radice, True)
    End Sub
End Class
