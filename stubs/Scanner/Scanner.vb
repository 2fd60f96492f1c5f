' Stands in for the scanner (a device, reached through its driver): the pages it gives are the image files of a
' folder, in name order. The folder is the registry value ScannerZallaFen\Scanner\Cartella, by default "Pagine"
' beside the program; choosing the scanner (Opzioni = "SI") is choosing that folder.
Module Scanner
    Public Function Pagine(Scegli As Boolean) As List(Of String)
        Dim Cartella As String = GetSetting("ScannerZallaFen", "Scanner", "Cartella", Path.Combine(Application.StartupPath, "Pagine"))
        If Scegli Then
            Using Scelta As New FolderBrowserDialog With {.SelectedPath = Cartella}
                If Scelta.ShowDialog() = DialogResult.OK Then
                    Cartella = Scelta.SelectedPath
                    SaveSetting("ScannerZallaFen", "Scanner", "Cartella", Cartella)
                End If
            End Using
        End If
        If Not Directory.Exists(Cartella) Then Return New List(Of String)
        Return Directory.GetFiles(Cartella).Where(Function(F) {".bmp", ".gif", ".jpg", ".jpeg", ".png", ".tif", ".tiff"}.Contains(Path.GetExtension(F).ToLower())).OrderBy(Function(F) F).ToList()
    End Function
End Module
