' Manages the attachment list of one document, identified by its header number, in the ListView2
' control. Every attached file lives in the shared PathAllegati folder, and the ALLEGATIDOC table
' records only its name. InizializzaOggetto must run first: it stores the tab page whose caption
' shows the count, prepares the folders and loads the saved names. Files then arrive through the
' file dialog, drag and drop or the external scanner program. Deleting moves a file into the
' CESTINO subfolder, renaming copies it under a new name, and SalvaAllegati rewrites the table
' rows from the current list order.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports ADODB
Imports System.IO
Public Class AllegatiDoc

    ''' <summary>
    ''' Guards ListViewItemDrag. Every assignment in this class sets it to False, so an item drag
    ''' always starts.
    ''' </summary>
    Dim InDrag As Boolean = False
    ''' <summary>
    ''' Set by InizializzaOggetto when the attachment folder is missing or initialisation fails.
    ''' While it is True, CaricaFile refuses every new file.
    ''' </summary>
    Dim Errore As Boolean = False
    ''' <summary>
    ''' Tab page whose caption FileSystemWatcher1_Changed rewrites with the attachment count. It
    ''' stays Nothing until InizializzaOggetto runs.
    ''' </summary>
    Dim TA As TabPage


    ''' <summary>
    ''' Opens only the first selected item's file, through the path held in its Tag. If items exist
    ''' but none is selected, Item(0) throws and the empty Catch swallows it.
    ''' </summary>
    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApri.Click, ListView2.DoubleClick
        If ListView2.Items.Count = 0 Then Exit Sub
        Try
            basModulo.ApriFile(ListView2.SelectedItems.Item(0).Tag)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Handles two kinds of drop. Files from outside are copied into the attachment folder one by
    ''' one. A ListViewItem dragged inside the list is moved to the position of the item under the
    ''' pointer.
    ''' </summary>
    Private Sub ListViewDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView2.DragDrop

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            Dim items As New ListViewItem
            Dim MyFiles() As String, i As Integer

            MyFiles = e.Data.GetData(DataFormats.FileDrop)
            For i = 0 To MyFiles.Length - 1
                CaricaFile(MyFiles(i))
            Next

        Else

            Try
                Dim p As Point = ListView2.PointToClient(New Point(e.X, e.Y))
                Dim dropItem As ListViewItem = ListView2.GetItemAt(p.X, p.Y)
                If dropItem Is Nothing Then Return
                Dim dropIndex As Integer = dropItem.Index
                Dim i As Integer
                ' The selection is copied into an array first, because each Remove below changes
                ' SelectedItems while the loop is still running.
                Dim dragIndices(ListView2.SelectedItems.Count) As ListViewItem
                For i = 0 To ListView2.SelectedItems.Count - 1
                    dragIndices(i) = ListView2.SelectedItems.Item(i)
                Next
                ListView2.View = View.Details
                ' Worked example with items A0, B1, C2, D3. Dropping B onto D gives an insert
                ' index of 4 and yields A, C, D, B, so the item lands after the target. Dropping D
                ' onto B gives an index of 1 and yields A, D, B, C, so it lands before the target.
                For i = 0 To ListView2.SelectedItems.Count - 1
                    Dim dragItem As ListViewItem = dragIndices(i)
                    Dim itemIndex As Integer = dropIndex
                    ' Dropping an item on itself stops the whole move, so any remaining selected
                    ' items are not moved.
                    If dragItem.Index = itemIndex Then
                        Exit For
                    ElseIf dragItem.Index < itemIndex Then
                        itemIndex = itemIndex + 1
                    Else
                        itemIndex = dropIndex + i
                    End If
                    ' A clone is inserted before the original is removed. Removing first would
                    ' shift the indices that itemIndex was computed from.
                    Dim insertitem As ListViewItem = dragItem.Clone
                    ListView2.Items.Insert(itemIndex, insertitem)
                    ListView2.Items.Remove(dragItem)
                Next
                ListView2.View = View.Tile
            Catch ex As Exception
            End Try

        End If

    End Sub


    ''' <summary>
    ''' Copies one file into PathAllegati and appends it to the list with its size. Every failure
    ''' ends with a message or silently, and the list is left unchanged.
    ''' </summary>
    Private Sub CaricaFile(ByVal NFile As String)
        Try
            If Errore = True Then Exit Sub
            Dim NomeFileSorgente As String = ""
            Dim Item As New ListViewItem
            Dim FLC As FileInfo

            Dim Co As Boolean
            Dim i As Integer
            Dim Cnome As String
            Dim RsCopia As New Recordset
            Dim Estensione As String


            Cnome = Path.GetFileName(NFile)
            Estensione = System.IO.Path.GetExtension(NFile)
            ' An empty extension is accepted here as well, so files without an extension pass this
            ' check.
            Select Case LCase(Estensione)
                Case ".txt", ".pdf", ".tif", ".xml", ""
                Case Else
                    MsgBox("E' possibile allegare soli file di tipo txt, xml, pdf/a e tif")
                    Exit Sub
            End Select


            If System.IO.File.Exists(NFile) = True Then
                ' On a name clash the copy gets a numbered prefix with no space before the name.
                ' For example, report.pdf becomes "Copia 1report.pdf", then "Copia 2report.pdf",
                ' up to "Copia 100report.pdf". If all 100 names are taken, the user is told and
                ' the file is not attached.
                If System.IO.File.Exists(PathAllegati & "\" & Cnome) = True Then
                    Co = False
                    i = 1
                    Do While Co = False
                        If System.IO.File.Exists(PathAllegati & "\" & "Copia " & i & Cnome) = False Then
                            Co = True
                            Cnome = "Copia " & i & Cnome
                        End If
                        i = i + 1
                        If i > 100 Then Exit Do
                    Loop
                    If Co = False Then
                        MsgBox("Il file " & basModulo.PathAllegati & "\" & System.IO.Path.GetFileName(NFile) & " esiste già", MsgBoxStyle.Information, "Controllo:")
                        Exit Sub
                    End If
                End If
            End If

            Try
                ' If the copy fails, the file is not attached and the error is shown. Only Text is
                ' saved and reloading rebuilds the path from PathAllegati.
                FileCopy(NFile, PathAllegati & "\" & Cnome)
                NomeFileSorgente = PathAllegati & "\" & Cnome
            Catch exError As Exception
                MsgBox(exError.Message, MsgBoxStyle.Critical, "Controllo:")
                Exit Sub
            End Try

            ' The Tag keeps the full path inside the attachment folder, and the Text keeps the
            ' name that SalvaAllegati stores.
            If System.IO.File.Exists(NomeFileSorgente) = True Then
                FLC = New FileInfo(NomeFileSorgente)
                Item = New ListViewItem
                Item.Text = Cnome
                Item.Tag = NomeFileSorgente
                Item.SubItems.Add(RestituisciDimensioneEmail(CDec(FLC.Length)))
                ListView2.Items.Add(Item)
            End If

            ' Icons are rebuilt for the whole list, not only for the new item.
            Dim FiI As New FileIcons
            FiI.GetFileIcons(ListView2)

        Catch exError As Exception
        End Try

    End Sub

    ''' <summary>
    ''' An external file drop is offered as Copy. An internal drag is recognised by its second data
    ''' format name and offered as Move. Any other data leaves the effect unset, so the list does
    ''' not accept it.
    ''' </summary>
    Private Sub ListViewDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView2.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        ElseIf e.Data.GetFormats().Length > 1 AndAlso e.Data.GetFormats()(1).Equals("System.Windows.Forms.ListViewItem") Then
            e.Effect = DragDropEffects.Move
            InDrag = False
        Else
            InDrag = False
        End If
    End Sub

    ''' <summary>
    ''' When the pointer leaves the list with items selected, this starts a new drag that carries
    ''' their full paths in FileDrop and string formats. This lets the files be dropped on other
    ''' programs.
    ''' </summary>
    Private Sub ListView2_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DragLeave
        Try
            Dim I As Short
            Dim ContaSel As Short = 0
            Dim J As Short = 0
            If ListView2.Items.Count > 0 Then
                For I = 0 To ListView2.Items.Count - 1
                    If ListView2.Items.Item(I).Selected = True Then
                        ContaSel = ContaSel + 1
                    End If
                Next I
            End If
            If ContaSel > 0 Then
                ' The count is turned into the array's upper bound. For example, 3 selected items
                ' give CartellaFile(2), which has slots 0 to 2.
                ContaSel = ContaSel - 1
                Dim CartellaFile(ContaSel) As String
                If ListView2.Items.Count > 0 Then
                    For I = 0 To ListView2.Items.Count - 1
                        If ListView2.Items.Item(I).Selected = True Then
                            CartellaFile(J) = ListView2.Items.Item(I).Tag
                            J = J + 1
                        End If
                    Next I
                    Dim dao As System.Windows.Forms.DataObject = New System.Windows.Forms.DataObject(System.Windows.Forms.DataFormats.FileDrop, CartellaFile)
                    dao.SetData(DataFormats.StringFormat, CartellaFile)
                    Me.DoDragDrop(dao, DragDropEffects.Copy)
                End If
            End If
        Catch ex As Exception
            InDrag = False
        End Try
    End Sub

    ''' <summary>
    ''' Starts the internal drag with the ListViewItem itself as the data, which ListViewDragEnter
    ''' and ListViewDragDrop then treat as a move.
    ''' </summary>
    Private Sub ListViewItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListView2.ItemDrag
        If InDrag = False Then
            Me.DoDragDrop(e.Item, DragDropEffects.Move)
        End If
    End Sub

    ''' <summary>
    ''' Divides by 1024 at most twice and formats with two decimals in the current culture. For
    ''' example, 500 becomes "500.00  byte", 1536 becomes "1.50  KB" and 3145728 becomes "3.00  MB".
    ''' Larger sizes stay in MB. Any exception leaves the initial "0".
    ''' </summary>
    Public Function RestituisciDimensioneEmail(ByVal Dime As Decimal) As String

        RestituisciDimensioneEmail = "0"
        Try
            If Dime >= 1024 Then
                Dime = Dime / 1024
                If Dime >= 1024 Then
                    Dime = Dime / 1024
                    RestituisciDimensioneEmail = FormatNumber(Dime, 2) & "  MB"
                Else
                    RestituisciDimensioneEmail = FormatNumber(Dime, 2) & "  KB"
                End If
            Else
                RestituisciDimensioneEmail = FormatNumber(Dime, 2) & "  byte"
            End If
        Catch ex As Exception
        End Try
    End Function

    Private Sub cmdCarica_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCarica.Click
        Dim oDialog As New System.Windows.Forms.OpenFileDialog
        Dim Cfile As String
        Dim Cartelle() As String
        Dim Ca As Integer


        oDialog.FileName = ""

        ' Under TsPlus the dialog starts on the client share path instead of the user's Documents
        ' folder.
        If basModulo.TsPlus = True Then
            oDialog.InitialDirectory = "\\tsclient\webfile\"
        Else
            oDialog.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End If


        oDialog.Filter = "TXT non strutturato (*.txt)|*.txt|" _
            & "TXT strutturato (*.xml)|*.xml|" _
            & "TIFF (*.tif)|*.tif|" _
            & "PDF/A (*.pdf)|*.pdf"
        oDialog.ShowDialog()

        ' On cancel, FileNames is empty, GetUpperBound returns -1 and no file is loaded.
        Cartelle = oDialog.FileNames

        For Ca = 0 To Cartelle.GetUpperBound(0)
            Cfile = Cartelle(Ca)
            CaricaFile(Cfile)
        Next Ca

    End Sub

    ''' <summary>
    ''' Outside TsPlus, this passes each selected item's path to basModulo.ApriFile.
    ''' </summary>
    Private Sub cmdSalvaConNome_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalvaConNome.Click
        Dim i As Integer
        Dim oDialog As New System.Windows.Forms.SaveFileDialog
        Dim CNome As String = ""


        If basModulo.TsPlus = True Then
            MsgBox("Operazione disponibile solo nella versione desktop", MsgBoxStyle.Information, "Controllo:")
            Exit Sub
        End If

        If ListView2.SelectedItems.Count > 0 Then
            For i = 0 To ListView2.SelectedItems.Count - 1
                basModulo.ApriFile(ListView2.SelectedItems.Item(i).Tag)
            Next i
        End If

    End Sub

    Private Sub cmdRinomina_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRinomina.Click
        Try
            Dim MyFile As FileInfo
            Dim NomeCopia As String
            Dim NomeFile As String
            Dim NomeNuovo As String

        If basModulo.TsPlus = True Then
            MsgBox("Operazione disponibile solo nella versione desktop", MsgBoxStyle.Information, "Controllo:")
            Exit Sub
        End If

        If ListView2.SelectedItems.Count = 0 Then Exit Sub

            MyFile = New FileInfo(ListView2.SelectedItems.Item(0).Tag)
            NomeCopia = ListView2.SelectedItems.Item(0).Text
            NomeNuovo = ""
            ' The input box proposes the current file name. An empty answer, which is also what
            ' Cancel returns, changes nothing.
            NomeFile = InputBox("Indicare il nome del file", "Indicare il nome del file", MyFile.Name)
            If Len(NomeFile) > 0 Then
                ' Mid is 1-based, so it reads the fourth character from the end. "fattura.pdf" has
                ' a dot there and is kept. "nota", or any name of three characters or fewer, gets
                ' the old extension appended.
                If Len(NomeFile) > 3 Then
                    If Mid(NomeFile, Len(NomeFile) - 3, 1) <> "." Then
                        NomeFile = NomeFile & MyFile.Extension
                    End If
                Else
                    NomeFile = NomeFile & MyFile.Extension
                End If
                If File.Exists(basModulo.PathAllegati & "\" & NomeFile) = True Then
                    MsgBox("File già esistente, utlizzare un'altro nome", MsgBoxStyle.Information, "Controllo:")
                    Exit Sub
                End If
                NomeNuovo = NomeFile
                ' The file is copied, not moved, so the file under the old name stays in the
                ' attachment folder. The source is built from the item's Text, not from its Tag.
                FileCopy(basModulo.PathAllegati & "\" & NomeCopia, basModulo.PathAllegati & "\" & NomeNuovo)
                If File.Exists(basModulo.PathAllegati & "\" & NomeNuovo) = True Then
                    ' The old item is removed and the new one appended, so a renamed attachment
                    ' moves to the end of the list and keeps that place in SalvaAllegati.
                    ListView2.Items.Remove(ListView2.SelectedItems.Item(0))

                    Dim MyF As FileInfo = New FileInfo(basModulo.PathAllegati & "\" & NomeNuovo)
                    Dim Item As New ListViewItem
                    Item.Text = NomeNuovo
                    Item.Tag = basModulo.PathAllegati & "\" & NomeNuovo
                    Item.SubItems.Add(RestituisciDimensioneEmail(CDec(MyF.Length)))
                    ListView2.Items.Add(Item)

                    Dim FiI As New FileIcons
                    FiI.GetFileIcons(ListView2)
                End If
            End If

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, 
                           "cmdRinomina_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation, each selected file is copied into CESTINO and then deleted from its
    ''' path. The list items are removed afterwards. Items whose file no longer exists stay in the
    ''' list.
    ''' </summary>
    Private Sub cmdElimina_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdElimina.Click
        Try

        Dim I As Integer
        Dim L As Integer
        Dim NomeCopia As String = ""
        Dim rs As New Recordset

        If ListView2.SelectedItems.Count = 0 Then Exit Sub

        Dim CC As New Collection

        If MsgBox("Confermi l'eliminazione?", MsgBoxStyle.YesNo + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton2, "Controllo:") = MsgBoxResult.Yes Then
            For I = 0 To ListView2.SelectedItems.Count - 1
                Cursor.Current = Cursors.WaitCursor
                If File.Exists(ListView2.SelectedItems.Item(I).Tag) = True Then
                    ' The first free name in CESTINO is used: the plain name, then "COPIA 1 name",
                    ' "COPIA 2 name" and so on, up to 1000.
                    For L = 0 To 1000
                        If L = 0 Then
                            NomeCopia = System.IO.Path.GetFileName(ListView2.SelectedItems.Item(I).Tag)
                        Else
                            NomeCopia = "COPIA " & L & " " & System.IO.Path.GetFileName(ListView2.SelectedItems.Item(I).Tag)
                        End If
                        If File.Exists(basModulo.PathAllegati & "\CESTINO\" & NomeCopia) = False Then Exit For
                    Next L
                    FileCopy(ListView2.SelectedItems.Item(I).Tag, basModulo.PathAllegati & "\CESTINO\" & NomeCopia)
                    If File.Exists(basModulo.PathAllegati & "\CESTINO\" & NomeCopia) = True Then
                        ' The original is deleted only once its copy is confirmed in CESTINO.
                        Kill(ListView2.SelectedItems.Item(I).Tag)
                    End If
                    CC.Add(ListView2.SelectedItems.Item(I).Index)
                End If
            Next I
        End If

        ' Items are removed from the last collected index back to the first. This way each
        ' RemoveAt leaves the lower indices still waiting unchanged.
        For L = CC.Count To 1 Step -1
            ListView2.Items.RemoveAt(CC.Item(L))
        Next L

        FileSystemWatcher1_Changed(Nothing, Nothing)

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, 
                           "cmdElimina_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the control for one document. A header number of 0 or less loads no rows, so the
    ''' list starts empty. Any failure is reported and sets Errore, which blocks further file
    ''' loading.
    ''' </summary>
    Public Sub InizializzaOggetto(ByVal NtestataC As Long, ByVal Tabp As Object)
        
        Try

            Try
                TA = Tabp
            Catch ex As Exception
            End Try

            ListView2.Items.Clear()

            Dim R1 As New Recordset
            Dim flc As FileInfo
            Dim Item As New ListViewItem

            If Directory.Exists(basModulo.PathAllegati) = False Then
                Directory.CreateDirectory(basModulo.PathAllegati)
            End If

            If Directory.Exists(basModulo.PathAllegati) = False Then
                MsgBox("Impossibile creare la directory " & basModulo.PathAllegati, MsgBoxStyle.Critical, "Controllo:")
                Errore = True
            End If

            ' CESTINO must exist before cmdElimina copies files into it.
            If Directory.Exists(basModulo.PathAllegati & "\CESTINO") = False Then
                Directory.CreateDirectory(basModulo.PathAllegati & "\CESTINO")
            End If

            If NtestataC > 0 Then
                ' The header number is concatenated into the query text as a Long.
                R1.Open("SELECT * FROM ALLEGATIDOC WHERE NTESTATA=" & NtestataC & "", basModulo.Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Try
                Do While R1.EOF = False
                    Item = New ListViewItem
                    Item.Text = R1.Fields("NOMEFILE").Value
                    Item.Tag = basModulo.PathAllegati & "\" & R1.Fields("NOMEFILE").Value

                        ' A name whose file is missing from the folder stays listed, with the size
                        ' "0".
                        Try
                            flc = New FileInfo(Item.Tag)
                            Item.SubItems.Add(RestituisciDimensioneEmail(CDec(flc.Length)))
                        Catch ex As Exception
                            Item.SubItems.Add("0")
                        End Try

                        Item.SubItems.Add("")

                    ListView2.Items.Add(Item)

                    R1.MoveNext()
                Loop
                Catch
                    ' The recordset is closed before the error is rethrown to the outer handler,
                    ' which reports it and sets Errore.
                    R1.Close()
                    Throw
                End Try
                R1.Close()
                R1 = Nothing

                Dim FiI As New FileIcons
                FiI.GetFileIcons(ListView2)

            End If

            ' The watcher watches the attachment folder. The direct call then refreshes the tab
            ' caption right away.
            FileSystemWatcher1.Path = basModulo.PathAllegati
            FileSystemWatcher1_Changed(Nothing, Nothing)

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, 
                           "InizializzaOggetto", False)
            Errore = True
        End Try
    End Sub


    ''' <summary>
    ''' Replaces every ALLEGATIDOC row of the header with one row per list item, in list order,
    ''' storing only NTESTATA and NOMEFILE. Errors are reported, not thrown, so rows deleted before
    ''' a failure are not restored.
    ''' </summary>
    Public Sub SalvaAllegati(ByVal Ntestata As Long)
        
        Try
        Dim I As Integer
        Dim Rs As New Recordset

            Base.Execute(ConvSQL("DELETE * FROM ALLEGATIDOC WHERE NTESTATA=" & Ntestata & "", True, False))
            Base.Close()
            Base.Open()
            ' The filter on CHIAVE=-1 is meant to return no rows. It gives an updatable keyset
            ' cursor used only for AddNew.
            Rs.Open("SELECT * FROM ALLEGATIDOC WHERE CHIAVE=-1", basModulo.Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            For I = 0 To ListView2.Items.Count - 1
                Rs.AddNew()
                Rs.Fields("NTESTATA").Value = Ntestata
                Rs.Fields("NOMEFILE").Value = ListView2.Items.Item(I).Text
                Rs.Update()
            Next I
            Rs.Close()
            Rs = Nothing


        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, 
                           "SalvaAllegati", False)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes only the table rows of the header. The files in the attachment folder are left in
    ''' place.
    ''' </summary>
    Public Sub EliminaAllegati(ByVal Ntestata As Long)
        
        Try
            Base.Execute(ConvSQL("DELETE * FROM ALLEGATIDOC WHERE NTESTATA=" & Ntestata & "", True, False))
            Base.Close()
            Base.Open()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, 
                           "EliminaAllegati", False)
        End Try
    End Sub

    Public Sub SolaLetturaForm(ByVal AB As Boolean)
        UiGroupBox1.Enabled = AB
    End Sub

    

    ''' <summary>
    ''' Besides handling watcher events, this is called directly with Nothing after list changes. It
    ''' uses only the list count, and the Try absorbs the case where TA is still Nothing.
    ''' </summary>
    Private Sub FileSystemWatcher1_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Changed
        Try
            If ListView2.Items.Count > 0 Then
                TA.Text = "Allegati (" & ListView2.Items.Count & ")"
            Else
                TA.Text = "Allegati"
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdScansiona_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdScansiona.Click
        If basModulo.TsPlus = True Then
            MsgBox("Operazione disponibile solo nella versione desktop", MsgBoxStyle.Information, "Controllo:")
            Exit Sub
        End If
        AcquisisciDaScanner()
    End Sub
    ''' <summary>
    ''' Passes the job to the external scanner program through the VB registry settings. NomeFile is
    ''' cleared first so a result from an earlier scan is not picked up. The program is started only
    ''' when it is not already running and its executable sits in the startup folder. The timer then
    ''' polls for the result.
    ''' </summary>
    Private Sub AcquisisciDaScanner(Optional SelezionaScanner As String = "")
        SaveSetting("ScannerZallaFen", "Scan", "NomeFile", "")
        SaveSetting("ScannerZallaFen", "Scan", "PathAllegati", basModulo.PathAllegati)
        SaveSetting("ScannerZallaFen", "Scan", "Opzioni", SelezionaScanner)

        If basModulo.TrovaProcesso("ScannerZallaFen") = False Then
            If System.IO.File.Exists(Application.StartupPath & "\" & "ScannerZallaFen.exe") = True Then
                basModulo.ApriSito(Application.StartupPath & "\" & "ScannerZallaFen.exe")
                TimerS.Enabled = True
            End If
        Else
            MsgBox("Il programma 'Acquisizione immagine da ZallaFen' è già aperto, chiudere il programma e riprovare", MsgBoxStyle.Information, "Controllo:")
        End If
    End Sub

    ''' <summary>
    ''' Polling loop. The timer disables itself at the start and is re-enabled at the end unless a
    ''' scanned file was added or the extension was rejected. A missing file, or a scanner still
    ''' running, keeps the polling going.
    ''' </summary>
    Private Sub TimerS_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerS.Tick
        Try
            Dim CNomeFile As String
            Dim Item As ListViewItem
            Dim MyF As FileInfo
            Dim Cnome As String
            Dim Esti As String
            TimerS.Enabled = False
            Dim ScannerA As Boolean = False

            If basModulo.TrovaProcesso("ScannerZallaFen") = False Then
                CNomeFile = GetSetting("ScannerZallaFen", "Scan", "NomeFile", "")
                Item = New ListViewItem
                Cnome = System.IO.Path.GetFileName(CNomeFile)

                If File.Exists(CNomeFile) = True Then

                    Esti = System.IO.Path.GetExtension(CNomeFile)


                    Select Case LCase(Esti)
                        ' Unlike CaricaFile, this check rejects a file with no extension.
                        Case ".txt", ".pdf", ".tif", ".xml"
                        Case Else
                            MsgBox("E' possibile allegare soli file di tipo txt, xml, pdf/a e tif")
                            Exit Sub
                    End Select

                    MyF = New FileInfo(CNomeFile)
                    Item = New ListViewItem
                    Item.Text = Cnome
                    ' The scanned file is listed at the path the scanner wrote, without being
                    ' copied, and its name goes to SalvaAllegati like any other item.
                    Item.Tag = CNomeFile
                    Item.SubItems.Add(RestituisciDimensioneEmail(CDec(MyF.Length)))
                    ListView2.Items.Add(Item)
                    ScannerA = True

                End If
                Dim FiI As New FileIcons
                FiI.GetFileIcons(ListView2)

                FileSystemWatcher1_Changed(Nothing, Nothing)

                If ScannerA = True Then
                    Exit Sub
                End If
            End If
        Catch ex As Exception
        End Try
        TimerS.Enabled = True
    End Sub

    Private Sub cmdSeleziona_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSeleziona.Click
        If basModulo.TsPlus = True Then
            MsgBox("Operazione disponibile solo nella versione desktop", MsgBoxStyle.Information, "Controllo:")
            Exit Sub
        End If
        ' "SI" is written to the Opzioni setting read by the scanner program. cmdScansiona passes
        ' an empty string instead.
        AcquisisciDaScanner("SI")
    End Sub

    Private Sub ListView2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged
        
    End Sub
End Class
