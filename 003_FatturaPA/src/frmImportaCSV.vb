Partial Public Class frmImportaCSV
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Imports the CSV files of one folder into the temporary database, then calls ImportVero.
    ''' Cessionario.csv is read first because each of its rows gets an NTESTATA, the row counter at
    ''' that point, stored in ListaFT under invoice number plus date. Every other file finds its
    ''' invoice through that key, so a row for an invoice absent from Cessionario.csv can never be
    ''' linked. Cessionario, DatiGenerali, DatiRiepilogo and DatibeniServizi are required. The other
    ''' files are read only when present, in an order where each lookup list is filled before the
    ''' files that read it. An empty CartellaImport means the user picks the source.
    ''' </summary>
    Public Sub ImportaDaCSV(CartellaImport As String)
        ' Shared row counter for every file block. Most blocks reset it to 1 before their loop.
        ' The DatiGenerali block does not reset it, and the Ritenute block resets it on each row.
        ' It is a Long, the same type that ListaFT and ListaLDT values are turned back into with
        ' CLng, so a stored counter survives the round trip through SubItems text unchanged.
        Dim clngNumeroRigo As Long
        ' Text-driver connection for the CSV being read. It is declared before the Try so that the
        ' cleanup after the Catch can still reach it. The Cessionario block uses this first
        ' instance. That block and every later one close the connection and set it to Nothing, so
        ' each following block builds a new Connection before setting its ConnectionString.
        Dim cnnConnessioneText As New ADODB.Connection
        Dim nomefile As String = "INIZIO"
        ' Recordset over the current CSV. Each block opens a new one, read-only with a keyset
        ' cursor, walks it once from the first data record to EOF, and then closes it. Because it
        ' is declared outside the Try, Salta and the final cleanup can close whatever file was
        ' open when the method stopped.
        Dim rstCsv As New ADODB.Recordset
        ' Recordset over the staging table that receives the current file. Each block opens it
        ' with optimistic locking, so rows can be added with AddNew and written one at a time with
        ' Update. A row is stored only by Update, so a jump to a skip label before AddNew leaves
        ' the table untouched for that CSV row.
        Dim rstTemp As New ADODB.Recordset
        ' Connection to the temporary database, built from basModulo.StrConnessioneTMP. One
        ' connection serves the deletes and every staging recordset. It stays open from the
        ' deletes until just before ImportVero, so all blocks write to the same database in
        ' sequence.
        Dim cnnConnessioneTemp As New ADODB.Connection
        Try
            ' Each name is joined to the import folder to test for and copy the file, and the same
            ' name in brackets is the table name in the text-driver SELECT. Renaming a constant
            ' therefore changes both the expected file and the query. Only Cessionario,
            ' DatiGenerali, DatiRiepilogo and DatibeniServizi are checked before reading. Every
            ' other name is looked up with File.Exists in its own block.
            Dim nomeFilecessionario As String = "Cessionario.csv"
            Dim nomeFileDatiGen As String = "DatiGenerali.csv"
            Dim nomeFileCassaP As String = "CassaPrevidenziale.csv"
            Dim nomeFileScontiM As String = "Sconti.csv"
            Dim nomeFileDDT As String = "DDT.csv"
            Dim nomeFileLineaDDT As String = "LineaDDT.csv"
            Dim nomeFileOrdini As String = "Ordini.csv"
            Dim nomeFileContratti As String = "Contratti.csv"
            Dim nomeFileConvenzioni As String = "Convenzioni.csv"
            Dim nomeFileRicezioni As String = "Ricezioni.csv"
            Dim nomeFileFattureCo As String = "Fatturecollegate.csv"
            Dim nomeFileTrasporto As String = "Trasporto.csv"
            Dim nomeFileDatiRiep As String = "DatiRiepilogo.csv"
            Dim nomeFileDatiPag As String = "DatiPagamento.csv"
            Dim nomeFileBeniServizi As String = "DatibeniServizi.csv"
            Dim nomeFileArtF As String = "ArticoliFornitore.csv"
            Dim nomeFileSconMagg As String = "ScontiMaggiorazione.csv"
            Dim nomeFileADG As String = "AltriDatiGestionali.csv"
            Dim nomeFileAllegati As String = "Allegati.csv"
            Dim nomeFileRitenute As String = "Ritenute.csv"
            ' Import folder, with a trailing backslash once it is set. Every branch below either
            ' assigns it (from the picker, an unpacked archive or the caller's argument) or leaves
            ' the method. The later code therefore always works with a path that ends in a
            ' separator.
            Dim CartellaImportazioni As String = ""
            ' Working folder for the text driver. Each CSV is copied here before it is read, and
            ' the schema.ini generated for it is written here too, so the import folder itself
            ' never receives a schema.ini. The folder is created further down if it does not
            ' exist.
            Dim CartellaTemplate As String = Environment.GetFolderPath(Environment.SpecialFolder.Templates) & "\"
            Dim CartellaPrg As String = My.Application.Info.DirectoryPath & "\"
            ' Last folder saved by SaveSetting in an earlier run, read from the per-user VB
            ' settings under the same application, section and key used below. The empty default
            ' means no folder is preselected on a first run.
            Dim strUltimaPathImport As String = GetSetting("FatturaPAUI", "Costanti", "UltimaPath", "")
            ' ListaFT maps an invoice key to its NTESTATA. ListaDdT maps a DDT key to its IDDDT.
            ' ListaLDT maps an invoice key plus a padded goods line number to that line's NRIGO.
            ' The lists are built as the files are read and only grow during one call, so a file
            ' can refer only to keys registered by a block that ran before it.
            Dim ListaFT As New ListView
            Dim ListaDdT As New ListView
            Dim ListaLDT As New ListView
            ' Per-row key parts. Every loop resets them to an empty string before reading a row,
            ' so a NULL column in one row never inherits the value of the row before.
            Dim strNumeroFattura As String = ""
            Dim strDataFattura As String = ""
            Dim strNumeroDDT As String = ""
            Dim strDataDDT As String = ""
            Dim strRigoDDT As String = ""
            Dim lvwItemFT As New ListViewItem
            Dim lvwItemDDT As New ListViewItem
            Dim lvwItemLDT As New ListViewItem
            Dim cnt As Long
            ' Int16 work index. It holds the comma position and decimal count of a unit price,
            ' column positions in the Trasporto and DatiPagamento loops, and the dot position in
            ' attachment names. As an Int16 it can hold values only up to 32767.
            Dim IDX As System.Int16
            ' intestazioneFile is set only in the filling loop, where each index pairs a reference
            ' table with its CSV. For example, index 0 pairs R_Ordini with Ordini.csv and index 4
            ' pairs R_Fatturecollegate with Fatturecollegate.csv.
            Dim nomeTabella As String = ""
            Dim intestazioneFile As String = ""

            ' The log file name is the current time as text, with "/", ".", ":", "\" and spaces
            ' removed, plus ".txt". The result follows the regional date and time format, and any
            ' other separator that format uses stays in the name.
            FatturaPA.basControlli.NfileLOG = Now.ToString
            ' Each call replaces NfileLOG with a new name built from the time the import started.
            ' The value is held in basControlli rather than in this form, so it stays set after
            ' this method returns.
            FatturaPA.basControlli.NfileLOG = Replace(FatturaPA.basControlli.NfileLOG, "/", "")
            FatturaPA.basControlli.NfileLOG = Replace(FatturaPA.basControlli.NfileLOG, ".", "")
            FatturaPA.basControlli.NfileLOG = Replace(FatturaPA.basControlli.NfileLOG, ":", "")
            FatturaPA.basControlli.NfileLOG = Replace(FatturaPA.basControlli.NfileLOG, "\", "")
            FatturaPA.basControlli.NfileLOG = Replace(FatturaPA.basControlli.NfileLOG, " ", "")
            FatturaPA.basControlli.NfileLOG = FatturaPA.basControlli.NfileLOG & ".txt"

            ' ListaFT, ListaDdT and ListaLDT are never displayed; they serve only as lookup tables
            ' from a "§…§" key to SubItems(1). Clear removes the columns just added as well as the
            ' items, and the lookups do not need the columns.
            ListaFT.Columns.Add("DATANUMERO")
            ListaFT.Columns.Add("NTESTATA")
            ListaFT.Clear()

            ListaDdT.Columns.Add("DATANUMERO")
            ListaDdT.Columns.Add("NTESTATA")
            ListaDdT.Clear()

            ListaLDT.Columns.Add("DATANUMERO")
            ListaLDT.Columns.Add("NTESTATA")
            ListaLDT.Clear()

            ' An empty CartellaImport means interactive use. Normally a folder picker opens. Under
            ' TsPlus, a zip file is chosen on the client share and unpacked. A caller that passes
            ' a folder skips both dialogs and the saved-path logic.
            If Len(CartellaImport) = 0 Then
                If FatturaPA.basModulo.TsPlus = False Then

                    ' The picker only chooses a folder. With the new-folder button hidden, the
                    ' user cannot create an empty folder here that would then fail the
                    ' required-file checks.
                    Me.FolderBrowserDialogCSV.Description = "Cartella file da importare"
                    Me.FolderBrowserDialogCSV.ShowNewFolderButton = False
                    ' The last folder used is preselected only while it still exists.
                    If Len(strUltimaPathImport) > 0 Then
                        If IO.Directory.Exists(strUltimaPathImport) = True Then
                            Me.FolderBrowserDialogCSV.SelectedPath = strUltimaPathImport
                        End If
                    End If
                    ' Cancel leaves the method before the path is saved, the form is disabled or
                    ' any table is emptied, so the previous staging data stays as it was.
                    If Me.FolderBrowserDialogCSV.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                        Exit Sub
                    End If
                    ' SelectedPath carries no trailing separator for an ordinary folder, so one
                    ' backslash is added to keep the file-name joins below correct.
                    CartellaImportazioni = Me.FolderBrowserDialogCSV.SelectedPath & "\"
                Else
                    ' Archive branch: the user picks a zip file rather than a folder, and the
                    ' folder returned by the extraction step becomes the import folder.
                    Dim openFile As New OpenFileDialog
                    openFile.Filter = "File zip|*.zip"
                    ' This branch runs only when TsPlus is True, so the initial directory is
                    ' always the client share and the saved path is not used here.
                    If FatturaPA.basModulo.TsPlus = True Then
                        strUltimaPathImport = "\\tsclient\webfile\"
                    End If
                    If Len(strUltimaPathImport) > 0 Then
                        openFile.InitialDirectory = strUltimaPathImport
                    End If
                    ' Any result other than OK, including Cancel, ends the method here with
                    ' nothing changed, as in the folder branch.
                    If openFile.ShowDialog = Windows.Forms.DialogResult.OK Then

                        Dim clsEstraiFile As New quaviRel.clsFIleFattureXml
                        ' The string EstraiFileZIP returns, plus "\", becomes the import folder,
                        ' just as the picked folder does. File names can then be appended
                        ' directly.
                        CartellaImportazioni = clsEstraiFile.EstraiFileZIP(Nothing, openFile.FileName) & "\"
                        clsEstraiFile = Nothing
                    Else
                        Exit Sub
                    End If
                End If
            Else
                ' A caller-supplied folder is not checked here. The required-file tests below
                ' report it if any of the four mandatory files is missing. The saved path is still
                ' updated with it, because SaveSetting runs for every folder that reaches the next
                ' test.
                CartellaImportazioni = CartellaImport & "\"
            End If

            If CartellaImportazioni <> "" Then
                ' The path is saved before the required files are checked, so the next run starts
                ' from it even if this one stops at the checks.
                SaveSetting("FatturaPAUI", "Costanti", "UltimaPath", CartellaImportazioni)
                ' Each missing required file stops the method before any table is emptied or the
                ' form is disabled.
                If IO.File.Exists(CartellaImportazioni & nomeFilecessionario) = False Then
                    MsgBox("Nella cartella selezionata non è presente il file " & nomeFilecessionario & ".")
                    Exit Sub
                End If
                If IO.File.Exists(CartellaImportazioni & nomeFileDatiGen) = False Then
                    MsgBox("Nella cartella selezionata non è presente il file " & nomeFileDatiGen & ".")
                    Exit Sub
                End If
                If IO.File.Exists(CartellaImportazioni & nomeFileDatiRiep) = False Then
                    MsgBox("Nella cartella selezionata non è presente il file " & nomeFileDatiRiep & ".")
                    Exit Sub
                End If
                If IO.File.Exists(CartellaImportazioni & nomeFileBeniServizi) = False Then
                    MsgBox("Nella cartella selezionata non è presente il file " & nomeFileBeniServizi & ".")
                    Exit Sub
                End If
                ' The form stays disabled until the Salta block or the final lines of the method
                ' re-enable it. Both run on every exit after this point.
                Me.Enabled = False
                Me.UseWaitCursor = True
                Me.PBar.Visible = True
                ' The Templates folder, where the files are read through the text driver, may not exist yet.
                IO.Directory.CreateDirectory(CartellaTemplate)

                ' All staging tables are emptied before any file is read, including tables whose
                ' optional CSV is absent. No row from an earlier import remains beside the new
                ' ones.
                cnnConnessioneTemp.ConnectionString = FatturaPA.basModulo.StrConnessioneTMP
                cnnConnessioneTemp.Open()

                'Svuoto le tabelle
                cnnConnessioneTemp.Execute("DELETE * FROM T_CESSIONARIO")
                cnnConnessioneTemp.Execute("DELETE * FROM T_DATIGENERALI")
                cnnConnessioneTemp.Execute("DELETE * FROM R_DATIRIEPILOGO")
                cnnConnessioneTemp.Execute("DELETE * FROM R_DatiBeniServizi")
                cnnConnessioneTemp.Execute("DELETE * FROM R_Cassa_previdenziale")
                cnnConnessioneTemp.Execute("DELETE * FROM R_Sconti")
                cnnConnessioneTemp.Execute("DELETE * FROM R_DDT")
                cnnConnessioneTemp.Execute("DELETE * FROM R_LineaDDT")
                cnnConnessioneTemp.Execute("DELETE * FROM ALLEGATIDOC")
                cnnConnessioneTemp.Execute("DELETE * FROM R_DatiRitenuta")
                ' The five reference tables share one layout. The same index order is used here
                ' and in the loop that fills them.
                For cnt = 0 To 4
                    Select Case cnt
                        Case 0
                            nomeTabella = "R_Ordini"
                        Case 1
                            nomeTabella = "R_Contratti"
                        Case 2
                            nomeTabella = "R_Convenzioni"
                        Case 3
                            nomeTabella = "R_Ricezioni"
                        Case 4
                            nomeTabella = "R_Fatturecollegate"
                    End Select
                    cnnConnessioneTemp.Execute("DELETE * FROM " & nomeTabella)
                Next
                cnnConnessioneTemp.Execute("DELETE * FROM T_TRASPORTO")
                cnnConnessioneTemp.Execute("DELETE * FROM T_DATIPAGAMENTO")
                cnnConnessioneTemp.Execute("DELETE * FROM R_ARTICOLIFORNITORE")
                cnnConnessioneTemp.Execute("DELETE * FROM R_ScontiMaggiorazione")
                cnnConnessioneTemp.Execute("DELETE * FROM R_AltriDatiGestionali")

                cnnConnessioneTemp.Close()
                cnnConnessioneTemp.Open()

                ' The four required files were checked above, so this test and those for
                ' DatiGenerali, DatiRiepilogo and DatibeniServizi pass unless a file is removed in
                ' between. The remaining blocks are optional.
                If IO.File.Exists(CartellaImportazioni & nomeFilecessionario) = True Then

                    ' The Jet text driver reads column definitions from a schema.ini in the folder
                    ' used as Data Source, the Templates folder. The schema.ini left by the
                    ' previous file is therefore removed before CreateSchemaFile is called for
                    ' this one. Each block repeats the same sequence: delete schema.ini, call
                    ' CreateSchemaFile, replace the copy of the CSV, then open a new text
                    ' connection.
                    If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                        Kill(CartellaTemplate & "schema.ini")
                    End If

                    ' The 34 passed here equals the number of CSV columns this block reads, fields
                    ' 0 to 33. Each later block passes its own value in the same position.
                    basConversioni.CreateSchemaFile(CartellaTemplate, nomeFilecessionario, 34)

                    ' IO.File.Copy without the overwrite flag throws when the target exists. An
                    ' older copy with the same name is therefore deleted first.
                    If IO.File.Exists(CartellaTemplate & nomeFilecessionario) = True Then
                        Kill(CartellaTemplate & nomeFilecessionario)
                    End If
                    IO.File.Copy(CartellaImportazioni & nomeFilecessionario, CartellaTemplate & nomeFilecessionario)

                    ' Every block assigns nomefile after its schema and copy steps. An error
                    ' raised by Kill, CreateSchemaFile or File.Copy is therefore logged with the
                    ' name held before: "INIZIO" here, or the previous file's name in later
                    ' blocks.
                    nomefile = nomeFilecessionario
                    ' Data Source is a folder, and each CSV in it is opened as a table named after
                    ' its file. That is why the SELECT uses the bracketed file name.
                    cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                    cnnConnessioneText.Open()

                    rstCsv = New ADODB.Recordset
                    rstCsv.Open("Select * FROM [" & nomeFilecessionario & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If rstCsv.EOF = False Then
                        ' With the checkbox ticked, the first record the driver returns is skipped
                        ' as a column header line. The EOF test keeps MoveNext from failing on an
                        ' empty file.
                        If chkIntestazioni.Checked = True Then
                            rstCsv.MoveNext()
                        End If
                    End If

                    ' clngNumeroRigo counts data rows from 1. In this file it becomes NTESTATA. In
                    ' most later files it becomes NRIGO and the row number shown in messages.
                    clngNumeroRigo = 1
                    Try
                        ' A keyset cursor supports RecordCount. The extra 10 leaves room for the
                        ' row counter, which starts at 1 and can be set on the bar after being
                        ' incremented. Any failure while sizing or moving the bar is ignored, so
                        ' progress display never stops the import.
                        Me.PBar.Maximum = rstCsv.RecordCount + 10
                    Catch ex As Exception

                    End Try

                    rstTemp = New ADODB.Recordset
                    ' Opening the emptied table with an optimistic keyset cursor gives an
                    ' updatable recordset with no rows, which only ever receives AddNew and Update
                    ' in this loop. Every block opens its staging table the same way.
                    rstTemp.Open("Select * FROM T_CESSIONARIO", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                    ' The loop runs until EOF. An empty file, or one holding only the skipped
                    ' header record, adds no customers. In that case the first row of
                    ' DatiGenerali, DatiRiepilogo or DatibeniServizi finds no invoice in ListaFT
                    ' and ends the import.
                    Do While rstCsv.EOF = False

                        rstTemp.AddNew()

                        ' The key is read by position: column 0 is the invoice number and column 1
                        ' its date, whatever the header calls them. Assigning Value to a String
                        ' converts whatever type the text driver gave the column, so the same
                        ' invoice must produce the same text in every file for the keys to meet.
                        strNumeroFattura = ""
                        strDataFattura = ""
                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            strNumeroFattura = rstCsv.Fields(0).Value
                        End If
                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            strDataFattura = rstCsv.Fields(1).Value
                        End If
                        ' Here number and date are both required. The other files only test that
                        ' they are not both empty, and leave a half key to fail the ListaFT
                        ' lookup.
                        If Len(strNumeroFattura) > 0 And Len(strDataFattura) > 0 Then
                            ' ListView.FindItemWithText returns the first item whose text begins
                            ' with the search string, ignoring case, not only an exact match. The
                            ' key is therefore wrapped in "§" on both sides: the closing "§" stops
                            ' invoice "1" from finding the item stored for invoice "12". Every
                            ' lookup in ListaFT, ListaDdT and ListaLDT builds its key the same
                            ' way, and any new lookup must do so too.
                            lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")
                            If lvwItemFT Is Nothing Then
                                lvwItemFT = New ListViewItem
                                lvwItemFT.Text = "§" & strNumeroFattura & strDataFattura & "§"
                                ' SubItems(1) holds the counter value that becomes this row's
                                ' NTESTATA. When a number and date repeat on a later row, ListaFT
                                ' keeps the first NTESTATA. The later row still gets its own
                                ' T_CESSIONARIO record with a new NTESTATA, which no other file
                                ' points to.
                                lvwItemFT.SubItems.Add(clngNumeroRigo)
                                ListaFT.Items.Add(lvwItemFT)
                            End If
                        Else
                            ' A row without its key ends the whole import through Salta.
                            ' ImportVero is not run and the completion message is not shown.
                            MsgBox("Non sono stati indicati la data e il numero fattura nel file " & nomeFilecessionario & " riga " & clngNumeroRigo & ". L'importazione non è andata a buon fine.", MsgBoxStyle.Critical, "Controllo:")
                            GoTo Salta
                        End If

                        ' NTESTATA is the value every other table copies from ListaFT to link its
                        ' rows to this customer record.
                        rstTemp.Fields("NTESTATA").Value = clngNumeroRigo
                        ' Every staged customer row gets the company code active in basModulo at
                        ' import time, send number 0 and INVIATO False. None of these three values
                        ' comes from the CSV.
                        rstTemp.Fields("CODICEAZ").Value = FatturaPA.basModulo.CodAnaAzienda
                        rstTemp.Fields("PROGRESSIVOINVIO").Value = 0
                        rstTemp.Fields("INVIATO").Value = False
                        ' Every text column is first set to "", so a field that the CSV leaves
                        ' NULL is stored as an empty string rather than NULL. The same pattern is
                        ' used in every block.
                        rstTemp.Fields("TITOLO").Value = ""
                        rstTemp.Fields("RAGIONESOCIALE").Value = ""
                        rstTemp.Fields("NOME").Value = ""
                        rstTemp.Fields("COGNOME").Value = ""
                        rstTemp.Fields("PARTITAIVA").Value = ""
                        rstTemp.Fields("CODICEFISCALE").Value = ""
                        rstTemp.Fields("CODEORI").Value = ""
                        rstTemp.Fields("INDIRIZZO").Value = ""
                        rstTemp.Fields("NUMEROCIVICO").Value = ""
                        rstTemp.Fields("COMUNE").Value = ""
                        rstTemp.Fields("CAP").Value = ""
                        rstTemp.Fields("PROVINCIA").Value = ""
                        rstTemp.Fields("NAZIONE").Value = ""

                        rstTemp.Fields("TITOLOSE").Value = ""
                        rstTemp.Fields("RAGIONESOCIALESE").Value = ""
                        rstTemp.Fields("NOMESE").Value = ""
                        rstTemp.Fields("COGNOMESE").Value = ""
                        rstTemp.Fields("PARTITAIVASE").Value = ""
                        rstTemp.Fields("CODICEFISCALESE").Value = ""
                        rstTemp.Fields("NAZIONESE").Value = ""
                        rstTemp.Fields("CODEORISE").Value = ""
                        rstTemp.Fields("CODICEDESTINATARIOPA").Value = ""
                        rstTemp.Fields("tiposogg").Value = ""
                        rstTemp.Fields("PEC").Value = ""
                        rstTemp.Fields("INDIRIZZOSTABILE").Value = ""
                        rstTemp.Fields("NUMEROCIVICOSTABILE").Value = ""
                        rstTemp.Fields("CAPSTABILE").Value = ""
                        rstTemp.Fields("COMUNESTABILE").Value = ""
                        rstTemp.Fields("PROVINCIASTABILE").Value = ""
                        rstTemp.Fields("NAZIONESTABILE").Value = ""
                        rstTemp.Fields("NAZIONERF").Value = ""
                        rstTemp.Fields("PARTITAIVARF").Value = ""
                        rstTemp.Fields("RAGIONESOCIALERF").Value = ""
                        rstTemp.Fields("NOMERF").Value = ""

                        rstTemp.Fields("COGNOMERF").Value = ""

                        ' Columns 2 to 13 fill the main party's fields, 14 to 21 the fields ending
                        ' in SE, 22 goes to tiposogg, 23 to 28 the fields ending in STABILE, and
                        ' 29 to 33 the fields ending in RF. TITOLO, NOME and COGNOME of the main
                        ' party have no column and are stored as empty strings.
                        If IsDBNull(rstCsv.Fields(2).Value) = False Then
                            ' Mid(value, 1, DefinedSize) cuts text to the column width before it
                            ' is stored. For example, a 70-character name in a 60-character column
                            ' keeps its first 60. All text copies below follow this rule.
                            rstTemp.Fields("RAGIONESOCIALE").Value = Mid(rstCsv.Fields(2).Value, 1, rstTemp.Fields("RAGIONESOCIALE").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(3).Value) = False Then
                            rstTemp.Fields("PARTITAIVA").Value = Mid(rstCsv.Fields(3).Value, 1, rstTemp.Fields("PARTITAIVA").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(4).Value) = False Then
                            rstTemp.Fields("CODICEFISCALE").Value = Mid(rstCsv.Fields(4).Value, 1, rstTemp.Fields("CODICEFISCALE").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(5).Value) = False Then
                            rstTemp.Fields("INDIRIZZO").Value = Mid(rstCsv.Fields(5).Value, 1, rstTemp.Fields("INDIRIZZO").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(6).Value) = False Then
                            rstTemp.Fields("NUMEROCIVICO").Value = Mid(rstCsv.Fields(6).Value, 1, rstTemp.Fields("NUMEROCIVICO").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(7).Value) = False Then
                            rstTemp.Fields("COMUNE").Value = Mid(rstCsv.Fields(7).Value, 1, rstTemp.Fields("COMUNE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(8).Value) = False Then
                            rstTemp.Fields("CAP").Value = Mid(rstCsv.Fields(8).Value, 1, rstTemp.Fields("CAP").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(9).Value) = False Then
                            rstTemp.Fields("PROVINCIA").Value = Mid(rstCsv.Fields(9).Value, 1, rstTemp.Fields("PROVINCIA").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(10).Value) = False Then
                            rstTemp.Fields("NAZIONE").Value = Mid(rstCsv.Fields(10).Value, 1, rstTemp.Fields("NAZIONE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(11).Value) = False Then
                            rstTemp.Fields("CODICEDESTINATARIOPA").Value = Mid(rstCsv.Fields(11).Value, 1, rstTemp.Fields("CODICEDESTINATARIOPA").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(12).Value) = False Then
                            rstTemp.Fields("PEC").Value = Mid(rstCsv.Fields(12).Value, 1, rstTemp.Fields("PEC").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(13).Value) = False Then
                            rstTemp.Fields("CODEORI").Value = Mid(rstCsv.Fields(13).Value, 1, rstTemp.Fields("CODEORI").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(14).Value) = False Then
                            rstTemp.Fields("TITOLOSE").Value = Mid(rstCsv.Fields(14).Value, 1, rstTemp.Fields("TITOLOSE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(15).Value) = False Then
                            rstTemp.Fields("RAGIONESOCIALESE").Value = Mid(rstCsv.Fields(15).Value, 1, rstTemp.Fields("RAGIONESOCIALESE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(16).Value) = False Then
                            rstTemp.Fields("NOMESE").Value = Mid(rstCsv.Fields(16).Value, 1, rstTemp.Fields("NOMESE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(17).Value) = False Then
                            rstTemp.Fields("COGNOMESE").Value = Mid(rstCsv.Fields(17).Value, 1, rstTemp.Fields("COGNOMESE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(18).Value) = False Then
                            rstTemp.Fields("PARTITAIVASE").Value = Mid(rstCsv.Fields(18).Value, 1, rstTemp.Fields("PARTITAIVASE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(19).Value) = False Then
                            rstTemp.Fields("CODICEFISCALESE").Value = Mid(rstCsv.Fields(19).Value, 1, rstTemp.Fields("CODICEFISCALESE").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(20).Value) = False Then
                            rstTemp.Fields("NAZIONESE").Value = Mid(rstCsv.Fields(20).Value, 1, rstTemp.Fields("NAZIONESE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(21).Value) = False Then
                            rstTemp.Fields("CODEORISE").Value = Mid(rstCsv.Fields(21).Value, 1, rstTemp.Fields("CODEORISE").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(22).Value) = False Then
                            rstTemp.Fields("tiposogg").Value = Mid(rstCsv.Fields(22).Value, 1, rstTemp.Fields("tiposogg").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(23).Value) = False Then
                            rstTemp.Fields("INDIRIZZOSTABILE").Value = Mid(rstCsv.Fields(23).Value, 1, rstTemp.Fields("INDIRIZZOSTABILE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(24).Value) = False Then
                            rstTemp.Fields("NUMEROCIVICOSTABILE").Value = Mid(rstCsv.Fields(24).Value, 1, rstTemp.Fields("NUMEROCIVICOSTABILE").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(25).Value) = False Then
                            rstTemp.Fields("CAPSTABILE").Value = Mid(rstCsv.Fields(25).Value, 1, rstTemp.Fields("CAPSTABILE").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(26).Value) = False Then
                            rstTemp.Fields("COMUNESTABILE").Value = Mid(rstCsv.Fields(26).Value, 1, rstTemp.Fields("COMUNESTABILE").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(27).Value) = False Then
                            rstTemp.Fields("PROVINCIASTABILE").Value = Mid(rstCsv.Fields(27).Value, 1, rstTemp.Fields("PROVINCIASTABILE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(28).Value) = False Then
                            rstTemp.Fields("NAZIONESTABILE").Value = Mid(rstCsv.Fields(28).Value, 1, rstTemp.Fields("NAZIONESTABILE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(29).Value) = False Then
                            rstTemp.Fields("NAZIONERF").Value = Mid(rstCsv.Fields(29).Value, 1, rstTemp.Fields("NAZIONERF").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(30).Value) = False Then
                            rstTemp.Fields("PARTITAIVARF").Value = Mid(rstCsv.Fields(30).Value, 1, rstTemp.Fields("PARTITAIVARF").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(31).Value) = False Then
                            rstTemp.Fields("RAGIONESOCIALERF").Value = Mid(rstCsv.Fields(31).Value, 1, rstTemp.Fields("RAGIONESOCIALERF").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(32).Value) = False Then
                            rstTemp.Fields("NOMERF").Value = Mid(rstCsv.Fields(32).Value, 1, rstTemp.Fields("NOMERF").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(33).Value) = False Then
                            rstTemp.Fields("COGNOMERF").Value = Mid(rstCsv.Fields(33).Value, 1, rstTemp.Fields("COGNOMERF").DefinedSize)
                        End If

                        ' Update writes the row at once. Afterwards the recordset stays on the
                        ' stored row. This is what lets later blocks read back values the table
                        ' holds, such as NRIGO in DatiBeniServizi and IDDDT in DDT.
                        rstTemp.Update()
                        ' The counter advances only after a stored row, and rows without a key
                        ' abort. NTESTATA is therefore contiguous: the first data row gets 1, the
                        ' second 2, and so on.
                        clngNumeroRigo = clngNumeroRigo + 1
                        Try
                            Me.PBar.Value = clngNumeroRigo
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                        rstCsv.MoveNext()
                    Loop

                    rstCsv.Close()
                    rstCsv = Nothing

                    cnnConnessioneText.Close()
                    ' From here on cnnConnessioneText is Nothing until the next block creates a
                    ' new Connection. Any block that reuses it must start with New
                    ' ADODB.Connection, as the following ones do.
                    cnnConnessioneText = Nothing

                    rstTemp.Close()
                    rstTemp = Nothing

                    Try
                        ' The bar is reset after the file so that the next file's progress starts
                        ' from the minimum. Errors are swallowed here, as in the other progress
                        ' updates.
                        Me.PBar.Value = Me.PBar.Minimum
                        Me.PBar.Refresh()
                    Catch ex As Exception

                    End Try
                End If

                ' DatiGenerali rows are linked to customers only through ListaFT, which the
                ' Cessionario block has just filled. This block adds no keys of its own.
                If IO.File.Exists(CartellaImportazioni & nomeFileDatiGen) = True Then

                    If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                        Kill(CartellaTemplate & "schema.ini")
                    End If

                    ' 25 equals the number of columns read below, fields 0 to 24.
                    basConversioni.CreateSchemaFile(CartellaTemplate, nomeFileDatiGen, 25)

                    If IO.File.Exists(CartellaTemplate & nomeFileDatiGen) = True Then
                        Kill(CartellaTemplate & nomeFileDatiGen)
                    End If
                    IO.File.Copy(CartellaImportazioni & nomeFileDatiGen, CartellaTemplate & nomeFileDatiGen)

                    cnnConnessioneText = New ADODB.Connection
                    cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                    cnnConnessioneText.Open()
                    nomefile = nomeFileDatiGen

                    rstCsv = New ADODB.Recordset
                    rstCsv.Open("SELECT * FROM [" & nomeFileDatiGen & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If rstCsv.EOF = False Then
                        If chkIntestazioni.Checked = True Then
                            rstCsv.MoveNext()
                        End If
                    End If

                    rstTemp = New ADODB.Recordset
                    rstTemp.Open("SELECT * FROM T_DATIGENERALI", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                    Try
                        Me.PBar.Maximum = rstCsv.RecordCount + 10
                    Catch ex As Exception

                    End Try

                    Do While rstCsv.EOF = False
                        strNumeroFattura = ""
                        strDataFattura = ""
                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            strNumeroFattura = rstCsv.Fields(0).Value
                        End If
                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            strDataFattura = rstCsv.Fields(1).Value
                        End If
                        ' A row with both number and date empty gets this message. A row with only
                        ' one of them fails the ListaFT lookup below and stops the import with the
                        ' other message.
                        If Len(strNumeroFattura) = 0 And Len(strDataFattura) = 0 Then
                            MsgBox("Non sono stati indicati la data e il numero fattura  riga " & clngNumeroRigo & ". L'importazione non è andata a buon fine." & clngNumeroRigo, MsgBoxStyle.Critical, "Controllo:")
                            GoTo Salta
                        End If
                        lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")
                        If lvwItemFT Is Nothing = False Then
                            rstTemp.AddNew()
                            ' NTESTATA is first set to 0 and then to the value kept in ListaFT.
                            ' That text was produced from the Long counter, so CLng restores the
                            ' same number, for example "3" back to 3. Every later block links its
                            ' rows the same way.
                            rstTemp.Fields("NTESTATA").Value = 0
                            ' A header row is stored only when its invoice is in ListaFT. An
                            ' unmatched invoice ends the whole import.
                            rstTemp.Fields("NTESTATA").Value = CLng(lvwItemFT.SubItems(1).Text)
                        Else
                            MsgBox("Non è stato trovato nessun rigo nel file " & nomeFileDatiGen & ", per la fattura " & strNumeroFattura & " " & strDataFattura & " riga " & clngNumeroRigo & ". L'importazione non è andata a buon fine.", MsgBoxStyle.Critical, "Controllo:")
                            GoTo Salta
                        End If

                        ' TIPOAV, CODICEAZ and PROGRESSIVOINVIO get fixed values on every header
                        ' row, and the CSV cannot change them.
                        rstTemp.Fields("TIPOAV").Value = "V"
                        rstTemp.Fields("CODICEAZ").Value = FatturaPA.basModulo.CodAnaAzienda
                        rstTemp.Fields("PROGRESSIVOINVIO").Value = 0
                        rstTemp.Fields("TIPODOC").Value = ""
                        rstTemp.Fields("IMPORTOBOLLO").Value = ""
                        rstTemp.Fields("DIVISA").Value = ""
                        rstTemp.Fields("DATA").Value = ""
                        rstTemp.Fields("NUMERO").Value = ""
                        rstTemp.Fields("TIPORITENUTA").Value = ""
                        rstTemp.Fields("IMPORTORITENUTA").Value = ""
                        rstTemp.Fields("ALIQUOTARITENUTA").Value = ""
                        rstTemp.Fields("CAUSALEPAGAMENTO").Value = ""
                        rstTemp.Fields("NUMEROBOLLO").Value = ""
                        rstTemp.Fields("IMPORTOTOTALEDOCUMENTO").Value = ""
                        rstTemp.Fields("ARROTONDAMENTO").Value = ""
                        rstTemp.Fields("CAUSALE").Value = ""
                        rstTemp.Fields("ART73").Value = ""

                        rstTemp.Fields("NUMEROFATTURAPRINCIPALE").Value = ""
                        rstTemp.Fields("DATAFATTURAPRINCIPALE").Value = ""
                        rstTemp.Fields("NORMADIRIFERIMENTO").Value = ""
                        rstTemp.Fields("RIFERIMENTOFASE1").Value = ""
                        rstTemp.Fields("RIFERIMENTOFASE2").Value = ""
                        rstTemp.Fields("RIFERIMENTOFASE3").Value = ""
                        rstTemp.Fields("RIFERIMENTOFASE4").Value = ""
                        rstTemp.Fields("RIFERIMENTOFASE5").Value = ""
                        rstTemp.Fields("RIFERIMENTOFASE6").Value = ""
                        rstTemp.Fields("VEICOLODATA").Value = ""
                        rstTemp.Fields("VEICOLOTOTALEPERCORSO").Value = ""

                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            rstTemp.Fields("DATA").Value = Mid(rstCsv.Fields(0).Value, 1, rstTemp.Fields("DATA").DefinedSize)
                        End If
                        ' DATAREALE falls back to the current time when DATA is empty or not a
                        ' date; otherwise it holds the parsed DATA. IsDate and CDate follow the
                        ' regional date settings. DATARICEZIONE then copies whichever value
                        ' resulted.
                        rstTemp.Fields("DATAREALE").Value = Now
                        If Len(rstTemp.Fields("DATA").Value) > 0 Then
                            If IsDate(rstTemp.Fields("DATA").Value) = True Then
                                rstTemp.Fields("DATAREALE").Value = CDate(rstTemp.Fields("DATA").Value)
                            End If
                        End If

                        rstTemp.Fields("DATARICEZIONE").Value = rstTemp.Fields("DATAREALE").Value

                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            rstTemp.Fields("NUMERO").Value = Mid(rstCsv.Fields(1).Value, 1, rstTemp.Fields("NUMERO").DefinedSize)
                        End If
                        ' Columns 2 to 24 follow in a fixed order, from TIPODOC to
                        ' VEICOLOTOTALEPERCORSO, each read by index. Adding or removing a column
                        ' in the CSV shifts every field after it, so the file layout and this list
                        ' must change together.
                        If IsDBNull(rstCsv.Fields(2).Value) = False Then
                            rstTemp.Fields("TIPODOC").Value = Mid(rstCsv.Fields(2).Value, 1, rstTemp.Fields("TIPODOC").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(3).Value) = False Then
                            rstTemp.Fields("DIVISA").Value = Mid(rstCsv.Fields(3).Value, 1, rstTemp.Fields("DIVISA").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(4).Value) = False Then
                            rstTemp.Fields("TIPORITENUTA").Value = Mid(rstCsv.Fields(4).Value, 1, rstTemp.Fields("TIPORITENUTA").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(5).Value) = False Then
                            rstTemp.Fields("IMPORTORITENUTA").Value = Mid(rstCsv.Fields(5).Value, 1, rstTemp.Fields("IMPORTORITENUTA").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(6).Value) = False Then
                            rstTemp.Fields("ALIQUOTARITENUTA").Value = Mid(rstCsv.Fields(6).Value, 1, rstTemp.Fields("ALIQUOTARITENUTA").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(7).Value) = False Then
                            rstTemp.Fields("CAUSALEPAGAMENTO").Value = Mid(rstCsv.Fields(7).Value, 1, rstTemp.Fields("CAUSALEPAGAMENTO").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(8).Value) = False Then
                            rstTemp.Fields("NUMEROBOLLO").Value = Mid(rstCsv.Fields(8).Value, 1, rstTemp.Fields("NUMEROBOLLO").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(9).Value) = False Then
                            ' Amounts and rates in this block are stored as the truncated text
                            ' read, with no FormatNumber step. Only the VAT rates of the summary,
                            ' goods-line and fund files, and the goods-line prices, are
                            ' reformatted.
                            rstTemp.Fields("IMPORTOBOLLO").Value = Mid(rstCsv.Fields(9).Value, 1, rstTemp.Fields("IMPORTOBOLLO").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(10).Value) = False Then
                            rstTemp.Fields("IMPORTOTOTALEDOCUMENTO").Value = Mid(rstCsv.Fields(10).Value, 1, rstTemp.Fields("IMPORTOTOTALEDOCUMENTO").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(11).Value) = False Then
                            rstTemp.Fields("ARROTONDAMENTO").Value = Mid(rstCsv.Fields(11).Value, 1, rstTemp.Fields("ARROTONDAMENTO").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(12).Value) = False Then
                            rstTemp.Fields("CAUSALE").Value = Mid(rstCsv.Fields(12).Value, 1, rstTemp.Fields("CAUSALE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(13).Value) = False Then
                            rstTemp.Fields("ART73").Value = Mid(rstCsv.Fields(13).Value, 1, rstTemp.Fields("ART73").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(14).Value) = False Then
                            rstTemp.Fields("NUMEROFATTURAPRINCIPALE").Value = Mid(rstCsv.Fields(14).Value, 1, rstTemp.Fields("NUMEROFATTURAPRINCIPALE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(15).Value) = False Then
                            rstTemp.Fields("DATAFATTURAPRINCIPALE").Value = Mid(rstCsv.Fields(15).Value, 1, rstTemp.Fields("DATAFATTURAPRINCIPALE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(16).Value) = False Then
                            rstTemp.Fields("NORMADIRIFERIMENTO").Value = Mid(rstCsv.Fields(16).Value, 1, rstTemp.Fields("NORMADIRIFERIMENTO").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(17).Value) = False Then
                            rstTemp.Fields("RIFERIMENTOFASE1").Value = Mid(rstCsv.Fields(17).Value, 1, rstTemp.Fields("RIFERIMENTOFASE1").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(18).Value) = False Then
                            rstTemp.Fields("RIFERIMENTOFASE2").Value = Mid(rstCsv.Fields(18).Value, 1, rstTemp.Fields("RIFERIMENTOFASE2").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(19).Value) = False Then
                            rstTemp.Fields("RIFERIMENTOFASE3").Value = Mid(rstCsv.Fields(19).Value, 1, rstTemp.Fields("RIFERIMENTOFASE3").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(20).Value) = False Then
                            rstTemp.Fields("RIFERIMENTOFASE4").Value = Mid(rstCsv.Fields(20).Value, 1, rstTemp.Fields("RIFERIMENTOFASE4").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(21).Value) = False Then
                            rstTemp.Fields("RIFERIMENTOFASE5").Value = Mid(rstCsv.Fields(21).Value, 1, rstTemp.Fields("RIFERIMENTOFASE5").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(22).Value) = False Then
                            rstTemp.Fields("RIFERIMENTOFASE6").Value = Mid(rstCsv.Fields(22).Value, 1, rstTemp.Fields("RIFERIMENTOFASE6").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(23).Value) = False Then
                            rstTemp.Fields("VEICOLODATA").Value = Mid(rstCsv.Fields(23).Value, 1, rstTemp.Fields("VEICOLODATA").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(24).Value) = False Then
                            rstTemp.Fields("VEICOLOTOTALEPERCORSO").Value = Mid(rstCsv.Fields(24).Value, 1, rstTemp.Fields("VEICOLOTOTALEPERCORSO").DefinedSize)
                        End If

                        rstTemp.Update()
                        Try
                            ' clngNumeroRigo is neither reset nor incremented in this loop. It
                            ' keeps the value left by the Cessionario loop, so the bar and the row
                            ' number in messages do not move while this file is read.
                            Me.PBar.Value = clngNumeroRigo
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                        rstCsv.MoveNext()
                    Loop

                    rstCsv.Close()
                    rstCsv = Nothing

                    cnnConnessioneText.Close()
                    cnnConnessioneText = Nothing

                    rstTemp.Close()
                    rstTemp = Nothing

                    Try
                        Me.PBar.Value = Me.PBar.Minimum
                        Me.PBar.Refresh()
                    Catch ex As Exception

                    End Try

                End If


                ' Summary rows follow the DatiGenerali rules: a row with neither number nor date,
                ' or with an invoice missing from ListaFT, ends the whole import.
                If IO.File.Exists(CartellaImportazioni & nomeFileDatiRiep) = True Then

                    If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                        Kill(CartellaTemplate & "schema.ini")
                    End If
                    ' 10 equals the number of columns read below, fields 0 to 9.
                    basConversioni.CreateSchemaFile(CartellaTemplate, nomeFileDatiRiep, 10)

                    If IO.File.Exists(CartellaTemplate & nomeFileDatiRiep) = True Then
                        Kill(CartellaTemplate & nomeFileDatiRiep)
                    End If
                    IO.File.Copy(CartellaImportazioni & nomeFileDatiRiep, CartellaTemplate & nomeFileDatiRiep)

                    cnnConnessioneText = New ADODB.Connection
                    cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                    cnnConnessioneText.Open()
                    nomefile = nomeFileDatiRiep
                    rstCsv = New ADODB.Recordset
                    rstCsv.Open("SELECT * FROM [" & nomeFileDatiRiep & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If rstCsv.EOF = False Then
                        If chkIntestazioni.Checked = True Then
                            rstCsv.MoveNext()
                        End If
                    End If

                    rstTemp = New ADODB.Recordset
                    rstTemp.Open("SELECT * FROM R_DATIRIEPILOGO", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                    Try
                        Me.PBar.Maximum = rstCsv.RecordCount + 10
                    Catch ex As Exception

                    End Try
                    ' NRIGO counts every row of this file from 1, across all invoices. It is
                    ' unique within the file, not restarted per invoice.
                    clngNumeroRigo = 1
                    Do While rstCsv.EOF = False
                        strNumeroFattura = ""
                        strDataFattura = ""
                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            strNumeroFattura = rstCsv.Fields(0).Value
                        End If

                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            strDataFattura = rstCsv.Fields(1).Value
                        End If

                        If Len(strNumeroFattura) = 0 And Len(strDataFattura) = 0 Then
                            MsgBox("Non sono stati indicati la data e il numero fattura nel file " & nomeFileDatiRiep & " riga " & clngNumeroRigo & ". L'importazione non è andata a buon fine.", MsgBoxStyle.Critical, "Controllo:")
                            GoTo Salta
                        End If
                        lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")
                        If lvwItemFT Is Nothing = False Then
                            rstTemp.AddNew()
                            rstTemp.Fields("NTESTATA").Value = 0
                            rstTemp.Fields("NTESTATA").Value = CLng(lvwItemFT.SubItems(1).Text)
                        Else
                            MsgBox("Non è stato trovato nessun rigo nel file " & nomeFileDatiRiep & ", per la fattura " & strNumeroFattura & " " & strDataFattura & " riga " & clngNumeroRigo & ". L'importazione non è andata a buon fine.", MsgBoxStyle.Critical, "Controllo:")
                            GoTo Salta
                        End If
                        rstTemp.Fields("CODICEAZ").Value = FatturaPA.basModulo.CodAnaAzienda
                        ' NRIGO takes the file-wide counter. If the first invoice has two summary
                        ' rows, the first summary row of the second invoice gets 3.
                        rstTemp.Fields("NRIGO").Value = clngNumeroRigo
                        rstTemp.Fields("ALIQUOTAIVA").Value = ""
                        rstTemp.Fields("NATURA").Value = ""
                        ' Spese accessorie and arrotondamento default to "0" instead of "" when
                        ' the CSV leaves them empty.
                        rstTemp.Fields("SPESEACCESSORIE").Value = "0"
                        rstTemp.Fields("ARROTONDAMENTO").Value = "0"
                        rstTemp.Fields("IMPONIBILEIMPORTO").Value = ""
                        rstTemp.Fields("IMPOSTA").Value = ""
                        rstTemp.Fields("ESIGIBILITAIVA").Value = ""
                        rstTemp.Fields("RIFERIMENTONORMATIVO").Value = ""

                        If IsDBNull(rstCsv.Fields(2).Value) = False Then
                            ' Column 2 holds the VAT rate, column 3 NATURA, 4 SPESEACCESSORIE, 5
                            ' ARROTONDAMENTO, 6 IMPONIBILEIMPORTO, 7 IMPOSTA, 8 ESIGIBILITAIVA and
                            ' 9 RIFERIMENTONORMATIVO.
                            rstTemp.Fields("ALIQUOTAIVA").Value = Mid(rstCsv.Fields(2).Value, 1, rstTemp.Fields("ALIQUOTAIVA").DefinedSize)
                        End If
                        ' A numeric VAT rate is rewritten with two decimals by FormatNumber, which
                        ' follows the regional settings. With Italian settings, "22" becomes
                        ' "22,00". Non-numeric text stays as read. The same step is repeated for
                        ' DatiBeniServizi and CassaPrevidenziale.
                        If IsDBNull(rstTemp.Fields("ALIQUOTAIVA").Value) = False Then
                            If Len(rstTemp.Fields("ALIQUOTAIVA").Value) > 0 Then
                                If IsNumeric(rstTemp.Fields("ALIQUOTAIVA").Value) = True Then
                                    ' The test reads the field, not the CSV, so the value being
                                    ' formatted is the already truncated text. CDec parses it with
                                    ' the regional settings before FormatNumber renders it.
                                    rstTemp.Fields("ALIQUOTAIVA").Value = FormatNumber(CDec(rstTemp.Fields("ALIQUOTAIVA").Value), 2)
                                End If
                            End If
                        End If

                        If IsDBNull(rstCsv.Fields(3).Value) = False Then
                            rstTemp.Fields("NATURA").Value = Mid(rstCsv.Fields(3).Value, 1, rstTemp.Fields("NATURA").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(4).Value) = False Then
                            rstTemp.Fields("SPESEACCESSORIE").Value = Mid(rstCsv.Fields(4).Value, 1, rstTemp.Fields("SPESEACCESSORIE").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(5).Value) = False Then
                            rstTemp.Fields("ARROTONDAMENTO").Value = Mid(rstCsv.Fields(5).Value, 1, rstTemp.Fields("ARROTONDAMENTO").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(6).Value) = False Then
                            rstTemp.Fields("IMPONIBILEIMPORTO").Value = Mid(rstCsv.Fields(6).Value, 1, rstTemp.Fields("IMPONIBILEIMPORTO").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(7).Value) = False Then
                            rstTemp.Fields("IMPOSTA").Value = Mid(rstCsv.Fields(7).Value, 1, rstTemp.Fields("IMPOSTA").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(8).Value) = False Then
                            rstTemp.Fields("ESIGIBILITAIVA").Value = Mid(rstCsv.Fields(8).Value, 1, rstTemp.Fields("ESIGIBILITAIVA").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(9).Value) = False Then
                            rstTemp.Fields("RIFERIMENTONORMATIVO").Value = Mid(rstCsv.Fields(9).Value, 1, rstTemp.Fields("RIFERIMENTONORMATIVO").DefinedSize)
                        End If

                        rstTemp.Update()
                        Try
                            ' In this block the bar is set before the counter advances, so it
                            ' shows the number of the row just stored.
                            Me.PBar.Value = clngNumeroRigo
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                        clngNumeroRigo = clngNumeroRigo + 1
                        rstCsv.MoveNext()
                    Loop

                    rstCsv.Close()
                    rstCsv = Nothing

                    cnnConnessioneText.Close()
                    cnnConnessioneText = Nothing

                    rstTemp.Close()
                    rstTemp = Nothing

                    Try
                        Me.PBar.Value = Me.PBar.Minimum
                        Me.PBar.Refresh()
                    Catch ex As Exception

                    End Try

                End If

                ' This block must run before the ArticoliFornitore, ScontiMaggiorazione and
                ' AltriDatiGestionali blocks. It is the only one that fills ListaLDT, the list
                ' they use to find goods lines.
                If IO.File.Exists(CartellaImportazioni & nomeFileBeniServizi) = True Then

                    If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                        Kill(CartellaTemplate & "schema.ini")
                    End If
                    ' 15 equals the number of columns read below, fields 0 to 14.
                    basConversioni.CreateSchemaFile(CartellaTemplate, nomeFileBeniServizi, 15)

                    If IO.File.Exists(CartellaTemplate & nomeFileBeniServizi) = True Then
                        Kill(CartellaTemplate & nomeFileBeniServizi)
                    End If
                    IO.File.Copy(CartellaImportazioni & nomeFileBeniServizi, CartellaTemplate & nomeFileBeniServizi)

                    cnnConnessioneText = New ADODB.Connection
                    cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                    cnnConnessioneText.Open()
                    nomefile = nomeFileBeniServizi
                    rstCsv = New ADODB.Recordset
                    rstCsv.Open("SELECT * FROM [" & nomeFileBeniServizi & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If rstCsv.EOF = False Then
                        If chkIntestazioni.Checked = True Then
                            rstCsv.MoveNext()
                        End If
                    End If
                    ' The counter restarts at 1 and serves only the messages and the bar. NRIGO in
                    ' this table is not set from it.
                    clngNumeroRigo = 1
                    Try
                        Me.PBar.Maximum = rstCsv.RecordCount + 10
                    Catch ex As Exception

                    End Try

                    rstTemp = New ADODB.Recordset
                    rstTemp.Open("SELECT * FROM R_DatiBeniServizi", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                    Do While rstCsv.EOF = False
                        strNumeroFattura = ""
                        strDataFattura = ""
                        ' strRigoDDT is cleared together with the key parts and then takes column
                        ' 2, the line number from which both NUMEROLINEA and the ListaLDT key are
                        ' built.
                        strRigoDDT = ""

                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            strNumeroFattura = rstCsv.Fields(0).Value
                        End If

                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            strDataFattura = rstCsv.Fields(1).Value
                        End If

                        If IsDBNull(rstCsv.Fields(2).Value) = False Then
                            strRigoDDT = rstCsv.Fields(2).Value
                        End If
                        If Len(strNumeroFattura) = 0 And Len(strDataFattura) = 0 Then
                            MsgBox("Non sono stati indicati la data e il numero fattura nel file " & nomeFileBeniServizi & " riga" & clngNumeroRigo & ". L'importazione non è andata a buon fine.", MsgBoxStyle.Critical, "Controllo:")
                            GoTo Salta
                        End If
                        lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")
                        ' In this file the line number is required, and a row without it ends the
                        ' import. It must also be convertible by CLng, otherwise the outer handler
                        ' ends the import when the ListaLDT key is built.
                        If Len(strRigoDDT) = 0 Then
                            MsgBox("Non è stato indicato il numero linea nel file " & nomeFileBeniServizi & " riga" & clngNumeroRigo & ". L'importazione non è andata a buon fine.", MsgBoxStyle.Critical, "Controllo:")
                            GoTo Salta
                        End If
                        lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")
                        If lvwItemFT Is Nothing = False Then
                            rstTemp.AddNew()
                            rstTemp.Fields("NTESTATA").Value = 0
                            rstTemp.Fields("NTESTATA").Value = CLng(lvwItemFT.SubItems(1).Text)
                        Else
                            ' An unmatched invoice here also ends the whole import, like a missing
                            ' key.
                            MsgBox("Non è stato trovato nessun rigo nel file " & nomeFileBeniServizi & ", per la fattura " & strNumeroFattura & " " & strDataFattura & "  riga " & clngNumeroRigo & ". L'importazione non è andata a buon fine.", MsgBoxStyle.Critical, "Controllo:")
                            GoTo Salta
                        End If
                        rstTemp.Fields("codiceaz").Value = FatturaPA.basModulo.CodAnaAzienda
                        rstTemp.Fields("NUMEROLINEA").Value = ""
                        rstTemp.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""
                        rstTemp.Fields("DESCRIZIONE").Value = ""
                        rstTemp.Fields("PREZZOUNITARIO").Value = ""
                        rstTemp.Fields("PREZZOTOTALE").Value = ""
                        rstTemp.Fields("ALIQUOTAIVA").Value = ""
                        rstTemp.Fields("RITENUTA").Value = ""
                        rstTemp.Fields("NATURA").Value = ""

                        rstTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""
                        rstTemp.Fields("QTA").Value = ""
                        rstTemp.Fields("UM").Value = ""
                        rstTemp.Fields("DATAINIZIOPERIODO").Value = ""
                        rstTemp.Fields("DATAFINEPERIODO").Value = ""

                        ' NUMEROLINEA keeps the text as written, such as "07", while the ListaLDT
                        ' key below uses the padded number. Lookups therefore match both "7" and
                        ' "07", but the stored column keeps the original form.
                        If IsDBNull(rstCsv.Fields(2).Value) = False Then
                            rstTemp.Fields("NUMEROLINEA").Value = Mid(rstCsv.Fields(2).Value, 1, rstTemp.Fields("NUMEROLINEA").DefinedSize)
                        End If
                        ' Columns 3 to 14 map in order to TIPOCESSIONEPRESTAZIONE, DESCRIZIONE,
                        ' PREZZOUNITARIO, PREZZOTOTALE, ALIQUOTAIVA, RITENUTA, NATURA,
                        ' RIFERIMENTOAMMINISTRAZIONE, QTA, UM, DATAINIZIOPERIODO and
                        ' DATAFINEPERIODO. QTA and the period dates are stored as text without
                        ' reformatting.
                        If IsDBNull(rstCsv.Fields(3).Value) = False Then
                            rstTemp.Fields("TIPOCESSIONEPRESTAZIONE").Value = Mid(rstCsv.Fields(3).Value, 1, rstTemp.Fields("TIPOCESSIONEPRESTAZIONE").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(4).Value) = False Then
                            rstTemp.Fields("DESCRIZIONE").Value = Mid(rstCsv.Fields(4).Value, 1, rstTemp.Fields("DESCRIZIONE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(5).Value) = False Then
                            rstTemp.Fields("PREZZOUNITARIO").Value = Mid(rstCsv.Fields(5).Value, 1, rstTemp.Fields("PREZZOUNITARIO").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(6).Value) = False Then
                            rstTemp.Fields("PREZZOTOTALE").Value = Mid(rstCsv.Fields(6).Value, 1, rstTemp.Fields("PREZZOTOTALE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(7).Value) = False Then
                            rstTemp.Fields("ALIQUOTAIVA").Value = Mid(rstCsv.Fields(7).Value, 1, rstTemp.Fields("ALIQUOTAIVA").DefinedSize)
                        End If
                        If IsDBNull(rstTemp.Fields("ALIQUOTAIVA").Value) = False Then
                            If Len(rstTemp.Fields("ALIQUOTAIVA").Value) > 0 Then
                                If IsNumeric(rstTemp.Fields("ALIQUOTAIVA").Value) = True Then
                                    rstTemp.Fields("ALIQUOTAIVA").Value = FormatNumber(CDec(rstTemp.Fields("ALIQUOTAIVA").Value), 2)
                                End If
                            End If
                        End If

                        If IsDBNull(rstCsv.Fields(8).Value) = False Then
                            rstTemp.Fields("RITENUTA").Value = Mid(rstCsv.Fields(8).Value, 1, rstTemp.Fields("RITENUTA").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(9).Value) = False Then
                            rstTemp.Fields("NATURA").Value = Mid(rstCsv.Fields(9).Value, 1, rstTemp.Fields("NATURA").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(10).Value) = False Then
                            rstTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = Mid(rstCsv.Fields(10).Value, 1, rstTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(11).Value) = False Then
                            rstTemp.Fields("QTA").Value = Mid(rstCsv.Fields(11).Value, 1, rstTemp.Fields("QTA").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(12).Value) = False Then
                            rstTemp.Fields("UM").Value = Mid(rstCsv.Fields(12).Value, 1, rstTemp.Fields("UM").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(13).Value) = False Then
                            rstTemp.Fields("DATAINIZIOPERIODO").Value = Mid(rstCsv.Fields(13).Value, 1, rstTemp.Fields("DATAINIZIOPERIODO").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(14).Value) = False Then
                            rstTemp.Fields("DATAFINEPERIODO").Value = Mid(rstCsv.Fields(14).Value, 1, rstTemp.Fields("DATAFINEPERIODO").DefinedSize)
                        End If

                        ' The unit price is normalised only when it is numeric. With no comma, or
                        ' with one or two digits after the first comma, it is rewritten with two
                        ' decimals. With three or more digits it is left as written, since
                        ' FormatNumber(…, 2) would round it. Worked numbers: for "12,5" the comma
                        ' is at 3 and the length is 4, so 4 - 3 - 1 = 0, which is below 2, and the
                        ' result is "12,50". For "1,25" the count is 1, and the result is "1,25".
                        ' For "0,125" the count is 2, not below 2, so the value is kept. The comma
                        ' is assumed to be the decimal separator.
                        If Len(rstTemp.Fields("PREZZOUNITARIO").Value) > 0 Then
                            If IsNumeric(rstTemp.Fields("PREZZOUNITARIO").Value) = True Then
                                ' IDX first holds the 1-based position of the first comma and is
                                ' then reused for the count of characters after it.
                                IDX = InStr(1, rstTemp.Fields("PREZZOUNITARIO").Value, ",")
                                If IDX > 0 Then
                                    IDX = Len(rstTemp.Fields("PREZZOUNITARIO").Value) - IDX - 1
                                    If IDX < 2 Then
                                        rstTemp.Fields("PREZZOUNITARIO").Value = FormatNumber(CDec(rstTemp.Fields("PREZZOUNITARIO").Value), 2)
                                    End If
                                Else
                                    ' Without a comma, a whole number such as "12" is also given
                                    ' two decimals, becoming "12,00" under Italian settings.
                                    rstTemp.Fields("PREZZOUNITARIO").Value = FormatNumber(CDec(rstTemp.Fields("PREZZOUNITARIO").Value), 2)
                                End If
                            End If
                        End If
                        ' A numeric total is passed to basModulo.FormattaPrezzoTotale and its
                        ' result is stored. A non-numeric or empty total is kept as read. Unlike
                        ' the unit price, the total gets no decimal-count check.
                        If Len(rstTemp.Fields("PREZZOTOTALE").Value) > 0 Then
                            If IsNumeric(rstTemp.Fields("PREZZOTOTALE").Value) = True Then
                                rstTemp.Fields("PREZZOTOTALE").Value = basModulo.FormattaPrezzoTotale(rstTemp.Fields("PREZZOTOTALE").Value)
                            End If
                        End If

                        rstTemp.Update()
                        ' The goods-line key appends the line number padded to four digits. Line
                        ' "7" gives "…0007§", so "7" and "07" in different files meet the same
                        ' item. Numbers above 9999 keep all their digits. A line number that CLng
                        ' cannot convert throws, and the outer handler ends the import.
                        ' SubItems(1) is the NRIGO the table holds after Update, because this loop
                        ' never sets NRIGO. ArticoliFornitore, ScontiMaggiorazione and
                        ' AltriDatiGestionali copy that value into NRIGOPRINCIPALE. Only the first
                        ' row with a given key is registered.
                        lvwItemLDT = ListaLDT.FindItemWithText("§" & strNumeroFattura & strDataFattura & Format(CLng(strRigoDDT), "0000") & "§")
                        If lvwItemLDT Is Nothing = True Then
                            lvwItemLDT = New ListViewItem
                            lvwItemLDT.Text = "§" & strNumeroFattura & strDataFattura & Format(CLng(strRigoDDT), "0000") & "§"
                            lvwItemLDT.SubItems.Add(rstTemp.Fields("NRIGO").Value)
                            ListaLDT.Items.Add(lvwItemLDT)
                        End If
                        ' The counter advances only for stored lines, because every failed check
                        ' above leaves the loop through Salta.
                        clngNumeroRigo = clngNumeroRigo + 1
                        Try
                            Me.PBar.Value = clngNumeroRigo
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                        rstCsv.MoveNext()
                    Loop

                    rstCsv.Close()
                    rstCsv = Nothing
                    cnnConnessioneText.Close()
                    cnnConnessioneText = Nothing
                    rstTemp.Close()
                    rstTemp = Nothing

                End If

                If IO.File.Exists(CartellaImportazioni & nomeFileCassaP) = True Then

                    If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                        Kill(CartellaTemplate & "schema.ini")
                    End If
                    ' 10 equals the number of columns read below, fields 0 to 9.
                    basConversioni.CreateSchemaFile(CartellaTemplate, nomeFileCassaP, 10)

                    If IO.File.Exists(CartellaTemplate & nomeFileCassaP) = True Then
                        Kill(CartellaTemplate & nomeFileCassaP)
                    End If
                    IO.File.Copy(CartellaImportazioni & nomeFileCassaP, CartellaTemplate & nomeFileCassaP)

                    cnnConnessioneText = New ADODB.Connection
                    cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                    cnnConnessioneText.Open()
                    nomefile = nomeFileCassaP
                    rstCsv = New ADODB.Recordset
                    rstCsv.Open("SELECT * FROM [" & nomeFileCassaP & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If rstCsv.EOF = False Then
                        If chkIntestazioni.Checked = True Then
                            rstCsv.MoveNext()
                        End If
                    End If
                    clngNumeroRigo = 1
                    Try
                        Me.PBar.Maximum = rstCsv.RecordCount + 10
                    Catch ex As Exception

                    End Try
                    rstTemp = New ADODB.Recordset
                    rstTemp.Open("SELECT * FROM R_Cassa_previdenziale", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                    Do While rstCsv.EOF = False
                        strNumeroFattura = ""
                        strDataFattura = ""

                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            strNumeroFattura = rstCsv.Fields(0).Value
                        End If

                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            strDataFattura = rstCsv.Fields(1).Value
                        End If

                        ' In this file and the optional ones after it, a row with no key or no
                        ' matching invoice is skipped without a message and the import goes on.
                        ' The counter still advances past the skipped row, so NRIGO can have gaps.
                        If Len(strNumeroFattura) = 0 And Len(strDataFattura) = 0 Then
                            GoTo SaltaCassa
                        End If
                        lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")
                        If lvwItemFT Is Nothing = False Then
                            rstTemp.AddNew()
                            rstTemp.Fields("NTESTATA").Value = 0
                            rstTemp.Fields("NTESTATA").Value = CLng(lvwItemFT.SubItems(1).Text)
                        Else
                            GoTo SaltaCassa
                        End If

                        rstTemp.Fields("codiceaz").Value = FatturaPA.basModulo.CodAnaAzienda
                        ' NRIGO takes the counter, which also advances for skipped rows. If row 2
                        ' has no matching invoice, the stored fund rows are numbered 1, 3, 4.
                        rstTemp.Fields("nrigo").Value = clngNumeroRigo
                        rstTemp.Fields("TIPOCASSA").Value = ""
                        rstTemp.Fields("ALIQUOTA").Value = ""
                        rstTemp.Fields("IMPORTOCASSA").Value = ""
                        rstTemp.Fields("IMPONIBILECASSA").Value = ""
                        rstTemp.Fields("ALIQUOTAIVA").Value = ""
                        rstTemp.Fields("RITENUTA").Value = False
                        rstTemp.Fields("NATURA").Value = ""
                        rstTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""

                        ' Column 2 goes to TIPOCASSA, 3 to ALIQUOTA, 4 to IMPORTOCASSA, 5 to
                        ' IMPONIBILECASSA and 6 to ALIQUOTAIVA. Only ALIQUOTAIVA is reformatted
                        ' below; ALIQUOTA is kept as written.
                        If IsDBNull(rstCsv.Fields(2).Value) = False Then
                            rstTemp.Fields("TIPOCASSA").Value = Mid(rstCsv.Fields(2).Value, 1, rstTemp.Fields("TIPOCASSA").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(3).Value) = False Then
                            rstTemp.Fields("ALIQUOTA").Value = Mid(rstCsv.Fields(3).Value, 1, rstTemp.Fields("ALIQUOTA").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(4).Value) = False Then
                            rstTemp.Fields("IMPORTOCASSA").Value = Mid(rstCsv.Fields(4).Value, 1, rstTemp.Fields("IMPORTOCASSA").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(5).Value) = False Then
                            rstTemp.Fields("IMPONIBILECASSA").Value = Mid(rstCsv.Fields(5).Value, 1, rstTemp.Fields("IMPONIBILECASSA").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(6).Value) = False Then
                            rstTemp.Fields("ALIQUOTAIVA").Value = Mid(rstCsv.Fields(6).Value, 1, rstTemp.Fields("ALIQUOTAIVA").DefinedSize)
                        End If
                        If IsDBNull(rstTemp.Fields("ALIQUOTAIVA").Value) = False Then
                            If Len(rstTemp.Fields("ALIQUOTAIVA").Value) > 0 Then
                                If IsNumeric(rstTemp.Fields("ALIQUOTAIVA").Value) = True Then
                                    rstTemp.Fields("ALIQUOTAIVA").Value = FormatNumber(CDec(rstTemp.Fields("ALIQUOTAIVA").Value), 2)
                                End If
                            End If
                        End If

                        If IsDBNull(rstCsv.Fields(7).Value) = False Then
                            ' Only "1", "si" and "true", in any case, set RITENUTA. Any other
                            ' text, for example "yes" or "S", leaves the False set above.
                            Select Case rstCsv.Fields(7).Value.ToString.ToLower
                                Case "1", "si", "true"
                                    rstTemp.Fields("RITENUTA").Value = True
                            End Select
                        End If
                        If IsDBNull(rstCsv.Fields(8).Value) = False Then
                            rstTemp.Fields("NATURA").Value = Mid(rstCsv.Fields(8).Value, 1, rstTemp.Fields("NATURA").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(9).Value) = False Then
                            rstTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = Mid(rstCsv.Fields(9).Value, 1, rstTemp.Fields("RIFERIMENTOAMMINISTRAZIONE").DefinedSize)
                        End If

                        rstTemp.Update()

SaltaCassa:
                        clngNumeroRigo = clngNumeroRigo + 1
                        Try
                            Me.PBar.Value = clngNumeroRigo
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                        rstCsv.MoveNext()
                    Loop

                    rstCsv.Close()
                    rstCsv = Nothing

                    cnnConnessioneText.Close()
                    cnnConnessioneText = Nothing

                    rstTemp.Close()
                    rstTemp = Nothing

                End If
                If IO.File.Exists(CartellaImportazioni & nomeFileScontiM) = True Then

                    If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                        Kill(CartellaTemplate & "schema.ini")
                    End If
                    basConversioni.CreateSchemaFile(CartellaTemplate, nomeFileScontiM, 110)

                    If IO.File.Exists(CartellaTemplate & nomeFileScontiM) = True Then
                        Kill(CartellaTemplate & nomeFileScontiM)
                    End If
                    IO.File.Copy(CartellaImportazioni & nomeFileScontiM, CartellaTemplate & nomeFileScontiM)

                    cnnConnessioneText = New ADODB.Connection
                    cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                    cnnConnessioneText.Open()
                    nomefile = nomeFileScontiM
                    rstCsv = New ADODB.Recordset
                    rstCsv.Open("SELECT * FROM [" & nomeFileScontiM & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If rstCsv.EOF = False Then
                        If chkIntestazioni.Checked = True Then
                            rstCsv.MoveNext()
                        End If
                    End If
                    ' Discount rows restart numbering at 1 and use columns 2 to 4 for TIPOSCONTO,
                    ' PERCENTUALESCONTO and IMPORTOSCONTO. They are linked to the invoice only,
                    ' with no line number.
                    clngNumeroRigo = 1
                    Try
                        Me.PBar.Maximum = rstCsv.RecordCount + 10
                    Catch ex As Exception

                    End Try
                    rstTemp = New ADODB.Recordset
                    rstTemp.Open("SELECT * FROM R_Sconti", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                    Do While rstCsv.EOF = False
                        strNumeroFattura = ""
                        strDataFattura = ""

                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            strNumeroFattura = rstCsv.Fields(0).Value
                        End If

                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            strDataFattura = rstCsv.Fields(1).Value
                        End If

                        If Len(strNumeroFattura) = 0 And Len(strDataFattura) = 0 Then
                            GoTo SaltaSconti
                        End If
                        lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")
                        If lvwItemFT Is Nothing = False Then
                            rstTemp.AddNew()
                            rstTemp.Fields("NTESTATA").Value = 0
                            rstTemp.Fields("NTESTATA").Value = CLng(lvwItemFT.SubItems(1).Text)
                        Else
                            GoTo SaltaSconti
                        End If

                        rstTemp.Fields("codiceaz").Value = FatturaPA.basModulo.CodAnaAzienda
                        rstTemp.Fields("nrigo").Value = clngNumeroRigo
                        rstTemp.Fields("TIPOSCONTO").Value = ""
                        rstTemp.Fields("PERCENTUALESCONTO").Value = ""
                        rstTemp.Fields("IMPORTOSCONTO").Value = ""

                        If IsDBNull(rstCsv.Fields(2).Value) = False Then
                            rstTemp.Fields("TIPOSCONTO").Value = Mid(rstCsv.Fields(2).Value, 1, rstTemp.Fields("TIPOSCONTO").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(3).Value) = False Then
                            rstTemp.Fields("PERCENTUALESCONTO").Value = Mid(rstCsv.Fields(3).Value, 1, rstTemp.Fields("PERCENTUALESCONTO").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(4).Value) = False Then
                            rstTemp.Fields("IMPORTOSCONTO").Value = Mid(rstCsv.Fields(4).Value, 1, rstTemp.Fields("IMPORTOSCONTO").DefinedSize)
                        End If

                        rstTemp.Update()

SaltaSconti:
                        clngNumeroRigo = clngNumeroRigo + 1
                        Try
                            Me.PBar.Value = clngNumeroRigo
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                        rstCsv.MoveNext()
                    Loop

                    rstCsv.Close()
                    rstCsv = Nothing

                    cnnConnessioneText.Close()
                    cnnConnessioneText = Nothing

                    rstTemp.Close()
                    rstTemp = Nothing

                End If

                ' This block must run before LineaDDT.csv; it is the only one that fills ListaDdT.
                If IO.File.Exists(CartellaImportazioni & nomeFileDDT) = True Then
                    If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                        Kill(CartellaTemplate & "schema.ini")
                    End If
                    ' 4 equals the number of columns read below, fields 0 to 3.
                    basConversioni.CreateSchemaFile(CartellaTemplate, nomeFileDDT, 4)

                    If IO.File.Exists(CartellaTemplate & nomeFileDDT) = True Then
                        Kill(CartellaTemplate & nomeFileDDT)
                    End If
                    IO.File.Copy(CartellaImportazioni & nomeFileDDT, CartellaTemplate & nomeFileDDT)
                    cnnConnessioneText = New ADODB.Connection
                    cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                    cnnConnessioneText.Open()
                    rstCsv = New ADODB.Recordset
                    nomefile = nomeFileDDT
                    rstCsv.Open("SELECT * FROM [" & nomeFileDDT & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If rstCsv.EOF = False Then
                        If chkIntestazioni.Checked = True Then
                            rstCsv.MoveNext()
                        End If
                    End If
                    clngNumeroRigo = 1
                    Try
                        Me.PBar.Maximum = rstCsv.RecordCount + 10
                    Catch ex As Exception

                    End Try

                    rstTemp = New ADODB.Recordset
                    rstTemp.Open("SELECT * FROM R_DDT", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                    Do While rstCsv.EOF = False
                        strNumeroFattura = ""
                        strDataFattura = ""

                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            strNumeroFattura = rstCsv.Fields(0).Value
                        End If

                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            strDataFattura = rstCsv.Fields(1).Value
                        End If

                        If Len(strNumeroFattura) = 0 And Len(strDataFattura) = 0 Then
                            GoTo SaltaDDT
                        End If
                        lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")

                        ' DDT number and date are read from columns 2 and 3 before the invoice
                        ' match. They fill NUMERODDT and DATADDT, and later form the ListaDdT key.
                        strNumeroDDT = ""
                        strDataDDT = ""
                        If IsDBNull(rstCsv.Fields(2).Value) = False Then
                            strNumeroDDT = rstCsv.Fields(2).Value
                        End If
                        If IsDBNull(rstCsv.Fields(3).Value) = False Then
                            strDataDDT = rstCsv.Fields(3).Value
                        End If

                        If lvwItemFT Is Nothing = False Then
                            rstTemp.AddNew()
                            rstTemp.Fields("NTESTATA").Value = 0
                            rstTemp.Fields("NTESTATA").Value = CLng(lvwItemFT.SubItems(1).Text)
                        Else
                            GoTo SaltaDDT
                        End If
                        ' In this block alone the counter advances only for stored rows, so stored
                        ' DDT rows are numbered 1, 2, 3 without gaps.
                        rstTemp.Fields("NRIGO").Value = clngNumeroRigo
                        rstTemp.Fields("codiceaz").Value = FatturaPA.basModulo.CodAnaAzienda
                        rstTemp.Fields("NUMERODDT").Value = ""
                        rstTemp.Fields("DATADDT").Value = ""

                        If IsDBNull(rstCsv.Fields(2).Value) = False Then
                            rstTemp.Fields("NUMERODDT").Value = Mid(rstCsv.Fields(2).Value, 1, rstTemp.Fields("NUMERODDT").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(3).Value) = False Then
                            rstTemp.Fields("DATADDT").Value = Mid(rstCsv.Fields(3).Value, 1, rstTemp.Fields("DATADDT").DefinedSize)
                        End If

                        rstTemp.Update()

                        ' Here the counter advances right after Update and before SaltaDDT. A
                        ' skipped DDT row does not consume an NRIGO, unlike the other optional
                        ' files.
                        clngNumeroRigo = clngNumeroRigo + 1
                        ' A DDT row with neither number nor date is still stored, but gets no
                        ' entry in ListaDdT, so no LineaDDT row can point to it.
                        If Len(strNumeroDDT) = 0 And Len(strDataDDT) = 0 Then
                            GoTo SaltaDDT
                        End If
                        ' The DDT key holds only the DDT number and date, not the invoice. A DDT
                        ' listed under two invoices is therefore registered once, with the IDDDT
                        ' of its first row, and the LineaDDT rows of both invoices resolve to it.
                        lvwItemDDT = ListaDdT.FindItemWithText("§" & strNumeroDDT & strDataDDT & "§")

                        If lvwItemDDT Is Nothing = True Then
                            lvwItemDDT = New ListViewItem
                            lvwItemDDT.Text = "§" & strNumeroDDT & strDataDDT & "§"
                            ' IDDDT is read back after Update, because this loop never sets it;
                            ' the value the table holds becomes the DDT's id in ListaDdT. Only the
                            ' first row of a repeated DDT is registered, and later LineaDDT rows
                            ' link to that one.
                            lvwItemDDT.SubItems.Add(rstTemp.Fields("IDDDT").Value)

                            ListaDdT.Items.Add(lvwItemDDT)
                        End If

SaltaDDT:
                        Try
                            Me.PBar.Value = clngNumeroRigo
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                        rstCsv.MoveNext()
                    Loop

                    rstCsv.Close()
                    rstCsv = Nothing

                    cnnConnessioneText.Close()
                    cnnConnessioneText = Nothing

                    rstTemp.Close()
                    rstTemp = Nothing


                End If

                'LINEA DDT  anamento ddt
                'rigo fattura e rigo ddt
                If IO.File.Exists(CartellaImportazioni & nomeFileLineaDDT) = True Then
                    ' LineaDDT.csv resolves each DDT through ListaDdT, so it has to be read after
                    ' DDT.csv.
                    If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                        Kill(CartellaTemplate & "schema.ini")
                    End If
                    ' 5 equals the number of columns read below, fields 0 to 4.
                    basConversioni.CreateSchemaFile(CartellaTemplate, nomeFileLineaDDT, 5)

                    If IO.File.Exists(CartellaTemplate & nomeFileLineaDDT) = True Then
                        Kill(CartellaTemplate & nomeFileLineaDDT)
                    End If
                    IO.File.Copy(CartellaImportazioni & nomeFileLineaDDT, CartellaTemplate & nomeFileLineaDDT)
                    cnnConnessioneText = New ADODB.Connection
                    cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                    cnnConnessioneText.Open()

                    rstCsv = New ADODB.Recordset
                    nomefile = nomeFileLineaDDT
                    rstCsv.Open("SELECT * FROM [" & nomeFileLineaDDT & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If rstCsv.EOF = False Then
                        If chkIntestazioni.Checked = True Then
                            rstCsv.MoveNext()
                        End If
                    End If
                    clngNumeroRigo = 1
                    Try
                        Me.PBar.Maximum = rstCsv.RecordCount + 10
                    Catch ex As Exception

                    End Try

                    rstTemp = New ADODB.Recordset
                    rstTemp.Open("SELECT * FROM R_LineaDDT", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                    Do While rstCsv.EOF = False
                        strNumeroFattura = ""
                        strDataFattura = ""

                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            strNumeroFattura = rstCsv.Fields(0).Value
                        End If

                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            strDataFattura = rstCsv.Fields(1).Value
                        End If

                        If Len(strNumeroFattura) = 0 And Len(strDataFattura) = 0 Then
                            GoTo SaltaLineaDDT
                        End If
                        lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")
                        strNumeroDDT = ""
                        strDataDDT = ""

                        If IsDBNull(rstCsv.Fields(2).Value) = False Then
                            strNumeroDDT = rstCsv.Fields(2).Value
                        End If

                        If IsDBNull(rstCsv.Fields(3).Value) = False Then
                            strDataDDT = rstCsv.Fields(3).Value
                        End If
                        ' A line with neither DDT number nor date is skipped without a message and
                        ' before any AddNew.
                        If Len(strNumeroDDT) = 0 And Len(strDataDDT) = 0 Then
                            GoTo SaltaLineaDDT
                        End If

                        ' The DDT lookup runs before the invoice check, but its result is used
                        ' only after the invoice has matched and AddNew has started a row.
                        lvwItemDDT = ListaDdT.FindItemWithText("§" & strNumeroDDT & strDataDDT & "§")
                        If lvwItemFT Is Nothing = False Then
                            rstTemp.AddNew()
                            rstTemp.Fields("NTESTATA").Value = 0
                            rstTemp.Fields("NTESTATA").Value = CLng(lvwItemFT.SubItems(1).Text)
                        Else
                            GoTo SaltaLineaDDT
                        End If

                        rstTemp.Fields("codiceaz").Value = FatturaPA.basModulo.CodAnaAzienda
                        rstTemp.Fields("NRIGO").Value = clngNumeroRigo
                        ' IDDDT starts at 0 and is replaced by the id stored in ListaDdT for this
                        ' DDT's key.
                        rstTemp.Fields("IDDDT").Value = 0
                        If Not lvwItemDDT Is Nothing Then
                            rstTemp.Fields("IDDDT").Value = CLng(lvwItemDDT.SubItems(1).Text)
                        Else
                            ' A line whose DDT is not in ListaDdT is reported and skipped. The
                            ' message does not stop the import, and later rows are still read.
                            MsgBox("Non è stato indicato il DDT nel file " & nomeFileDDT & ", per la DDT " & strNumeroDDT & " " & strDataDDT & " riga " & clngNumeroRigo & ".", MsgBoxStyle.Critical, "Controllo:")
                            ' CancelUpdate drops the row begun by AddNew above. In ADO, calling
                            ' AddNew while a new row is pending saves that row first. Without this
                            ' call, the next line would store this one with IDDDT 0.
                            rstTemp.CancelUpdate()
                            GoTo SaltaLineaDDT
                        End If

                        rstTemp.Fields("RIFERIMENTONUMEROLINEADDT").Value = ""
                        If IsDBNull(rstCsv.Fields(4).Value) = False Then
                            ' Column 4 is the referenced line number, truncated to the column
                            ' width and stored as text.
                            rstTemp.Fields("RIFERIMENTONUMEROLINEADDT").Value = Mid(rstCsv.Fields(4).Value, 1, rstTemp.Fields("RIFERIMENTONUMEROLINEADDT").DefinedSize)
                        End If

                        rstTemp.Update()

SaltaLineaDDT:
                        clngNumeroRigo = clngNumeroRigo + 1
                        Try
                            Me.PBar.Value = clngNumeroRigo
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                        rstCsv.MoveNext()
                    Loop

                    rstCsv.Close()
                    rstCsv = Nothing

                    cnnConnessioneText.Close()
                    cnnConnessioneText = Nothing

                    rstTemp.Close()
                    rstTemp = Nothing

                End If
                ' The same five-way mapping drives one pass per reference file. A reference file
                ' absent from the folder leaves its table empty after the deletes above.
                For cnt = 0 To 4
                    Select Case cnt
                        Case 0
                            nomeTabella = "R_Ordini"
                            intestazioneFile = nomeFileOrdini
                        Case 1
                            nomeTabella = "R_Contratti"
                            intestazioneFile = nomeFileContratti
                        Case 2
                            nomeTabella = "R_Convenzioni"
                            intestazioneFile = nomeFileConvenzioni
                        Case 3
                            nomeTabella = "R_Ricezioni"
                            intestazioneFile = nomeFileRicezioni
                        Case 4
                            nomeTabella = "R_Fatturecollegate"
                            intestazioneFile = nomeFileFattureCo
                    End Select

                    ' Each reference file is optional and uses the same columns. Columns 0 and 1
                    ' hold the invoice key, and columns 2 to 8 fill RIFERIMENTONUMEROLINEA through
                    ' CODICECIG in order. NRIGO restarts at 1 for each file.
                    If IO.File.Exists(CartellaImportazioni & intestazioneFile) = True Then
                        If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                            Kill(CartellaTemplate & "schema.ini")
                        End If
                        basConversioni.CreateSchemaFile(CartellaTemplate, intestazioneFile, 10)

                        If IO.File.Exists(CartellaTemplate & intestazioneFile) = True Then
                            Kill(CartellaTemplate & intestazioneFile)
                        End If
                        IO.File.Copy(CartellaImportazioni & intestazioneFile, CartellaTemplate & intestazioneFile)
                        cnnConnessioneText = New ADODB.Connection
                        cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                        cnnConnessioneText.Open()
                        nomefile = intestazioneFile

                        rstCsv = New ADODB.Recordset
                        rstCsv.Open("SELECT * FROM [" & intestazioneFile & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                        rstTemp = New ADODB.Recordset
                        ' nomeTabella always holds one of the five fixed names from the Select
                        ' Case, so the concatenated query only ever targets those tables.
                        rstTemp.Open("SELECT * FROM " & nomeTabella & "", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                        If rstCsv.EOF = False Then
                            If chkIntestazioni.Checked = True Then
                                rstCsv.MoveNext()
                            End If
                        End If
                        clngNumeroRigo = 1
                        Try
                            Me.PBar.Maximum = rstCsv.RecordCount + 10
                        Catch ex As Exception

                        End Try
                        Do While rstCsv.EOF = False
                            strNumeroFattura = ""
                            strDataFattura = ""

                            If IsDBNull(rstCsv.Fields(0).Value) = False Then
                                strNumeroFattura = rstCsv.Fields(0).Value
                            End If

                            If IsDBNull(rstCsv.Fields(1).Value) = False Then
                                strDataFattura = rstCsv.Fields(1).Value
                            End If

                            If Len(strNumeroFattura) = 0 And Len(strDataFattura) = 0 Then
                                GoTo SaltaRiferimenti
                            End If
                            ' Only the invoice is matched. The line number in column 2 is stored
                            ' as text and is not checked against ListaLDT.
                            lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")
                            If lvwItemFT Is Nothing = False Then
                                rstTemp.AddNew()
                                rstTemp.Fields("NTESTATA").Value = 0
                                rstTemp.Fields("NTESTATA").Value = CLng(lvwItemFT.SubItems(1).Text)
                            Else
                                GoTo SaltaRiferimenti
                            End If

                            rstTemp.Fields("codiceaz").Value = FatturaPA.basModulo.CodAnaAzienda
                            rstTemp.Fields("NRIGO").Value = clngNumeroRigo
                            rstTemp.Fields("RIFERIMENTONUMEROLINEA").Value = ""
                            rstTemp.Fields("NUMEROORDINE").Value = ""
                            rstTemp.Fields("DATAORDINE").Value = ""
                            rstTemp.Fields("NUMITEM").Value = ""
                            rstTemp.Fields("CODICECOMMESSACONVENZIONE").Value = ""
                            rstTemp.Fields("CODICECUP").Value = ""
                            rstTemp.Fields("CODICECIG").Value = ""

                            If IsDBNull(rstCsv.Fields(2).Value) = False Then
                                rstTemp.Fields("RIFERIMENTONUMEROLINEA").Value = Mid(rstCsv.Fields(2).Value, 1, rstTemp.Fields("RIFERIMENTONUMEROLINEA").DefinedSize)
                            End If
                            If IsDBNull(rstCsv.Fields(3).Value) = False Then
                                rstTemp.Fields("NUMEROORDINE").Value = Mid(rstCsv.Fields(3).Value, 1, rstTemp.Fields("NUMEROORDINE").DefinedSize)
                            End If
                            If IsDBNull(rstCsv.Fields(4).Value) = False Then
                                rstTemp.Fields("DATAORDINE").Value = Mid(rstCsv.Fields(4).Value, 1, rstTemp.Fields("DATAORDINE").DefinedSize)
                            End If

                            If IsDBNull(rstCsv.Fields(5).Value) = False Then
                                rstTemp.Fields("NUMITEM").Value = Mid(rstCsv.Fields(5).Value, 1, rstTemp.Fields("NUMITEM").DefinedSize)
                            End If
                            If IsDBNull(rstCsv.Fields(6).Value) = False Then
                                rstTemp.Fields("CODICECOMMESSACONVENZIONE").Value = Mid(rstCsv.Fields(6).Value, 1, rstTemp.Fields("CODICECOMMESSACONVENZIONE").DefinedSize)
                            End If

                            If IsDBNull(rstCsv.Fields(7).Value) = False Then
                                rstTemp.Fields("CODICECUP").Value = Mid(rstCsv.Fields(7).Value, 1, rstTemp.Fields("CODICECUP").DefinedSize)
                            End If
                            If IsDBNull(rstCsv.Fields(8).Value) = False Then
                                rstTemp.Fields("CODICECIG").Value = Mid(rstCsv.Fields(8).Value, 1, rstTemp.Fields("CODICECIG").DefinedSize)
                            End If

                            rstTemp.Update()

SaltaRiferimenti:
                            clngNumeroRigo = clngNumeroRigo + 1
                            Try
                                Me.PBar.Value = clngNumeroRigo
                                Me.PBar.Refresh()
                            Catch ex As Exception

                            End Try
                            rstCsv.MoveNext()
                        Loop

                        rstCsv.Close()
                        rstCsv = Nothing

                        cnnConnessioneText.Close()
                        cnnConnessioneText = Nothing

                        rstTemp.Close()
                        rstTemp = Nothing

                        Try
                            Me.PBar.Value = Me.PBar.Minimum
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                    End If
                Next
                If IO.File.Exists(CartellaImportazioni & nomeFileTrasporto) = True Then

                    If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                        Kill(CartellaTemplate & "schema.ini")
                    End If
                    ' Unlike most blocks, the loop below reads as many columns as the file has,
                    ' using rstCsv.Fields.Count, rather than fixed indexes.
                    basConversioni.CreateSchemaFile(CartellaTemplate, nomeFileTrasporto, 30)

                    If IO.File.Exists(CartellaTemplate & nomeFileTrasporto) = True Then
                        Kill(CartellaTemplate & nomeFileTrasporto)
                    End If
                    IO.File.Copy(CartellaImportazioni & nomeFileTrasporto, CartellaTemplate & nomeFileTrasporto)
                    cnnConnessioneText = New ADODB.Connection
                    cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                    cnnConnessioneText.Open()
                    nomefile = nomeFileTrasporto
                    rstCsv = New ADODB.Recordset
                    rstCsv.Open("SELECT * FROM [" & nomeFileTrasporto & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    rstTemp = New ADODB.Recordset
                    rstTemp.Open("SELECT * FROM T_TRASPORTO", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    If rstCsv.EOF = False Then
                        If chkIntestazioni.Checked = True Then
                            rstCsv.MoveNext()
                        End If
                    End If
                    clngNumeroRigo = 1
                    Try
                        Me.PBar.Maximum = rstCsv.RecordCount + 10
                    Catch ex As Exception

                    End Try
                    Do While rstCsv.EOF = False
                        strNumeroFattura = ""
                        strDataFattura = ""

                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            strNumeroFattura = rstCsv.Fields(0).Value
                        End If

                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            strDataFattura = rstCsv.Fields(1).Value
                        End If

                        If Len(strNumeroFattura) = 0 And Len(strDataFattura) = 0 Then
                            GoTo SaltaTrasporto
                        End If
                        lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")
                        If lvwItemFT Is Nothing = False Then
                            rstTemp.AddNew()
                            rstTemp.Fields("NTESTATA").Value = 0
                            rstTemp.Fields("NTESTATA").Value = CLng(lvwItemFT.SubItems(1).Text)
                        Else
                            GoTo SaltaTrasporto
                        End If

                        ' Trasporto rows get no NRIGO. NTESTATA, CODICEAZ and the positional
                        ' columns are all this loop writes.
                        rstTemp.Fields("codiceaz").Value = FatturaPA.basModulo.CodAnaAzienda
                        ' T_TRASPORTO is filled by position: CSV column n goes to table column n
                        ' for every n from 2 to the last CSV column. The table's column order must
                        ' match the file from column 2 on. CSV columns 0 and 1 hold the invoice
                        ' key and are not copied by position. Table columns beyond the CSV's count
                        ' keep their defaults, because both loops stop at rstCsv.Fields.Count - 1.
                        For IDX = 2 To rstCsv.Fields.Count - 1
                            rstTemp.Fields(IDX).Value = ""
                        Next

                        For IDX = 2 To rstCsv.Fields.Count - 1
                            If IsDBNull(rstCsv.Fields(IDX).Value) = False Then
                                rstTemp.Fields(IDX).Value = Mid(rstCsv.Fields(IDX).Value, 1, rstTemp.Fields(IDX).DefinedSize)
                            End If
                        Next
                        rstTemp.Update()
SaltaTrasporto:
                        clngNumeroRigo = clngNumeroRigo + 1
                        Try
                            Me.PBar.Value = clngNumeroRigo
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                        rstCsv.MoveNext()
                    Loop

                    rstCsv.Close()
                    rstCsv = Nothing

                    cnnConnessioneText.Close()
                    cnnConnessioneText = Nothing

                    rstTemp.Close()
                    rstTemp = Nothing

                    Try
                        Me.PBar.Value = Me.PBar.Minimum
                        Me.PBar.Refresh()
                    Catch ex As Exception

                    End Try
                End If

                If IO.File.Exists(CartellaImportazioni & nomeFileDatiPag) = True Then

                    If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                        Kill(CartellaTemplate & "schema.ini")
                    End If
                    basConversioni.CreateSchemaFile(CartellaTemplate, nomeFileDatiPag, 24)

                    If IO.File.Exists(CartellaTemplate & nomeFileDatiPag) = True Then
                        Kill(CartellaTemplate & nomeFileDatiPag)
                    End If
                    IO.File.Copy(CartellaImportazioni & nomeFileDatiPag, CartellaTemplate & nomeFileDatiPag)
                    cnnConnessioneText = New ADODB.Connection
                    cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                    cnnConnessioneText.Open()
                    nomefile = nomeFileDatiPag
                    rstCsv = New ADODB.Recordset
                    rstCsv.Open("SELECT * FROM [" & nomeFileDatiPag & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    rstTemp = New ADODB.Recordset
                    rstTemp.Open("SELECT * FROM T_DATIPAGAMENTO", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    If rstCsv.EOF = False Then
                        If chkIntestazioni.Checked = True Then
                            rstCsv.MoveNext()
                        End If
                    End If
                    clngNumeroRigo = 1
                    Try
                        Me.PBar.Maximum = rstCsv.RecordCount + 10
                    Catch ex As Exception

                    End Try
                    Do While rstCsv.EOF = False
                        strNumeroFattura = ""
                        strDataFattura = ""

                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            strNumeroFattura = rstCsv.Fields(0).Value
                        End If

                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            strDataFattura = rstCsv.Fields(1).Value
                        End If

                        If Len(strNumeroFattura) = 0 And Len(strDataFattura) = 0 Then
                            GoTo SaltaPagamento
                        End If
                        lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")
                        If lvwItemFT Is Nothing = False Then
                            rstTemp.AddNew()
                            rstTemp.Fields("NTESTATA").Value = 0
                            rstTemp.Fields("NTESTATA").Value = CLng(lvwItemFT.SubItems(1).Text)
                        Else
                            GoTo SaltaPagamento
                        End If

                        rstTemp.Fields("codiceaz").Value = FatturaPA.basModulo.CodAnaAzienda
                        ' NRIGO takes the row counter, which also advances for skipped rows, and
                        ' PROGRESSIVOINVIO is fixed at 0 before the positional copy.
                        rstTemp.Fields("NRIGO").Value = clngNumeroRigo
                        rstTemp.Fields("PROGRESSIVOINVIO").Value = 0
                        ' Payment columns are copied by position, one place further on than in
                        ' Trasporto: CSV column n goes to table column n + 1. For example, CSV
                        ' column 2 lands in table column 3 and CSV column 5 in table column 6. The
                        ' table's column order must match the file's layout shifted by one. The
                        ' blanking loop clears table columns from 3 up to the second-to-last. The
                        ' first three and the last table column keep what was set above or their
                        ' defaults.
                        For IDX = 3 To rstTemp.Fields.Count - 2
                            rstTemp.Fields(IDX).Value = ""
                        Next

                        For IDX = 2 To rstCsv.Fields.Count - 1
                            ' The check is by name, so the 0 given to PROGRESSIVOINVIO above is
                            ' never replaced by whatever CSV column falls on its position. Every
                            ' other column in range is overwritten when the CSV value is not NULL.
                            If UCase(rstTemp.Fields(IDX + 1).Name) <> "PROGRESSIVOINVIO" Then
                                If IsDBNull(rstCsv.Fields(IDX).Value) = False Then
                                    rstTemp.Fields(IDX + 1).Value = Mid(rstCsv.Fields(IDX).Value, 1, rstTemp.Fields(IDX + 1).DefinedSize)
                                End If
                            End If
                        Next
                        rstTemp.Update()
SaltaPagamento:
                        clngNumeroRigo = clngNumeroRigo + 1
                        Try
                            Me.PBar.Value = clngNumeroRigo
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                        rstCsv.MoveNext()
                    Loop

                    rstCsv.Close()
                    rstCsv = Nothing

                    cnnConnessioneText.Close()
                    cnnConnessioneText = Nothing

                    rstTemp.Close()
                    rstTemp = Nothing

                    Try
                        Me.PBar.Value = Me.PBar.Minimum
                        Me.PBar.Refresh()
                    Catch ex As Exception

                    End Try

                End If

                ' Supplier article codes need the goods line registered by the DatiBeniServizi
                ' block, so this block must follow it.
                If IO.File.Exists(CartellaImportazioni & nomeFileArtF) = True Then

                    If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                        Kill(CartellaTemplate & "schema.ini")
                    End If
                    ' 5 equals the number of columns read below, fields 0 to 4.
                    basConversioni.CreateSchemaFile(CartellaTemplate, nomeFileArtF, 5)


                    If IO.File.Exists(CartellaTemplate & nomeFileArtF) = True Then
                        Kill(CartellaTemplate & nomeFileArtF)
                    End If
                    IO.File.Copy(CartellaImportazioni & nomeFileArtF, CartellaTemplate & nomeFileArtF)

                    cnnConnessioneText = New ADODB.Connection
                    cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                    cnnConnessioneText.Open()

                    rstCsv = New ADODB.Recordset
                    nomefile = nomeFileArtF
                    rstCsv.Open("SELECT * FROM [" & nomeFileArtF & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    rstTemp = New ADODB.Recordset
                    rstTemp.Open("SELECT * FROM R_ARTICOLIFORNITORE", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    If rstCsv.EOF = False Then
                        If chkIntestazioni.Checked = True Then
                            rstCsv.MoveNext()
                        End If
                    End If
                    clngNumeroRigo = 1
                    Try
                        Me.PBar.Maximum = rstCsv.RecordCount + 10
                    Catch ex As Exception

                    End Try
                    Do While rstCsv.EOF = False
                        strNumeroFattura = ""
                        strDataFattura = ""
                        strRigoDDT = ""

                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            strNumeroFattura = rstCsv.Fields(0).Value
                        End If

                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            strDataFattura = rstCsv.Fields(1).Value
                        End If

                        If Len(strNumeroFattura) = 0 And Len(strDataFattura) = 0 Then
                            GoTo SaltaArticoli
                        End If
                        lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")

                        If IsDBNull(rstCsv.Fields(2).Value) = False Then
                            strRigoDDT = rstCsv.Fields(2).Value
                        End If

                        ' A row with no line number is skipped without a message here. The same
                        ' gap in DatiBeniServizi ends the import.
                        If Len(strRigoDDT) = 0 Then
                            GoTo SaltaArticoli
                        End If
                        ' A line number that CLng cannot convert throws here, and the outer
                        ' handler ends the whole import rather than skipping the row. The same
                        ' applies in the ScontiMaggiorazione and AltriDatiGestionali blocks.
                        lvwItemLDT = ListaLDT.FindItemWithText("§" & strNumeroFattura & strDataFattura & Format(CLng(strRigoDDT), "0000") & "§")
                        ' A row is stored only when both the invoice and its goods line are known.
                        ' Anything else is skipped without a message. NRIGOPRINCIPALE then links
                        ' the row to the DatiBeniServizi record registered in ListaLDT.
                        If lvwItemFT Is Nothing = False Then
                            If lvwItemLDT Is Nothing = False Then
                                rstTemp.AddNew()
                                rstTemp.Fields("NTESTATA").Value = 0
                                rstTemp.Fields("NTESTATA").Value = CLng(lvwItemFT.SubItems(1).Text)
                            Else
                                GoTo SaltaArticoli
                            End If
                        Else
                            GoTo SaltaArticoli
                        End If
                        rstTemp.Fields("codiceaz").Value = FatturaPA.basModulo.CodAnaAzienda
                        ' NRIGO counts every row of this file, stored or skipped. NRIGOPRINCIPALE
                        ' points to the goods line the code belongs to.
                        rstTemp.Fields("NRIGO").Value = clngNumeroRigo
                        rstTemp.Fields("NRIGOPRINCIPALE").Value = 0

                        If lvwItemLDT Is Nothing = False Then
                            rstTemp.Fields("NRIGOPRINCIPALE").Value = CLng(lvwItemLDT.SubItems(1).Text)
                        Else
                            GoTo SaltaArticoli
                        End If
                        rstTemp.Fields("CODICETIPO").Value = ""
                        rstTemp.Fields("CODICEVALORE").Value = ""
                        ' Column 3 goes to CODICETIPO and column 4 to CODICEVALORE, both truncated
                        ' to their column widths.
                        If IsDBNull(rstCsv.Fields(3).Value) = False Then
                            rstTemp.Fields("CODICETIPO").Value = Mid(rstCsv.Fields(3).Value, 1, rstTemp.Fields("CODICETIPO").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(4).Value) = False Then
                            rstTemp.Fields("CODICEVALORE").Value = Mid(rstCsv.Fields(4).Value, 1, rstTemp.Fields("CODICEVALORE").DefinedSize)
                        End If

                        rstTemp.Update()
SaltaArticoli:
                        clngNumeroRigo = clngNumeroRigo + 1
                        Try
                            Me.PBar.Value = clngNumeroRigo
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                        rstCsv.MoveNext()
                    Loop

                    rstCsv.Close()
                    rstCsv = Nothing

                    cnnConnessioneText.Close()
                    cnnConnessioneText = Nothing

                    rstTemp.Close()
                    rstTemp = Nothing

                    Try
                        Me.PBar.Value = Me.PBar.Minimum
                        Me.PBar.Refresh()
                    Catch ex As Exception

                    End Try
                End If

                ' Discounts per line also rely on ListaLDT, so this block must follow the
                ' DatiBeniServizi block.
                If IO.File.Exists(CartellaImportazioni & nomeFileSconMagg) = True Then

                    If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                        Kill(CartellaTemplate & "schema.ini")
                    End If
                    ' 6 equals the number of columns read below, fields 0 to 5.
                    basConversioni.CreateSchemaFile(CartellaTemplate, nomeFileSconMagg, 6)

                    If IO.File.Exists(CartellaTemplate & nomeFileSconMagg) = True Then
                        Kill(CartellaTemplate & nomeFileSconMagg)
                    End If
                    IO.File.Copy(CartellaImportazioni & nomeFileSconMagg, CartellaTemplate & nomeFileSconMagg)
                    cnnConnessioneText = New ADODB.Connection
                    cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                    cnnConnessioneText.Open()

                    rstCsv = New ADODB.Recordset
                    nomefile = nomeFileSconMagg
                    rstCsv.Open("SELECT * FROM [" & nomeFileSconMagg & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    rstTemp = New ADODB.Recordset
                    rstTemp.Open("SELECT * FROM R_ScontiMaggiorazione", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    If rstCsv.EOF = False Then
                        If chkIntestazioni.Checked = True Then
                            rstCsv.MoveNext()
                        End If
                    End If
                    clngNumeroRigo = 1
                    Try
                        Me.PBar.Maximum = rstCsv.RecordCount + 10
                    Catch ex As Exception

                    End Try
                    Do While rstCsv.EOF = False
                        strNumeroFattura = ""
                        strDataFattura = ""
                        strRigoDDT = ""

                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            strNumeroFattura = rstCsv.Fields(0).Value
                        End If

                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            strDataFattura = rstCsv.Fields(1).Value
                        End If

                        If Len(strNumeroFattura) = 0 And Len(strDataFattura) = 0 Then
                            GoTo SaltaScontiMagg
                        End If
                        lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")

                        If IsDBNull(rstCsv.Fields(2).Value) = False Then
                            strRigoDDT = rstCsv.Fields(2).Value
                        End If
                        If Len(strRigoDDT) = 0 Then
                            GoTo SaltaScontiMagg
                        End If

                        lvwItemLDT = ListaLDT.FindItemWithText("§" & strNumeroFattura & strDataFattura & Format(CLng(strRigoDDT), "0000") & "§")
                        ' AddNew starts as soon as the invoice matches, before the goods line is
                        ' known. The CancelUpdate below undoes it when ListaLDT has no such line.
                        If lvwItemFT Is Nothing = False Then
                            rstTemp.AddNew()
                            rstTemp.Fields("NTESTATA").Value = 0
                            rstTemp.Fields("NTESTATA").Value = CLng(lvwItemFT.SubItems(1).Text)
                        Else
                            GoTo SaltaScontiMagg
                        End If
                        rstTemp.Fields("codiceaz").Value = FatturaPA.basModulo.CodAnaAzienda
                        rstTemp.Fields("NRIGO").Value = clngNumeroRigo
                        rstTemp.Fields("NRIGOPRINCIPALE").Value = 0

                        ' A discount whose goods line is not in ListaLDT is skipped without a
                        ' message.
                        If lvwItemLDT Is Nothing = False Then
                            rstTemp.Fields("NRIGOPRINCIPALE").Value = CLng(lvwItemLDT.SubItems(1).Text)
                        Else
                            ' As in the LineaDDT block, CancelUpdate keeps the next AddNew from
                            ' saving this half-filled row with NRIGOPRINCIPALE 0.
                            rstTemp.CancelUpdate()
                            GoTo SaltaScontiMagg
                        End If
                        rstTemp.Fields("TIPOSCONTO").Value = ""
                        rstTemp.Fields("IMPORTOSCONTO").Value = ""
                        rstTemp.Fields("PERCENTUALESCONTO").Value = ""

                        ' Column 3 goes to TIPOSCONTO, 4 to PERCENTUALESCONTO and 5 to
                        ' IMPORTOSCONTO.
                        If IsDBNull(rstCsv.Fields(3).Value) = False Then
                            rstTemp.Fields("TIPOSCONTO").Value = Mid(rstCsv.Fields(3).Value, 1, rstTemp.Fields("TIPOSCONTO").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(4).Value) = False Then
                            rstTemp.Fields("PERCENTUALESCONTO").Value = Mid(rstCsv.Fields(4).Value, 1, rstTemp.Fields("PERCENTUALESCONTO").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(5).Value) = False Then
                            rstTemp.Fields("IMPORTOSCONTO").Value = Mid(rstCsv.Fields(5).Value, 1, rstTemp.Fields("IMPORTOSCONTO").DefinedSize)
                        End If

                        rstTemp.Update()

SaltaScontiMagg:
                        clngNumeroRigo = clngNumeroRigo + 1
                        Try
                            Me.PBar.Value = clngNumeroRigo
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                        rstCsv.MoveNext()
                    Loop

                    rstCsv.Close()
                    rstCsv = Nothing

                    cnnConnessioneText.Close()
                    cnnConnessioneText = Nothing

                    rstTemp.Close()
                    rstTemp = Nothing

                    Try
                        Me.PBar.Value = Me.PBar.Minimum
                        Me.PBar.Refresh()
                    Catch ex As Exception

                    End Try
                End If
                ' Other management data per line also relies on ListaLDT, so this block must
                ' follow the DatiBeniServizi block.
                If IO.File.Exists(CartellaImportazioni & nomeFileADG) = True Then

                    If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                        Kill(CartellaTemplate & "schema.ini")
                    End If
                    ' 7 equals the number of columns read below, fields 0 to 6.
                    basConversioni.CreateSchemaFile(CartellaTemplate, nomeFileADG, 7)

                    If IO.File.Exists(CartellaTemplate & nomeFileADG) = True Then
                        Kill(CartellaTemplate & nomeFileADG)
                    End If
                    IO.File.Copy(CartellaImportazioni & nomeFileADG, CartellaTemplate & nomeFileADG)
                    cnnConnessioneText = New ADODB.Connection
                    cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                    cnnConnessioneText.Open()

                    rstCsv = New ADODB.Recordset
                    nomefile = nomeFileADG
                    rstCsv.Open("SELECT * FROM [" & nomeFileADG & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    rstTemp = New ADODB.Recordset
                    rstTemp.Open("SELECT * FROM R_AltriDatiGestionali", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    If rstCsv.EOF = False Then
                        If chkIntestazioni.Checked = True Then
                            rstCsv.MoveNext()
                        End If
                    End If
                    clngNumeroRigo = 1
                    Try
                        Me.PBar.Maximum = rstCsv.RecordCount + 10
                    Catch ex As Exception

                    End Try
                    Do While rstCsv.EOF = False
                        strNumeroFattura = ""
                        strDataFattura = ""
                        strRigoDDT = ""

                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            strNumeroFattura = rstCsv.Fields(0).Value
                        End If

                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            strDataFattura = rstCsv.Fields(1).Value
                        End If

                        If Len(strNumeroFattura) = 0 And Len(strDataFattura) = 0 Then
                            GoTo SaltaAltriDati
                        End If
                        lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")

                        If IsDBNull(rstCsv.Fields(2).Value) = False Then
                            strRigoDDT = rstCsv.Fields(2).Value
                        End If
                        If Len(strRigoDDT) = 0 Then
                            GoTo SaltaAltriDati
                        End If

                        lvwItemLDT = ListaLDT.FindItemWithText("§" & strNumeroFattura & strDataFattura & Format(CLng(strRigoDDT), "0000") & "§")
                        If lvwItemFT Is Nothing = False Then
                            rstTemp.AddNew()
                            rstTemp.Fields("NTESTATA").Value = 0
                            rstTemp.Fields("NTESTATA").Value = CLng(lvwItemFT.SubItems(1).Text)
                        Else
                            GoTo SaltaAltriDati
                        End If
                        rstTemp.Fields("codiceaz").Value = FatturaPA.basModulo.CodAnaAzienda
                        rstTemp.Fields("NRIGO").Value = clngNumeroRigo
                        rstTemp.Fields("NRIGOPRINCIPALE").Value = 0

                        ' A row whose goods line is not in ListaLDT is skipped without a message.
                        If lvwItemLDT Is Nothing = False Then
                            rstTemp.Fields("NRIGOPRINCIPALE").Value = CLng(lvwItemLDT.SubItems(1).Text)
                        Else
                            ' CancelUpdate again discards the pending row so that the next AddNew
                            ' does not save it.
                            rstTemp.CancelUpdate()
                            GoTo SaltaAltriDati
                        End If
                        rstTemp.Fields("TIPODATO").Value = ""
                        rstTemp.Fields("RIFERIMENTOTESTO").Value = ""
                        rstTemp.Fields("RIFERIMENTONUMERO").Value = ""
                        rstTemp.Fields("RIFERIMENTODATA").Value = ""

                        ' Column 3 goes to TIPODATO, 4 to RIFERIMENTOTESTO, 5 to RIFERIMENTONUMERO
                        ' and 6 to RIFERIMENTODATA, all as truncated text.
                        If IsDBNull(rstCsv.Fields(3).Value) = False Then
                            rstTemp.Fields("TIPODATO").Value = Mid(rstCsv.Fields(3).Value, 1, rstTemp.Fields("TIPODATO").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(4).Value) = False Then
                            rstTemp.Fields("RIFERIMENTOTESTO").Value = Mid(rstCsv.Fields(4).Value, 1, rstTemp.Fields("RIFERIMENTOTESTO").DefinedSize)
                        End If

                        If IsDBNull(rstCsv.Fields(5).Value) = False Then
                            rstTemp.Fields("RIFERIMENTONUMERO").Value = Mid(rstCsv.Fields(5).Value, 1, rstTemp.Fields("RIFERIMENTONUMERO").DefinedSize)
                        End If
                        If IsDBNull(rstCsv.Fields(6).Value) = False Then
                            rstTemp.Fields("RIFERIMENTODATA").Value = Mid(rstCsv.Fields(6).Value, 1, rstTemp.Fields("RIFERIMENTODATA").DefinedSize)
                        End If

                        rstTemp.Update()

SaltaAltriDati:
                        clngNumeroRigo = clngNumeroRigo + 1
                        Try
                            Me.PBar.Value = clngNumeroRigo
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                        rstCsv.MoveNext()
                    Loop

                    rstCsv.Close()
                    rstCsv = Nothing

                    cnnConnessioneText.Close()
                    cnnConnessioneText = Nothing

                    rstTemp.Close()
                    rstTemp = Nothing

                End If

                If IO.File.Exists(CartellaImportazioni & nomeFileAllegati) = True Then
                    ' allegatoCopiato and ExtensionFile are declared once for the block and
                    ' overwritten for every row that reaches the extension check.
                    Dim allegatoCopiato As Boolean = False
                    Dim ExtensionFile As String = ""

                    If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                        Kill(CartellaTemplate & "schema.ini")
                    End If
                    ' 3 equals the number of columns read below, fields 0 to 2: invoice number,
                    ' date and attachment file name.
                    basConversioni.CreateSchemaFile(CartellaTemplate, nomeFileAllegati, 3)


                    If IO.File.Exists(CartellaTemplate & nomeFileAllegati) = True Then
                        Kill(CartellaTemplate & nomeFileAllegati)
                    End If
                    IO.File.Copy(CartellaImportazioni & nomeFileAllegati, CartellaTemplate & nomeFileAllegati)

                    cnnConnessioneText = New ADODB.Connection
                    cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                    cnnConnessioneText.Open()
                    rstCsv = New ADODB.Recordset
                    nomefile = nomeFileAllegati
                    rstCsv.Open("SELECT * FROM [" & nomeFileAllegati & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    rstTemp = New ADODB.Recordset
                    rstTemp.Open("SELECT * FROM ALLEGATIDOC", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    If rstCsv.EOF = False Then
                        If chkIntestazioni.Checked = True Then
                            rstCsv.MoveNext()
                        End If
                    End If
                    clngNumeroRigo = 1
                    Try
                        Me.PBar.Maximum = rstCsv.RecordCount + 10
                    Catch ex As Exception

                    End Try
                    Do While rstCsv.EOF = False
                        strNumeroFattura = ""
                        strDataFattura = ""
                        strRigoDDT = ""

                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            strNumeroFattura = rstCsv.Fields(0).Value
                        End If

                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            strDataFattura = rstCsv.Fields(1).Value
                        End If

                        If Len(strNumeroFattura) = 0 And Len(strDataFattura) = 0 Then
                            GoTo SaltaAllegati
                        End If
                        lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")

                        ' A NULL or empty file name skips the row without a message, and the
                        ' counter still advances.
                        If IsDBNull(rstCsv.Fields(2).Value) = False Then
                            If Len(rstCsv.Fields(2).Value) > 0 Then
                                ' The file named in column 2 must exist under the import folder.
                                ' PercorsoInCartella also rejects names whose full path leaves
                                ' that folder, such as ones starting with "..\".
                                ' CartellaImportazioni already ends in "\", so the joined path
                                ' contains a doubled separator; GetFullPath collapses it before
                                ' the comparison. A rejected row shows a message, but the loop
                                ' carries on with the next row.
                                If IO.File.Exists(CartellaImportazioni & "\" & rstCsv.Fields(2).Value) = False OrElse PercorsoInCartella(CartellaImportazioni, CartellaImportazioni & "\" & rstCsv.Fields(2).Value) = False Then
                                    MsgBox("Allegato " & rstCsv.Fields(2).Value & " inesistente nella cartella " & CartellaImportazioni & " file csv " & nomeFileAllegati & ", per la fattura " & strNumeroFattura & " " & strDataFattura & "  riga " & clngNumeroRigo & ". L'importazione non è andata a buon fine.", MsgBoxStyle.Critical, "Controllo:")
                                Else

                                    ExtensionFile = ""
                                    Try
                                        ' The extension is taken from the first "." for at most
                                        ' five characters and lowercased. "Scan.PDF" gives ".pdf",
                                        ' but "a.b.pdf" gives ".b.pd" and is rejected. A name
                                        ' without a dot, or any failure in this step, leaves
                                        ' ExtensionFile empty, which is also rejected.
                                        IDX = InStr(1, rstCsv.Fields(2).Value, ".")
                                        If IDX > 0 Then
                                            ExtensionFile = LCase(Mid(rstCsv.Fields(2).Value, IDX, 5))
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    ' Select Case compares whole strings, and ExtensionFile was
                                    ' lowercased above, so ".PDF" already reads ".pdf". A name
                                    ' such as "x.pdfa" gives ".pdfa" and is rejected.
                                    Select Case ExtensionFile
                                        ' Only these four extensions pass, so ".tif" is rejected
                                        ' while ".tiff" is accepted. allegatoCopiato is set on
                                        ' every pass: True only here, False otherwise. The GoTo
                                        ' only jumps over the False assignment.
                                        Case ".txt", ".xml", ".tiff", ".pdf"
                                            allegatoCopiato = True
                                            GoTo ok
                                    End Select
                                    allegatoCopiato = False
ok:
                                    If allegatoCopiato = False Then
                                        MsgBox("Allegato " & rstCsv.Fields(2).Value & " non valido, fomrati ammessi 'txt xml tiff pdf', cartella " & CartellaImportazioni & " file csv " & nomeFileAllegati & ", per la fattura " & strNumeroFattura & " " & strDataFattura & "  riga " & clngNumeroRigo & ". L'importazione non è andata a buon fine.", MsgBoxStyle.Critical, "Controllo:")
                                    Else
                                        ' An attachment with a valid file but an unknown invoice
                                        ' is skipped without a message. In that case nothing is
                                        ' copied to PathAllegati.
                                        If Not lvwItemFT Is Nothing Then
                                            rstTemp.AddNew()
                                            rstTemp.Fields("NTESTATA").Value = 0
                                            rstTemp.Fields("NTESTATA").Value = CLng(lvwItemFT.SubItems(1).Text)
                                        Else
                                            GoTo SaltaAllegati
                                        End If
                                        ' The file itself is copied into basModulo.PathAllegati.
                                        ' Only its name goes into ALLEGATIDOC.
                                        Dim DestinazioneAllegato As String = basModulo.PathAllegati & "\" & rstCsv.Fields(2).Value

                                        Dim i As Int16 = 0
                                        ' An attachment whose name already exists in PathAllegati
                                        ' is stored as "Copia 1" plus the name, then "Copia 2" and
                                        ' so on, with no space before the name. For example,
                                        ' "fattura.pdf" becomes "Copia 1fattura.pdf". An existing
                                        ' file is therefore never overwritten. NOMEFILE records
                                        ' the name actually used, cut to the column width.
                                        Do While IO.File.Exists(DestinazioneAllegato)
                                            i = i + 1
                                            DestinazioneAllegato = basModulo.PathAllegati & "\" & "Copia " & i.ToString & rstCsv.Fields(2).Value
                                        Loop

                                        ' File.Copy is called without the overwrite flag. The loop
                                        ' above has just found a free name, so the copy goes to a
                                        ' new file.
                                        IO.File.Copy(CartellaImportazioni & "\" & rstCsv.Fields(2).Value, DestinazioneAllegato)
                                        rstTemp.Fields("NOMEFILE").Value = Mid(System.IO.Path.GetFileName(DestinazioneAllegato), 1, rstTemp.Fields("NOMEFILE").DefinedSize)
                                        rstTemp.Update()
                                    End If
                                End If
                            End If
                        End If

SaltaAllegati:
                        clngNumeroRigo = clngNumeroRigo + 1
                        Try
                            Me.PBar.Value = clngNumeroRigo
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                        rstCsv.MoveNext()
                    Loop

                    rstCsv.Close()
                    rstCsv = Nothing

                    cnnConnessioneText.Close()
                    cnnConnessioneText = Nothing

                    rstTemp.Close()
                    rstTemp = Nothing

                End If

                If IO.File.Exists(CartellaImportazioni & nomeFileRitenute) = True Then

                    If IO.File.Exists(CartellaTemplate & "schema.ini") = True Then
                        Kill(CartellaTemplate & "schema.ini")
                    End If
                    ' 6 equals the number of columns read below, fields 0 to 5.
                    basConversioni.CreateSchemaFile(CartellaTemplate, nomeFileRitenute, 6)

                    If IO.File.Exists(CartellaTemplate & nomeFileRitenute) = True Then
                        Kill(CartellaTemplate & nomeFileRitenute)
                    End If
                    IO.File.Copy(CartellaImportazioni & nomeFileRitenute, CartellaTemplate & nomeFileRitenute)
                    cnnConnessioneText = New ADODB.Connection
                    cnnConnessioneText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTemplate & ";Extended Properties=""text;HDR=Yes;FMT=Delimited;"""
                    cnnConnessioneText.Open()

                    rstCsv = New ADODB.Recordset
                    nomefile = nomeFileRitenute
                    rstCsv.Open("SELECT * FROM [" & nomeFileRitenute & "]", cnnConnessioneText, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    rstTemp = New ADODB.Recordset
                    rstTemp.Open("SELECT * FROM R_DatiRitenuta", cnnConnessioneTemp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    If rstCsv.EOF = False Then
                        If chkIntestazioni.Checked = True Then
                            rstCsv.MoveNext()
                        End If
                    End If
                    clngNumeroRigo = 1
                    Try
                        Me.PBar.Maximum = rstCsv.RecordCount + 10
                    Catch ex As Exception

                    End Try
                    Do While rstCsv.EOF = False
                        ' The counter is reset at the top of every row, so NRIGO is 1 for every
                        ' withholding row and the bar stays near the start.
                        clngNumeroRigo = 1
                        strNumeroFattura = ""
                        strDataFattura = ""
                        strRigoDDT = ""

                        If IsDBNull(rstCsv.Fields(0).Value) = False Then
                            strNumeroFattura = rstCsv.Fields(0).Value
                        End If

                        If IsDBNull(rstCsv.Fields(1).Value) = False Then
                            strDataFattura = rstCsv.Fields(1).Value
                        End If

                        If Len(strNumeroFattura) = 0 And Len(strDataFattura) = 0 Then
                            GoTo SaltaRitenute
                        End If
                        lvwItemFT = ListaFT.FindItemWithText("§" & strNumeroFattura & strDataFattura & "§")

                        ' A withholding row is stored only when columns 2 to 5 are all present and
                        ' not empty and columns 3 and 4 are numeric. Any other row is skipped
                        ' without a message. These four values are written without Mid truncation.
                        If IsDBNull(rstCsv.Fields(2).Value) = False Then
                            If Len(rstCsv.Fields(2).Value) > 0 Then
                                If IsDBNull(rstCsv.Fields(3).Value) = False Then
                                    If Len(rstCsv.Fields(3).Value) > 0 Then
                                        If IsDBNull(rstCsv.Fields(4).Value) = False Then
                                            If Len(rstCsv.Fields(4).Value) > 0 Then
                                                If IsDBNull(rstCsv.Fields(5).Value) = False Then
                                                    If Len(rstCsv.Fields(5).Value) > 0 Then
                                                        If IsNumeric(rstCsv.Fields(3).Value) = True Then
                                                            If IsNumeric(rstCsv.Fields(4).Value) = True Then

                                                                ' An unknown invoice is skipped silently here too.
                                                                If Not lvwItemFT Is Nothing Then
                                                                    rstTemp.AddNew()
                                                                    rstTemp.Fields("NTESTATA").Value = 0
                                                                    rstTemp.Fields("NTESTATA").Value = CLng(lvwItemFT.SubItems(1).Text)
                                                                Else
                                                                    GoTo SaltaRitenute
                                                                End If

                                                                rstTemp.Fields("CODICEAZ").Value = FatturaPA.basModulo.CodAnaAzienda
                                                                rstTemp.Fields("NRIGO").Value = clngNumeroRigo
                                                                ' Column 2 goes to TIPORITENUTA, 3 to
                                                                ' ALIQUOTARITENUTA, 4 to IMPORTORITENUTA and 5 to
                                                                ' CAUSALEPAGAMENTO. Here the rate comes before the
                                                                ' amount, whereas in DatiGenerali column 5 is the
                                                                ' amount and column 6 the rate.
                                                                rstTemp.Fields("TIPORITENUTA").Value = rstCsv.Fields(2).Value
                                                                rstTemp.Fields("ALIQUOTARITENUTA").Value = rstCsv.Fields(3).Value
                                                                rstTemp.Fields("IMPORTORITENUTA").Value = rstCsv.Fields(4).Value
                                                                rstTemp.Fields("CAUSALEPAGAMENTO").Value = rstCsv.Fields(5).Value
                                                                rstTemp.Update()
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If


SaltaRitenute:
                        clngNumeroRigo = clngNumeroRigo + 1
                        Try
                            Me.PBar.Value = clngNumeroRigo
                            Me.PBar.Refresh()
                        Catch ex As Exception

                        End Try
                        rstCsv.MoveNext()
                    Loop

                    rstCsv.Close()
                    rstCsv = Nothing

                    cnnConnessioneText.Close()
                    cnnConnessioneText = Nothing

                    rstTemp.Close()
                    rstTemp = Nothing

                End If
                ' This point is reached only when no block jumped to Salta, so ImportVero and the
                ' completion message run only after every file was read without an abort.
                Try
                    Me.PBar.Value = Me.PBar.Minimum
                    Me.PBar.Refresh()
                Catch ex As Exception

                End Try
                ' Closing and reopening leaves the temporary connection open while ImportVero runs
                ' and when Salta closes it afterwards.
                cnnConnessioneTemp.Close()

                cnnConnessioneTemp.Open()
                ' An exception raised inside ImportVero goes to the outer Catch, so the completion
                ' message below is shown only when ImportVero returns normally.
                ImportVero()
                MsgBox("Importazione terminata.", MsgBoxStyle.Information, Me.Text)

            End If

' Salta is reached both after a completed import and from every abort above. It closes the
' temporary connection and re-enables the form. An exception raised in any step skips this block
' and goes to the outer Catch instead.
Salta:
            Try
                cnnConnessioneTemp.Close()
            Catch ex As Exception

            End Try
            Try
                rstCsv.Close()
            Catch ex As Exception

            End Try
            Try
                cnnConnessioneText.Close()
            Catch ex As Exception

            End Try
            Try
                cnnConnessioneTemp = Nothing
                cnnConnessioneText = Nothing
                rstCsv = Nothing
                rstTemp = Nothing
            Catch ex As Exception

            End Try
            Me.Enabled = True
            Me.UseWaitCursor = False
            Try
                ' Only ListaFT is disposed here.
                ListaFT.Dispose()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' nomefile holds the CSV being read when the error occurred, or "INIZIO" if no file
            ' had been opened yet. Each block sets it before opening its file so the logged
            ' message names the right file.
            FatturaPA.basGestioneErrore.GestioneErroreNet(0, ex.Message & " " & nomefile, Me.Text, False)
        End Try
        ' These lines run after both normal and error exits, because the Catch above does not
        ' rethrow. Closing a connection that is already closed or released throws, and that is
        ' ignored.
        Try
            ' On the exception path Salta was skipped, so rstTemp can still hold a row started
            ' with AddNew. CancelUpdate drops that row before Close, which ADO refuses while an
            ' edit is pending.
            rstTemp.CancelUpdate()
        Catch ex As Exception

        End Try
        Try
            rstTemp.Close()
        Catch ex As Exception

        End Try
        Try
            rstCsv.Close()
        Catch ex As Exception

        End Try
        Try
            cnnConnessioneTemp.Close()
        Catch ex As Exception

        End Try
        Try
            cnnConnessioneText.Close()
        Catch ex As Exception

        End Try
        cnnConnessioneText = Nothing
        ' The form is re-enabled here as well, so an error caught above never leaves it disabled
        ' with the wait cursor on.
        Me.Enabled = True
        Me.UseWaitCursor = False
    End Sub

    ''' <summary>
    ''' Returns True when percorso, made absolute, lies inside cartella. The folder gets exactly one
    ''' trailing "\" before the comparison, so folder "D:\in" does not accept "D:\inbox\x.pdf". The
    ''' comparison ignores case, as Windows paths do. An empty folder stands for the current
    ''' directory. Any path GetFullPath cannot handle, for example one with invalid characters,
    ''' returns False rather than throwing.
    ''' </summary>
    Private Function PercorsoInCartella(cartella As String, percorso As String) As Boolean
        Try
            ' Worked example: for cartella "C:\imp\", GetFullPath gives "C:\imp\", TrimEnd gives
            ' "C:\imp", and the appended separator restores "C:\imp\". A percorso of
            ' "C:\imp\\sub\a.pdf" becomes "C:\imp\sub\a.pdf" and passes, while "C:\imp\\..\a.pdf"
            ' becomes "C:\a.pdf" and fails.
            Dim cartellaCompleta As String = IO.Path.GetFullPath(If(String.IsNullOrEmpty(cartella), ".", cartella)).TrimEnd("\"c) & "\"
            ' A relative percorso is resolved against the current directory, the same base used
            ' for an empty folder, so both sides are compared as absolute paths.
            Dim percorsoCompleto As String = IO.Path.GetFullPath(percorso)
            ' The ordinal ignore-case comparison matches characters one by one without culture
            ' rules, so the result does not depend on the regional settings.
            Return percorsoCompleto.StartsWith(cartellaCompleta, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
