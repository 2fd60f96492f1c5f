''' <summary>
''' The preservation server's credentials (table CREDENZIALIDF of the company CodAnaAzienda):
''' ConservaDocumenti and ConservaRicevute test them before building a package and, when the test
''' fails, open them for correction.
''' </summary>
Public Class ConservazioneDF

    ''' <summary>
    ''' Logs in to the FTP server as the upload does (port 990) and enters Cartella when one is
    ''' given. With Messaggio the outcome is also shown to the user.
    ''' </summary>
    Public Function TestConnessione(Host As String, Utente As String, Password As String, Cartella As String, Messaggio As Boolean) As Boolean
        Dim prova As New Chilkat.Ftp2
        prova.UnlockComponent("CHILKAT_UNLOCK_CODE")
        prova.Hostname = Host
        prova.Username = Utente
        prova.Password = Password
        prova.Port = 990
        prova.AuthTls = False
        prova.Ssl = True

        TestConnessione = prova.Connect()
        If TestConnessione AndAlso Len(Cartella) > 0 Then TestConnessione = prova.ChangeRemoteDir(Cartella)
        prova.Disconnect()

        If Messaggio Then
            If TestConnessione Then
                MsgBox("Connessione riuscita.", MsgBoxStyle.Information, "Controllo:")
            Else
                MsgBox("Connessione non riuscita: " & Environment.NewLine & prova.LastErrorText, MsgBoxStyle.Information, "Controllo:")
            End If
        End If
    End Function

    ''' <summary>Shows the company's credentials for editing; Salva writes them to CREDENZIALIDF.</summary>
    Public Sub ApriCredenziali()
        Using frm As New frmCredenzialiDF
            frm.ShowDialog()
        End Using
    End Sub

End Class
