' Stands in for Chilkat.Crypt2: file hashes (System.Security.Cryptography) and .p7m content extraction (SignedCms).
Namespace Chilkat

    Public Class Crypt2
        Public Property HashAlgorithm As String = "sha1"
        Public Property EncodingMode As String = "base64"
        Public Property CadesEnabled As Boolean
        Public Property LastErrorText As String = ""

        ''' <summary>
        ''' Returns True for any code; Chilkat's can return False, for example once a trial has
        ''' ended.
        ''' </summary>
        Public Function UnlockComponent(codice As String) As Boolean
            Return True
        End Function

        ' The hash of the file's bytes with HashAlgorithm, written as EncodingMode says (base64 or hex); "" on failure.
        Public Function HashFileENC(percorso As String) As String
            Try
                Dim h As System.Security.Cryptography.HashAlgorithm
                ' Names other than these four give SHA-1 here, and any EncodingMode other than hex
                ' gives base64, though Chilkat supports more of both.
                Select Case LCase(HashAlgorithm)
                    Case "sha256" : h = SHA256.Create()
                    Case "sha384" : h = SHA384.Create()
                    Case "sha512" : h = SHA512.Create()
                    Case "md5" : h = MD5.Create()
                    Case Else : h = SHA1.Create()
                End Select
                Dim digest() As Byte
                Using f = File.OpenRead(percorso)
                    digest = h.ComputeHash(f)
                End Using
                h.Dispose()
                If LCase(EncodingMode) = "hex" Then Return BitConverter.ToString(digest).Replace("-", "")
                Return Convert.ToBase64String(digest)
            Catch ex As Exception
                LastErrorText = "HashFileENC " & percorso & ": " & ex.Message
                Return ""
            End Try
        End Function

        ' Checks the signature of a .p7m (DER or base64) and writes the signed content to percorsoUscita.
        Public Function VerifyP7M(percorsoP7m As String, percorsoUscita As String) As Boolean
            Try
                Dim dati() As Byte = File.ReadAllBytes(percorsoP7m)
                If dati.Length > 0 AndAlso dati(0) <> &H30 Then
                    Dim testo = System.Text.Encoding.ASCII.GetString(dati)
                    testo = String.Join("", testo.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(r) Not r.StartsWith("-----")))
                    dati = Convert.FromBase64String(testo.Replace(" ", ""))
                End If
                Dim cms As New SignedCms()
                cms.Decode(dati)
                cms.CheckSignature(True)
                File.WriteAllBytes(percorsoUscita, cms.ContentInfo.Content)
                Return True
            Catch ex As Exception
                LastErrorText = "VerifyP7M " & percorsoP7m & ": " & ex.Message
                Return False
            End Try
        End Function
    End Class

End Namespace
