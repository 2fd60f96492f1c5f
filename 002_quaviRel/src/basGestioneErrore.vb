''' <summary>
''' Builds an "Errore: number, description" message and hands the error, its origin and the
''' no-message flag to GestioneErrorePA.clsGestioneErrore, forcing the flag on whenever SilenteAPI
''' is set. If that handling throws, a generic critical message box appears unless SilenteAPI is
''' true.
''' </summary>
Module basGestioneErrore


   Public Sub GestioneErroreNet(Numero As Integer, Descrizione As String, Dadove As String, Optional SenzaMessaggio As Boolean = False)

      Try

         If SilenteAPI Then
            SenzaMessaggio = True
         End If

         Dim Messaggio As String = ""

         Messaggio = "Errore: " & Numero & ", " & Descrizione
         Dim objErrore As New GestioneErrorePA.clsGestioneErrore

         objErrore.GestioneErrore(Numero, Descrizione, Dadove, SenzaMessaggio, Messaggio, False)

      Catch ex As Exception
         If SilenteAPI = False Then
            MsgBox("Errore imprevisto.", MsgBoxStyle.Critical, "Controllo:")
         End If
      End Try

   End Sub

End Module
