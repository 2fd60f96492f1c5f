' Prepares and imports electronic invoice XML files. PersonalizzaXml rewrites one XML file in
' place: it tags some line-level elements with their line number and can strip a ds:Signature
' block from the text. ImportazioneFatture walks a folder, passing each .xml or .p7m file straight
' to ImportaFileXml and unpacking each .zip into a temp folder to import the XML files inside. It
' works through the shared DataI, DataF and ContaFatture, resetting them before the loop and
' reading them afterwards for a summary message. It then appends a log line for every DTFileImport
' row still flagged IMPORTATO=0.
Imports Chilkat
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports FirmaXml
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System.Xml

Partial Public Class clsFIleFattureXml

    ''' <summary>
    ''' Loads NFile and walks four child levels below the document node. At the deepest level it
    ''' appends an NRigo child to each CodiceArticolo, ScontoMaggiorazione or AltriDatiGestionali
    ''' element, carrying the last NumeroLinea text met before it in document order. It also sets
    ''' RappresentateFiscale if any third-level node is named RappresentanteFiscale.
    ''' </summary>
    Private Sub PersonalizzaXml(ByVal NFile As String, ByVal FirmaXades As Boolean)

        Try

            ' Reset first, so a value left from an earlier file never survives when this file has
            ' no RappresentanteFiscale node.
            RappresentateFiscale = False

            Dim NomeNodo As XmlNode
            Dim NomeNodo1 As XmlNode
            Dim NomeNodo2 As XmlNode
            Dim NomeNodo3 As XmlNode
            Dim XmlD As New XmlDocument
            Dim ElementRoot As XmlNode

            ' This element is never appended. Each matching branch creates a fresh one, because
            ' appending the same node again would move it rather than copy it.
            ElementRoot = XmlD.CreateElement("NRigo")


            Dim NrRigo As String
            ' NrRigo is not cleared between lines. For NumeroLinea 3 followed by CodiceArticolo,
            ' the article gets <NRigo>3</NRigo>; an element met before any NumeroLinea gets an
            ' empty NRigo.
            NrRigo = ""

            XmlD.Load(NFile)

            ' Declared As Object, so the inner loops bind late. Top-level nodes without children,
            ' such as the XML declaration, give empty ChildNodes and are simply passed over.
            For Each NodoRadice As Object In XmlD.ChildNodes
                For Each NomeNodo In NodoRadice.ChildNodes
                    For Each NomeNodo1 In NomeNodo.ChildNodes
                        ' The check is made at the third level only; a RappresentanteFiscale node
                        ' at any other depth leaves the flag False.
                        If NomeNodo1.Name = "RappresentanteFiscale" Then
                            RappresentateFiscale = True
                        End If
                        For Each NomeNodo2 In NomeNodo1.ChildNodes
                            For Each NomeNodo3 In NomeNodo2.ChildNodes
                                If NomeNodo3.Name = "NumeroLinea" Then
                                    NrRigo = NomeNodo3.InnerText
                                End If

                                If NomeNodo3.Name = "CodiceArticolo" Then
                                    ElementRoot = XmlD.CreateElement("NRigo")
                                    ElementRoot.InnerText = NrRigo
                                    NomeNodo3.AppendChild(ElementRoot)

                                End If

                                If NomeNodo3.Name = "ScontoMaggiorazione" Then
                                    ElementRoot = XmlD.CreateElement("NRigo")
                                    ElementRoot.InnerText = NrRigo
                                    NomeNodo3.AppendChild(ElementRoot)

                                End If

                                If NomeNodo3.Name = "AltriDatiGestionali" Then
                                    ElementRoot = XmlD.CreateElement("NRigo")
                                    ElementRoot.InnerText = NrRigo
                                    NomeNodo3.AppendChild(ElementRoot)

                                End If
                            Next
                        Next
                    Next
                Next
            Next

            ' The document is saved before the signature step, so the text read back below already
            ' holds the added NRigo elements.
            XmlD.Save(NFile)

            If FirmaXades = True Then
                'Lo rimuovo
                Dim Xml, RigaFirma As String
                Dim I, P1 As Integer

                Dim RigaFine As String

                Xml = System.IO.File.ReadAllText(NFile)
                RigaFirma = ""

                RigaFine = "</FatturaElettronica>"
                ' InStr is 1-based and case-sensitive here. If "<ds:Signature" starts at character
                ' 500, Mid(Xml, 1, 499) keeps everything before it.
                I = InStr(1, Xml, "<ds:Signature", CompareMethod.Binary)
                If I > 0 Then
                    P1 = InStr(I, Xml, "</ds:Signature>", CompareMethod.Binary)
                    If P1 > 0 Then
                        RigaFirma = Mid(Xml, 1, I - 1)
                        RigaFirma = Trim(RigaFirma)
                        ' Keeps at most 255 characters after the closing tag, trimmed. The file is
                        ' rewritten only when both the opening and the closing tag are found.
                        RigaFine = Trim(Mid(Xml, P1 + Len("</ds:Signature>"), 255))
                        ' CreateText truncates NFile; WriteLine adds a line terminator after the
                        ' joined text.
                        Dim objWriter As System.IO.StreamWriter = System.IO.File.CreateText(NFile)
                        objWriter.WriteLine(RigaFirma & RigaFine)
                        objWriter.Flush()
                        objWriter.Close()
                    End If

                End If
            End If


        Catch ex As Exception
            ' Err.Number and Err.Description are filled from the caught exception, so the handler
            ' reports the real failure.
            GestioneErroreNet(Err.Number, Err.Description, "PersonalizzaXml", False)
        End Try


    End Sub


    ''' <summary>
    ''' Imports every top-level file of CartellaDaImportare, one file at a time, with a progress
    ''' form per folder and one per zip. It then shows a summary, reopens Base and writes the
    ''' not-imported log. An empty folder path, a cancelled date dialog or a zip failure ends the
    ''' method early.
    ''' </summary>
    Public Sub ImportazioneFatture(ByVal FormPade As Object, ByVal AssociaXML As Boolean, ByVal PROGRAMMADIORIGINE As String, ByVal CartellaDaImportare As String, ByVal ChiediDataRegistrazione As Boolean, ByVal NfileLOG As String)

        Try

            Dim TempDir As String

            TempDir = System.Environment.GetEnvironmentVariable("TEMP")

            Dim success As Boolean
            Dim DirectoryDestination As String

            success = False

            ' Fixed extraction folder under the user's TEMP directory, reused by every archive.
            DirectoryDestination = TempDir & "\Mafatturexml\"

            Dim CountFile As Integer
            CountFile = 0
            Dim FileList() As String


            Dim CorrettoRTF As Boolean

            CorrettoRTF = True
            Dim Ritorno As Boolean

            Ritorno = False

            Dim Contatore As Integer
            Dim frm As frmImportXML

            Dim NumeroFileDaImportare As Long
            Dim DataRegistrazione As Date

            Dim FilePiuAnte As String
            FilePiuAnte = ""


            ' 1980 works as a sentinel; the summary shows a period only when DataI's year has
            ' changed.
            DataI = "01/01/1980"
            DataF = "01/01/1980"
            ContaFatture = 0

            basCostanti.SovraScriviTutti = False

            If Len(CartellaDaImportare) = 0 Then
                Exit Sub
            End If

            ' In silent mode no dialog may appear, so the registration date falls back to Now.
            If SilenteAPI = True Then
                ChiediDataRegistrazione = False
            End If

            If ChiediDataRegistrazione = True Then
                Dim frmDat As New frmDataRicezione
                If frmDat.ShowDialog = Windows.Forms.DialogResult.OK Then
                    DataRegistrazione = frmDat.DataRegistrazione
                Else
                    Exit Sub
                End If
            Else
                DataRegistrazione = Now
            End If

            ' The five extra steps leave slack in the bar. Increments are still wrapped in Try,
            ' because setting Value above Maximum throws.
            NumeroFileDaImportare = My.Computer.FileSystem.GetFiles(CartellaDaImportare).Count + 5

            frm = New frmImportXML
            frm.Pbar.Maximum = NumeroFileDaImportare
            If SilenteAPI = False Then frm.Show(FormPade)
            ' Switching TopMost on and off brings the form to the front without keeping it above
            ' other windows.
            frm.TopMost = True
            frm.TopMost = False

            Dim file As String
            ' GetFiles with only a directory lists the top level only; subfolders are not
            ' searched.
            For Each file In My.Computer.FileSystem.GetFiles(CartellaDaImportare)
                FilePiuAnte = ""
                ' ImportaFileXml gets the file path as its second argument only when AssociaXML is
                ' set; otherwise it gets an empty string.
                If AssociaXML = True Then FilePiuAnte = file

                Dim Estensione As String

                ' LCase makes ".XML" match here. The checks on extracted files below compare
                ' case-sensitively, so ".XML" inside an archive is neither deleted nor imported.
                Estensione = LCase(IO.Path.GetExtension(file))

                If Estensione = ".xml" Or Estensione = ".p7m" Then
                    CorrettoRTF = ImportaFileXml(file, FilePiuAnte, False, DataRegistrazione, PROGRAMMADIORIGINE)
                    Try
                        frm.Pbar.Value = frm.Pbar.Value + 1
                    Catch ex As Exception

                    End Try
                Else
                    If Estensione = ".zip" Then
                        Try
                            frm.Pbar.Value = frm.Pbar.Value + 1
                        Catch ex As Exception

                        End Try
                        frmA = New frmImportZip
                        frmA.Pbar.Maximum = 100
                        If SilenteAPI = False Then frmA.Show(FormPade)
                        frmA.TopMost = True
                        frmA.TopMost = False

                        ' Clears .xml files left by an earlier archive before unpacking, so they
                        ' are not imported twice. Files with other extensions stay.
                        If IO.Directory.Exists(DirectoryDestination) Then
                            FileList = System.IO.Directory.GetFiles(DirectoryDestination)

                            frmA.Pbar.Maximum = FileList.Count + 2

                            Contatore = 0
                            CountFile = FileList.Count
                            CountFile = CountFile - 1

                            ' CountFile is Count - 1, so an empty folder gives 0 To -1 and no
                            ' iterations.
                            For i As Integer = 0 To CountFile

                                Dim Estensione1 As String
                                Estensione1 = IO.Path.GetExtension(FileList(i))
                                If Estensione1 = ".xml" Then
                                    System.IO.File.Delete(FileList(i))
                                End If
                                Try
                                    frmA.Pbar.Value = frmA.Pbar.Value + 1
                                    frmA.Pbar.Refresh()
                                    frmA.Refresh()
                                Catch ex As Exception

                                End Try

                            Next
                        End If

                        frmA.Pbar.Maximum = 100

                        System.IO.Directory.CreateDirectory(DirectoryDestination)

                        zip.EnableEvents = True
                        ' The unlock must succeed before OpenZip. On any zip failure both forms
                        ' are closed and the whole import ends, skipping the remaining files, the
                        ' summary and the log.
                        success = zip.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
                        If success <> True Then
                            If SilenteAPI = False Then MsgBox(zip.LastErrorText, MsgBoxStyle.Information, "Controllo:")
                            frmA.Close()
                            frmA.Dispose()
                            frm.Close()
                            frm.Dispose()
                            Exit Sub
                        End If


                        success = zip.OpenZip(file)
                        If success <> True Then
                            If SilenteAPI = False Then MsgBox(zip.LastErrorText, MsgBoxStyle.Critical, "Controllo:")
                            frmA.Close()
                            frmA.Dispose()
                            frm.Close()
                            frm.Dispose()
                            Exit Sub
                        End If


                        Dim unzipCount As Integer
                        ' Unzip returns the number of extracted files, or -1 on failure.
                        unzipCount = zip.Unzip(DirectoryDestination)
                        If unzipCount = -1 Then
                            If SilenteAPI = False Then MsgBox(zip.LastErrorText, MsgBoxStyle.Information, "Controllo:")
                            zip.CloseZip()
                            frmA.Close()
                            frmA.Dispose()
                            frm.Close()
                            frm.Dispose()
                            Exit Sub
                        End If

                        zip.CloseZip()
                        ' Listed again after extraction; leftover non-XML files are counted in the
                        ' bar's maximum but skipped below.
                        FileList = System.IO.Directory.GetFiles(DirectoryDestination)

                        frmA.Pbar.Maximum = FileList.Count + 2

                        Try
                            frmA.Pbar.Value = frmA.Pbar.Minimum
                            frmA.Pbar.Refresh()
                        Catch ex As Exception
                        End Try


                        For i As Integer = 0 To FileList.Count - 1
                            Dim Estensione1 As String
                            Estensione1 = IO.Path.GetExtension(FileList(i))

                            If Estensione1 = ".xml" Then
                                FilePiuAnte = ""
                                If AssociaXML = True Then FilePiuAnte = FileList(i)
                                ' Within an archive a failure only ever sets CorrettoRTF to False,
                                ' so one bad file marks the whole archive.
                                If ImportaFileXml(FileList(i), FilePiuAnte, False, DataRegistrazione, PROGRAMMADIORIGINE) = False Then
                                    CorrettoRTF = False
                                End If
                                Try
                                    frmA.Pbar.Value = frmA.Pbar.Value + 1
                                    frmA.Pbar.Refresh()
                                    frmA.Refresh()
                                Catch ex As Exception

                                End Try

                            End If
                        Next

                        Try
                            frmA.Close()
                            frmA.Dispose()
                        Catch ex As Exception

                        End Try


                    End If

                End If

            Next

            Try
                frm.Close()
                frm.Dispose()
            Catch ex As Exception

            End Try

            If DataI.Year <> 1980 Then
                If SilenteAPI = False Then MsgBox("Import terminato. Sono stati importati nr. " & ContaFatture & " documenti." & Environment.NewLine & "Periodo: " & DataI & " - " & DataF, MsgBoxStyle.Information, "Controllo:")
            Else
                If SilenteAPI = False Then MsgBox("Import terminato. Sono stati importati nr. " & ContaFatture & " documenti.", MsgBoxStyle.Information, "Controllo:")
            End If


            Base.Close()
            ' ADO Open with an empty connection string reuses the connection's existing
            ' ConnectionString; -1 leaves the options unspecified.
            Base.Open("", "", "", -1)

            ' With no log name given, one is built from the current time with separators and
            ' spaces removed. A text like dd/MM/yyyy HH:mm:ss becomes ddMMyyyyHHmmss.txt; the
            ' exact form depends on the culture.
            If Len(NfileLOG) = 0 Then
                NfileLOG = Now.ToString
                NfileLOG = Replace(NfileLOG, "/", "")
                NfileLOG = Replace(NfileLOG, ".", "")
                NfileLOG = Replace(NfileLOG, ":", "")
                NfileLOG = Replace(NfileLOG, "\", "")
                NfileLOG = Replace(NfileLOG, " ", "")
                NfileLOG = NfileLOG & ".txt"
            End If


            Dim F As String

            F = CartellaDtb & "\" & NfileLOG

            Dim Selezione As DataRow()
            ' Each matching row is appended as one line, opening and closing the log file per row,
            ' so earlier runs' lines in the same file are kept.
            Selezione = DTFileImport.Select("IMPORTATO=0")

            For i As Integer = 0 To Selezione.Count - 1
                Dim objWriter1 As IO.StreamWriter
                objWriter1 = IO.File.AppendText(F)
                Dim dR1 As DataRow
                Dim RigaString As String
                dR1 = Selezione(i)
                RigaString = "Il file " & dR1("NOMEFILE") & " non è stato importato Fattura nr " & dR1("NUMERO") & " del " & dR1("DATA") & ""
                objWriter1.WriteLine(RigaString)
                objWriter1.Flush()
                objWriter1.Close()
            Next


        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ImportazioneFatture", False)
        End Try

        ' Runs even after an exception in the main block, to close the zip form. Any error, for
        ' example when it is already disposed or was never created, is swallowed.
        Try
            frmA.Close()
            frmA.Dispose()
        Catch ex As Exception

        End Try


    End Sub

End Class
