' Stands in for Chilkat.Ftp2: log in, change and create remote folders and upload a folder tree, on FtpWebRequest.
' FtpWebRequest has no implicit TLS: Ssl is kept but the connection is plain unless AuthTls (explicit TLS) is set.
Namespace Chilkat

    Public Class Ftp2
        Public Event OnPercentDone(sender As Object, args As PercentDoneEventArgs)
        Public Event OnProgressInfo(sender As Object, args As ProgressInfoEventArgs)

        Public Property Hostname As String = ""
        Public Property Port As Integer = 21
        Public Property Username As String = ""
        Public Property Password As String = ""
        Public Property AuthTls As Boolean
        Public Property Ssl As Boolean
        Public Property LastErrorText As String = ""

        ' Current remote folder, relative to the login folder, without slashes at the ends.
        Private _cartella As String = ""

        Public Function UnlockComponent(codice As String) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Only a directory listing is sent here to test the login, and no session stays open:
        ''' every later call makes its own connection, unlike Chilkat, which keeps one session until
        ''' Disconnect.
        ''' </summary>
        Public Function Connect() As Boolean
            _cartella = ""
            Return Esegui("", WebRequestMethods.Ftp.ListDirectory, "Connect")
        End Function

        Public Function ChangeRemoteDir(cartella As String) As Boolean
            Dim nuova = Unisci(cartella)
            If Not Esegui(nuova & "/", WebRequestMethods.Ftp.ListDirectory, "ChangeRemoteDir") Then Return False
            _cartella = nuova
            Return True
        End Function

        Public Function CreateRemoteDir(cartella As String) As Boolean
            Return Esegui(Unisci(cartella), WebRequestMethods.Ftp.MakeDirectory, "CreateRemoteDir")
        End Function

        ' Uploads the files and subfolders of cartellaLocale into the current remote folder.
        Public Function PutTree(cartellaLocale As String) As Boolean
            Try
                Dim radice = Path.GetFullPath(cartellaLocale).TrimEnd(Path.DirectorySeparatorChar)
                Dim relativo = Function(p As String) p.Substring(radice.Length + 1).Replace(Path.DirectorySeparatorChar, "/"c)
                For Each d In Directory.GetDirectories(radice, "*", SearchOption.AllDirectories).OrderBy(Function(x) x.Length)
                    Esegui(Unisci(relativo(d)), WebRequestMethods.Ftp.MakeDirectory, "PutTree")
                Next
                Dim files = Directory.GetFiles(radice, "*", SearchOption.AllDirectories)
                Dim totale As Long = Math.Max(1, files.Sum(Function(f) New FileInfo(f).Length))
                Dim fatto As Long = 0
                For Each f In files
                    Dim r = Richiesta(Unisci(relativo(f)), WebRequestMethods.Ftp.UploadFile)
                    Dim dati = File.ReadAllBytes(f)
                    r.ContentLength = dati.Length
                    Using s = r.GetRequestStream()
                        s.Write(dati, 0, dati.Length)
                    End Using
                    r.GetResponse().Close()
                    fatto += dati.Length
                    RaiseEvent OnProgressInfo(Me, New ProgressInfoEventArgs("FtpPutFile", f))
                    RaiseEvent OnPercentDone(Me, New PercentDoneEventArgs(CInt(fatto * 100 \ totale)))
                Next
                Return True
            Catch ex As Exception
                LastErrorText = "PutTree " & cartellaLocale & ": " & ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' There is nothing to close here because no connection is kept, so this returns True even
        ''' if Connect was never called.
        ''' </summary>
        Public Function Disconnect() As Boolean
            Return True
        End Function

        Private Function Unisci(nome As String) As String
            nome = nome.Replace("\"c, "/"c)
            If nome.StartsWith("/") OrElse _cartella = "" Then Return nome.Trim("/"c)
            Return _cartella & "/" & nome.Trim("/"c)
        End Function

        Private Function Richiesta(percorso As String, metodo As String) As FtpWebRequest
            Dim r = CType(WebRequest.Create("ftp://" & Hostname & ":" & Port & "/" & percorso), FtpWebRequest)
            r.Method = metodo
            r.Credentials = New NetworkCredential(Username, Password)
            r.EnableSsl = AuthTls
            r.KeepAlive = False
            Return r
        End Function

        Private Function Esegui(percorso As String, metodo As String, chi As String) As Boolean
            Try
                Using risposta = Richiesta(percorso, metodo).GetResponse()
                End Using
                Return True
            Catch ex As Exception
                LastErrorText = chi & " " & percorso & ": " & ex.Message
                Return False
            End Try
        End Function
    End Class

End Namespace
