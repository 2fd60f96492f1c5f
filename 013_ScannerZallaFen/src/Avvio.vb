' The program's start. The attachments control (003 AllegatiDoc) passes its data in the registry (ScannerZallaFen\Scan:
' PathAllegati, Opzioni = "SI" to choose the scanner), starts this program and waits for it to end; then it attaches
' the file named in NomeFile. The scanned pages are saved with clsPiuFile as one TIFF in PathAllegati.
Module Avvio
    Sub Main()
        Dim PathAllegati As String = GetSetting("ScannerZallaFen", "Scan", "PathAllegati", "")
        Dim Pagine As List(Of String) = Scanner.Pagine(GetSetting("ScannerZallaFen", "Scan", "Opzioni", "") = "SI")
        If Pagine.Count = 0 Then
            MsgBox("Nessuna pagina acquisita dallo scanner", MsgBoxStyle.Information, "Controllo:")
            Exit Sub
        End If
        Dim Tiff As New clsPiuFile
        For Each Pagina In Pagine
            Tiff.AggiungiFile(Pagina)
        Next
        Dim NomeFile As String = Path.Combine(PathAllegati, "Scansione" & Format(Now, "yyyyMMddHHmmss") & ".tif")
        Tiff.PrendiNomeFileSalvare(NomeFile)
        Tiff.CreaUnicoTiff()
        SaveSetting("ScannerZallaFen", "Scan", "NomeFile", NomeFile)
    End Sub
End Module
