' Swaps a database folder for a restore folder and steps the startup progress bar during zip work.
' RipristinaErrore moves the database folder aside to a timestamped name ending in err, then moves
' the restore path into its place. A failure at any stage shows its message tagged (0), (1) or (2)
' and ends the program.
Imports System.IO
Partial Module StartupModule
    Private Sub RipristinaErrore(ByVal CartellaDtb As String, ByVal PathRipristino As String)
        Dim Ext As String = FormatDateTime(Now, DateFormat.ShortDate) & FormatDateTime(Now, DateFormat.ShortTime)
        Ext = Replace(Ext, " ", "")
        Ext = Replace(Ext, "/", "")
        Ext = Replace(Ext, "\", "")
        Ext = Replace(Ext, ".", "")
        Ext = Replace(Ext, ":", "")
        Dim DirNuova As String = CartellaDtb & Ext & "err"
        Dim cont As Integer
        Try
            ' Retries while the name is taken. Short time has no seconds, so the name only changes
            ' at a new minute, and after 100 extra tries the last name is used.
            Do While Directory.Exists(DirNuova) = True
                Ext = FormatDateTime(Now, DateFormat.ShortDate) & FormatDateTime(Now, DateFormat.ShortTime)
                Ext = Replace(Ext, " ", "")
                Ext = Replace(Ext, "/", "")
                Ext = Replace(Ext, "\", "")
                Ext = Replace(Ext, ".", "")
                Ext = Replace(Ext, ":", "")
                DirNuova = CartellaDtb & Ext & "err"
                cont += 1
                If cont > 100 Then
                    Exit Do
                End If
            Loop
        Catch ex As Exception
            MsgBox(ex.Message & "(0)")
            End
        End Try
        Try
            ' This move must run first, because the original location has to be empty before the
            ' restore folder can move into it.
            Directory.Move(CartellaDtb, DirNuova)
        Catch ex As Exception
            MsgBox(ex.Message & "(1)")
            End
        End Try
        Try
            Directory.Move(PathRipristino, CartellaDtb)
        Catch ex As Exception
            MsgBox(ex.Message & "(2)")
            End
        End Try
    End Sub

    Private Sub zip_OnProgressInfo(ByVal sender As Object, ByVal args As Chilkat.ProgressInfoEventArgs) Handles ZipArchive.OnProgressInfo
        Try
            ' If the bar rejects the incremented value, it is reset to zero.
            StartForm.PBar.Value = StartForm.PBar.Value + 1
        Catch ex As Exception
            Try
                StartForm.PBar.Value = 0
            Catch es As Exception

            End Try

        End Try

    End Sub

End Module
