''' <summary>
''' Prepares the shared environment for the service and checks purchase invoices for one company.
''' InizializzaAmbiente sets the global flags and identifiers, with PROGRAMMADIORIGINE set to
''' "SERVIZIO" and the GUID stored in both CodiceGuid and GuidWB. It then calls AggiornaTMP and
''' RiapriDTB, and finally closes Base and sets it to Nothing. VerificaFattureAcqusti reopens the
''' database, sets CodAnaAzienda and returns VerificaFattureSDI(True); its exceptions reach the
''' caller. Both methods call GestioneErroreNet with numbered markers between steps, and both reset
''' SilenteAPI to False when they finish.
''' </summary>
Public Class clsScaricaFatture

  Sub InizializzaAmbiente(Demo As Boolean, GuidProgramma As String, Optional ForzaConversioni As Boolean = False)
    Try
      SilenteAPI = True

      UtenteUI = "§§§§§§"
      PROGRAMMADIORIGINE = "SERVIZIO"
      UtenteDemo = Demo
      CodiceGuid = GuidProgramma
      GuidWB = GuidProgramma

      GestioneErroreNet(0, PROGRAMMADIORIGINE & "0 ", "InizializzaAmbiente", True)

      AggiornaTMP(False)

      GestioneErroreNet(0, PROGRAMMADIORIGINE & "1 ", "InizializzaAmbiente", True)

      RiapriDTB()

      GestioneErroreNet(0, PROGRAMMADIORIGINE & "2 ", "InizializzaAmbiente", True)


      Try
        Base.Close()
      Catch ex As Exception
      End Try
      Try
        Base = Nothing
      Catch ex As Exception
      End Try

    Catch ex As Exception
      GestioneErroreNet(0, ex.Message, "clsScaricaFatture InizializzaAmbiente", True)
    End Try

    SilenteAPI = False

  End Sub

  Function VerificaFattureAcqusti(CodiceAz As Long) As Boolean
    SilenteAPI = True
    Try
    GestioneErroreNet(0, PROGRAMMADIORIGINE & "0 ", "VerificaFattureAcqusti", True)

    PROGRAMMADIORIGINE = "SERVIZIO"

    GestioneErroreNet(0, PROGRAMMADIORIGINE & "1 ", "VerificaFattureAcqusti", True)


    RiapriDTB()
    GestioneErroreNet(0, PROGRAMMADIORIGINE & "2 ", "VerificaFattureAcqusti", True)


    CodAnaAzienda = CodiceAz

    GestioneErroreNet(0, PROGRAMMADIORIGINE & "3 ", "VerificaFattureAcqusti", True)


    Dim retB As Boolean = VerificaFattureSDI(True)

    GestioneErroreNet(0, PROGRAMMADIORIGINE & "4 ", "VerificaFattureAcqusti", True)

      Return retB
    Finally
      SilenteAPI = False
    End Try

  End Function

End Class
