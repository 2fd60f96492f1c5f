''' <summary>
''' Reads the program and action from the command line, then starts a backup or a restore once the
''' form is running.
''' </summary>
Public Class frmStart
    Dim Azione As String

    Private Sub frmStart_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

    End Sub

    Private Sub frmStart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Programma = "TS2025"
        Azione = "BACKUP"
        Dim arguments() As String
        arguments = System.Environment.GetCommandLineArgs
        ' Element 0 is the executable path, so elements 1 and 2 must be present, and a missing one
        ' ends the program.
        If arguments.Length > 0 Then
            Try
                Programma = arguments(1).ToString
                Azione = arguments(2).ToString
            Catch ex As Exception
                MsgBox(ex.Message)
                End
            End Try
            Timer1.Enabled = True
        Else
            End
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabled first so the job runs once. Any action other than BACKUP, ignoring case and
        ' spaces, restores.
        Timer1.Enabled = False
        If String.Equals(Azione.Trim, "BACKUP", StringComparison.OrdinalIgnoreCase) Then
            StartBackup(Me)
        Else
            AvviaRipristino(Me)
        End If
    End Sub


End Class
