' Turns an HTML file into a PDF by running Microsoft Edge headless, and warns the user when Edge
' processes are already running. StampaInPDFEdge picks msedge.exe from the 32-bit Program Files
' folder, else the 64-bit one. It checks that the HTML file exists, starts Edge with a
' print-to-pdf argument and waits for it to finish. Any failure is sent to GestioneErroreNet.
Imports System.Diagnostics
Imports System.IO

Module basEdge
    Public Sub StampaInPDFEdge(ByVal htmlFilePath As String, ByVal outputPdfPath As String)
        Dim EdgePath As String

        Try
            EdgePath = "C:\Program Files (x86)\Microsoft\Edge\Application\msedge.exe"

            If Not File.Exists(EdgePath) Then
                ' Whether this fallback path exists is not checked; if it is missing,
                ' Process.Start throws and the Catch below reports it.
                EdgePath = "C:\Program Files\Microsoft\Edge\Application\msedge.exe"
            End If

            If Not File.Exists(htmlFilePath) Then
                GestioneErroreNet(0, "Il file HTML non è stato trovato.", "StampaInPDFEdge")
                Exit Sub
            End If

            Using edgeProcess As New Process()

            edgeProcess.StartInfo.FileName = EdgePath
            ' Both paths are wrapped in double quotes so that spaces in folder names survive as
            ' single arguments.
            edgeProcess.StartInfo.Arguments = "--headless --disable-gpu --print-to-pdf=""" & outputPdfPath & """ """ & htmlFilePath & """"
            edgeProcess.StartInfo.UseShellExecute = False
            edgeProcess.StartInfo.CreateNoWindow = True

            edgeProcess.Start()

            ' Blocks with no timeout until Edge exits, so the PDF is complete when this returns.
            edgeProcess.WaitForExit()

            If edgeProcess.ExitCode <> 0 Then
                ' A nonzero exit code is reported with SenzaMessaggio True, so no message box is
                ' shown.
                GestioneErroreNet(0, "Errore durante la creazione del PDF.", "StampaInPDFEdge", True)
            End If
            End Using

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "StampaInPDFEdge")
            Exit Sub
        End Try
    End Sub

    Public Sub VerificaEdgeAperto()
        Try
            Dim processList As Process() = Process.GetProcessesByName("msedge")

            ' Only shows a warning; the caller continues either way, and any exception from the
            ' process query is ignored.
            If processList.Length > 0 Then
                MsgBox("Attenzione, chiudere il programma Edge prima di proseguire", MsgBoxStyle.Information, "Controllo:")
            End If

        Catch ex As Exception

        End Try
    End Sub
End Module
