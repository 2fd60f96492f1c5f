' Builds a zip backup of one installed program's data, choosing the registry section to read from
' the module-level code in Programma. The first Select Case reads the version and data location
' from that section and turns them into a folder path; the network path, when set, overrides that
' folder. A save dialog supplies the target file, and the shared ZipArchive object is then
' unlocked, filled with the folder tree and, for the six invoicing codes, the whole C:\WelvaNor
' tree, and written out. After a successful write, a second Select Case stores the start time
' under the same section. Both case lists must name the same sections for each code.
Imports System.IO


Partial Module StartupModule


    ''' <summary>
    ''' Backs up the program selected by Programma. It reads that program's settings, asks the user
    ''' where to save the zip, and zips the data folder plus C:\WelvaNor when its attachments folder
    ''' exists. On success it records UltimoBKP and ends the application. On a cancel it also ends
    ''' the application. On any failure it shows a message and returns with the application still
    ''' open.
    ''' </summary>
    Public Sub StartBackup2(ByVal FormP As frmStart)

        ' Every exception raised in this block, from the registry, path, dialog or archive calls,
        ' lands in the Catch at the end: the method shows the message, returns, and the
        ' application stays open.
        Try

            ' Assigned first, so the module field holds the caller's form even when a later step
            ' fails or the application ends.
            StartForm = FormP
            Dim sfd As New SaveFileDialog()
            ' "000000" survives only when Programma matches no Case. A matching Case replaces it,
            ' with an empty string when the Versione key is missing, which drops the version from
            ' the suggested file name.
            Dim versione = "000000"
            Dim SystemDate As String = FormatDateTime(Now(), DateFormat.ShortDate) & FormatDateTime(Now(), DateFormat.ShortTime)
            ' The startup folder is kept only when no Case matches. Otherwise it is replaced by
            ' the program's own data location.
            Dim PathCartella = Application.StartupPath
            Dim nwRemoto As String
            ' Taken when the method starts, so the UltimoBKP value saved at the end records when
            ' the backup began, not when the zip was written. Its format follows the current
            ' culture.
            Dim ultimobkp As String = Now.ToString
            ' Only the six invoicing codes (F, FUI, P, PUI, PA, PAUI) set this. For every other
            ' code it stays empty, so the C:\WelvaNor tree is never added for them.
            Dim PathApplicazione As String = ""
            ' Only F, FUI, P and PUI read the RETE key. Every other Case sets this back to empty,
            ' so a network path can override the folder only for those four.
            nwRemoto = ""

            ' Esito holds only the unlock result. Esito1 is reused for each append and for the
            ' final write, and each is checked at once before it is overwritten.
            Dim Esito As Boolean
            Dim Esito1 As Boolean


            ' GetSetting reads the current user's Visual Basic program-settings registry area and
            ' returns the given default "" for a missing key. There is no Case Else, so an unknown
            ' code keeps the defaults above.
            Select Case Programma

                Case "F"

                    ' For F, FUI, P and PUI, Connessione is used as a folder as it stands. Only
                    ' the existence check at 338 may cut it down to its parent.
                    versione = GetSetting("Fatturazione", "Costanti", "Versione", "")
                    PathCartella = GetSetting("Fatturazione", "Costanti", "Connessione", "")
                    nwRemoto = GetSetting("Fatturazione", "Costanti", "RETE", "")
                    PathApplicazione = "C:\WelvaNor\JalvevioAziendale\Database\Allegati\FattureElettroniche"

                Case "FUI"

                    versione = GetSetting("FatturazioneUI", "Costanti", "Versione", "")
                    PathCartella = GetSetting("FatturazioneUI", "Costanti", "Connessione", "")
                    nwRemoto = GetSetting("FatturazioneUI", "Costanti", "RETE", "")
                    PathApplicazione = "C:\WelvaNor\JalvevioAziendale\Database\Allegati\FattureElettroniche"

                Case "P"

                    versione = GetSetting("Parcellazione", "Costanti", "Versione", "")
                    PathCartella = GetSetting("Parcellazione", "Costanti", "Connessione", "")
                    nwRemoto = GetSetting("Parcellazione", "Costanti", "RETE", "")
                    PathApplicazione = "C:\WelvaNor\JalvevioAziendale\Database\Allegati\FattureElettroniche"

                Case "PUI"

                    versione = GetSetting("ParcellazioneUI", "Costanti", "Versione", "")
                    PathCartella = GetSetting("ParcellazioneUI", "Costanti", "Connessione", "")
                    nwRemoto = GetSetting("ParcellazioneUI", "Costanti", "RETE", "")
                    PathApplicazione = "C:\WelvaNor\JalvevioAziendale\Database\Allegati\FattureElettroniche"

                Case "PA"

                    Dim ServerSQL As String
                    ' An empty TipoServer, or the value ACCESS, means the data lives in a file
                    ' named by Connessione. Any other value selects the CartellaLocale folder
                    ' instead.
                    ServerSQL = GetSetting("FatturaPA", "Costanti", "TipoServer", "")

                    versione = GetSetting("FatturaPA", "Costanti", "Versione", "")
                    PathCartella = GetSetting("FatturaPA", "Costanti", "Connessione", "")

                    ' After this message the backup still goes on, archiving the CartellaLocale
                    ' folder rather than stopping.
                    If ServerSQL <> "" AndAlso ServerSQL <> "ACCESS" Then
                        PathCartella = GetSetting("FatturaPA", "Costanti", "CartellaLocale", "")
                        MsgBox("E' stata rilevata una versione Microsoft SQL Server, rivolversi al proprio sistemista per il salvataggio del database", MsgBoxStyle.Information, "Controllo")

                    Else
                        ' Connessione holds a file path here, so only its folder is archived. A
                        ' path ending in a folder and a database file name yields just the folder
                        ' part.
                        PathCartella = Path.GetDirectoryName(PathCartella)

                    End If

                    ' Cleared so that no RETE value can replace the folder chosen above for this
                    ' code.
                    nwRemoto = ""
                    PathApplicazione = "C:\WelvaNor\JalvevioAziendale\Database\Allegati\FattureElettroniche"


                Case "PAUI"

                    Dim ServerSQL As String
                    ' Same logic as the PA branch, reading the FatturaPAUI section instead.
                    ServerSQL = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "")

                    versione = GetSetting("FatturaPAUI", "Costanti", "Versione", "")
                    PathCartella = GetSetting("FatturaPAUI", "Costanti", "Connessione", "")

                    If ServerSQL <> "" AndAlso ServerSQL <> "ACCESS" Then
                        PathCartella = GetSetting("FatturaPAUI", "Costanti", "CartellaLocale", "")
                        MsgBox("E' stata rilevata una versione Microsoft SQL Server, rivolversi al proprio sistemista per il salvataggio del database", MsgBoxStyle.Information, "Controllo")

                    Else
                        PathCartella = Path.GetDirectoryName(PathCartella)

                    End If

                    nwRemoto = ""
                    PathApplicazione = "C:\WelvaNor\JalvevioAziendale\Database\Allegati\FattureElettroniche"

                Case "TS"

                    ' From here on, every code treats Connessione as a file path and archives its
                    ' containing folder. None of them sets PathApplicazione, so only that folder
                    ' goes into the zip.
                    versione = GetSetting("TesseraSanitariaMA", "Costanti", "Versione", "")
                    PathCartella = GetSetting("TesseraSanitariaMA", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""


                Case "TS2017"

                    versione = GetSetting("TesseraSanitariaMA2017", "Costanti", "Versione", "")
                    PathCartella = GetSetting("TesseraSanitariaMA2017", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "TS2018"

                    versione = GetSetting("TesseraSanitariaMA2018", "Costanti", "Versione", "")
                    PathCartella = GetSetting("TesseraSanitariaMA2018", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "TS2019"

                    versione = GetSetting("TesseraSanitariaMA2019", "Costanti", "Versione", "")
                    PathCartella = GetSetting("TesseraSanitariaMA2019", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "TS2020"

                    versione = GetSetting("TesseraSanitariaMA2020", "Costanti", "Versione", "")
                    PathCartella = GetSetting("TesseraSanitariaMA2020", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "TS2021"

                    versione = GetSetting("TesseraSanitariaMA2021", "Costanti", "Versione", "")
                    PathCartella = GetSetting("TesseraSanitariaMA2021", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "TS2021M"

                    versione = GetSetting("TesseraSanitariaMAMensile2021", "Costanti", "Versione", "")
                    PathCartella = GetSetting("TesseraSanitariaMAMensile2021", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "TS2022"

                    versione = GetSetting("TesseraSanitariaMAMensile2022", "Costanti", "Versione", "")
                    ' The TS2022 and TS2023 codes read the TesseraSanitariaMAMensile sections, not
                    ' TesseraSanitariaMA. The save Select at 461-467 uses the same names.
                    PathCartella = GetSetting("TesseraSanitariaMAMensile2022", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "TS2023"

                    versione = GetSetting("TesseraSanitariaMAMensile2023", "Costanti", "Versione", "")
                    PathCartella = GetSetting("TesseraSanitariaMAMensile2023", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "IVAP2017"

                    ' The IVAP codes map to IVAPeriodica sections of the same year.
                    versione = GetSetting("IVAPeriodica2017", "Costanti", "Versione", "")
                    PathCartella = GetSetting("IVAPeriodica2017", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "IVAP2018"

                    versione = GetSetting("IVAPeriodica2018", "Costanti", "Versione", "")
                    PathCartella = GetSetting("IVAPeriodica2018", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "IVAP2019"

                    versione = GetSetting("IVAPeriodica2019", "Costanti", "Versione", "")
                    PathCartella = GetSetting("IVAPeriodica2019", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "IVAP2020"
                    versione = GetSetting("IVAPeriodica2020", "Costanti", "Versione", "")
                    PathCartella = GetSetting("IVAPeriodica2020", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "IVAP2021"

                    versione = GetSetting("IVAPeriodica2021", "Costanti", "Versione", "")
                    PathCartella = GetSetting("IVAPeriodica2021", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "IVAP2022"

                    versione = GetSetting("IVAPeriodica2022", "Costanti", "Versione", "")
                    PathCartella = GetSetting("IVAPeriodica2022", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "IVAP2023"

                    versione = GetSetting("IVAPeriodica2023", "Costanti", "Versione", "")
                    PathCartella = GetSetting("IVAPeriodica2023", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "IVAP2024"

                    versione = GetSetting("IVAPeriodica2024", "Costanti", "Versione", "")
                    PathCartella = GetSetting("IVAPeriodica2024", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "CDF2017"

                    versione = GetSetting("TrasmissioneDatiFatture2017", "Costanti", "Versione", "")
                    PathCartella = GetSetting("TrasmissioneDatiFatture2017", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "CDF2018"

                    versione = GetSetting("TrasmissioneDatiFatture2018", "Costanti", "Versione", "")
                    PathCartella = GetSetting("TrasmissioneDatiFatture2018", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "CDF2019"

                    ' From CDF2019 on, the section name no longer contains the code, so a new code
                    ' here needs a matching Esterometro entry in the save Select.
                    versione = GetSetting("Esterometro2019", "Costanti", "Versione", "")
                    PathCartella = GetSetting("Esterometro2019", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""


                Case "CDF2020"

                    versione = GetSetting("Esterometro2020", "Costanti", "Versione", "")
                    PathCartella = GetSetting("Esterometro2020", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "CDF2021"

                    versione = GetSetting("Esterometro2021", "Costanti", "Versione", "")
                    PathCartella = GetSetting("Esterometro2021", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""


                Case "CDF2022"

                    versione = GetSetting("Esterometro2022", "Costanti", "Versione", "")
                    PathCartella = GetSetting("Esterometro2022", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""


                Case "TDC2019"

                    ' TDC2019, the CU codes and IMPCORXML use the code itself as the section name.
                    versione = GetSetting("TDC2019", "Costanti", "Versione", "")
                    PathCartella = GetSetting("TDC2019", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "CU2018"

                    versione = GetSetting("CU2018", "Costanti", "Versione", "")
                    PathCartella = GetSetting("CU2018", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "CU2019"

                    versione = GetSetting("CU2019", "Costanti", "Versione", "")
                    PathCartella = GetSetting("CU2019", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "CU2020"

                    versione = GetSetting("CU2020", "Costanti", "Versione", "")
                    PathCartella = GetSetting("CU2020", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "CU2021"

                    versione = GetSetting("CU2021", "Costanti", "Versione", "")
                    PathCartella = GetSetting("CU2021", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "CU2022"

                    versione = GetSetting("CU2022", "Costanti", "Versione", "")
                    PathCartella = GetSetting("CU2022", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "CU2023"

                    versione = GetSetting("CU2023", "Costanti", "Versione", "")
                    PathCartella = GetSetting("CU2023", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "CU2024"

                    versione = GetSetting("CU2024", "Costanti", "Versione", "")
                    PathCartella = GetSetting("CU2024", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

                Case "IMPCORXML"

                    ' IMPCORXML ends the list. A new code must be added both here and in the save
                    ' Select, or its backups will never record UltimoBKP.
                    versione = GetSetting("IMPCORXML", "Costanti", "Versione", "")
                    PathCartella = GetSetting("IMPCORXML", "Costanti", "Connessione", "")
                    PathCartella = Path.GetDirectoryName(PathCartella)
                    nwRemoto = ""

            End Select


            ' A non-empty RETE value replaces the folder outright, so the network location is what
            ' gets archived.
            If Len(nwRemoto) > 0 Then
                PathCartella = nwRemoto
            End If

            ' Only one level is cut. If Connessione named a file, its folder is used. If the
            ' parent is missing too, nothing checks it again, and AppendFiles at 374 gets it as it
            ' is.
            If Not Directory.Exists(PathCartella) Then
                PathCartella = Path.GetDirectoryName(PathCartella)
            End If

            ' These characters can appear in date and time formats, and slashes, backslashes and
            ' colons are invalid in a file name. Removing them leaves a stamp that can be embedded
            ' in the file name.
            SystemDate = Replace(SystemDate, " ", "")
            SystemDate = Replace(SystemDate, "/", "")
            SystemDate = Replace(SystemDate, "\", "")
            SystemDate = Replace(SystemDate, ".", "")
            SystemDate = Replace(SystemDate, ":", "")

            ' The dialog always opens on the Desktop, whatever folder is being archived.
            sfd.InitialDirectory =
                Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            sfd.Filter = "File zip | *.zip"

            ' The suggested name joins the prefix, the version and the stamp. A version of 123 and
            ' a stamp of 050320241407 give ZallaFen123050320241407.zip. The user may change the
            ' name.
            sfd.FileName = "ZallaFen" & versione & SystemDate & ".zip"

            ' Cancelling or closing the dialog runs End, which stops the whole process at once. It
            ' does not return to the caller or reach the Catch.
            If sfd.ShowDialog() <> DialogResult.OK Then
                End
            End If


            ' The wait cursor is reset at 400, which runs only when the write at 399 is reached.
            Cursor.Current = Cursors.WaitCursor

            ' Allow progress to be monitored for the next operation.
            ZipArchive.EnableEvents = True

            ' The archive object must be unlocked before any zip call. If that fails, its
            ' LastErrorText is shown and the method returns with no file created.
            Esito = ZipArchive.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
            If (Esito <> True) Then
                MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Information, "Controllo:")
                Exit Sub
            End If

            ' Starts a new archive aimed at the file chosen in the dialog. The appends below add
            ' the trees to it, and WriteZipAndClose writes it out.
            ZipArchive.NewZip(sfd.FileName)

            ' Zip an entire directory tree
            ' Setting RecurseSubDirs = True will cause the recursion to be performed.
            Esito1 = ZipArchive.AppendFiles(PathCartella, True)
            ' If this append fails, the method returns before the write, so the chosen file is not
            ' produced and UltimoBKP is left unchanged.
            If (Esito1 <> True) Then
                MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                Exit Sub
            End If


            ' The attachments folder is only the trigger here. When it exists, the whole
            ' C:\WelvaNor tree is appended in its place, including everything else below that
            ' folder.
            If Len(PathApplicazione) > 0 Then
                ' The attachments folder must exist on this machine. If it is missing, only the
                ' data folder is archived, and the backup still counts as successful.
                If Directory.Exists(PathApplicazione) Then
                    PathApplicazione = "C:\WelvaNor"

                    ' Zip an entire directory tree
                    ' Setting RecurseSubDirs = True will cause the recursion to be performed.
                    Esito1 = ZipArchive.AppendFiles(PathApplicazione, True)
                    ' Same handling as the first append: the error text is shown and the method
                    ' returns without writing.
                    If (Esito1 <> True) Then
                        MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                        Exit Sub
                    End If
                End If
            End If

            ' Write the .zip to the file system.
            Esito1 = ZipArchive.WriteZipAndClose()
            ' The cursor is restored before either message box, so the user is not left with the
            ' wait cursor while reading the result.
            Cursor.Current = Cursors.Default
            ' A failed write shows the error and falls through to the end of the Try. The method
            ' returns, the application stays open, and UltimoBKP keeps its earlier value.
            If (Esito1 <> True) Then
                MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
            Else

                ' The confirmation comes before the setting is saved, and the End after the Select
                ' then closes the application whether or not a section matched.
                MsgBox("Backup terminato con successo", MsgBoxStyle.Information, "Controllo:")
                ' ultimobkp comes from Now.ToString at the start, so this test passes whenever the
                ' write succeeded.
                If Len(ultimobkp) > 0 Then
                    ' Each code must map to the same section it was read from in the first Select.
                    ' There is no Case Else, so an unknown code saves nothing but still reaches
                    ' End.
                    Select Case Programma

                        Case "F"

                            ' UltimoBKP is stored beside Versione and Connessione in the program's
                            ' own Costanti section, so that program can read when it was last
                            ' backed up.
                            SaveSetting("Fatturazione", "Costanti", "UltimoBKP", ultimobkp)

                        Case "FUI"

                            SaveSetting("FatturazioneUI", "Costanti", "UltimoBKP", ultimobkp)

                        Case "P"

                            SaveSetting("Parcellazione", "Costanti", "UltimoBKP", ultimobkp)

                        Case "PUI"

                            SaveSetting("ParcellazioneUI", "Costanti", "UltimoBKP", ultimobkp)

                        Case "PA"

                            ' PA and PAUI save the date even when the SQL Server message was shown
                            ' and only the CartellaLocale folder was archived.
                            SaveSetting("FatturaPA", "Costanti", "UltimoBKP", ultimobkp)

                        Case "PAUI"

                            SaveSetting("FatturaPAUI", "Costanti", "UltimoBKP", ultimobkp)

                        Case "TS"

                            SaveSetting("TesseraSanitariaMA", "Costanti", "UltimoBKP", ultimobkp)

                        Case "TS2017"

                            SaveSetting("TesseraSanitariaMA2017", "Costanti", "UltimoBKP", ultimobkp)

                        Case "TS2018"

                            SaveSetting("TesseraSanitariaMA2018", "Costanti", "UltimoBKP", ultimobkp)

                        Case "TS2019"

                            SaveSetting("TesseraSanitariaMA2019", "Costanti", "UltimoBKP", ultimobkp)

                        Case "TS2020"

                            SaveSetting("TesseraSanitariaMA2020", "Costanti", "UltimoBKP", ultimobkp)

                        Case "TS2021"

                            SaveSetting("TesseraSanitariaMA2021", "Costanti", "UltimoBKP", ultimobkp)

                        Case "TS2021M"

                            SaveSetting("TesseraSanitariaMAMensile2021", "Costanti", "UltimoBKP", ultimobkp)

                        Case "TS2022"

                            SaveSetting("TesseraSanitariaMAMensile2022", "Costanti", "UltimoBKP", ultimobkp)

                        Case "TS2023"

                            SaveSetting("TesseraSanitariaMAMensile2023", "Costanti", "UltimoBKP", ultimobkp)

                        Case "IVAP2017"

                            SaveSetting("IVAPeriodica2017", "Costanti", "UltimoBKP", ultimobkp)

                        Case "IVAP2018"

                            SaveSetting("IVAPeriodica2018", "Costanti", "UltimoBKP", ultimobkp)

                        Case "IVAP2019"

                            SaveSetting("IVAPeriodica2019", "Costanti", "UltimoBKP", ultimobkp)

                        Case "IVAP2020"

                            SaveSetting("IVAPeriodica2020", "Costanti", "UltimoBKP", ultimobkp)

                        Case "IVAP2021"

                            SaveSetting("IVAPeriodica2021", "Costanti", "UltimoBKP", ultimobkp)

                        Case "IVAP2022"

                            SaveSetting("IVAPeriodica2022", "Costanti", "UltimoBKP", ultimobkp)

                        Case "IVAP2023"

                            SaveSetting("IVAPeriodica2023", "Costanti", "UltimoBKP", ultimobkp)

                        Case "IVAP2024"

                            SaveSetting("IVAPeriodica2024", "Costanti", "UltimoBKP", ultimobkp)

                        Case "CDF2017"

                            SaveSetting("TrasmissioneDatiFatture2017", "Costanti", "UltimoBKP", ultimobkp)

                        Case "CDF2018"

                            SaveSetting("TrasmissioneDatiFatture2018", "Costanti", "UltimoBKP", ultimobkp)

                        Case "CDF2019"

                            ' As when reading, CDF2019 to CDF2022 store the date in the
                            ' Esterometro sections.
                            SaveSetting("Esterometro2019", "Costanti", "UltimoBKP", ultimobkp)

                        Case "CDF2020"

                            SaveSetting("Esterometro2020", "Costanti", "UltimoBKP", ultimobkp)

                        Case "CDF2021"

                            SaveSetting("Esterometro2021", "Costanti", "UltimoBKP", ultimobkp)

                        Case "CDF2022"

                            SaveSetting("Esterometro2022", "Costanti", "UltimoBKP", ultimobkp)

                        Case "TDC2019"

                            SaveSetting("TDC2019", "Costanti", "UltimoBKP", ultimobkp)

                        Case "CU2018"

                            SaveSetting("CU2018", "Costanti", "UltimoBKP", ultimobkp)

                        Case "CU2019"

                            SaveSetting("CU2019", "Costanti", "UltimoBKP", ultimobkp)

                        Case "CU2020"

                            SaveSetting("CU2020", "Costanti", "UltimoBKP", ultimobkp)

                        Case "CU2021"

                            SaveSetting("CU2021", "Costanti", "UltimoBKP", ultimobkp)

                        Case "CU2022"

                            SaveSetting("CU2022", "Costanti", "UltimoBKP", ultimobkp)

                        Case "CU2023"

                            SaveSetting("CU2023", "Costanti", "UltimoBKP", ultimobkp)

                        Case "CU2024"

                            SaveSetting("CU2024", "Costanti", "UltimoBKP", ultimobkp)

                        Case "IMPCORXML"

                            SaveSetting("IMPCORXML", "Costanti", "UltimoBKP", ultimobkp)

                    End Select
                End If

                End

            End If


        Catch ex As Exception
            ' Only the exception message is shown, as an information box. The method then returns
            ' normally, with the application still running.
            MsgBox(ex.Message, MsgBoxStyle.Information, "Controllo:")
        End Try

    End Sub

End Module
