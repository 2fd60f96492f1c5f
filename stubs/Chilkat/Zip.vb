' Stands in for Chilkat.Zip: create, open and extract .zip files on System.IO.Compression, raising the progress events.
Namespace Chilkat

    Public Class Zip
        Public Event OnPercentDone(sender As Object, args As PercentDoneEventArgs)
        Public Event OnProgressInfo(sender As Object, args As ProgressInfoEventArgs)

        Public Property EnableEvents As Boolean
        Public Property OverwriteExisting As Boolean
        Public Property LastErrorText As String = ""

        Private _file As String
        ' Files appended since NewZip: (entry name, file on disk).
        Private _daAggiungere As New List(Of KeyValuePair(Of String, String))

        Public Function UnlockComponent(codice As String) As Boolean
            Return True
        End Function

        Public Function NewZip(percorsoZip As String) As Boolean
            _file = percorsoZip
            _daAggiungere.Clear()
            Return True
        End Function

        Public Function OpenZip(percorsoZip As String) As Boolean
            Try
                ' Only checks that the archive opens; its entries are not loaded, so
                ' WriteZipAndClose after OpenZip writes just the files appended since, where
                ' Chilkat keeps the opened entries.
                ZipFile.OpenRead(percorsoZip).Dispose()
                _file = percorsoZip
                _daAggiungere.Clear()
                Return True
            Catch ex As Exception
                LastErrorText = "OpenZip " & percorsoZip & ": " & ex.Message
                Return False
            End Try
        End Function

        ' A folder adds everything in it; "folder\*.ext" adds the matching files. Entry names are relative to the folder.
        Public Function AppendFiles(percorso As String, ricorsivo As Boolean) As Boolean
            Try
                Dim cartella As String = percorso, maschera As String = "*"
                If Not Directory.Exists(percorso) Then
                    cartella = Path.GetDirectoryName(percorso)
                    maschera = Path.GetFileName(percorso)
                End If
                cartella = Path.GetFullPath(cartella).TrimEnd(Path.DirectorySeparatorChar)
                Dim opzione = If(ricorsivo, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)
                For Each f In Directory.GetFiles(cartella, maschera, opzione)
                    Dim nome = f.Substring(cartella.Length + 1).Replace(Path.DirectorySeparatorChar, "/"c)
                    _daAggiungere.Add(New KeyValuePair(Of String, String)(nome, f))
                Next
                Return True
            Catch ex As Exception
                LastErrorText = "AppendFiles " & percorso & ": " & ex.Message
                Return False
            End Try
        End Function

        Public Function WriteZipAndClose() As Boolean
            Try
                Using za As New ZipArchive(File.Create(_file), ZipArchiveMode.Create)
                    For i = 0 To _daAggiungere.Count - 1
                        za.CreateEntryFromFile(_daAggiungere(i).Value, _daAggiungere(i).Key)
                        Avanza(i + 1, _daAggiungere.Count, "zipFile", _daAggiungere(i).Value)
                    Next
                End Using
                CloseZip()
                Return True
            Catch ex As Exception
                LastErrorText = "WriteZipAndClose " & _file & ": " & ex.Message
                Return False
            End Try
        End Function

        ' Returns the number of files extracted, or -1 on failure.
        Public Function Unzip(cartella As String) As Integer
            Try
                Dim n As Integer = 0
                Using za = ZipFile.OpenRead(_file)
                    Dim voci = za.Entries.ToList()
                    For i = 0 To voci.Count - 1
                        Dim nome = voci(i).FullName.Replace("\"c, "/"c)
                        Dim destinazione = Path.Combine(cartella, nome.Replace("/"c, Path.DirectorySeparatorChar))
                        If nome.EndsWith("/") Then
                            Directory.CreateDirectory(destinazione)
                        Else
                            Directory.CreateDirectory(Path.GetDirectoryName(destinazione))
                            ' Existing files are always overwritten here and OverwriteExisting is
                            ' ignored; Chilkat leaves them in place when it is False.
                            voci(i).ExtractToFile(destinazione, True)
                            n += 1
                        End If
                        Avanza(i + 1, voci.Count, "unzipFile", destinazione)
                    Next
                End Using
                Return n
            Catch ex As Exception
                LastErrorText = "Unzip " & _file & " in " & cartella & ": " & ex.Message
                Return -1
            End Try
        End Function

        Public Sub CloseZip()
            _daAggiungere.Clear()
        End Sub

        Private Sub Avanza(fatti As Integer, totale As Integer, nome As String, valore As String)
            If Not EnableEvents Then Exit Sub
            RaiseEvent OnProgressInfo(Me, New ProgressInfoEventArgs(nome, valore))
            RaiseEvent OnPercentDone(Me, New PercentDoneEventArgs(CInt(fatti * 100 \ Math.Max(totale, 1))))
        End Sub
    End Class

End Namespace
