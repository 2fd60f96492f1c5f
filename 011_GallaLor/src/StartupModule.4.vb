Imports Chilkat
Imports System.IO
Partial Module StartupModule
    ''' <summary>
    ''' Restores a zip backup into the data folder of the program selected by Programma. The current
    ''' folder is renamed to a timestamped sibling. A new empty folder is created under the old
    ''' name, and the chosen archive is extracted into it. The program's database must then exist
    ''' there; otherwise RipristinaErrore receives both folders. After a successful check,
    ''' Redis\tmp.zip, if present, is extracted on top.
    ''' </summary>
    Public Sub AvviaRipristino(ByVal FormP As frmStart)
        Try

            ' StartForm is module-level, so storing the form here makes it reachable from other
            ' members of the module.
            StartForm = FormP

            ' The bar is given a 0 to 100 range so it can take percentage values.
            StartForm.PBar.Maximum = 100
            ' The dialog object is created here but shown only after connessione and the folder
            ' suffix have been worked out. The registry is therefore read and the paths computed
            ' even when the user then cancels. Nothing on disk changes before ShowDialog returns
            ' OK.
            Dim apri As New OpenFileDialog
            ' Starts as six zeros and keeps that value only when Programma matches none of the
            ' cases below. Every matching case overwrites it with its stored Versione, or with the
            ' empty string when that value is missing.
            Dim Versione = "000000"
            ' For the rest of the method connessione holds the data folder. It starts as the
            ' stored setting, then becomes the folder derived from it, the source of the move, the
            ' folder recreated and the target of every Unzip. pathridotto names the sibling the
            ' current data is moved to.
            Dim connessione, pathridotto As String
            ' Date and time parts are joined into a suffix for the moved-aside folder. Hour,
            ' minute and millisecond are added after the short time to make a clash with an
            ' earlier restore in the same minute unlikely, though not impossible.
            Dim dir As String = FormatDateTime(Now, DateFormat.ShortDate) & FormatDateTime(Now, DateFormat.ShortTime) & Now.Hour & Now.Minute & Now.Millisecond
            ' If Programma matches no case below, connessione keeps the application folder. That
            ' folder is then the one moved aside and replaced by the archive.
            connessione = Application.StartupPath
            ' pathridotto is set only just before the move. Every call to RipristinaErrore comes
            ' after that assignment, so it always receives the real moved-aside path and never
            ' this empty value.
            pathridotto = ""
            ' Each code reads Versione and Connessione from its own registry section through
            ' GetSetting (the per-user VB and VBA Program Settings key). The section name, not the
            ' case label, decides which values are read; for example, CDF2019 reads
            ' Esterometro2019 and TS2022 reads TesseraSanitariaMAMensile2022. Each case reduces
            ' the stored database path to its folder.
            Select Case Programma
                ' Unlike the PA, TS, IVAP, CDF, TDC and CU cases, F keeps the stored value as it
                ' is, with no file name removed. The Connessione setting for F must therefore
                ' already be the folder in which the check after extraction looks for DatiNet.mdb.
                Case ("F")
                    Versione = GetSetting("Fatturazione", "Costanti", "Versione", "")
                    ' A missing setting returns the empty default. The later Directory.Move then
                    ' fails and the application ends.
                    connessione = GetSetting("Fatturazione", "Costanti", "Connessione", "")

                ' FatturazioneUI is used as a folder path unchanged, as for F. The check after
                ' extraction expects the same DatiNet.mdb name as F, so the two codes differ only
                ' in the registry section they read.
                Case ("FUI")
                    Versione = GetSetting("FatturazioneUI", "Costanti", "Versione", "")
                    connessione = GetSetting("FatturazioneUI", "Costanti", "Connessione", "")

                ' Parcellazione, like F, supplies the folder itself with no file name removed. The
                ' check after extraction for P looks for DatiParcNET.mdb directly inside that
                ' folder.
                Case ("P")
                    Versione = GetSetting("Parcellazione", "Costanti", "Versione", "")
                    connessione = GetSetting("Parcellazione", "Costanti", "Connessione", "")

                ' ParcellazioneUI pairs with P the way FUI pairs with F. It follows the same
                ' folder rule and is checked for the same DatiParcNET.mdb, but reads its own
                ' section.
                Case ("PUI")
                    Versione = GetSetting("ParcellazioneUI", "Costanti", "Versione", "")
                    connessione = GetSetting("ParcellazioneUI", "Costanti", "Connessione", "")

                ' PA reduces the path by deleting the file name text, not by taking the parent
                ' folder. For example, "C:\Prog\Dati.mdb" becomes "c:\prog", while a stored value
                ' that is already a folder comes back unchanged apart from its case.
                Case ("PA")
                    Versione = GetSetting("FatturaPA", "Costanti", "Versione", "")
                    connessione = GetSetting("FatturaPA", "Costanti", "Connessione", "")
                    ' The whole path is lowercased so that "\dati.mdb" is removed whatever its
                    ' case. The folder path used afterwards is lowercase, which makes no
                    ' difference on a case-insensitive Windows file system.
                    connessione = Replace(connessione.ToLower, "\dati.mdb", "")

                ' For example, "C:\Prog\DATI.MDB" and "C:\Prog\Dati.mdb" both give "C:\Prog".
                ' Replace removes the text wherever it appears in the path, not only at its end.
                Case ("PAUI")
                    Versione = GetSetting("FatturaPAUI", "Costanti", "Versione", "")
                    connessione = GetSetting("FatturaPAUI", "Costanti", "Connessione", "")
                    ' "\dati.mdb" is removed whatever its case, and the folder keeps its own case
                    ' (it matters on a case-sensitive file system).
                    connessione = Replace(connessione, "\dati.mdb", "", Compare:=CompareMethod.Text)

                ' TS and every later TS code reduce the path with a plain Replace. For example,
                ' "D:\TS\Dati.mdb" gives "D:\TS", and the check after extraction then looks for
                ' "D:\TS\Dati.mdb" again.
                Case ("TS") 'ECDF
                    Versione = GetSetting("TesseraSanitariaMA", "Costanti", "Versione", "")
                    connessione = GetSetting("TesseraSanitariaMA", "Costanti", "Connessione", "")
                    ' This Replace is case-sensitive. Only the exact text "\Dati.mdb" is removed,
                    ' and a path stored with other casing is left as it is.
                    connessione = Replace(connessione, "\Dati.mdb", "")

                ' From TS2017 on, only the registry section changes with the year. The file name
                ' stripped here, and checked after extraction, stays Dati.mdb for every TS code,
                ' so two TS codes whose settings point to the same folder restore that same
                ' folder.
                Case ("TS2017") 'ECDF2017V2
                    Versione = GetSetting("TesseraSanitariaMA2017", "Costanti", "Versione", "")
                    connessione = GetSetting("TesseraSanitariaMA2017", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati.mdb", "")

                ' TS2018 reads the section with 2018 appended and otherwise follows TS2017 step
                ' for step.
                Case ("TS2018") 'ECDF2018V2
                    Versione = GetSetting("TesseraSanitariaMA2018", "Costanti", "Versione", "")
                    connessione = GetSetting("TesseraSanitariaMA2018", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati.mdb", "")

                ' TS2019 follows the same pattern. Its folder is whatever its stored path leaves
                ' once the exact text "\Dati.mdb" is removed.
                Case ("TS2019") 'ECDF2019V2
                    Versione = GetSetting("TesseraSanitariaMA2019", "Costanti", "Versione", "")
                    connessione = GetSetting("TesseraSanitariaMA2019", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati.mdb", "")

                ' TS2020 reads its own yearly section. The reduction and the later Dati.mdb check
                ' are the same as for the other TS codes.
                Case ("TS2020") 'ECDF2020V2
                    Versione = GetSetting("TesseraSanitariaMA2020", "Costanti", "Versione", "")
                    connessione = GetSetting("TesseraSanitariaMA2020", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati.mdb", "")

                ' TS2021 is the last yearly TS code whose section name has no Mensile in it.
                Case ("TS2021") 'ECDF2021V1
                    Versione = GetSetting("TesseraSanitariaMA2021", "Costanti", "Versione", "")
                    connessione = GetSetting("TesseraSanitariaMA2021", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati.mdb", "")

                ' The label ends in M and the section adds Mensile before the year. The stripped
                ' file name is still Dati.mdb, which is also what the later TS2021M check expects.
                Case ("TS2021M") 'ECDFM2021V2
                    Versione = GetSetting("TesseraSanitariaMAMensile2021", "Costanti", "Versione", "")
                    connessione = GetSetting("TesseraSanitariaMAMensile2021", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati.mdb", "")

                ' Although the label has no M, the later check for TS2022 matches the TS2021M one
                ' and looks for Dati.mdb in the reduced folder.
                Case ("TS2022") 'ECDF2022V1
                    Versione = GetSetting("TesseraSanitariaMAMensile2022", "Costanti", "Versione", "")
                    connessione = GetSetting("TesseraSanitariaMAMensile2022", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati.mdb", "")


                ' TS2023 follows TS2022: a Mensile section with the year appended, and a
                ' case-sensitive removal of "\Dati.mdb".
                Case ("TS2023") 'ECDF2023
                    Versione = GetSetting("TesseraSanitariaMAMensile2023", "Costanti", "Versione", "")
                    connessione = GetSetting("TesseraSanitariaMAMensile2023", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati.mdb", "")


                ' Each IVAP code reads IVAPeriodica followed by its year. The exact-text Replace
                ' is case-sensitive, as for the TS codes.
                Case ("IVAP2017")
                    Versione = GetSetting("IVAPeriodica2017", "Costanti", "Versione", "")
                    connessione = GetSetting("IVAPeriodica2017", "Costanti", "Connessione", "")
                    ' The file name stripped here must be the one checked after extraction:
                    ' Dati2017.mdb for IVAP2017. The other year cases follow the same pattern with
                    ' their own year.
                    connessione = Replace(connessione, "\Dati2017.mdb", "")

                ' Here the year in the stripped name is 2018. A stored path naming a file of
                ' another year, such as Dati2017.mdb, is not reduced, because only the exact text
                ' "\Dati2018.mdb" is removed.
                Case ("IVAP2018")
                    Versione = GetSetting("IVAPeriodica2018", "Costanti", "Versione", "")
                    connessione = GetSetting("IVAPeriodica2018", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati2018.mdb", "")

                ' IVAP2019 pairs its section with Dati2019.mdb, the same name checked for it after
                ' extraction.
                Case ("IVAP2019")
                    Versione = GetSetting("IVAPeriodica2019", "Costanti", "Versione", "")
                    connessione = GetSetting("IVAPeriodica2019", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati2019.mdb", "")


                ' IVAP2020 follows the same pairing of section year and file name year.
                Case ("IVAP2020")
                    Versione = GetSetting("IVAPeriodica2020", "Costanti", "Versione", "")
                    connessione = GetSetting("IVAPeriodica2020", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati2020.mdb", "")

                ' IVAP2021 reduces the path by removing "\Dati2021.mdb", which is the name the
                ' later IVAP2021 check rebuilds.
                Case ("IVAP2021")
                    Versione = GetSetting("IVAPeriodica2021", "Costanti", "Versione", "")
                    connessione = GetSetting("IVAPeriodica2021", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati2021.mdb", "")

                ' IVAP2022 continues the pattern with its own year in both the section and the
                ' file name.
                Case ("IVAP2022")
                    Versione = GetSetting("IVAPeriodica2022", "Costanti", "Versione", "")
                    connessione = GetSetting("IVAPeriodica2022", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati2022.mdb", "")

                ' IVAP2023 reads IVAPeriodica2023 and strips Dati2023.mdb.
                Case ("IVAP2023")
                    Versione = GetSetting("IVAPeriodica2023", "Costanti", "Versione", "")
                    connessione = GetSetting("IVAPeriodica2023", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati2023.mdb", "")

                ' IVAP2024 is the last IVAP code. A further year needs a case here and a matching
                ' case in the check after extraction.
                Case ("IVAP2024")
                    Versione = GetSetting("IVAPeriodica2024", "Costanti", "Versione", "")
                    connessione = GetSetting("IVAPeriodica2024", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati2024.mdb", "")

                ' CDF2017 strips Dati2017.mdb, the same file name as IVAP2017, but reads the
                ' TrasmissioneDatiFatture2017 section. The two codes restore different folders
                ' only when their stored paths differ.
                Case ("CDF2017")
                    Versione = GetSetting("TrasmissioneDatiFatture2017", "Costanti", "Versione", "")
                    connessione = GetSetting("TrasmissioneDatiFatture2017", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati2017.mdb", "")

                ' CDF2018 is the last code that reads a TrasmissioneDatiFatture section. From
                ' CDF2019 on, the section is named Esterometro followed by the year.
                Case ("CDF2018")
                    Versione = GetSetting("TrasmissioneDatiFatture2018", "Costanti", "Versione", "")
                    connessione = GetSetting("TrasmissioneDatiFatture2018", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati2018.mdb", "")

                Case ("CDF2019")
                    Versione = GetSetting("Esterometro2019", "Costanti", "Versione", "")
                    connessione = GetSetting("Esterometro2019", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati2019.mdb", "")

                ' CDF2020 reduces its Esterometro path by removing the exact text "\Dati2020.mdb".
                Case ("CDF2020")
                    Versione = GetSetting("Esterometro2020", "Costanti", "Versione", "")
                    connessione = GetSetting("Esterometro2020", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati2020.mdb", "")

                ' CDF2021 is the last CDF code reduced by text removal. CDF2022 takes the parent
                ' folder instead.
                Case ("CDF2021")
                    Versione = GetSetting("Esterometro2021", "Costanti", "Versione", "")
                    connessione = GetSetting("Esterometro2021", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\Dati2021.mdb", "")

                ' The check after extraction still expects Dati2022.mdb, even though the file name
                ' in the stored path is not compared with it here.
                Case ("CDF2022")
                    Versione = GetSetting("Esterometro2022", "Costanti", "Versione", "")
                    connessione = GetSetting("Esterometro2022", "Costanti", "Connessione", "")
                    ' GetDirectoryName keeps everything before the last separator, whatever the
                    ' file name. For example, "C:\Prog\Dati2022.mdb" gives "C:\Prog". A stored
                    ' value that is already a folder without a trailing backslash would give its
                    ' parent instead.
                    connessione = System.IO.Path.GetDirectoryName(connessione)

                ' TDC2019 reads a section named exactly as its label, and its file name
                ' DatiTDC2019.mdb carries the label too. The Replace is case-sensitive, as for TS.
                Case ("TDC2019")
                    Versione = GetSetting("TDC2019", "Costanti", "Versione", "")
                    connessione = GetSetting("TDC2019", "Costanti", "Connessione", "")
                    connessione = Replace(connessione, "\DatiTDC2019.mdb", "")

                ' From here on, every section name equals the Programma code itself. The later
                ' branch for CU2019 to CU2024 and IMPCORXML relies on that, because it calls
                ' GetSetting with Programma as the section to find the database name.
                Case ("CU2018")
                    Versione = GetSetting("CU2018", "Costanti", "Versione", "")
                    connessione = GetSetting("CU2018", "Costanti", "Connessione", "")
                    ' Reduced the same way as CDF2022. The check after extraction still expects
                    ' DatiCU2018.mdb or DatiCU2018.mdf in this folder.
                    connessione = System.IO.Path.GetDirectoryName(connessione)

                ' For CU2019 the stored path supplies both parts used later: its folder here, and
                ' its file name in the check after extraction. For example, "C:\CU\DatiCU2019.mdb"
                ' gives the folder "C:\CU" and the checked file "C:\CU\DatiCU2019.mdb".
                Case ("CU2019")
                    Versione = GetSetting("CU2019", "Costanti", "Versione", "")
                    connessione = GetSetting("CU2019", "Costanti", "Connessione", "")
                    connessione = System.IO.Path.GetDirectoryName(connessione)

                ' CU2020 takes its folder the same way, so whatever file name its setting holds is
                ' the one expected after extraction.
                Case ("CU2020")
                    Versione = GetSetting("CU2020", "Costanti", "Versione", "")
                    connessione = GetSetting("CU2020", "Costanti", "Connessione", "")
                    connessione = System.IO.Path.GetDirectoryName(connessione)

                ' CU2021 follows CU2020: the parent folder of the stored path is kept, and the
                ' file name part is read again later.
                Case ("CU2021")
                    Versione = GetSetting("CU2021", "Costanti", "Versione", "")
                    connessione = GetSetting("CU2021", "Costanti", "Connessione", "")
                    connessione = System.IO.Path.GetDirectoryName(connessione)

                ' CU2022 reads the section named CU2022, which is also the section read again by
                ' the shared check branch.
                Case ("CU2022")
                    Versione = GetSetting("CU2022", "Costanti", "Versione", "")
                    connessione = GetSetting("CU2022", "Costanti", "Connessione", "")
                    connessione = System.IO.Path.GetDirectoryName(connessione)

                ' CU2023 follows the same folder and file name split as the other CU codes from
                ' 2019 on.
                Case ("CU2023")
                    Versione = GetSetting("CU2023", "Costanti", "Versione", "")
                    connessione = GetSetting("CU2023", "Costanti", "Connessione", "")
                    connessione = System.IO.Path.GetDirectoryName(connessione)

                ' CU2024 is the last CU code. A new one needs only this case and its label added
                ' to the shared check branch, provided its section name equals the label.
                Case ("CU2024")
                    Versione = GetSetting("CU2024", "Costanti", "Versione", "")
                    connessione = GetSetting("CU2024", "Costanti", "Connessione", "")
                    connessione = System.IO.Path.GetDirectoryName(connessione)

                ' IMPCORXML is handled like the CU codes from 2019 on. The folder comes from
                ' GetDirectoryName here, and the file name comes from the same setting in the
                ' check after extraction.
                Case ("IMPCORXML")
                    Versione = GetSetting("IMPCORXML", "Costanti", "Versione", "")
                    connessione = GetSetting("IMPCORXML", "Costanti", "Connessione", "")
                    connessione = System.IO.Path.GetDirectoryName(connessione)

            End Select
            ' Spaces, slashes, backslashes, dots and colons are removed, since their presence
            ' depends on regional date and time formats. Without this, the suffix could add path
            ' segments or a drive separator when appended to connessione.
            dir = Replace(dir, " ", "")
            ' Hour, minute and millisecond are appended without padding. For example, hour 9,
            ' minute 5 and millisecond 30 add the digits "9530", so the suffix length varies from
            ' one restore to another.
            dir = Replace(dir, "/", "")
            ' A backslash would start a new path segment and turn the moved-aside folder into a
            ' nested path whose parent may not exist.
            dir = Replace(dir, "\", "")
            dir = Replace(dir, ".", "")
            ' Other characters are kept, so the suffix may hold letters, such as an AM or PM
            ' marker from some ShortTime formats, or a hyphen used as a date separator. Both are
            ' valid in a folder name, so the suffix stays one segment.
            dir = Replace(dir, ":", "")
            ' The file dialog starts on the desktop and lists only .zip files.
            apri.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            apri.Filter = "File zip | *.zip"
            ' FileName is cleared so that the dialog opens with an empty name box. After OK it
            ' holds the full path of the chosen archive, which OpenZip reads below.
            apri.FileName = ""
            ' bSuccess2 is reused in turn for each Boolean result from ZipArchive: the unlock, the
            ' backup archive and, later, tmp.zip.
            Dim bSuccess2 As Boolean
            ' Only a result of OK enters this block, and all file system changes of the method
            ' happen inside it.
            If apri.ShowDialog = DialogResult.OK Then

                ' The wait cursor is set only once a file has been chosen. A cancelled dialog goes
                ' straight to the final End.
                Cursor.Current = Cursors.WaitCursor
                ' EnableEvents lets ZipArchive raise its events while opening and extracting.
                ZipArchive.EnableEvents = True
                ' Chilkat requires UnlockComponent to succeed before OpenZip and Unzip can be
                ' used. A failure here exits before any folder is touched.
                bSuccess2 = ZipArchive.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
                If (bSuccess2 <> True) Then
                    ' LastErrorText carries the library's own description of the failure. It is
                    ' shown with the Information icon, unlike the Critical icon used when the
                    ' archive cannot be opened.
                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Information, "Controllo:")
                    ' As with every Exit Sub in this method, the final End is skipped and the
                    ' application stays open.
                    Exit Sub
                End If

                ' The archive is opened before any folder is touched. A missing or unreadable zip
                ' therefore exits with the data folder still in place.
                bSuccess2 = ZipArchive.OpenZip(apri.FileName)
                If (bSuccess2 <> True) Then
                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                    Exit Sub
                End If

                ' rc2 receives the count returned by Unzip, first for the backup and then, in each
                ' branch that passes its check, for tmp.zip.
                Dim rc2 As Integer
                ' The timestamp is appended with no separator, so the moved-aside folder is a
                ' sibling of the data folder, not a child. For example, "C:\Prog\Dati" becomes
                ' "C:\Prog\Dati" followed by the digits. A child path would make Directory.Move
                ' fail, because a folder cannot be moved into itself.
                pathridotto = connessione + dir
                ' Only the move and the folder creation have their own Try. A failure in either
                ' ends the application at once instead of reaching the outer Catch.
                Try
                    ' The folder is moved, not copied, so the current data stays whole under
                    ' pathridotto. Until the restore is confirmed, that folder is its only copy.
                    ' If the move fails, for example because the target already exists, the
                    ' message is shown and End closes the application with nothing changed.
                    Directory.Move(connessione, pathridotto)
                Catch es As Exception
                    ' The message box has no title or icon, and End follows it directly, so the
                    ' cursor reset near the end of the method is skipped as well.
                    MsgBox(es.Message)
                    End
                End Try

                Try
                    ' The recreated folder is empty, so after Unzip it holds only what the archive
                    ' contains. No file of the current data can be left beside the restored ones.
                    ' If this step fails, the application ends and the data exists only under
                    ' pathridotto.
                    Directory.CreateDirectory(connessione)
                Catch es As Exception
                    ' As at the move, the bare message is shown and End skips the rest of the
                    ' method, including RipristinaErrore.
                    MsgBox(es.Message)
                    End
                End Try

                ' Unzip returns the number of files extracted, or -1 on failure. An archive with
                ' no entries returns 0, passes this test, and is then stopped by the database
                ' check below.
                rc2 = ZipArchive.Unzip(connessione)
                ' On -1 the error text is shown and RipristinaErrore receives both folders, as
                ' when the expected database is missing after extraction.
                If (rc2 = -1) Then
                    ' The library error is shown first, with no title, before the two folders are
                    ' handed on.
                    MsgBox(ZipArchive.LastErrorText)
                    ' After RipristinaErrore returns, the Else holding the database check is
                    ' skipped, and control reaches the cursor reset and the final End.
                    RipristinaErrore(connessione, pathridotto)
                Else
                ' The file names checked here must match the ones stripped from the Connessione
                ' setting in the first Select Case. A program code added to one Select needs its
                ' case in the other as well. CU2019 to CU2024 and IMPCORXML check the file named
                ' in their Connessione setting.
                Select Case Programma
                    ' A Programma that matches no case here passes with no check and no message;
                    ' the extracted folder stays in place and the method goes on to End. Since
                    ' such a code left connessione as the application folder, that folder is the
                    ' one replaced by the archive.
                    Case ("F")
                        ' The database is looked for directly inside connessione, not in any
                        ' subfolder the archive may have created.
                        If File.Exists(connessione & "\DatiNet.mdb") = False Then
                            ' The message shows the full expected path, so a wrong Connessione
                            ' setting appears to the user here as an unexpected folder.
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\DatiNet.mdb", MsgBoxStyle.Critical, "Controllo:")
                            ' RipristinaErrore receives pathridotto here because the expected
                            ' database is missing after extraction.
                            RipristinaErrore(connessione, pathridotto)
                            ' Exit Select skips the tmp.zip step and the success message, then
                            ' falls through to the cursor reset and End.
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                ' The same ZipArchive object is reused for the update package; the
                                ' backup archive is not needed after the first Unzip.
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                ' bSuccess2 now reports on tmp.zip, not on the backup archive
                                ' opened earlier.
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    ' Exit Sub skips the final End, so the application keeps
                                    ' running. The restored backup stays in connessione without
                                    ' the update, and RipristinaErrore is not called.
                                    Exit Sub
                                End If

                                ' tmp.zip is extracted into connessione, the folder that now holds
                                ' the restored backup, not into the application folder where
                                ' tmp.zip itself lies.
                                rc2 = ZipArchive.Unzip(connessione)

                                ' An empty tmp.zip returns 0 and counts as success; only -1 is
                                ' treated as a failure.
                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    ' The restored data stays in place and only the update is
                                    ' missing, which is why the user is asked to reinstall it.
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    ' This Exit Sub skips both the cursor reset and End, unlike
                                    ' the success path just below.
                                    Exit Sub
                                End If

                            End If
                            ' This is reached with or without tmp.zip, so the message does not
                            ' tell whether an update was applied.
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If
                    ' FUI repeats the F branch exactly, with the same DatiNet.mdb file and the
                    ' same tmp.zip step.
                    Case ("FUI")
                        If File.Exists(connessione & "\DatiNet.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\DatiNet.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                        'parcellazione
                    Case ("P")
                        ' For P the checked name is DatiParcNET.mdb. On a case-insensitive Windows
                        ' file system, a file stored as DatiParcNet.mdb in the archive also
                        ' passes.
                        If File.Exists(connessione & "\DatiParcNET.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\DatiParcNET.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' PUI is identical to P apart from its label, including the DatiParcNET.mdb
                    ' name in the failure message.
                    Case ("PUI")
                        If File.Exists(connessione & "\DatiParcNET.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\DatiParcNET.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                        'FatturaPA TS Registri IVA TDC 2019
                    Case ("PA")
                        ' For PA, connessione may be lowercase after the first Select, so the path
                        ' shown in this message may differ in case from the stored setting.
                        If File.Exists(connessione & "\Dati.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If
                    ' PAUI checks Dati.mdb in a folder that kept its original case, since its
                    ' Replace did not lowercase the path.
                    Case ("PAUI")
                        If File.Exists(connessione & "\Dati.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' The branches from TS to TS2023 all look for Dati.mdb, the same name removed
                    ' from their stored paths in the first Select.
                    Case ("TS") 'TS 2016
                        If File.Exists(connessione & "\Dati.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                ' OpenZip on tmp.zip replaces the archive held by ZipArchive, so
                                ' the Unzip below extracts only the update package.
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                ' Unzip writes the entries of tmp.zip with their own paths, so any
                                ' folders inside tmp.zip are created under the restored data
                                ' folder.
                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' Each yearly TS branch checks the same Dati.mdb name. What sets them apart is
                    ' only the folder derived from their own registry section in the first Select.
                    Case ("TS2017")
                        If File.Exists(connessione & "\Dati.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' File.Exists returns False for a folder named Dati.mdb, so only a file passes
                    ' this check.
                    Case ("TS2018")
                        If File.Exists(connessione & "\Dati.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' File.Exists also returns False when the file cannot be accessed, for example
                    ' without permission. Such a case is reported as a missing database and handed
                    ' to RipristinaErrore.
                    Case ("TS2019")
                        If File.Exists(connessione & "\Dati.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If


                    ' As in the branches above, the database is checked before tmp.zip is applied,
                    ' so the update is never extracted over a restore that lacks its database.
                    Case ("TS2020")
                        If File.Exists(connessione & "\Dati.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' TS2021 uses the same check and tmp.zip sequence as TS2020; only the folder
                    ' resolved earlier differs.
                    Case ("TS2021")
                        If File.Exists(connessione & "\Dati.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' The M code has its own branch although its check is identical to TS2021;
                    ' only the folder read in the first Select differs.
                    Case ("TS2021M")
                        If File.Exists(connessione & "\Dati.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' TS2022 is checked for Dati.mdb in the folder taken from its Mensile section.
                    Case ("TS2022")
                        If File.Exists(connessione & "\Dati.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' TS2023 closes the TS group and follows TS2022 step for step.
                    Case ("TS2023")
                        If File.Exists(connessione & "\Dati.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If


                    ' The IVAP branches check the year-specific name that was removed in the first
                    ' Select, so connessione plus that name rebuilds the stored path. For example,
                    ' "C:\IVA" plus "\Dati2017.mdb" gives back "C:\IVA\Dati2017.mdb".
                    Case ("IVAP2017")
                        If File.Exists(connessione & "\Dati2017.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati2017.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                ' The path of tmp.zip is built from Application.StartupPath, so it
                                ' depends neither on connessione nor on the restored folder.
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            ' The success message is followed by the cursor reset and End, so the
                            ' user sees it just before the application closes.
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' IVAP2018 checks Dati2018.mdb, matching the text removed for it in the first
                    ' Select.
                    Case ("IVAP2018")
                        If File.Exists(connessione & "\Dati2018.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati2018.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' IVAP2019 follows the same check, update and message sequence with its own
                    ' year.
                    Case ("IVAP2019")
                        If File.Exists(connessione & "\Dati2019.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati2019.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' IVAP2020 checks Dati2020.mdb, the same name that CDF2020 checks in its own
                    ' branch.
                    Case ("IVAP2020")
                        If File.Exists(connessione & "\Dati2020.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati2020.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' IVAP2021 pairs with the removal of "\Dati2021.mdb" in the first Select.
                    Case ("IVAP2021")
                        If File.Exists(connessione & "\Dati2021.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati2021.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' IVAP2022 checks Dati2022.mdb in the folder left after the exact-text
                    ' removal.
                    Case ("IVAP2022")

                        If File.Exists(connessione & "\Dati2022.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati2022.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' IVAP2023 follows the same pattern with its own year.
                    Case ("IVAP2023")
                        If File.Exists(connessione & "\Dati2023.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati2023.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' IVAP2024 is the last IVAP branch and mirrors its case in the first Select.
                    Case ("IVAP2024")
                        If File.Exists(connessione & "\Dati2024.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati2024.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' CDF2017 checks Dati2017.mdb, the same name as IVAP2017. The two branches are
                    ' kept apart only by their labels.
                    Case ("CDF2017")
                        If File.Exists(connessione & "\Dati2017.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati2017.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' CDF2018 checks Dati2018.mdb in the folder read from its
                    ' TrasmissioneDatiFatture section.
                    Case ("CDF2018")

                        If File.Exists(connessione & "\Dati2018.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati2018.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' CDF2019 checks Dati2019.mdb in the folder taken from the Esterometro2019
                    ' section.
                    Case ("CDF2019")
                        If File.Exists(connessione & "\Dati2019.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati2019.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' CDF2020 follows CDF2019 with its own year in the checked file name.
                    Case ("CDF2020")
                        If File.Exists(connessione & "\Dati2020.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati2020.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' CDF2021 is the last CDF branch whose folder came from exact-text removal.
                    Case ("CDF2021")
                        If File.Exists(connessione & "\Dati2021.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati2021.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If


                    ' For CDF2022 the folder came from GetDirectoryName, but the file name checked
                    ' here is fixed. A stored path naming another file still leads to a check for
                    ' Dati2022.mdb.
                    Case ("CDF2022")
                        If File.Exists(connessione & "\Dati2022.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\Dati2022.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' TDC2019 checks DatiTDC2019.mdb, the name removed from its stored path in the
                    ' first Select.
                    Case ("TDC2019")
                        If File.Exists(connessione & "\DatiTDC2019.mdb") = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\DatiTDC2019.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    Case ("CU2018")

                        ' CU2018 accepts either an .mdb or an .mdf database. The .mdf test runs
                        ' only when the .mdb file is absent.
                        Dim flag As Boolean = False
                        ' When both files exist, the .mdb result alone decides and the .mdf test
                        ' is skipped. The message mentions both names because either would have
                        ' been accepted.
                        flag = File.Exists(connessione & "\DatiCU2018.mdb")
                        If flag = False Then flag = File.Exists(connessione & "\DatiCU2018.mdf")

                        If flag = False Then
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & connessione & "\DatiCU2018.mdf o DatiCU2018.mdb", MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                    ' These codes share one branch because each derives its expected file name
                    ' from its own stored path rather than from a fixed name.
                    Case ("CU2019"), ("CU2020"), ("CU2021"), ("CU2022"), ("CU2023"), ("CU2024"), ("IMPCORXML")
                        ' The setting is read again here, because the value from the first Select
                        ' has already been reduced to a folder. For example, with
                        ' "C:\CU\DatiCU2022.mdb" stored for CU2022, connessione is "C:\CU" and
                        ' Database becomes "C:\CU\DatiCU2022.mdb".
                        Dim Database As String = connessione & "\" & Path.GetFileName(GetSetting(Programma, "Costanti", "Connessione", ""))
                        If File.Exists(Database) = False Then
                            ' Unlike the fixed-name branches, this message shows the whole path
                            ' built above, so the file name reported comes from the registry.
                            MsgBox("Ripristino non effettuato, impossibile trovare il file " & Database, MsgBoxStyle.Critical, "Controllo:")
                            RipristinaErrore(connessione, pathridotto)
                            Exit Select
                        Else
                            'apro e scompatto il temporaneo
                            If File.Exists(Application.StartupPath & "\Redis\tmp.zip") = True Then
                                bSuccess2 = ZipArchive.OpenZip(Application.StartupPath & "\Redis\tmp.zip")
                                If (bSuccess2 <> True) Then

                                    MsgBox(ZipArchive.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                                rc2 = ZipArchive.Unzip(connessione)

                                If (rc2 = -1) Then
                                    MsgBox(ZipArchive.LastErrorText)
                                    MsgBox("Ripristino temporaneo non effettuato, reinstallare l'aggiornamento", MsgBoxStyle.Critical, "Controllo:")
                                    Exit Sub
                                End If

                            End If
                            ' After this success message, control leaves both Select blocks and
                            ' reaches the cursor reset and End, which close the application.
                            MsgBox("Ripristino terminato correttamente.", MsgBoxStyle.Information, "Controllo:")
                        End If

                End Select
                End If
            End If
            ' The End that follows terminates the whole application on every path that reaches it:
            ' a restore that succeeded, a restore handed to RipristinaErrore, an Unzip failure,
            ' and a cancelled file dialog. Only the Exit Sub paths and the outer Catch return to
            ' the caller with the application still running.
            Cursor.Current = Cursors.Default
            End
        Catch ex As Exception
            ' Any other exception is shown and the method returns without End, so the application
            ' stays open.
            MsgBox(ex.Message, MsgBoxStyle.Information, "Controllo:")
        End Try
    End Sub

End Module
