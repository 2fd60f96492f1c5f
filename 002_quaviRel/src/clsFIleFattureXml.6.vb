' Links an electronic invoice file (XML or signed p7m) to an invoice already stored in the
' database, unzips and zips folders of invoice files, and reads single values out of an invoice
' deserialized as FatturaElettronicaType. CollegaFileXML does most of the work: it checks the
' signature, copies the file to the TEMP folder and reads it into a DataSet. It then compares the
' company's tax codes and the document's date, number and buyer codes with database rows, and
' finally writes the send number and archives the file. All methods share class state: the ADODB
' connection Base, CodAnaAzienda, SilenteAPI (which suppresses every message box),
' RappresentateFiscale, and, for unzipping, the class-level zip object and frmA form.
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32

Imports ADODB

Imports Chilkat
Imports System.IO
Imports System.Math
Imports System.Windows.Forms


Partial Public Class clsFIleFattureXml





    ''' <summary>
    ''' Shows the date dialog and returns the chosen date, or 1 January 1980 when the user cancels
    ''' or the form throws, so callers can treat that date as "no date chosen".
    ''' </summary>
    Public Function ChiediDataRicezione() As Date


        Dim DataRic As Date = "01/01/1980"
        Try
            ' Resets the overwrite-all flag on every call, even when the dialog is then cancelled.
            SovraScriviTutti = False



            Dim frm1 As New frmDataRicezione
            If frm1.ShowDialog() = DialogResult.OK Then
                DataRic = frm1.DataRegistrazione
            End If
        Catch ex As Exception
        End Try
        Return DataRic
    End Function

    ''' <summary>
    ''' Delegates to estraiP7m and returns its result unchanged.
    ''' </summary>
    Public Function EstraiFileFirmato(ByVal Nomefilep7m As String) As String
        Return estraiP7m(Nomefilep7m)
    End Function

    ''' <summary>
    ''' Returns True only when every check passes and the matching T_DatiGenerali row has been
    ''' updated; each failed check exits early with False, showing a message only when SilenteAPI is
    ''' False.
    ''' </summary>
    Public Function CollegaFileXML(ByVal Ntestata As Long) As Boolean


        CollegaFileXML = False

        Try




            ' Last used folder from the registry; GetSetting gives an empty string when the key is
            ' missing, and the dialog then opens in its default folder.
            Dim PathFilePredefinita As String = GetSetting("FatturaPAUI", "Costanti", "UltimaPath")




            Dim FileDialogF As New OpenFileDialog()


            Dim PivaAzienda As String = ""


            Dim CodFiscAzienda As String = ""
            Dim CodFiscAziendaXML As String = ""
            Dim PivaAziendaXML As String = ""

            Dim DataTrans As Date

            Dim NumTrans As String = ""

            Dim DsFormatoTrasmissione As New DataSet

            Dim TbFormatoTrasmissione As DataTable
            Dim ReFormatoTrasmissione As DataRow
            Dim RsAzi As New ADODB.Recordset
            Dim FileDaCopiare As String = ""
            Dim PathfileTemp As String = System.Environment.GetEnvironmentVariable("TEMP")
            Dim ProgrInvio As Long = 0


            Dim NumtransXMLChiamatoDaNomeFile As String = ""
            ' The mere presence of this marker file switches the dialog's start folder to the
            ' remote desktop client share.
            Dim RegistTsPlus As Boolean = File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\WelvaNor\JalvevioAziendale\TsPlus.xml")


            ' Company VAT and tax code; if the company row is missing or the columns are null they
            ' stay empty, so the later checks pass only when the file's values are empty too.
            RsAzi.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not RsAzi.EOF Then
                If Not IsDBNull(RsAzi.Fields("PARTITAIVA").Value) Then
                    PivaAzienda = RsAzi.Fields("PARTITAIVA").Value
                End If
                If Not IsDBNull(RsAzi.Fields("CODICEFISCALE").Value) Then
                    CodFiscAzienda = RsAzi.Fields("CODICEFISCALE").Value
                End If
            End If

            RsAzi.Close()
            RsAzi = Nothing
            Try

                If RegistTsPlus Then
                    PathFilePredefinita = "\\tsclient\webfile\"
                End If
                ' Kept inside its own Try so that a bad start folder does not abort the whole
                ' import.
                FileDialogF.InitialDirectory = PathFilePredefinita
            Catch ex As Exception

            End Try
            FileDialogF.FileName = ""
            FileDialogF.Filter = "file xml (*.xml)|*.xml|file p7m (*.p7m)|*.p7m"


            If FileDialogF.ShowDialog = DialogResult.OK Then

                Dim DAPAD As String = ""
                Dim APAD As String = ""

                Dim ImponenteAlberto As Boolean = True
                Dim ImportoTrasm As Double = 0

                Dim NomeFileD As String = PathfileTemp & "\" & Path.GetFileName(FileDialogF.FileName)
                Dim NomeFile As String = Path.GetFileName(FileDialogF.FileName)
                Dim PosiLetturaMancata As Int16


                Dim FirmaVerificata As Boolean = False
                Dim PivaCessionarioFile As String = ""
                Dim PivaCedenteFile As String = ""
                ' A simplified invoice needs a different XAdES check; either way the result only
                ' feeds PersonalizzaXml.
                Dim FSM As Boolean = FatturaSempificata(FileDialogF.FileName)
                If FSM = False Then
                    FirmaVerificata = OPAFirmaXades(FileDialogF.FileName)

                Else
                    Dim fs As New clsSemplificataFSM10.clsFatturaSemplificata

                    FirmaVerificata = fs.FirmaXades(FileDialogF.FileName)


                    fs = Nothing
                End If

                ' The earlier temp copy must go first because File.Copy without the overwrite flag
                ' throws if the target exists.
                If File.Exists(NomeFileD) Then Kill(NomeFileD)
                ' Text after the first underscore of the file name is treated as a numeric suffix:
                ' "IT01234567890_00042.xml" gives "00042.xml", then "00042", and CLng turns it
                ' into "42"; with "x_abc.xml" the suffix stays "abc".
                PosiLetturaMancata = InStr(1, NomeFile, "_")

                If PosiLetturaMancata > 0 Then
                    NumtransXMLChiamatoDaNomeFile = Trim(Mid(NomeFile, PosiLetturaMancata + 1, 20))
                    NumtransXMLChiamatoDaNomeFile = LCase(NumtransXMLChiamatoDaNomeFile)
                    NumtransXMLChiamatoDaNomeFile = Replace(NumtransXMLChiamatoDaNomeFile, ".xml", "")
                    NumtransXMLChiamatoDaNomeFile = Replace(NumtransXMLChiamatoDaNomeFile, ".p7m", "")

                    If Len(NumtransXMLChiamatoDaNomeFile) > 0 Then
                        If IsNumeric(NumtransXMLChiamatoDaNomeFile) Then
                            NumtransXMLChiamatoDaNomeFile = CLng(NumtransXMLChiamatoDaNomeFile)
                        End If
                    End If

                End If
                ' Work is done on the temp copy, so PersonalizzaXml can change it while the user's
                ' original, which is what gets archived, stays untouched.
                File.Copy(FileDialogF.FileName, NomeFileD)

                PersonalizzaXml(NomeFileD, FirmaVerificata)


                ' ReadXml infers one table per element name, so elements with the same name from
                ' different parts of the header land in one table in document order; this is why
                ' later code picks Rows(0), Rows(1) or Rows(2).
                DsFormatoTrasmissione.ReadXml(NomeFileD)

                If VerificaTabellaImport(DsFormatoTrasmissione, "DatiTrasmissione") = True Then


                    TbFormatoTrasmissione = DsFormatoTrasmissione.Tables("DatiTrasmissione")
                    If TbFormatoTrasmissione.Rows.Count > 0 Then
                        ReFormatoTrasmissione = TbFormatoTrasmissione.Rows(0)
                        ' ProgrInvio stays 0 when DatiTrasmissione is missing or empty.
                        ProgrInvio = ReFormatoTrasmissione.Item("ProgressivoInvio")
                    End If
                End If


                ' The file-name suffix is kept only when it differs from ProgressivoInvio:
                ' "_00042" with ProgressivoInvio 42 clears it, so ArchiviaFile then gets an empty
                ' string.
                If Len(NumtransXMLChiamatoDaNomeFile) > 0 Then
                    If IsNumeric(NumtransXMLChiamatoDaNomeFile) Then
                        If CLng(NumtransXMLChiamatoDaNomeFile) = ProgrInvio Then
                            NumtransXMLChiamatoDaNomeFile = ""
                        End If

                    End If
                End If

                ' The IdTrasmittente table is used without the existence check applied to the
                ' others; if it is absent, the Catch at the end handles the error and the function
                ' returns False.
                TbFormatoTrasmissione = DsFormatoTrasmissione.Tables("IdTrasmittente")
                If TbFormatoTrasmissione.Rows.Count > 0 Then


                    ReFormatoTrasmissione = TbFormatoTrasmissione.Rows(0)
                    ' The first DatiAnagrafici and IdFiscaleIVA rows belong to the seller block,
                    ' which comes first in the header; they are what is compared with the current
                    ' company.
                    If VerificaTabellaImport(DsFormatoTrasmissione, "DatiAnagrafici") = True Then
                        TbFormatoTrasmissione = DsFormatoTrasmissione.Tables("DatiAnagrafici")
                        If TbFormatoTrasmissione.Rows.Count > 0 Then
                            ReFormatoTrasmissione = TbFormatoTrasmissione.Rows(0)
                            If Not IsDBNull(ReFormatoTrasmissione.Item("CodiceFiscale")) Then
                                CodFiscAziendaXML = ReFormatoTrasmissione.Item("CodiceFiscale")
                            End If
                        End If
                    End If

                    If VerificaTabellaImport(DsFormatoTrasmissione, "IdFiscaleIVA") = True Then
                        TbFormatoTrasmissione = DsFormatoTrasmissione.Tables("IdFiscaleIVA")
                        If TbFormatoTrasmissione.Rows.Count > 0 Then
                            ReFormatoTrasmissione = TbFormatoTrasmissione.Rows(0)
                            PivaAziendaXML = ReFormatoTrasmissione.Item("IdCodice")
                        End If
                    End If

                End If

                ' Comparisons are exact and case-sensitive, so a code that differs only in case or
                ' spacing stops the link.
                If CodFiscAziendaXML <> CodFiscAzienda Then
                    If SilenteAPI = False Then MsgBox("Il Codice fiscale dell'azienda presente nel file " & CodFiscAziendaXML & "   è diverso dall'azienda in cui si sta lavorando", vbInformation + vbOKOnly, "Controllo:")
                    Exit Function
                End If

                If PivaAziendaXML <> PivaAzienda Then
                    If SilenteAPI = False Then MsgBox("La partita iva dell'azienda presente nel file " & PivaAziendaXML & "   è diversa dall'azienda in cui si sta lavorando", vbInformation + vbOKOnly, "Controllo:")
                    Exit Function
                End If

                If VerificaTabellaImport(DsFormatoTrasmissione, "DatiGeneraliDocumento") = True Then
                    TbFormatoTrasmissione = DsFormatoTrasmissione.Tables("DatiGeneraliDocumento")


                    If TbFormatoTrasmissione.Rows.Count > 0 Then
                        ReFormatoTrasmissione = TbFormatoTrasmissione.Rows(0)
                        ' Date and number come from the first DatiGeneraliDocumento row, which is
                        ' the first invoice body in the file.
                        DataTrans = ReFormatoTrasmissione.Item("Data")
                        NumTrans = ReFormatoTrasmissione.Item("Numero")

                        If VerificaTabellaImport(DsFormatoTrasmissione, "IdFiscaleIVA") = True Then


                            ' When a fiscal representative block is present it sits between seller
                            ' and buyer, so the buyer's IdFiscaleIVA moves from row 1 to row 2;
                            ' with too few rows PivaCessionarioFile stays empty.
                            If RappresentateFiscale = False Then


                                TbFormatoTrasmissione = DsFormatoTrasmissione.Tables("IdFiscaleIVA")

                                If TbFormatoTrasmissione.Rows.Count > 1 Then
                                    ReFormatoTrasmissione = TbFormatoTrasmissione.Rows(1)
                                    PivaCessionarioFile = ReFormatoTrasmissione.Item("IdCodice")
                                End If
                            Else
                                TbFormatoTrasmissione = DsFormatoTrasmissione.Tables("IdFiscaleIVA")

                                If TbFormatoTrasmissione.Rows.Count > 2 Then
                                    ReFormatoTrasmissione = TbFormatoTrasmissione.Rows(2)
                                    PivaCessionarioFile = ReFormatoTrasmissione.Item("IdCodice")
                                End If
                            End If

                        End If


                        ' The same shift applies to DatiAnagrafici; the CodiceFiscale read here is
                        ' matched against T_CESSIONARIO.CODICEFISCALE below.
                        If RappresentateFiscale = False Then

                            If VerificaTabellaImport(DsFormatoTrasmissione, "DatiAnagrafici") = True Then
                                TbFormatoTrasmissione = DsFormatoTrasmissione.Tables("DatiAnagrafici")
                                If TbFormatoTrasmissione.Rows.Count > 1 Then
                                    ReFormatoTrasmissione = TbFormatoTrasmissione.Rows(1)
                                    If Not IsDBNull(ReFormatoTrasmissione.Item("CodiceFiscale")) Then
                                        PivaCedenteFile = ReFormatoTrasmissione.Item("CodiceFiscale")
                                    End If
                                End If
                            End If
                        Else

                            If VerificaTabellaImport(DsFormatoTrasmissione, "DatiAnagrafici") = True Then
                                TbFormatoTrasmissione = DsFormatoTrasmissione.Tables("DatiAnagrafici")
                                If TbFormatoTrasmissione.Rows.Count > 2 Then
                                    ReFormatoTrasmissione = TbFormatoTrasmissione.Rows(2)
                                    If Not IsDBNull(ReFormatoTrasmissione.Item("CodiceFiscale")) Then
                                        PivaCedenteFile = ReFormatoTrasmissione.Item("CodiceFiscale")
                                    End If
                                End If
                            End If


                        End If



                        Dim RsA As New ADODB.Recordset


                        ' All six conditions must hold at once: date, number, company, the header
                        ' Ntestata passed in, and both buyer codes through the join. The cursor is
                        ' optimistic because the row is updated right after.
                        RsA.Open("SELECT T_DatiGenerali.* FROM T_Cessionario INNER JOIN T_DatiGenerali ON (T_Cessionario.NTESTATA = T_DatiGenerali.NTESTATA) AND (T_Cessionario.CODICEAZ = T_DatiGenerali.CODICEAZ) WHERE T_DatiGenerali.DATAREALE=" & DQ(DataTrans, "MM/dd/yyyy") & " AND T_DatiGenerali.NUMERO='" & Replace(NumTrans, "'", "''") & "' AND T_DatiGenerali.CodiceAz='" & Replace(CodAnaAzienda, "'", "''") & "' AND T_DatiGenerali.NTESTATA=" & Ntestata & " AND T_CESSIONARIO.CODICEFISCALE='" & Replace(PivaCedenteFile, "'", "''") & "' AND T_CESSIONARIO.PARTITAIVA='" & Replace(PivaCessionarioFile, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                        If RsA.EOF Then
                            If SilenteAPI = False Then MsgBox("Data e numero presenti nel file Data " & DataTrans & ", Numero " & NumTrans & "  CF " & PivaCedenteFile & " PIVA " & PivaCessionarioFile & " sono diversi dal documento selezionato", vbInformation + vbOKOnly, "Controllo:")
                            RsA.Close()
                            RsA = Nothing
                            Exit Function
                        Else

                            ' If several rows match, only the first one gets the send number.
                            RsA.Fields("progressivoinvio").Value = ProgrInvio
                            RsA.Update()
                            RsA.Close()
                            RsA = Nothing

                            ' The original selected file is archived, not the temp copy, together
                            ' with the non-redundant suffix.
                            ArchiviaFile(FileDialogF.FileName, ProgrInvio, NumtransXMLChiamatoDaNomeFile, "")
                            CollegaFileXML = True

                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            ' Any exception leaves the False set at the top as the result.
            GestioneErroreNet(Err.Number, Err.Description, "CollegaFileXML", False)
        End Try


    End Function

    ''' <summary>
    ''' Maps an invoice line number to the stored NRIGO of R_DATIBENISERVIZI. When no row matches,
    ''' the numeric value of NUMEROLINEA itself is returned, e.g. "3" gives 7 if that row has NRIGO
    ''' 7 and 3 otherwise. The CLng sits outside the Try, so a non-numeric NUMEROLINEA raises to the
    ''' caller.
    ''' </summary>
    Private Function RestitiusciNrRIgoPerSconti(ByVal Ntestata As Long, ByVal NUMEROLINEA As String) As Long
        RestitiusciNrRIgoPerSconti = CLng(NUMEROLINEA)

        Try

            Dim RSA2 As New ADODB.Recordset

            RSA2.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NUMEROLINEA='" & Replace(NUMEROLINEA, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If Not RSA2.EOF Then RestitiusciNrRIgoPerSconti = RSA2.Fields("NRIGO").Value
            RSA2.Close()
            RSA2 = Nothing

        Catch ex As Exception
            GestioneErroreNet(Err.Number, Err.Description, "CollegaFileXML", False)
        End Try


    End Function

    ''' <summary>
    ''' Unzips NomeFileZip into a per-user folder under TEMP and returns that folder's path, or ""
    ''' on any failure; progress is shown on the class-level frmA form.
    ''' </summary>
    Public Function EstraiFileZIP(ByVal FormPade As Object, ByVal NomeFileZip As String) As String

        EstraiFileZIP = ""

        Dim PathTemp As String = System.Environment.GetEnvironmentVariable("TEMP")

        If Directory.Exists(PathTemp & "\Mafatturexml\") = False Then Directory.CreateDirectory(PathTemp & "\Mafatturexml\")

        Dim CartellaTestata As String = PathTemp & "\Mafatturexml\" & UtenteUI


        Dim ok As Boolean
        Dim success As Boolean

        Dim numFilesAndDirsUnzipped As Int32

        Dim Cartella As String = ""


        Try

            frmA = New frmImportZip
            frmA.Pbar.Maximum = 100
            ' The form is always created and updated, but it is only displayed when SilenteAPI is
            ' False.
            If SilenteAPI = False Then frmA.Show(FormPade)
            ' Setting TopMost and clearing it brings the form to the front without keeping it
            ' above other windows.
            frmA.TopMost = True
            frmA.TopMost = False

            ' Only files with exactly ".xml" are removed before extracting (the comparison is
            ' case-sensitive), while the progress bar counts every file in the folder.
            If Directory.Exists(CartellaTestata) Then
                Dim NumFileCancellare() As String

                NumFileCancellare = (System.IO.Directory.GetFiles(CartellaTestata))
                frmA.Pbar.Maximum = NumFileCancellare.Count + 2

                Dim NumPrimoN As Integer = NumFileCancellare.Count - 1
                For IndiceCanc As Integer = 0 To NumPrimoN
                    If Path.GetExtension(NumFileCancellare(IndiceCanc)) = ".xml" Then


                        File.Delete(NumFileCancellare(IndiceCanc))

                    End If
                    Try
                        ' Progress updates are wrapped so that exceeding Maximum or a form problem
                        ' cannot stop the cleanup.
                        frmA.Pbar.Value = frmA.Pbar.Value + 1
                        frmA.Pbar.Refresh()
                        frmA.Refresh()
                    Catch ex As Exception

                    End Try

                Next IndiceCanc

            End If
            frmA.Pbar.Maximum = 100

            ' CreateDirectory does nothing when the folder already exists, so this is needed only
            ' for the first run.
            System.IO.Directory.CreateDirectory(CartellaTestata)



            With zip
                .EnableEvents = True

                ' Chilkat components must be unlocked before OpenZip and Unzip will work; on
                ' failure the form is closed and "" is returned.
                ok = .UnlockComponent("CHILKAT_UNLOCK_CODE")
                If (ok = False) Then
                    If SilenteAPI = False Then MsgBox(zip.LastErrorText, vbInformation + vbOKOnly, "Controllo:")
                    frmA.Close()
                    Exit Function
                End If

                success = .OpenZip(NomeFileZip)
                If (success = False) Then


                    If SilenteAPI = False Then MsgBox(zip.LastErrorText, vbCritical + vbOKOnly, "Controllo:")
                    frmA.Close()
                    Exit Function
                End If

                ' Overwriting lets non-xml leftovers from an earlier extraction be replaced by
                ' files with the same name.
                .OverwriteExisting = True


                ' This call will extract all files and subdirectories into the same directory
                numFilesAndDirsUnzipped = zip.Unzip(CartellaTestata)


                ' Chilkat's Unzip returns -1 on failure and the number of extracted entries
                ' otherwise.
                If (numFilesAndDirsUnzipped = -1) Then

                    If SilenteAPI = False Then MsgBox(zip.LastErrorText, vbInformation + vbOKOnly, "Controllo:")
                    zip.CloseZip()
                    frmA.Close()
                    Exit Function
                End If
            End With

            Try

                frmA.Close()
                frmA.Dispose()


            Catch ex As Exception

            End Try

            ' The archive is closed on both the success path and in the Catch, so the zip file is
            ' not left open.
            zip.CloseZip()

            EstraiFileZIP = CartellaTestata

        Catch ex As Exception

            zip.CloseZip()
            GestioneErroreNet(Err.Number, Err.Description, "EstraiFileZIP", False)
        End Try

    End Function

    ''' <summary>
    ''' Packs the contents of Cartella, subfolders included, into Fatturexmlexport.zip in the
    ''' configured temporary folder, and returns that path only if the file exists afterwards.
    ''' </summary>
    Public Function CreaFileZIP(ByVal Cartella As String) As String
        CreaFileZIP = ""
        Try

            Dim zip As New Chilkat.Zip
            Dim DirCopia As String = ""
            Dim NomeZip As String = ""
            Dim success As Boolean
            Dim ok As Boolean


            ' The registry value wins; otherwise a per-user folder under local application data is
            ' used.
            DirCopia = GetSetting("FatturaPAUI", "Costanti", "CartellaTMP", System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ZallaFen\" & UtenteUI)


            NomeZip = DirCopia & "\Fatturexmlexport.zip"

            ' Unlock the component.
            With zip
                .EnableEvents = True

                ok = .UnlockComponent("CHILKAT_UNLOCK_CODE")
                If (ok = False) Then

                    If SilenteAPI = False Then MsgBox(zip.LastErrorText, vbInformation + vbOKOnly, "Controllo:")
                    Exit Function
                End If


                ' Deleting the previous archive means a failed run cannot return a stale file from
                ' an earlier export.
                If File.Exists(NomeZip) Then File.Delete(NomeZip)
                .NewZip(NomeZip)

                success = .AppendFiles(Cartella, True)


                If (success = False) Then
                    If SilenteAPI = False Then MsgBox(zip.LastErrorText, vbCritical + vbOKOnly, "Controllo:")
                    Exit Function

                End If
                success = .WriteZipAndClose


                Cursor.Current = System.Windows.Forms.Cursors.Default

                If (success = False) Then


                    If SilenteAPI = False Then MsgBox(zip.LastErrorText, vbCritical + vbOKOnly, "Controllo:")

                End If

            End With


            If File.Exists(NomeZip) Then CreaFileZIP = NomeZip
        Catch ex As Exception
            GestioneErroreNet(Err.Number, Err.Description, "CreaFileZIP", False)
        End Try

    End Function

    ''' <summary>
    ''' Deserializes the whole invoice and returns the buyer's IdFiscaleIVA.IdCodice, or "" when it
    ''' cannot be read.
    ''' </summary>
    Private Function RestituisciPIVACess(ByVal pNomeFileXml As String) As String
        RestituisciPIVACess = ""
        On Error GoTo Rettifica


        Dim objStreamReader As StreamReader
        Dim Fattura As FatturaElettronicaType



        ' Set the serializer to the right type.
        objStreamReader = New StreamReader(pNomeFileXml)

        Dim x As New System.Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))
        Fattura = x.Deserialize(objStreamReader)
        objStreamReader.Close()

        Dim CO As CessionarioCommittenteType = Fattura.FatturaElettronicaHeader.CessionarioCommittente
        RestituisciPIVACess = CO.DatiAnagrafici.IdFiscaleIVA.IdCodice


        Exit Function
Rettifica:
        ' Errors 5, 13 and 91 (for example a buyer without IdFiscaleIVA) are skipped silently,
        ' while other errors are reported; Resume Next continues either way, so the result stays
        ' "" when the assignment fails.
        Select Case Err.Number
            Case 5, 13, 91
                Err.Number = 0
                Resume Next

            Case Else

                GestioneErroreNet(Err.Number, Err.Description, "RestituisciPIVACess", False)
                Err.Number = 0
                Resume Next

        End Select

    End Function

    ''' <summary>
    ''' Copies the Causale lines of the first invoice body into the CAUSALE fields of RS, each cut
    ''' to 200 characters. Nothing is saved here, so the caller must call Update on RS. When Causale
    ''' is absent the fields keep their previous values.
    ''' </summary>
    Private Sub LeggiCauisali(ByVal RS As ADODB.Recordset, ByVal nNomeFileXml As String)

        Try

            Dim objStreamReader As StreamReader
            Dim Fattura As FatturaElettronicaType


            ' Set the serializer to the right type.
            objStreamReader = New StreamReader(nNomeFileXml)

            Dim x As New System.Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))
            Try
                Fattura = x.Deserialize(objStreamReader)
            Finally
                objStreamReader.Close()
            End Try

            Dim Ft As FatturaElettronicaBodyType = Fattura.FatturaElettronicaBody(0)

            Dim Causali() As String = Nothing

            ' Any missing level in the DatiGenerali chain throws here and is turned into a jump to
            ' Rettifica, leaving the record unchanged.
            Try

                Causali = Ft.DatiGenerali.DatiGeneraliDocumento.Causale

            Catch ex As Exception

                GoTo Rettifica
            End Try

            If Causali Is Nothing Then
                GoTo Rettifica
            End If

            ' The nine fields are blanked only once it is known that the file has a Causale list,
            ' so no leftover text from an earlier value survives.
            RS.Fields("CAUSALE").Value = ""
            RS.Fields("CAUSALE2").Value = ""
            RS.Fields("CAUSALE3").Value = ""
            RS.Fields("CAUSALE4").Value = ""
            RS.Fields("CAUSALE5").Value = ""
            RS.Fields("CAUSALE6").Value = ""
            RS.Fields("CAUSALE7").Value = ""
            RS.Fields("CAUSALE8").Value = ""
            RS.Fields("CAUSALE9").Value = ""


            ' The first string goes to CAUSALE and each later one to CAUSALE followed by its
            ' index, up to index 9; strings beyond that are dropped, and empty strings leave their
            ' field blank.
            For Indice As Int32 = 0 To Causali.Length - 1

                If Causali(Indice).Length > 0 Then

                    If Indice = 0 Then
                        RS.Fields("CAUSALE").Value = Mid(Causali(0), 1, 200)



                    Else
                        If Indice <= 9 Then

                            RS.Fields("CAUSALE" & Indice.ToString).Value = Mid(Causali(Indice), 1, 200)

                        End If


                    End If

                End If

            Next Indice

' Shared exit for both the normal path and the GoTo jumps; the reader was already closed, and
' closing a StreamReader again does no harm.
Rettifica:

            objStreamReader.Close()
            Fattura = Nothing


        Catch ex As Exception
            GestioneErroreNet(Err.Number, Err.Description, "LeggiCauisali", False)

        End Try

    End Sub

End Class
