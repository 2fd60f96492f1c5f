' Prepares shared state for an import started from the gestionale: it records the user, origin,
' demo flag and GUID, sets TsPlus from whether a marker file exists, and creates the local
' folders. It then runs the update, reopen, stylesheet and conversion steps in order, and finally
' closes Base.
Imports System.IO
Imports ADODB

Partial Public Class clsImportEsternoGestionale

    Private ConnessioneMAG As String
    Private BaseMAG As New ADODB.Connection
    Private CodiceAzG As Long

    Public Sub InizializzaAmbiente(ByVal Demo As Boolean, ByVal GuidProgramma As String, Optional ByVal ForzaConversioni As Boolean = False)
        Try
            VerificaConnessioneDTBPrecedente()
            Try
                ' A fixed fallback name keeps UtenteUI set when the Windows identity can't be
                ' read.
                UtenteUI = Security.Principal.WindowsIdentity.GetCurrent.Name
            Catch ex As Exception
                UtenteUI = "ZallaFen"
            End Try
            PROGRAMMADIORIGINE = "GESTIONALE"
            UtenteDemo = Demo
            CodiceGuid = GuidProgramma
            If Not TsPlus Then GuidWB = CodiceGuid
            If Not TsPlus Then VerifcaPosizioneDTB()

            Dim Utente As String = ""
            Dim PercorsoFile As String
            TsPlus = System.IO.File.Exists(System.Environment.GetFolderPath(System.Environment _
                    .SpecialFolder.CommonApplicationData) & "\WelvaNor\JalvevioAziendale\TsPlus.xml")
            If Not TsPlus Then GuidWB = CodiceGuid
            PercorsoFile = ""
            ' With no stored setting the folder is empty, so the subfolders resolve to the root of
            ' the current drive.
            PercorsoFile = GetSetting("FatturaPAUI", "Costanti", "CartellaLocale", "")

            If Not File.Exists(PercorsoFile & "\Allegati") Then Directory.CreateDirectory(PercorsoFile & "\Allegati")
            If Not Directory.Exists(PercorsoFile & "\Filexml") Then Directory.CreateDirectory(PercorsoFile & "\Filexml")

            AggiornaTMP(False)


            RiapriDTB()
            AggiornaFoglioDiStile()

            Conversioni(ForzaConversioni)

            ' Close and release errors are ignored, so an unopened Base never reaches the outer
            ' handler.
            Try
                Base.Close()
            Catch

            End Try

            Try
                Base = Nothing
            Catch

            End Try

        Catch ex As Exception
            ' Failures are reported here and not rethrown, so the caller can't tell that setup
            ' failed.
            GestioneErroreNet(0, ex.Message, "InizializzaAmbiente", False)
        End Try
    End Sub

End Class
