' Handles receipts from the electronic-invoice exchange system, the import of incoming invoice
' files, and the setup of the database connection and per-session temporary folders. A receipt is
' viewed by copying it to TEMP, unzipping it if needed, tagging it with a matching XSL stylesheet
' and handing it to the print-preview class. Receipt file names are classified by two-letter codes
' between underscores, such as _RC_ or _NS_. RiapriDTB depends on AggiornaTMP and
' CostruisciConnessione and fills the shared connection Base, which ControlloProgrammaFirma later
' queries. The public fields hold session state that other modules set and read.
Imports System.IO
Imports ADODB

Partial Module basModulo

    ''' <summary>
    ''' Per-session working folder, local app data\...\UtenteUI\CodiceGuid, set by AggiornaTMP;
    ''' RiapriDTB calls AggiornaTMP first when this is still empty.
    ''' </summary>
    Public CartellaTMP As String
    Public UtenteUI As String
    Public DATABASEABBINATOAPI As String
    ''' <summary>
    ''' When True, Importatore reads from a network share instead of the registry folder, and
    ''' RiapriDTB sets CartellaDownload to the remote-client share \\tsclient\WebFile.
    ''' </summary>
    Public TsPlus As Boolean
    ''' <summary>
    ''' Used by AggiornaTMP as the innermost folder name, so each session gets its own copy of
    ''' tmp.mdb.
    ''' </summary>
    Public CodiceGuid As String
    Public PartitaIVAAz As String
    Public CartellaDownload As String
    ''' <summary>
    ''' Jet connection string for the session copy of tmp.mdb, rebuilt on every RiapriDTB call.
    ''' </summary>
    Public StrConnessioneTMP As String
    Public StrConnessione As String

    ''' <summary>
    ''' Works on a copy in TEMP, not on the stored file, because ModificaRicevutePerStampa rewrites
    ''' the file it is given. An existing copy with the same name is deleted first, since File.Copy
    ''' without overwrite would throw.
    ''' </summary>
    Public Sub ApriRicevutaSDI(ByVal NomeFileAprire As String, ProgressivoInvio As Int64)
        Try
            Dim PathTemp As String = Environment.GetEnvironmentVariable("TEMP")
            Dim CartellaAppoggio As String = PathAllegati & "\RicevuteSDI\" & Format(ProgressivoInvio, "0000000000")
            Dim NomeFileTMP As String = ""
            If File.Exists(NomeFileAprire) = True Then
                NomeFileTMP = PathTemp & "\" & Path.GetFileName(NomeFileAprire)
                If File.Exists(PathTemp & "\" & Path.GetFileName(NomeFileAprire)) = True Then
                    Kill(NomeFileTMP)
                End If
                File.Copy(NomeFileAprire, NomeFileTMP)
                ' The extension check is case-sensitive, so a file ending in ".ZIP" is not
                ' unzipped.
                If Path.GetExtension(NomeFileTMP) = ".zip" Then
                    'Estrae file xml zippato
                    NomeFileTMP = UnzippaFileRicevuta(NomeFileTMP)
                End If
                ModificaRicevutePerStampa(NomeFileTMP)
                ' The TEMP copy is passed both as the file to show and as the original name, so
                ' the preview never sees the archived path.
                StampaXml(NomeFileTMP, "", NomeFileTMP)
            Else
                MsgBox("Nessuna ricevuta trovata", MsgBoxStyle.Information, "Controllo:")
            End If
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "NomeFileAprire", False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the expected XML path or "" on failure. The result is the zip path with ".zip"
    ''' replaced by ".xml", which assumes the archive holds an entry named like the archive itself
    ''' and that it lands next to the zip in TEMP. For example, TEMP\IT01_RC_001.zip returns
    ''' TEMP\IT01_RC_001.xml.
    ''' </summary>
    Private Function UnzippaFileRicevuta(Nfile As String) As String
        Dim NomeFileTMP As String = Environment.GetEnvironmentVariable("TEMP")
        UnzippaFileRicevuta = ""

        Try
            Dim zip As New Chilkat.Zip()
            zip.EnableEvents = True

            Dim Sblocco1 As Boolean = zip.UnlockComponent("<CHILKAT_UNLOCK_CODE>")
            If Sblocco1 <> True Then
                MsgBox(zip.LastErrorText, MsgBoxStyle.Information, "Controllo:")
                ' Leaving the Try here skips the unzip, so the function returns "" and the caller
                ' passes "" on to the next steps.
                Exit Try
            End If

            Dim Affrow As Boolean = zip.OpenZip(Nfile)
            If Affrow = False Then MsgBox(zip.LastErrorText, MsgBoxStyle.Critical, "Controllo:") : Exit Function

            ' Extraction goes into TEMP, overwriting earlier extractions of the same receipt;
            ' Unzip returns -1 on failure.
            zip.OverwriteExisting = True
            Dim n As Integer = zip.Unzip(NomeFileTMP)
            If n = -1 Then
                MsgBox(zip.LastErrorText, vbOKOnly)
            Else
                UnzippaFileRicevuta = Replace(Nfile, ".zip", ".xml")
            End If

            zip.CloseZip()

        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "", False)
        End Try

    End Function

    ''' <summary>
    ''' Inserts an xml-stylesheet instruction right after the UTF-8 declaration, choosing the
    ''' stylesheet from the receipt code in the file name. The copied .xsl files and the receipt
    ''' both sit in TEMP, so the relative href resolves.
    ''' </summary>
    Private Sub ModificaRicevutePerStampa(ByVal NomeFileStampa As String)

        Try
            Dim PathEsecuzione As String
            PathEsecuzione = Application.StartupPath
            Dim NomeFileTMP As String = Environment.GetEnvironmentVariable("TEMP")

            Dim Stile As String = ""
            Dim TagVersioneXml As String = "<?xml version=""1.0"" encoding=""UTF-8""?>"
            Dim SearchNSNamespace As String = "xmlns:ns3=""http://www.fatturapa.gov.it/sdi/messaggi/v1.0"""
            Dim ReplaceNSNamespace As String = "xmlns:ns3=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fattura/messaggi/v1.0"""
            Dim ModificatoNameSpace As Boolean = False

            'Copia tutti i file di stile nella cartella Tmp
            Try
                Dim fileEntries() As String = Directory.GetFiles(PathEsecuzione)
                Dim fileName As String
                For Each fileName In fileEntries
                    If Path.GetExtension(fileName) = ".xsl" Then
                        If File.Exists(NomeFileTMP & "\" & Path.GetFileName(fileName)) = False Then
                            File.Copy(fileName, NomeFileTMP & "\" & Path.GetFileName(fileName))
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try

            ' The checks are independent Ifs, so when a name holds several codes the last match in
            ' this order wins. For example, a name with both _NS_ and _EC_ gets EC_v1.0.xsl.
            Dim Posizione As Int16 = InStr(1, NomeFileStampa, "_RC_")
            If Posizione > 0 Then
                Stile = "<?xml-stylesheet type=""text/xsl"" href=""RC_v1.1.xsl""?>"
                ModificatoNameSpace = True
            End If

            Posizione = InStr(1, NomeFileStampa, "_NS_")
            If Posizione > 0 Then
                Stile = "<?xml-stylesheet type=""text/xsl"" href=""NS_v1.1.xsl""?>"
                ModificatoNameSpace = True
            End If
            Posizione = InStr(1, NomeFileStampa, "_MT_")
            If Posizione > 0 Then
                Stile = "<?xml-stylesheet type=""text/xsl"" href=""MT_v1.1.xsl""?>"
                ModificatoNameSpace = True
            End If
            Posizione = InStr(1, NomeFileStampa, "_EC_")
            If Posizione > 0 Then
                Stile = "<?xml-stylesheet type=""text/xsl"" href=""EC_v1.0.xsl""?>"
            End If

            Posizione = InStr(1, NomeFileStampa, "_NE_")
            If Posizione > 0 Then
                Stile = "<?xml-stylesheet type=""text/xsl"" href=""NE_v1.0.xsl""?>"
            End If
            Posizione = InStr(1, NomeFileStampa, "_SE_")
            If Posizione > 0 Then
                Stile = "<?xml-stylesheet type=""text/xsl"" href=""SE_v1.0.xsl""?>"
            End If
            Posizione = InStr(1, NomeFileStampa, "_MC_")
            If Posizione > 0 Then
                Stile = "<?xml-stylesheet type=""text/xsl"" href=""MC_v1.1.xsl""?>"
                ModificatoNameSpace = True
            End If

            Posizione = InStr(1, NomeFileStampa, "_DT_")
            If Posizione > 0 Then
                Stile = "<?xml-stylesheet type=""text/xsl"" href=""DT_v1.0.xsl""?>"
            End If
            Posizione = InStr(1, NomeFileStampa, "_AT_")
            If Posizione > 0 Then
                Stile = "<?xml-stylesheet type=""text/xsl"" href=""AT_v1.1.xsl""?>"
            End If

            ' If no code matched, the file is left untouched. If the declaration text differs from
            ' TagVersioneXml in any way (quotes, encoding case), Replace finds nothing and the
            ' file is rewritten with only a trailing newline added by WriteLine.
            If Len(Stile) > 0 Then
                Dim tmpTestoX As String = File.ReadAllText(NomeFileStampa)
                tmpTestoX = Replace(tmpTestoX, TagVersioneXml, TagVersioneXml & Stile)
                Dim sw As StreamWriter = File.CreateText(NomeFileStampa)
                sw.WriteLine(tmpTestoX)
                sw.Flush()
                sw.Close()
            End If

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ModificaRicevutePerStampa", False)
        End Try

    End Sub

    ''' <summary>
    ''' Only wraps clsAnteprima.AttivaAnteprima, passing the application startup folder along. Any
    ''' exception is reported through GestioneErroreNet instead of reaching the caller.
    ''' </summary>
    Public Sub StampaXml(ByVal NomeFilexml As String, Optional ByVal Modulo As String = "", Optional ByVal NomeFileOriginale As String = "")
        Try

            Dim Anteprima As New clsAnteprimaStampa.clsAnteprima
            Anteprima.AttivaAnteprima(NomeFilexml, Modulo, Application.StartupPath, NomeFileOriginale)

            Anteprima = Nothing

        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "StampaXml", False)
        End Try
    End Sub

    ''' <summary>
    ''' Same wrapper as StampaXml but calls the first-start preview entry point, which takes only
    ''' the file name.
    ''' </summary>
    Public Sub StampaXmlPrimoAvvio(ByVal NomeFilexml As String)
        Try

            Dim Anteprima As New clsAnteprimaStampa.clsAnteprima
            Anteprima.AttivaAnteprimaPrimoAvvio(NomeFilexml)

            Anteprima = Nothing

        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "StampaXml", False)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the first OPZIONI row through the shared connection Base, so RiapriDTB must have
    ''' opened it. The five path columns are tested in order, and the first that points to an
    ''' existing file sets ProgFirma; NULL or empty columns are skipped.
    ''' </summary>
    Public Function ControlloProgrammaFirma() As Boolean
        ' Starts as True, so an exception while reading options is reported and the function still
        ' returns True.
        ControlloProgrammaFirma = True

        Try
            Dim rsControllo As New Recordset
            Dim ProgFirma As Boolean = False
            rsControllo = New Recordset
            rsControllo.Open("SELECT * FROM OPZIONI", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If rsControllo.EOF = False Then
                If IsDBNull(rsControllo.Fields("dike").Value) = False Then
                    If Len(rsControllo.Fields("dike").Value) > 0 Then
                        If File.Exists(rsControllo.Fields("dike").Value) Then ProgFirma = True
                    End If
                End If
                If ProgFirma = False Then
                    If IsDBNull(rsControllo.Fields("ARUBA").Value) = False Then
                        If Len(rsControllo.Fields("ARUBA").Value) > 0 Then
                            If File.Exists(rsControllo.Fields("ARUBA").Value) Then ProgFirma = True
                        End If
                    End If
                End If
                If ProgFirma = False Then
                    If IsDBNull(rsControllo.Fields("ALTRO").Value) = False Then
                        If Len(rsControllo.Fields("ALTRO").Value) > 0 Then
                            If File.Exists(rsControllo.Fields("ALTRO").Value) Then ProgFirma = True
                        End If
                    End If
                End If
                If ProgFirma = False Then
                    If IsDBNull(rsControllo.Fields("FIRMACERTA").Value) = False Then
                        If Len(rsControllo.Fields("FIRMACERTA").Value) > 0 Then
                            If File.Exists(rsControllo.Fields("FIRMACERTA").Value) Then ProgFirma = True
                        End If
                    End If
                End If
                If ProgFirma = False Then
                    If IsDBNull(rsControllo.Fields("FILEPROTECTOR").Value) = False Then
                        If Len(rsControllo.Fields("FILEPROTECTOR").Value) > 0 Then
                            If File.Exists(rsControllo.Fields("FILEPROTECTOR").Value) Then ProgFirma = True
                        End If
                    End If
                End If
            End If

            rsControllo.Close()
            rsControllo = Nothing
            ' An empty OPZIONI table also ends here. The result stays False even if the user sets
            ' a path in the options dialog opened below; the caller has to check again.
            If ProgFirma = False Then
                ControlloProgrammaFirma = False
                MsgBox("Attenzione, non è stato trovato nessun programma di firma", MsgBoxStyle.Information, "Controllo:")
                Dim frmApertura As New frmOpzioni
                frmApertura.ShowDialog()
            End If
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloProgrammaFirma", False)
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 when the import folder has no files, 1 after a CSV import with no other files, and
    ''' 2 once any file is present. The file list is read once into bFiles before anything moves,
    ''' and processed files are moved into a new "cestino" subfolder so a later run does not import
    ''' them twice.
    ''' </summary>
    Function Importatore(FormP As Object) As Int16
        Importatore = 0
        CompilaVariabiliAz()

        Dim PathWindows As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
        Dim path2 As String
        'se in plus
        If TsPlus = True Then
            If Len(DATABASEABBINATOAPI) > 0 Then
                path2 = "\\192.168.1.3\DatabaseNuvola\" & DATABASEABBINATOAPI & "\FattureElettroniche\importxml\" & UtenteUI
            Else
                path2 = "\\192.168.1.3\DatabaseNuvola\" & PartitaIVAAz & "FE\FattureElettroniche\importxml\" & UtenteUI
            End If
        Else
            path2 = GetSetting("FatturaPAUI", "Costanti", "CartellaImport", "C:\WelvaNor\Import\FattureElettroniche")
        End If

        Try
            If Directory.Exists(path2) = False Then
                Directory.CreateDirectory(path2)
            End If

            Dim dir As DirectoryInfo = New DirectoryInfo(path2)
            Dim bFiles() As FileInfo = dir.GetFiles()

            Dim cFile As FileInfo
            Dim todo As Boolean = False
            ' The folder name joins millisecond, second, minute, hour, year, month and day without
            ' padding. For example, 5 ms, 7 s, 3 min and hour 14 start the suffix as "57314".
            Dim pathDestination As String = path2 & "\cestino" & DateAndTime.Now.Millisecond & DateAndTime.Now.Second & DateAndTime.Now.Minute & DateAndTime.Now.Hour & DateAndTime.Now.Year & DateAndTime.Now.Month & DateAndTime.Now.Day

            ' One CSV is enough to run the import; frmImportaCSV reads the whole folder itself,
            ' and then every .csv is moved.
            For Each cFile In bFiles
                If cFile.Extension = ".csv" Then todo = True : Exit For
            Next

            If todo = True Then
                Importatore = 1
                'Importa prima il Csv

                Dim frmP As New frmImportaCSV
                frmP.Show(FormP)
                frmP.ImportaDaCSV(path2)
                frmP.Close()
                frmP.Dispose()
                If Directory.Exists(pathDestination) = False Then
                    Directory.CreateDirectory(pathDestination)
                End If

                For Each cFile In bFiles
                    If cFile.Extension = ".csv" Then
                        File.Move(cFile.FullName, pathDestination & "\" & cFile.Name)
                    End If
                Next
                'sposta files
            End If

            ' Importatore is set to 2 for every entry, whatever its extension. CSVs already moved
            ' stay in bFiles but fall outside the Case below, so they are not touched again.
            For Each cFile In bFiles
                Importatore = 2 'For va avanti comuque anche se a parte
                Select Case cFile.Extension.ToString.ToLower
                    ' Matching is on the lower-cased extension. Each file is moved only after
                    ' ImportDaXmlForm returns, so if the import throws, the move is skipped, the
                    ' loop stops and the file stays for the next run.
                    Case ".xml", ".zip", ".p7m"
                        If Directory.Exists(pathDestination) = False Then
                            Directory.CreateDirectory(pathDestination)
                        End If
                        ImportDaXmlForm(FormP, cFile.FullName, False)

                        File.Move(cFile.FullName, pathDestination & "\" & cFile.Name)

                End Select

            Next

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CartellaImport", False)


        End Try

    End Function

    ''' <summary>
    ''' Starts from "Altra ricevuta" and overwrites it for each code found in the name, so the last
    ''' match in this order wins. For example, "IT01_NE_002.xml" gives "Esito committente", and a
    ''' name with both _MC_ and _NS_ gives "Notifica di scarto".
    ''' </summary>
    Public Function NomeAltraRicevuta(ByVal NomeRicevuta As String) As String
        Dim strD As String
        strD = "Altra ricevuta"

        If Len(strD) = 0 Then Exit Function
        Dim Posizione As Int16 = InStr(1, NomeRicevuta, "_MC_")
        If Posizione > 0 Then
            strD = "Mancata consegna"
        End If

        Posizione = InStr(1, NomeRicevuta, "_NE_")
        If Posizione > 0 Then
            strD = "Esito committente"
        End If
        Posizione = InStr(1, NomeRicevuta, "_SE_")
        If Posizione > 0 Then
            strD = "Scarto esito commitente"
        End If
        Posizione = InStr(1, NomeRicevuta, "_EC_")
        If Posizione > 0 Then
            strD = "Notifica di esito commitente"
        End If
        Posizione = InStr(1, NomeRicevuta, "_DT_")
        If Posizione > 0 Then
            strD = "Decorrenza termini"
        End If
        Posizione = InStr(1, NomeRicevuta, "_AT_")
        If Posizione > 0 Then
            strD = "Impossibilità di recapito"
        End If
        Posizione = InStr(1, NomeRicevuta, "_RC_")
        If Posizione > 0 Then
            strD = "Ricevuta consegna"
        End If
        Posizione = InStr(1, NomeRicevuta, "_NS_")
        If Posizione > 0 Then
            strD = "Notifica di scarto"
        End If

        NomeAltraRicevuta = strD

    End Function

    ''' <summary>
    ''' Returns False for an empty name or a missing file. _SE_ returns True at once. For _NE_ and
    ''' _EC_ the file text is searched for the literal "&lt;Esito&gt;EC02", and a name carrying both
    ''' codes reads the file twice with the same result.
    ''' </summary>
    Public Function VerificaAltroScarto(ByVal NomeFileXml As String) As Boolean
        VerificaAltroScarto = False
        Dim Posizione As Integer
        If Len(NomeFileXml) = 0 Then Exit Function

        If File.Exists(NomeFileXml) = False Then Exit Function

        Try
            Posizione = InStr(1, NomeFileXml, "_SE_")
            If Posizione > 0 Then
                VerificaAltroScarto = True
                Exit Function
            End If
            Posizione = InStr(1, NomeFileXml, "_NE_")
            If Posizione > 0 Then
                Dim tmpTestoX As String = File.ReadAllText(NomeFileXml)
                Posizione = InStr(1, tmpTestoX, "<Esito>EC02")
                If Posizione > 0 Then
                    VerificaAltroScarto = True
                End If
            End If
            Posizione = InStr(1, NomeFileXml, "_EC_")
            If Posizione > 0 Then
                Dim tmpTestoX As String = File.ReadAllText(NomeFileXml)
                Posizione = InStr(1, tmpTestoX, "<Esito>EC02")
                If Posizione > 0 Then
                    VerificaAltroScarto = True
                End If

            End If
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaAltroScarto", False)
        End Try

    End Function

    ''' <summary>
    ''' Returns True when the file is missing or an error occurs; only a size above 5 MiB returns
    ''' False, after a message. For example, 5,300,000 bytes / 1,048,576 = 5.05, so it is rejected,
    ''' while exactly 5,242,880 bytes passes.
    ''' </summary>
    Public Function DimensioniInvio(ByVal TipoInvio As String, ByVal NomeFile As String) As Boolean
        'VERIFICA PER DIMENSIONE DEL FILE XML 5M
        DimensioniInvio = True

        Dim Dimensione_Max As Integer

        Try
            If File.Exists(NomeFile) = False Then Exit Function

            Dim file_info As FileInfo
            file_info = New FileInfo(NomeFile)
            Dim DimensioneTot As Long = file_info.Length

            Dim DimensioneMB As Decimal = file_info.Length / (1024 * 1024)
            If DimensioneMB > 5 Then
                MsgBox("Non è possibile inviare un file con dimensione massima di 5MB, verificare le dimensioni degli allegati presenti nel documento", MsgBoxStyle.Information, "Controllo:")
                Return False
            End If
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "DimensioniInvio", False)
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the shared connection Base from the registry settings. The old connection is closed
    ''' with errors ignored, since it may never have been opened. CostruisciConnessione runs before
    ''' CartellaLocale is read, because on first start it is the one that saves that setting.
    ''' </summary>
    Public Sub RiapriDTB()
        If Len(CartellaTMP) = 0 Then AggiornaTMP()
        StrConnessioneTMP = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CartellaTMP & "\tmp.mdb;Mode=ReadWrite|Share Deny None;Persist Security Info=False;Jet OLEDB:Database Password=<DB_PASSWORD>;"

        Try
            Base.Close()
        Catch ex As Exception
        End Try

        Base = Nothing
        Base = New ConnectionClass

        Try

            StrConnessione = CostruisciConnessione()

            Base.ConnectionString = StrConnessione

            CartellaDtb = GetSetting("FatturaPAUI", "Costanti", "CartellaLocale", "")
            If TsPlus = True Then
                CartellaDownload = "\\tsclient\WebFile"
            Else
                CartellaDownload = CartellaDtb & "\Download"
                ' File.Exists is False for a folder, so CreateDirectory runs on every call; it
                ' does nothing when the folder already exists.
                If File.Exists(CartellaDownload) = False Then
                    IO.Directory.CreateDirectory(CartellaDownload)
                End If
            End If

            PathAllegati = CartellaDtb & "\Allegati"
            ' Server-side cursors are set before Open so every recordset opened on Base uses them
            ' by default.
            Base.CursorLocation = ADODB.CursorLocationEnum.adUseServer
            Base.Open()

            If Not Directory.Exists(PathAllegati) Then
                Try
                    Directory.CreateDirectory(PathAllegati)
                Catch ex As Exception
                    basGestioneErrore.GestioneErroreNet(0, ex.Message, "CreateDirectory(PathAllegati)", False)
                End Try
            End If
            ' Runs only when the connection opened without error, because any earlier exception
            ' jumps straight to the Catch.
            ImpostaTipoInvio()
        Catch ex As Exception

            GestioneErroreNet(0, ex.Message, "RiapriDTB", False)

        End Try
    End Sub

    ''' <summary>
    ''' Reads the registry section Costanti of FatturaPAUI. A blank TipoServer is saved back as
    ''' ACCESS, and any value other than ACCESS builds a sqloledb string from NomeServerSQL and
    ''' NomeDBSQL.
    ''' </summary>
    Public Function CostruisciConnessione() As String
        CostruisciConnessione = ""
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If Trim(TipoServer) = "" Then
            TipoServer = "ACCESS"
            SaveSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        End If
        Dim ConnessioneRegistro As String = GetSetting("FatturaPAUI", "Costanti", "Connessione", "")
        Dim NomeServerSql As String = GetSetting("FatturaPAUI", "Costanti", "NomeServerSQL", "")
        Dim NomeDBSql As String = GetSetting("FatturaPAUI", "Costanti", "NomeDBSQL", "")

        If TipoServer = "ACCESS" Then
            Dim ConnessioneDTB As String = GetSetting("FatturaPAUI", "Costanti", "Connessione", "")
            ' On first start the database path defaults to Dati.mdb in the common application data
            ' folder, and both Connessione and CartellaLocale are saved so later calls reuse them.
            If Trim(ConnessioneDTB) = "" Then
                CartellaDtb = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZallaFen\FatturaPA"
                ConnessioneDTB = CartellaDtb & "\Dati.mdb"
                SaveSetting("FatturaPAUI", "Costanti", "Connessione", ConnessioneDTB)
                SaveSetting("FatturaPAUI", "Costanti", "CartellaLocale", Path.GetDirectoryName(ConnessioneDTB))
            End If
            Dim CartellaLocale As String = GetSetting("FatturaPAUI", "Costanti", "CartellaLocale", "")
            If Len(CartellaLocale) = 0 Then
                SaveSetting("FatturaPAUI", "Costanti", "CartellaLocale", Path.GetDirectoryName(ConnessioneDTB))
            End If
            ' A setting that names no existing file is treated as a folder. For example, "D:\Dati"
            ' becomes "D:\Dati\Dati.mdb"; a missing file path also gets "\Dati.mdb" appended.
            If File.Exists(ConnessioneDTB) = False Then
                ConnessioneDTB = ConnessioneDTB & "\Dati.mdb"
            End If
            CostruisciConnessione = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ConnessioneDTB & ";Mode=ReadWrite|Share Deny None;Persist Security Info=False;Jet OLEDB:Database Password=<DB_PASSWORD>;"

        Else
            CostruisciConnessione = "Provider=sqloledb;Data Source=" & NomeServerSql & ";Initial Catalog=" & NomeDBSql & ";User Id=<DB_USER>;Password=<DB_PASSWORD>;"
        End If

    End Function

    ''' <summary>
    ''' Builds CartellaTMP in two steps, first the user folder and then the CodiceGuid subfolder, so
    ''' UtenteUI and CodiceGuid must be set first. With CancellaTMP the whole user folder is
    ''' deleted, including other sessions' subfolders, and delete errors are ignored.
    ''' </summary>
    Public Sub AggiornaTMP(Optional ByVal CancellaTMP As Boolean = False)
        Try
            Dim CartellaComune As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZallaFen\FatturaPA"
            basModulo.CartellaTMP = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ZallaFen\" & UtenteUI

            Try
                If CancellaTMP = True Then
                    My.Computer.FileSystem.DeleteDirectory(basModulo.CartellaTMP, FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If
            Catch ex As Exception

            End Try
            If Not Directory.Exists(basModulo.CartellaTMP) Then
                Directory.CreateDirectory(basModulo.CartellaTMP)
            End If
            basModulo.CartellaTMP = basModulo.CartellaTMP & "\" & CodiceGuid
            If Not Directory.Exists(basModulo.CartellaTMP) Then
                Directory.CreateDirectory(basModulo.CartellaTMP)
            End If

            ' The old session copy is deleted first because File.Copy does not overwrite; the
            ' fresh tmp.mdb always comes from the shared template in the common folder.
            If File.Exists(basModulo.CartellaTMP & "\tmp.mdb") Then
                Kill(basModulo.CartellaTMP & "\tmp.mdb")
            End If
            File.Copy(CartellaComune & "\tmp.mdb", basModulo.CartellaTMP & "\tmp.mdb")

            ' Saves the final path, including the CodiceGuid part, so it can be read back from the
            ' registry.
            SaveSetting("FatturaPAUI", "Costanti", "CartellaTMP", basModulo.CartellaTMP)

        Catch ex As Exception
            basGestioneErrore.GestioneErroreNet(0, ex.Message, "AggiornaTMP", False)
        End Try
    End Sub

End Module
