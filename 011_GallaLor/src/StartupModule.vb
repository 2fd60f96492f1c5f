' Backs up the data folder of one of several desktop programs into a zip file the user picks.
' StartBackup uses Programma to choose a registry settings section and reads the version and
' connection path from it. It then works out which folder to archive and asks where to save the
' file. Through one Chilkat.Zip instance it adds that folder, an optional WelvaNor tree and the
' shared ProgramData folder. On success it stores the backup start time in the same section and
' ends the application, so Programma must be set before StartBackup is called.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml.XPath
Imports System.IO


Partial Module StartupModule
    'Definizione form START
    Private WithEvents ZipArchive As Chilkat.Zip = New Chilkat.Zip
    Private StartForm As frmStart
    ''' <summary>
    ''' Chooses both the registry section read at the start and the one written after success. A
    ''' value that matches no Case keeps the defaults (version 000000 and the ProgramData folder)
    ''' and records no backup time.
    ''' </summary>
    Public Programma As String
    ''' <summary>
    ''' Runs the whole backup synchronously on the UI thread. Cancelling the save dialog or
    ''' finishing successfully ends the application with End. A failed zip step only shows
    ''' LastErrorText and returns, and any exception is shown as a message.
    ''' </summary>
    Public Sub StartBackup(FormP As frmStart)

        Try

            StartForm = FormP

            Dim SaveF As SaveFileDialog = New SaveFileDialog

            ' These defaults matter only when Programma matches no Case. Every Case overwrites
            ' Versione and Percorso, with an empty string when the setting is missing.
            Dim Versione As String = "000000"
            ' Joins the current culture's short date and short time with no separator between
            ' them. The separators inside each part are stripped further down to build the file
            ' name.
            Dim Data As String = FormatDateTime(Now, DateFormat.ShortDate) & FormatDateTime(Now, DateFormat.ShortTime)
            Dim Percorso As String = "C:\ProgramData\ZallaFen"
            Dim vPercorsoDB As String
            ' Captured before the archive work starts, so UltimoBKP records when the backup began,
            ' not when it finished.
            Dim Salva = Now.ToString
            Dim PercorsoAllegati As String = ""
            Dim PercorsoCustomERP As String = ""

            vPercorsoDB = ""

            Select Case Programma
                ' For these two programs Connessione is kept exactly as read. A non-empty RETE
                ' value replaces it after the Select.
                Case "F", "FUI"
                    Versione = GetSetting("FatturazioneUI", "Costanti", "Versione", "")
                    Percorso = GetSetting("FatturazioneUI", "Costanti", "Connessione", "")
                    vPercorsoDB = GetSetting("FatturazioneUI", "Costanti", "RETE", "")
                    PercorsoAllegati = "C:\WelvaNor\JalvevioAziendale\Database\Allegati\FattureElettroniche"
                Case "P", "PUI"
                    Versione = GetSetting("ParcellazioneUI", "Costanti", "Versione", "")
                    Percorso = GetSetting("ParcellazioneUI", "Costanti", "Connessione", "")
                    vPercorsoDB = GetSetting("ParcellazioneUI", "Costanti", "RETE", "")
                    PercorsoAllegati = "C:\WelvaNor\JalvevioAziendale\Database\Allegati\FattureElettroniche"
                Case "PA", "PAUI"
                    Dim TipoServer As String
                    TipoServer = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "")
                    Versione = GetSetting("FatturaPAUI", "Costanti", "Versione", "")
                    Percorso = GetSetting("FatturaPAUI", "Costanti", "Connessione", "")
                    ' An empty or ACCESS server type means Connessione holds a database file path,
                    ' so its folder is archived. Any other type archives the CartellaLocale folder
                    ' instead, after warning the user that the SQL Server database itself must be
                    ' saved separately.
                    If TipoServer = "" OrElse TipoServer = "ACCESS" Then
                        Percorso = Path.GetDirectoryName(Percorso)

                    Else
                        Percorso = GetSetting("FatturaPAUI", "Costanti", "CartellaLocale", "")
                        MsgBox("E' stata rilevata una versione Microsoft SQL Server, rivolversi al proprio sistemista per il salvataggio del database", MsgBoxStyle.Information, "Controllo")
                    End If
                    vPercorsoDB = ""

                    PercorsoAllegati = "C:\WelvaNor\JalvevioAziendale\Database\Allegati\FattureElettroniche"

                ' These programs store a file path in Connessione, and GetDirectoryName turns it
                ' into the containing folder. They set no attachments path, so the WelvaNor step
                ' is skipped for them.
                Case "TS2023"
                    Versione = GetSetting("TesseraSanitariaMAMensile2023", "Costanti", "Versione", "")
                    Percorso = GetSetting("TesseraSanitariaMAMensile2023", "Costanti", "Connessione", "")
                    Percorso = Path.GetDirectoryName(Percorso)
                    vPercorsoDB = ""

                Case "TS2024"
                    Versione = GetSetting("TesseraSanitariaMAMensile2024", "Costanti", "Versione", "")
                    Percorso = GetSetting("TesseraSanitariaMAMensile2024", "Costanti", "Connessione", "")
                    Percorso = Path.GetDirectoryName(Percorso)
                    vPercorsoDB = ""
                Case "TS2025"
                    Versione = GetSetting("TesseraSanitariaMA2025", "Costanti", "Versione", "")
                    Percorso = GetSetting("TesseraSanitariaMA2025", "Costanti", "Connessione", "")
                    Percorso = Path.GetDirectoryName(Percorso)
                    vPercorsoDB = ""
                Case "IVAP2023"
                    Versione = GetSetting("IVAPeriodica2023", "Costanti", "Versione", "")
                    Percorso = GetSetting("IVAPeriodica2023", "Costanti", "Connessione", "")
                    Percorso = Path.GetDirectoryName(Percorso)
                    vPercorsoDB = ""
                Case "IVAP2024"
                    Versione = GetSetting("IVAPeriodica2024", "Costanti", "Versione", "")
                    Percorso = GetSetting("IVAPeriodica2024", "Costanti", "Connessione", "")
                    Percorso = Path.GetDirectoryName(Percorso)
                    vPercorsoDB = ""
                Case "CU2018"
                    Versione = GetSetting("CU2018", "Costanti", "Versione", "")
                    Percorso = GetSetting("CU2018", "Costanti", "Connessione", "")
                    Percorso = Path.GetDirectoryName(Percorso)
                    vPercorsoDB = ""
                Case "CU2019"
                    Versione = GetSetting("CU2019", "Costanti", "Versione", "")
                    Percorso = GetSetting("CU2019", "Costanti", "Connessione", "")
                    Percorso = Path.GetDirectoryName(Percorso)
                    vPercorsoDB = ""
                Case "CU2020"
                    Versione = GetSetting("CU2020", "Costanti", "Versione", "")
                    Percorso = GetSetting("CU2020", "Costanti", "Connessione", "")
                    Percorso = Path.GetDirectoryName(Percorso)
                    vPercorsoDB = ""
                Case "CU2021"
                    Versione = GetSetting("CU2021", "Costanti", "Versione", "")
                    Percorso = GetSetting("CU2021", "Costanti", "Connessione", "")
                    Percorso = Path.GetDirectoryName(Percorso)
                    vPercorsoDB = ""
                Case "CU2022"
                    Versione = GetSetting("CU2022", "Costanti", "Versione", "")
                    Percorso = GetSetting("CU2022", "Costanti", "Connessione", "")
                    Percorso = Path.GetDirectoryName(Percorso)
                    vPercorsoDB = ""
                Case "CU2023"
                    Versione = GetSetting("CU2023", "Costanti", "Versione", "")
                    Percorso = GetSetting("CU2023", "Costanti", "Connessione", "")
                    Percorso = Path.GetDirectoryName(Percorso)
                    vPercorsoDB = ""
                Case "CU2024"
                    Versione = GetSetting("CU2024", "Costanti", "Versione", "")
                    Percorso = GetSetting("CU2024", "Costanti", "Connessione", "")
                    Percorso = Path.GetDirectoryName(Percorso)
                    vPercorsoDB = ""
                Case "IMPCORXML"
                    Versione = GetSetting("IMPCORXML", "Costanti", "Versione", "")
                    Percorso = GetSetting("IMPCORXML", "Costanti", "Connessione", "")
                    Percorso = Path.GetDirectoryName(Percorso)
                    vPercorsoDB = ""
            End Select

            If Len(vPercorsoDB) > 0 Then
                Percorso = vPercorsoDB
            End If
            ' The test ignores case. A path anywhere under the ProgramData root is widened to the
            ' root itself, so the root is archived once. Any other location is archived as it is,
            ' and the root is queued in PercorsoCustomERP as a second, separate addition.
            If Percorso.ToString.ToLower.Contains("c:\programdata\zallafen") Then
                Percorso = "C:\ProgramData\ZallaFen"
            Else

                PercorsoCustomERP = "C:\ProgramData\ZallaFen"

            End If
            ' Falls back to the parent folder when Percorso is not an existing directory, for
            ' example a database file path.
            If System.IO.Directory.Exists(Percorso) = False Then
                Percorso = Path.GetDirectoryName(Percorso)
            End If

            ' Removes spaces, slashes, backslashes, dots and colons, so the name contains no path
            ' or separator characters. With a day/month/year date and an hour:minute time, the
            ' result is twelve digits run together.
            Data = Replace(Data, " ", "")
            Data = Replace(Data, "/", "")
            Data = Replace(Data, "\", "")
            Data = Replace(Data, ".", "")
            Data = Replace(Data, ":", "")
            SaveF.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            SaveF.Filter = "File zip | *.zip"
            ' The name is ZallaFen, then the version text, then the digit string. For example,
            ' version 42 with digits 123456 gives ZallaFen42123456.zip, and an empty version
            ' setting simply drops out.
            SaveF.FileName = CStr("ZallaFen" & Versione & Data & ".zip")
            ' Any result other than OK ends the process at once, before an archive is created.
            If SaveF.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                End
            End If

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ZipArchive.EnableEvents = True


            ' The component must be unlocked before NewZip or AppendFiles are used. If unlocking
            ' fails, its error text is shown and nothing is written.
            Dim success As Boolean = ZipArchive.UnlockComponent("CHILKAT_UNLOCK_CODE")
            If (success = False) Then
                MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Information, "Controllo:")

                Return
            End If
            ' Starts a new archive in memory, bound to the chosen path. Nothing reaches the disk
            ' until WriteZipAndClose.
            ZipArchive.NewZip(CStr(SaveF.FileName))

            ' True makes Chilkat recurse into subfolders, so the whole tree under Percorso is
            ' added.
            success = ZipArchive.AppendFiles(Percorso, True)
            If (success = False) Then
                MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")

                Return
            End If


            If Len(PercorsoAllegati) > 0 Then
                ' The attachments subfolder only decides whether this step runs. The whole
                ' C:\WelvaNor root is what gets added.
                If System.IO.Directory.Exists(PercorsoAllegati) Then
                    PercorsoAllegati = "C:\WelvaNor"
                    success = ZipArchive.AppendFiles(PercorsoAllegati, True)
                    If (success = False) Then
                        MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")

                        Return
                    End If
                End If
            End If
            ' This is set only when the main folder lies outside the ProgramData root, so the root
            ' is never added twice. The step is silently skipped if that folder does not exist.
            If Len(PercorsoCustomERP) > 0 Then
                If System.IO.Directory.Exists(PercorsoCustomERP) Then
                    success = ZipArchive.AppendFiles(PercorsoCustomERP, True)
                    If (success = False) Then
                        MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")

                        Return
                    End If
                End If
            End If
            ' Writes every appended entry to disk in one step and closes the archive. Any earlier
            ' Return leaves the archive unwritten.
            success = ZipArchive.WriteZipAndClose()

            System.Windows.Forms.Cursor.Current = Cursors.Default

            If (success = False) Then
                MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
            Else
                MsgBox("Backup terminato con successo", MsgBoxStyle.Information, "Controllo:")
                ' Each Case writes to the same section the start of the method read from, so the
                ' backup time sits next to that program's Versione and Connessione values.
                If Len(Salva) > 0 Then
                    Select Case Programma
                        Case "F", "FUI"
                            SaveSetting("FatturazioneUI", "Costanti", "UltimoBKP", Salva)
                        Case "P", "PUI"
                            SaveSetting("ParcellazioneUI", "Costanti", "UltimoBKP", Salva)
                        Case "PA", "PAUI"
                            SaveSetting("FatturaPAUI", "Costanti", "UltimoBKP", Salva)
                        Case "TS2023"
                            SaveSetting("TesseraSanitariaMAMensile2023", "Costanti", "UltimoBKP", Salva)
                        Case "TS2024"
                            SaveSetting("TesseraSanitariaMAMensile2024", "Costanti", "UltimoBKP", Salva)
                        Case "TS2025"
                            SaveSetting("TesseraSanitariaMA2025", "Costanti", "UltimoBKP", Salva)
                        Case "IVAP2023"
                            SaveSetting("IVAPeriodica2023", "Costanti", "UltimoBKP", Salva)
                        Case "IVAP2024"
                            SaveSetting("IVAPeriodica2024", "Costanti", "UltimoBKP", Salva)
                        Case "CU2018"
                            SaveSetting("CU2018", "Costanti", "UltimoBKP", Salva)
                        Case "CU2019"
                            SaveSetting("CU2019", "Costanti", "UltimoBKP", Salva)
                        Case "CU2020"
                            SaveSetting("CU2020", "Costanti", "UltimoBKP", Salva)
                        Case "CU2021"
                            SaveSetting("CU2021", "Costanti", "UltimoBKP", Salva)
                        Case "CU2022"
                            SaveSetting("CU2022", "Costanti", "UltimoBKP", Salva)
                        Case "CU2023"
                            SaveSetting("CU2023", "Costanti", "UltimoBKP", Salva)
                        Case "CU2024"
                            SaveSetting("CU2024", "Costanti", "UltimoBKP", Salva)
                        Case "IMPCORXML"
                            SaveSetting("IMPCORXML", "Costanti", "UltimoBKP", Salva)
                    End Select

                End If
                End
            End If
        Catch ex As Exception
            ' Shows only the message of any exception raised above, such as a failure to read a
            ' path or open the dialog. The method then returns normally and the application is not
            ' ended.
            MsgBox(ex.Message, MsgBoxStyle.Information, "Controllo:")
        End Try


    End Sub

End Module
