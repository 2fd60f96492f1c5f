' Moves the start form's progress bar forward one step for each percent-done event from the zip
' archive, ignoring the percentage the event reports.
Option Explicit On

Imports System
Imports Chilkat

Partial Module StartupModule

    Private Sub zip_OnPercentDone(sender As Object, args As Chilkat.PercentDoneEventArgs) Handles ZipArchive.OnPercentDone
        Try
            StartForm.PBar.Value = StartForm.PBar.Value + 1
        Catch ex As Exception
            ' If the increment throws, the bar restarts at zero, and any failure during that reset
            ' is silently ignored.
            Try
                StartForm.PBar.Value = 0
            Catch ex1 As Exception

            End Try
        End Try
    End Sub

End Module
