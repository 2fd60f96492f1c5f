' Sets up the import environment for the ENTERPRISE origin. It detects TsPlus mode from a marker
' file and stores the user, demo flag and program GUID in shared globals. It then makes sure the
' local working folders exist, refreshes temporary data, reopens the database, updates the
' stylesheet and runs conversions. Any error during setup is reported instead of being rethrown.
Partial Public Class clsImportEsternoJalvevioEnterprise
    Dim BaseMAG As New ADODB.Connection()
    Dim ServerSql As String = ""
    ''' <summary>
    ''' Read from the VB application settings in the registry when the object is built, with
    ''' "ACCESS" as the default if the setting is absent.
    ''' </summary>
    Dim TipoServer As String = GetSetting("JalvevioUI", "Costanti", "TipoServer", "ACCESS")
    Dim BaseConnStr As String = ""
    Dim NomeServerSQL As String = ""
    Dim NomeDBSQL As String = ""
    Dim PathDBAccess As String = ""
    Dim CodiceAzJalvevio As String = ""
    Dim ConnessioneMAG As String
    Dim AggiungiAliquota0 As Boolean

    Dim ContaRighiVen As Integer

    Sub InizializzaAmbiente(Demo As Boolean, GuidProgramma As String, Optional ForzaConversioni As Boolean = False)
        Try
            ' The presence of the marker file decides whether GuidWB takes the program GUID and
            ' whether the database location check runs.
            TsPlus = System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\WelvaNor\JalvevioAziendale\TsPlus.xml")

            basModulo.VerificaConnessioneDTBPrecedente()

            Try
                UtenteUI = System.Security.Principal.WindowsIdentity.GetCurrent.Name
            Catch ex As Exception
                ' Fixed name used when the Windows identity cannot be read.
                UtenteUI = "ZallaFen"
            End Try

            PROGRAMMADIORIGINE = "ENTERPRISE"

            UtenteDemo = Demo
            CodiceGuid = GuidProgramma

            If TsPlus = False Then GuidWB = CodiceGuid

            Dim PathFilexmlTSP As String = ""

            If TsPlus = True Then PathFilexmlTSP = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\WelvaNor\JalvevioAziendale\TsPlus.xml"

            If TsPlus = False Then basModulo.VerifcaPosizioneDTB()

            ' This value is read from the XML in both modes.
            GuidWB = basModulo.RestituisciValoreXML("GuidWB")

            Dim PercorsoCartellaLocale As String = ""
            PercorsoCartellaLocale = GetSetting("FatturaPAUI", "Costanti", "CartellaLocale", "")

            If System.IO.File.Exists(PercorsoCartellaLocale & "\Allegati") = False Then System.IO.Directory.CreateDirectory(PercorsoCartellaLocale & "\Allegati")
            If System.IO.Directory.Exists(PercorsoCartellaLocale & "\Filexml") = False Then System.IO.Directory.CreateDirectory(PercorsoCartellaLocale & "\Filexml")

            AggiornaTMP(False)
            RiapriDTB()

            Try
                AggiornaFoglioDiStile()

                Conversioni(ForzaConversioni)
            Finally
                Try
                    Base.Close()
                Catch ex As Exception

                End Try

                Try
                    Base = Nothing
                Catch ex As Exception

                End Try
            End Try

        Catch ex As Exception
            ' Reports the error with code 0 and the method name; the caller does not receive the
            ' exception.
            GestioneErroreNet(0, ex.Message, "InizializzaAmbiente", False)
        End Try
    End Sub

End Class
