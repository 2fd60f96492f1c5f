' Packages electronic invoices, or their notices, into a preservation bundle and uploads it over
' FTPS. ConservaDocumenti and ConservaRicevute first read the company's FTP credentials through
' ApriConParametro and test them with ConservazioneDF.TestConnessione. They then rebuild a folder
' under CartellaTMP holding a copy of each listed file and an IPDV XML manifest written line by
' line, using RestituisciSHA256 for hashes, ConvertiDataSZ for dates, ControlloCaratteri for names
' and GenerateRandomAlphaNumeric for IDs. The folder is pushed with the shared WithEvents Ftp2
' field, whose progress events move the late-bound ProgressBar. StrConnessione, CodAnaAzienda,
' CartellaTMP, CartellaDtb and Tributario are module state that the host sets before these calls.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports ADODB
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports Chilkat

Public Module basCostanti
    ''' <summary>
    ''' Shared by both upload routines. Because the field is WithEvents, each New Ftp2() assigned to
    ''' it later is wired to ftp_OnPercentDone and ftp_OnProgressInfo on assignment, so the progress
    ''' handlers always follow the current instance.
    ''' </summary>
    Private WithEvents ftp As Ftp2 = New Ftp2()
    ''' <summary>
    ''' Declared without a type, so it is Object and every use below is late-bound. Each access in
    ''' this module sits inside a Try, so a missing or unsuitable control does not stop packaging or
    ''' upload.
    ''' </summary>
    Public ProgressBar
    Public UtenteUI As String
    Public docXMLFatture As New System.Xml.XmlDocument
    ''' <summary>
    ''' Both are String. StrConnessione is the ADO connection string opened by both upload routines.
    ''' CodAnaAzienda is bound as the single ? parameter that picks this company's rows.
    ''' </summary>
    Public StrConnessione, CodAnaAzienda As String
    Public Prova As Boolean = False
    ''' <summary>
    ''' Folder holding the manifest tail templates; their names are appended with a leading
    ''' backslash.
    ''' </summary>
    Public CartellaDtb As String
    Public TipoInvioAz As String
    Public PathAllegati As String
    ''' <summary>
    ''' Root under which each pack folder CartellaTMP\NomeConservazione is deleted and rebuilt on
    ''' every run.
    ''' </summary>
    Public CartellaTMP As String
    ''' <summary>
    ''' Chooses which template file is read and whether the dataDocumento metadata entry (manifest
    ''' slots 26–30) is filled.
    ''' </summary>
    Public Tributario As Boolean = False

    ''' <summary>
    ''' Builds an "Errore: number, description" text and passes it, with the caller name in Dadove
    ''' and the SenzaMessaggio flag, to GestioneErrorePA.clsGestioneErrore.
    ''' </summary>
    Public Sub GestioneErroreNet(ByVal Numero As Integer, ByVal Descrizione As String, ByVal Dadove As String, Optional SenzaMessaggio As Boolean = False)
        Try
            Dim Mess As String = ""
            Dim objGest As GestioneErrorePA.clsGestioneErrore

            Mess = "Errore: " & Numero & ", " & Descrizione

            objGest = New GestioneErrorePA.clsGestioneErrore
            objGest.GestioneErrore(Numero, Descrizione, Dadove, SenzaMessaggio, Mess, False)
            objGest = Nothing
        Catch ex As Exception
            MsgBox("Errore imprevisto.", MsgBoxStyle.Critical, "Controllo:")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a date literal to concatenate into SQL text. With TipoServer missing, empty or ACCESS
    ''' it returns #date# in Formato (MM/dd/yyyy by default). Any other value returns a quoted
    ''' 'yyyy/MM/dd' string and ignores Formato.
    ''' </summary>
    Public Function DQ(ByVal DataVB As Date, Optional ByVal Formato As String = "MM/dd/yyyy") As String
        ' GetSetting reads the per-user VB application setting TipoServer in the Costanti section
        ' and falls back to ACCESS when it is absent.
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        ' The Then branch is empty, so a non-Access server skips the Else and falls through to the
        ' quoted form at the end.
        If TipoServer <> "" AndAlso TipoServer <> "ACCESS" Then
        Else
            Return "#" & Format(DataVB, Formato) & "#"
        End If
        Return "'" & Format(DataVB, "yyyy/MM/dd") & "'"
    End Function

    ''' <summary>
    ''' Returns False only when the pack reaches the 10 MB threshold, after clearing each row's
    ''' preservation fields. The result starts as True, so every other exit returns True, including
    ''' a failed credential test, an FTP error and a caught exception.
    ''' </summary>
    Public Function ConservaDocumenti(ByVal DTDoc As DataTable, ByVal NomeConservazione As String, ByVal ACQ As Boolean) As Boolean
        ConservaDocumenti = True

        Dim Rst As New ADODB.Recordset
        Dim Cn As New ADODB.Connection

        Dim hostDF As String = ""
        Dim utenteDF As String = ""
        Dim passWordDF As String = ""
        Dim Cartella As String = ""
        ' Off-screen ListView that serves only as a lookup of docids already issued in this pack.
        Dim LstConservazione As New ListView
        LstConservazione.Columns.Add("ID")

        'Gestione delle credenziali
        Cn.ConnectionString = StrConnessione
        Cn.Open()

        ' Only the first credential row for the company is used. With no row, the four values stay
        ' empty and the connection test below runs with empty strings.
        ApriConParametro(Rst, "SELECT * From CREDENZIALIDF WHERE CODICEAZ=?", Cn, LockTypeEnum.adLockReadOnly, CodAnaAzienda)
        If Rst.EOF = False Then
            hostDF = Rst("HOSTDF").Value
            utenteDF = Rst("UTENTEDF").Value
            passWordDF = Rst("PASSWORDDF").Value
            Cartella = Rst("CARTELLA").Value
        End If
        Rst.Close()
        Rst = Nothing

        ' The connection is closed here and set to Nothing. It is opened again only in the
        ' oversize branch, which needs to update the document tables.
        Cn.Close()

        Cn = Nothing

        Dim fp As New ConservazioneDF
        ' TestConnessione gets the same host, user, password and folder that the upload uses. On
        ' failure the credentials window opens and the function exits before any local folder is
        ' touched.
        If fp.TestConnessione(hostDF, utenteDF, passWordDF, Cartella, False) = False Then
            MsgBox("Connessione non riuscita, verificare i parametri di connessione.", MsgBoxStyle.Information, "Controllo:")

            fp.ApriCredenziali()
            fp = Nothing
            Exit Function
        End If
        fp = Nothing

        Dim stringaid As String
        Dim idConservazione As ListViewItem

        'primo idconservazione
        stringaid = GenerateRandomAlphaNumeric(5) & Format(Now.Millisecond, "00") & Format(Now.Second, "00") & Format(Now.Minute, "00") & Format(Now.Hour, "00") & Format(Now.Year, "00") & Format(Now.Month, "00") & Format(Now.Day, "00")

        ' The pack name defaults to the first generated ID: five random characters, then
        ' millisecond, second, minute, hour, four-digit year, month and day, each padded to two
        ' digits. Example: ms 7, s 4, min 30, h 9 gives 07043009 before the date. A millisecond of
        ' 100 or more adds a third digit, so the length varies.
        If Len(NomeConservazione) = 0 Then NomeConservazione = stringaid

        ' Every local file for this run lives flat in this one folder, and the whole folder is
        ' what PutTree uploads.
        Dim CartellaPack As String = CartellaTMP & "\" & NomeConservazione
        ' Slots 0..242 exist but only 1..129 are written. Each index is one fixed manifest line,
        ' overwritten for every file in the loop.
        Dim vettoreRighe(242) As String
        ' The manifest name is fixed from the first ID here; stringaid is reused as the per-file
        ' docid inside the loop.
        Dim NomeFileIPDV As String = CartellaPack & "\IPDV-" & stringaid & ".xml"

        Try
            'creiamo il file xml nella cartella
            'creiamo la cartella
            If Directory.Exists(CartellaPack) Then
                ' A leftover folder with the same pack name is wiped first, so old files are
                ' neither uploaded again nor counted in the size check.
                My.Computer.FileSystem.DeleteDirectory(CartellaPack, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
            If Not System.IO.Directory.Exists(CartellaPack) Then
                System.IO.Directory.CreateDirectory(CartellaPack)
            End If

            ' File.CreateText writes UTF-8, which matches the encoding declared in the first
            ' header line.
            Dim swF As StreamWriter = File.CreateText(NomeFileIPDV)

            Dim NomeFileMetadatixml As String = "\ipdvfatture.txt"
            If Tributario = True Then
                NomeFileMetadatixml = "\ipdvfatturetrib.txt"
            End If
            Dim TestoXML As String = System.IO.File.ReadAllText(CartellaDtb & NomeFileMetadatixml)

            '0-5 Testata file xml
            vettoreRighe(1) = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & Environment.NewLine
            vettoreRighe(2) = "<PDV>" & Environment.NewLine
            vettoreRighe(3) = "<pdvid>PDV_" & NomeConservazione & "</pdvid>" & Environment.NewLine
            vettoreRighe(4) = "<docClass namespace=""conservazione.doc"">1__fatturaPA</docClass>" & Environment.NewLine
            vettoreRighe(5) = "<files>" & Environment.NewLine

            ' The header strings already end in Environment.NewLine, so WriteLine leaves a blank
            ' line after each one.
            For i = 1 To 5
                swF.WriteLine(vettoreRighe(i))
            Next

            ' Each row needs NOMEFILE, a full path to an existing file, plus the TIPODOCUMENTO,
            ' DATADOCUMENTO, NUMERODOCUMENTO, CODICEFISCALE*, PARTITAIVA* and DENOMINAZIONE*
            ' columns read below. An empty table yields a manifest with an empty <files> element.
            For i = 0 To (DTDoc.Rows.Count - 1) Step 1

                Dim hash As String
                ' The hash is the base64 SHA-256 of the file contents. It is used both inside the
                ' docid and as the <value> of the hash element.
                hash = RestituisciSHA256(DTDoc.Rows(i).Item("NOMEFILE"))

                stringaid = GenerateRandomAlphaNumeric(5) & hash
                ' FindItemWithText matches by prefix, so wrapping the ID in § on both sides makes
                ' only an identical ID count as taken. Without the closing §, an ID abc would
                ' collide with an existing abcd.
                idConservazione = LstConservazione.FindItemWithText("§" & stringaid & "§")
                ' The same file listed twice has the same hash, so only the random part can
                ' separate the IDs. Retries prefix the row index and draw fresh characters until
                ' no issued ID matches.
                Do While Not (idConservazione Is Nothing)
                    stringaid = CStr(i) & GenerateRandomAlphaNumeric(5) & hash
                    idConservazione = LstConservazione.FindItemWithText("§" & stringaid & "§")
                Loop

                LstConservazione.Items.Add("§" & stringaid & "§")

                vettoreRighe(6) = "<file>"
                vettoreRighe(7) = "<docid>ID_" & stringaid & "</docid>"
                vettoreRighe(8) = "<filename>" & Path.GetFileName(DTDoc.Rows(i).Item("NOMEFILE")) & "</filename>"
                vettoreRighe(9) = "<mimetype>application/xml</mimetype>"

                ' closingDate is the file's last write time on disk, not the document date.
                Dim FileDateTime As Date = System.IO.File.GetLastWriteTime(DTDoc.Rows(i).Item("NOMEFILE"))
                vettoreRighe(10) = "<closingDate>" & ConvertiDataSZ(FileDateTime) & "</closingDate>"
                vettoreRighe(11) = "<hash algorithm=""SHA-256"">"
                vettoreRighe(12) = "<value>" & hash & "</value>"
                vettoreRighe(13) = "</hash>"
                vettoreRighe(14) = "<metadata>"
                vettoreRighe(15) = "<mandatory>"
                vettoreRighe(16) = "<singlemetadata>"
                vettoreRighe(17) = "<namespace>conservazione.doc</namespace>"
                vettoreRighe(18) = "<name>oggettodocumento</name>"
                vettoreRighe(19) = "<value>" & DTDoc.Rows(i).Item("TIPODOCUMENTO") & "</value>"
                vettoreRighe(20) = "</singlemetadata>"
                vettoreRighe(21) = "<singlemetadata>"
                vettoreRighe(22) = "<namespace>conservazione.doc</namespace>"
                vettoreRighe(23) = "<name>dataDocumentoTributario</name>"
                ' The same DATADOCUMENTO value fills dataDocumentoTributario and, outside
                ' tributario mode, dataDocumento as well.
                vettoreRighe(24) = "<value>" & ConvertiDataSZ(CDate(DTDoc.Rows(i).Item("DATADOCUMENTO"))) & "</value>"
                vettoreRighe(25) = "</singlemetadata>"

                ' When Tributario is True, slots 26–30 are never assigned in this call and stay
                ' Nothing, so WriteLine emits empty lines where the dataDocumento entry would be.
                If Tributario = False Then
                    vettoreRighe(26) = "<singlemetadata>"
                    vettoreRighe(27) = "<namespace>conservazione.doc</namespace>"
                    vettoreRighe(28) = "<name>dataDocumento</name>"
                    vettoreRighe(29) = "<value>" & ConvertiDataSZ(CDate(DTDoc.Rows(i).Item("DATADOCUMENTO"))) & "</value>"
                    vettoreRighe(30) = "</singlemetadata>"
                End If

                vettoreRighe(31) = "<complexmetadata namespace=""conservazione.doc"" name=""destinatario"" namespaceNode=""conservazione.soggetti"" nodeName=""soggetto"">"
                vettoreRighe(32) = "<singlemetadata>"
                vettoreRighe(33) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(34) = "<name>codicefiscale</name>"
                vettoreRighe(35) = "<value>" & DTDoc.Rows(i).Item("CODICEFISCALECESSIONARIO") & "</value>"
                vettoreRighe(36) = "</singlemetadata>"
                vettoreRighe(37) = "<singlemetadata>"
                vettoreRighe(38) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(39) = "<name>cognome</name>"
                vettoreRighe(40) = "<value></value>"
                vettoreRighe(41) = "</singlemetadata>"
                vettoreRighe(42) = "<singlemetadata>"
                vettoreRighe(43) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(44) = "<name>partitaiva</name>"
                vettoreRighe(45) = "<value>" & DTDoc.Rows(i).Item("PARTITAIVACESSIONARIO") & "</value>"
                vettoreRighe(46) = "</singlemetadata>"
                vettoreRighe(47) = "<singlemetadata>"
                vettoreRighe(48) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(49) = "<name>nome</name>"
                vettoreRighe(50) = "<value></value>"
                vettoreRighe(51) = "</singlemetadata>"
                vettoreRighe(52) = "<singlemetadata>"
                vettoreRighe(53) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(54) = "<name>denominazione</name>"
                ' Only the three name fields pass through ControlloCaratteri, which removes <, >
                ' and & and line breaks. Codes, VAT numbers and NUMERODOCUMENTO go into the XML as
                ' they are.
                vettoreRighe(55) = "<value>" & ControlloCaratteri(DTDoc.Rows(i).Item("DENOMINAZIONECESSIONARIO")) & "</value>"
                vettoreRighe(56) = "</singlemetadata>"
                vettoreRighe(57) = "</complexmetadata>"
                vettoreRighe(58) = "<complexmetadata namespace=""conservazione.doc"" name=""soggettoproduttore"" namespaceNode=""conservazione.soggetti"" nodeName=""soggetto"">"
                vettoreRighe(59) = "<singlemetadata>"
                vettoreRighe(60) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(61) = "<name>codicefiscale</name>"
                vettoreRighe(62) = "<value>" & DTDoc.Rows(i).Item("CODICEFISCALEAZ") & "</value>"
                vettoreRighe(63) = "</singlemetadata>"
                vettoreRighe(64) = "<singlemetadata>"
                vettoreRighe(65) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(66) = "<name>cognome</name>"
                vettoreRighe(67) = "<value></value>"
                vettoreRighe(68) = "</singlemetadata>"
                vettoreRighe(69) = "<singlemetadata>"
                vettoreRighe(70) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(71) = "<name>partitaiva</name>"
                vettoreRighe(72) = "<value>" & DTDoc.Rows(i).Item("PARTITAIVAAZ") & "</value>"
                vettoreRighe(73) = "</singlemetadata>"
                vettoreRighe(74) = "<singlemetadata>"
                vettoreRighe(75) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(76) = "<name>nome</name>"
                vettoreRighe(77) = "<value></value>"
                vettoreRighe(78) = "</singlemetadata>"
                vettoreRighe(79) = "<singlemetadata>"
                vettoreRighe(80) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(81) = "<name>denominazione</name>"
                vettoreRighe(82) = "<value>" & ControlloCaratteri(DTDoc.Rows(i).Item("DENOMINAZIONEAZ")) & "</value>"
                vettoreRighe(83) = "</singlemetadata>"
                vettoreRighe(84) = "</complexmetadata>"
                vettoreRighe(85) = "<complexmetadata namespace=""conservazione.doc"" name=""soggettotributario"" namespaceNode=""conservazione.soggetti"" nodeName=""soggetto"">"
                vettoreRighe(86) = "<singlemetadata>"
                vettoreRighe(87) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(88) = "<name>codicefiscale</name>"
                vettoreRighe(89) = "<value>" & DTDoc.Rows(i).Item("CODICEFISCALECEDENTE") & "</value>"
                vettoreRighe(90) = "</singlemetadata>"
                vettoreRighe(91) = "<singlemetadata>"
                vettoreRighe(92) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(93) = "<name>cognome</name>"
                vettoreRighe(94) = "<value></value>"
                vettoreRighe(95) = "</singlemetadata>"
                vettoreRighe(96) = "<singlemetadata>"
                vettoreRighe(97) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(98) = "<name>partitaiva</name>"
                vettoreRighe(99) = "<value>" & DTDoc.Rows(i).Item("PARTITAIVACEDENTE") & "</value>"
                vettoreRighe(100) = "</singlemetadata>"
                vettoreRighe(101) = "<singlemetadata>"
                vettoreRighe(102) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(103) = "<name>nome</name>"
                vettoreRighe(104) = "<value></value>"
                vettoreRighe(105) = "</singlemetadata>"
                vettoreRighe(106) = "<singlemetadata>"
                vettoreRighe(107) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(108) = "<name>denominazione</name>"
                vettoreRighe(109) = "<value>" & ControlloCaratteri(DTDoc.Rows(i).Item("DENOMINAZIONECEDENTE")) & "</value>"
                vettoreRighe(110) = "</singlemetadata>"
                vettoreRighe(111) = "</complexmetadata>"
                vettoreRighe(112) = " </mandatory>"
                vettoreRighe(113) = "<extrainfos>"
                vettoreRighe(114) = "<singlemetadata>"
                vettoreRighe(115) = "<namespace>conservazione.doc</namespace>"
                vettoreRighe(116) = "<name>tipologia</name>"
                vettoreRighe(117) = "<value></value>"
                vettoreRighe(118) = "</singlemetadata>"
                vettoreRighe(119) = "<singlemetadata>"
                vettoreRighe(120) = "<namespace>conservazione.doc</namespace>"
                vettoreRighe(121) = "<name>ddt</name>"
                vettoreRighe(122) = "<value></value>"
                vettoreRighe(123) = "</singlemetadata>"
                vettoreRighe(124) = "<singlemetadata>"
                vettoreRighe(125) = "<namespace>conservazione.doc</namespace>"
                vettoreRighe(126) = "<name>numeroFattura</name>"
                vettoreRighe(127) = " <value>" & DTDoc.Rows(i).Item("NUMERODOCUMENTO") & "</value>"
                vettoreRighe(128) = "</singlemetadata>"

                vettoreRighe(129) = TestoXML

                If Tributario = False Then
                    For j As Integer = 6 To 129
                        swF.WriteLine(vettoreRighe(j))
                    Next
                Else
                    For j As Integer = 6 To 129
                        If (j < 26 OrElse j > 30) Then
                        End If
                        swF.WriteLine(vettoreRighe(j))
                    Next
                End If

                ' Rows with the same file name map to the same target in the flat pack folder. The
                ' earlier copy is deleted so that File.Copy, which does not overwrite, succeeds,
                ' and the last such row's file is the one kept.
                If File.Exists(CartellaPack & "\" & Path.GetFileName(DTDoc.Rows(i).Item("NOMEFILE"))) Then
                    Kill(CartellaPack & "\" & Path.GetFileName(DTDoc.Rows(i).Item("NOMEFILE")))
                End If

                File.Copy(DTDoc.Rows(i).Item("NOMEFILE"), CartellaPack & "\" & Path.GetFileName(DTDoc.Rows(i).Item("NOMEFILE")))

            Next

            swF.WriteLine("</files>")
            swF.WriteLine("</PDV>")

            swF.Flush()
            ' The writer is closed before the size is measured, so the manifest is on disk and
            ' counted.
            swF.Close()

            ' Counts every file under the pack folder, manifest included, rounded to whole
            ' megabytes.
            Dim DimensioneCartella As Long = RestituisciDimensioneCartella(CartellaPack)
            'Try Catch per settare il value a 1 visto che in una situazione del genere si blocca
            If DimensioneCartella >= 10 Then
                Try
                    ProgressBar.value = 1

                Catch ex As Exception

                End Try
                Dim NomeTabella As String = "FILECREATI"
                Dim PROGRESSIVO As Long = 0
                ' Purchase documents are tracked in FILECREATIACQ; sales documents in FILECREATI.
                If ACQ = True Then NomeTabella = "FILECREATIACQ"

                MsgBox("Attenzione, il pacchetto di conservazione supera i 10MB (" & DimensioneCartella & "MB), la procedura verrà interrotta. Ripetere l'invio selezionando meno documenti", MsgBoxStyle.Information, "Controllo:")
                Try
                    ' Cn was closed and set to Nothing earlier, so a fresh connection is opened.
                    ' If Open fails it is swallowed here, and the queries below then fail inside
                    ' ApriConParametro and end in the outer Catch.
                    Cn = Nothing
                    Cn = New ADODB.Connection
                    Cn.ConnectionString = StrConnessione
                    Cn.Open()
                Catch ex As Exception

                End Try
                For ii As Integer = 0 To (DTDoc.Rows.Count - 1) Step 1
                    'actual Invoice
                    Rst = New ADODB.Recordset
                    If ACQ = True Then
                        ' For purchases the tracking row is found directly by NTESTATA. NTESTATA
                        ' is concatenated into the SQL as a literal; only CODICEAZ is bound.
                        ApriConParametro(Rst, "SELECT * FROM " & NomeTabella & " WHERE NTESTATA=" & DTDoc.Rows(ii).Item("NTESTATA") & " AND CODICEAZ=?", Cn, LockTypeEnum.adLockOptimistic, CodAnaAzienda)
                    Else
                        'DOC
                        PROGRESSIVO = -2
                        ' For sales the tracking row is keyed by PROGRESSIVOINVIO, which is looked
                        ' up first in T_DATIGENERALI by NTESTATA. If no row exists, the -2 set
                        ' just above is used in the next query.
                        ApriConParametro(Rst, "SELECT * FROM T_DATIGENERALI WHERE NTESTATA=" & DTDoc.Rows(ii).Item("NTESTATA") & " AND CODICEAZ=?", Cn, LockTypeEnum.adLockOptimistic, CodAnaAzienda)
                        If Rst.EOF = False Then
                            PROGRESSIVO = Rst("PROGRESSIVOINVIO").Value
                        End If
                        Rst.Close()
                        Rst = Nothing

                        Rst = New ADODB.Recordset
                        ApriConParametro(Rst, "SELECT * FROM " & NomeTabella & " WHERE PROGRESSIVOINVIO=" & PROGRESSIVO & " AND CODICEAZ=?", Cn, LockTypeEnum.adLockOptimistic, CodAnaAzienda)
                    End If

                    ' Clears docfly, STATODF and NOMECONSERVAZIONE for each listed document, then
                    ' returns False without uploading anything. The local pack folder is left on
                    ' disk.
                    If Rst.EOF = False Then
                        Rst("docfly").Value = False
                        Rst("STATODF").Value = ""
                        Rst("NOMECONSERVAZIONE").Value = ""
                        Rst.Update()
                    End If
                    Rst.Close()
                    Rst = Nothing

                    Try
                        ' Advances the bar once per reset row. If the value goes out of range, it
                        ' drops back to 1.
                        ProgressBar.value = ProgressBar.value + 1
                    Catch ex As Exception
                        Try
                            'non fa il reset a zero
                            ProgressBar.value = 1
                        Catch exx As Exception

                        End Try
                    End Try
                Next
                Return False
            End If

            ' Assigning a new instance to the WithEvents field rewires both progress handlers to
            ' it.
            ftp = New Ftp2()

            Dim success As Boolean
            ' Every Chilkat object here is unlocked with the same literal string. A failure shows
            ' Chilkat's error text and exits with the True result.
            success = ftp.UnlockComponent("CHILKAT_UNLOCK_CODE")
            If (success <> True) Then
                MsgBox(ftp.LastErrorText)
                Exit Function
            End If
            'Set some properties indicating the IP address, login & password
            'apriamo la connessione

            ftp.Hostname = hostDF
            ftp.Username = utenteDF
            ftp.Password = passWordDF
            ' Port 990 with Ssl True and AuthTls False selects implicit FTPS: TLS begins as soon
            ' as the socket connects instead of through an AUTH TLS command.
            ftp.Port = 990
            ftp.AuthTls = False
            ftp.Ssl = True

            success = ftp.Connect()

            ' Moves into the company's base folder from CREDENZIALIDF, so the pack directory is
            ' created beneath it.
            ftp.ChangeRemoteDir(Cartella)

            If (success <> True) Then
                MsgBox("Connessione non riuscita: " & Environment.NewLine & ftp.LastErrorText, MsgBoxStyle.Information, "Controllo:")
                Exit Function
            End If

            ' Any failure here stops the run before anything is uploaded.
            success = ftp.CreateRemoteDir(NomeConservazione)
            If (success <> True) Then
                MsgBox(ftp.LastErrorText)
                Exit Function
            End If
            ftp.ChangeRemoteDir(NomeConservazione)

            ' PutTree uploads the local pack folder's contents into the current remote directory,
            ' Cartella/NomeConservazione. The Ftp2 progress events fire during this transfer.
            success = ftp.PutTree(CartellaPack)
            If (success <> True) Then
                MsgBox(ftp.LastErrorText)
                Exit Function
            End If

            ftp.Disconnect()
        Catch ex As Exception
            ' Any exception in packaging or upload is reported under the name ConservaDocumenti,
            ' and the function then returns True.
            GestioneErroreNet(0, ex.Message, "ConservaDocumenti")
        End Try
    End Function

    ''' <summary>
    ''' Same flow as ConservaDocumenti, applied to notice files. Differences: the ID is prefixed
    ''' RIC_, docClass is 2__notificaPA, there is no 10 MB check or table reset, and as a Sub it
    ''' reports problems only through message boxes.
    ''' </summary>
    Public Sub ConservaRicevute(ByVal DTDoc As DataTable, ByVal NomeConservazione As String)
        Dim Rst As New ADODB.Recordset
        Dim Cn As New ADODB.Connection

        Dim hostDF As String = ""
        Dim utenteDF As String = ""
        Dim passWordDF As String = ""
        Dim Cartella As String = ""
        Dim LstConservazione As New ListView
        LstConservazione.Columns.Add("ID")

        'Gestione delle credenziali
        Cn.ConnectionString = StrConnessione
        Cn.Open()

        ApriConParametro(Rst, "SELECT * From CREDENZIALIDF WHERE CODICEAZ=?", Cn, LockTypeEnum.adLockReadOnly, CodAnaAzienda)
        If Rst.EOF = False Then
            hostDF = Rst("HOSTDF").Value
            utenteDF = Rst("UTENTEDF").Value
            passWordDF = Rst("PASSWORDDF").Value
            Cartella = Rst("CARTELLA").Value
        End If
        Rst.Close()
        Rst = Nothing

        Cn.Close()

        Cn = Nothing

        Dim fp As New ConservazioneDF
        If fp.TestConnessione(hostDF, utenteDF, passWordDF, Cartella, False) = False Then
            MsgBox("Connessione non riuscita, verificare i parametri di connessione.", MsgBoxStyle.Information, "Controllo:")

            fp.ApriCredenziali()
            fp = Nothing
            Exit Sub
        End If
        fp = Nothing

        'primo idconservazione
        Dim stringaId As String

        ' The RIC_ prefix gives notice packs and their manifest names a different start from
        ' invoice packs built the same minute.
        stringaId = "RIC_" & GenerateRandomAlphaNumeric(5) & Format(Now.Millisecond, "00") & Format(Now.Second, "00") & Format(Now.Minute, "00") & Format(Now.Hour, "00") & Format(Now.Year, "00") & Format(Now.Month, "00") & Format(Now.Day, "00")

        If Len(NomeConservazione) = 0 Then NomeConservazione = stringaId

        Dim CartellaPack As String = CartellaTMP & "\" & NomeConservazione
        Dim vettoreRighe(242) As String
        Dim NomeFileIPDV As String = CartellaPack & "\IPDV-" & stringaId & ".xml"

        Dim idConservazione As ListViewItem
        Try
            'creiamo il file xml nella cartella
            'creiamo la cartella
            If Directory.Exists(CartellaPack) Then
                My.Computer.FileSystem.DeleteDirectory(CartellaPack, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
            If Not System.IO.Directory.Exists(CartellaPack) Then
                System.IO.Directory.CreateDirectory(CartellaPack)
            End If

            Dim swF As StreamWriter = File.CreateText(NomeFileIPDV)

            Dim NomeFileMetadatixml As String = "\ipdvfatture.txt"
            If Tributario = True Then
                NomeFileMetadatixml = "\ipdvfatturetrib.txt"
            End If
            Dim TestoXML As String = System.IO.File.ReadAllText(CartellaDtb & NomeFileMetadatixml)

            '0-5 Testata file xml
            vettoreRighe(1) = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & Environment.NewLine
            vettoreRighe(2) = "<PDV>" & Environment.NewLine
            vettoreRighe(3) = "<pdvid>PDV_" & NomeConservazione & "</pdvid>" & Environment.NewLine
            ' This docClass value is the only header line that differs from the invoice manifest.
            vettoreRighe(4) = "<docClass namespace=""conservazione.doc"">2__notificaPA</docClass>" & Environment.NewLine
            vettoreRighe(5) = "<files>" & Environment.NewLine

            For i = 1 To 5
                swF.WriteLine(vettoreRighe(i))
            Next

            For i = 0 To (DTDoc.Rows.Count - 1) Step 1
                Dim hash As String
                hash = RestituisciSHA256(DTDoc.Rows(i).Item("NOMEFILE"))

                ' Docids are built and de-duplicated exactly as in ConservaDocumenti, using §
                ' delimiters against the prefix-matching FindItemWithText.
                stringaId = GenerateRandomAlphaNumeric(5) & hash
                idConservazione = LstConservazione.FindItemWithText("§" & stringaId & "§")
                Do While Not (idConservazione Is Nothing)
                    stringaId = CStr(i) & GenerateRandomAlphaNumeric(5) & hash
                    idConservazione = LstConservazione.FindItemWithText("§" & stringaId & "§")
                Loop

                LstConservazione.Items.Add("§" & stringaId & "§")

                vettoreRighe(6) = "<file>"
                vettoreRighe(7) = "<docid>ID_" & stringaId & "</docid>"
                vettoreRighe(8) = "<filename>" & Path.GetFileName(DTDoc.Rows(i).Item("NOMEFILE")) & "</filename>"
                vettoreRighe(9) = "<mimetype>application/xml</mimetype>"
                Dim FileDateTime As Date = System.IO.File.GetLastWriteTime(DTDoc.Rows(i).Item("NOMEFILE"))
                vettoreRighe(10) = "<closingDate>" & ConvertiDataSZ(FileDateTime) & "</closingDate>"
                vettoreRighe(11) = "<hash algorithm=""SHA-256"">"
                vettoreRighe(12) = "<value>" & hash & "</value>"
                vettoreRighe(13) = "</hash>"
                vettoreRighe(14) = "<metadata>"
                vettoreRighe(15) = "<mandatory>"
                vettoreRighe(16) = "<singlemetadata>"
                vettoreRighe(17) = "<namespace>conservazione.doc</namespace>"
                vettoreRighe(18) = "<name>oggettodocumento</name>"
                vettoreRighe(19) = "<value>" & DTDoc.Rows(i).Item("TIPODOCUMENTO") & "</value>"
                vettoreRighe(20) = "</singlemetadata>"
                vettoreRighe(21) = "<singlemetadata>"
                vettoreRighe(22) = "<namespace>conservazione.doc</namespace>"
                vettoreRighe(23) = "<name>dataDocumentoTributario</name>"
                vettoreRighe(24) = "<value>" & ConvertiDataSZ(CDate(DTDoc.Rows(i).Item("DATADOCUMENTO"))) & "</value>"
                vettoreRighe(25) = "</singlemetadata>"

                ' With Tributario True these five slots stay Nothing and become empty lines when
                ' the loop below writes them.
                If Tributario = False Then
                    vettoreRighe(26) = "<singlemetadata>"
                    vettoreRighe(27) = "<namespace>conservazione.doc</namespace>"
                    vettoreRighe(28) = "<name>dataDocumento</name>"
                    vettoreRighe(29) = "<value>" & ConvertiDataSZ(CDate(DTDoc.Rows(i).Item("DATADOCUMENTO"))) & "</value>"
                    vettoreRighe(30) = "</singlemetadata>"
                End If

                vettoreRighe(31) = "<complexmetadata namespace=""conservazione.doc"" name=""destinatario"" namespaceNode=""conservazione.soggetti"" nodeName=""soggetto"">"
                vettoreRighe(32) = "<singlemetadata>"
                vettoreRighe(33) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(34) = "<name>codicefiscale</name>"
                vettoreRighe(35) = "<value>" & DTDoc.Rows(i).Item("CODICEFISCALECESSIONARIO") & "</value>"
                vettoreRighe(36) = "</singlemetadata>"
                vettoreRighe(37) = "<singlemetadata>"
                vettoreRighe(38) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(39) = "<name>cognome</name>"
                vettoreRighe(40) = "<value></value>"
                vettoreRighe(41) = "</singlemetadata>"
                vettoreRighe(42) = "<singlemetadata>"
                vettoreRighe(43) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(44) = "<name>partitaiva</name>"
                vettoreRighe(45) = "<value>" & DTDoc.Rows(i).Item("PARTITAIVACESSIONARIO") & "</value>"
                vettoreRighe(46) = "</singlemetadata>"
                vettoreRighe(47) = "<singlemetadata>"
                vettoreRighe(48) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(49) = "<name>nome</name>"
                vettoreRighe(50) = "<value></value>"
                vettoreRighe(51) = "</singlemetadata>"
                vettoreRighe(52) = "<singlemetadata>"
                vettoreRighe(53) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(54) = "<name>denominazione</name>"
                vettoreRighe(55) = "<value>" & ControlloCaratteri(DTDoc.Rows(i).Item("DENOMINAZIONECESSIONARIO")) & "</value>"
                vettoreRighe(56) = "</singlemetadata>"
                vettoreRighe(57) = "</complexmetadata>"
                vettoreRighe(58) = "<complexmetadata namespace=""conservazione.doc"" name=""soggettoproduttore"" namespaceNode=""conservazione.soggetti"" nodeName=""soggetto"">"
                vettoreRighe(59) = "<singlemetadata>"
                vettoreRighe(60) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(61) = "<name>codicefiscale</name>"
                vettoreRighe(62) = "<value>" & DTDoc.Rows(i).Item("CODICEFISCALEAZ") & "</value>"
                vettoreRighe(63) = "</singlemetadata>"
                vettoreRighe(64) = "<singlemetadata>"
                vettoreRighe(65) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(66) = "<name>cognome</name>"
                vettoreRighe(67) = "<value></value>"
                vettoreRighe(68) = "</singlemetadata>"
                vettoreRighe(69) = "<singlemetadata>"
                vettoreRighe(70) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(71) = "<name>partitaiva</name>"
                vettoreRighe(72) = "<value>" & DTDoc.Rows(i).Item("PARTITAIVAAZ") & "</value>"
                vettoreRighe(73) = "</singlemetadata>"
                vettoreRighe(74) = "<singlemetadata>"
                vettoreRighe(75) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(76) = "<name>nome</name>"
                vettoreRighe(77) = "<value></value>"
                vettoreRighe(78) = "</singlemetadata>"
                vettoreRighe(79) = "<singlemetadata>"
                vettoreRighe(80) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(81) = "<name>denominazione</name>"
                vettoreRighe(82) = "<value>" & ControlloCaratteri(DTDoc.Rows(i).Item("DENOMINAZIONEAZ")) & "</value>"
                vettoreRighe(83) = "</singlemetadata>"
                vettoreRighe(84) = "</complexmetadata>"
                vettoreRighe(85) = "<complexmetadata namespace=""conservazione.doc"" name=""soggettotributario"" namespaceNode=""conservazione.soggetti"" nodeName=""soggetto"">"
                vettoreRighe(86) = "<singlemetadata>"
                vettoreRighe(87) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(88) = "<name>codicefiscale</name>"
                vettoreRighe(89) = "<value>" & DTDoc.Rows(i).Item("CODICEFISCALECEDENTE") & "</value>"
                vettoreRighe(90) = "</singlemetadata>"
                vettoreRighe(91) = "<singlemetadata>"
                vettoreRighe(92) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(93) = "<name>cognome</name>"
                vettoreRighe(94) = "<value></value>"
                vettoreRighe(95) = "</singlemetadata>"
                vettoreRighe(96) = "<singlemetadata>"
                vettoreRighe(97) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(98) = "<name>partitaiva</name>"
                vettoreRighe(99) = "<value>" & DTDoc.Rows(i).Item("PARTITAIVACEDENTE") & "</value>"
                vettoreRighe(100) = "</singlemetadata>"
                vettoreRighe(101) = "<singlemetadata>"
                vettoreRighe(102) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(103) = "<name>nome</name>"
                vettoreRighe(104) = "<value></value>"
                vettoreRighe(105) = "</singlemetadata>"
                vettoreRighe(106) = "<singlemetadata>"
                vettoreRighe(107) = "<namespace>conservazione.soggetti</namespace>"
                vettoreRighe(108) = "<name>denominazione</name>"
                vettoreRighe(109) = "<value>" & ControlloCaratteri(DTDoc.Rows(i).Item("DENOMINAZIONECEDENTE")) & "</value>"
                vettoreRighe(110) = "</singlemetadata>"
                vettoreRighe(111) = "</complexmetadata>"
                vettoreRighe(112) = " </mandatory>"
                vettoreRighe(113) = "<extrainfos>"
                vettoreRighe(114) = "<singlemetadata>"
                vettoreRighe(115) = "<namespace>conservazione.doc</namespace>"
                vettoreRighe(116) = "<name>tipologia</name>"
                vettoreRighe(117) = "<value></value>"
                vettoreRighe(118) = "</singlemetadata>"
                vettoreRighe(119) = "<singlemetadata>"
                vettoreRighe(120) = "<namespace>conservazione.doc</namespace>"
                vettoreRighe(121) = "<name>ddt</name>"
                vettoreRighe(122) = "<value></value>"
                vettoreRighe(123) = "</singlemetadata>"
                vettoreRighe(124) = "<singlemetadata>"
                vettoreRighe(125) = "<namespace>conservazione.doc</namespace>"
                vettoreRighe(126) = "<name>numeroFattura</name>"
                vettoreRighe(127) = " <value>" & DTDoc.Rows(i).Item("NUMERODOCUMENTO") & "</value>"
                vettoreRighe(128) = "</singlemetadata>"

                vettoreRighe(129) = TestoXML

                ' This version has no Tributario branch; all slots 6..129 are written for every
                ' file.
                For j As Integer = 6 To 129
                    swF.WriteLine(vettoreRighe(j))
                Next

                ' This version has no check for an existing target. A second row with the same
                ' file name makes File.Copy throw, which ends the Sub in the Catch below before
                ' any upload.
                File.Copy(DTDoc.Rows(i).Item("NOMEFILE"), CartellaPack & "\" & Path.GetFileName(DTDoc.Rows(i).Item("NOMEFILE")))
            Next

            swF.WriteLine("</files>")
            swF.WriteLine("</PDV>")

            swF.Flush()
            swF.Close()

            ' The fresh instance is rewired to the progress handlers through WithEvents, just as
            ' in ConservaDocumenti.
            ftp = New Ftp2()

            Dim success As Boolean
            success = ftp.UnlockComponent("CHILKAT_UNLOCK_CODE")
            If (success <> True) Then
                MsgBox(ftp.LastErrorText)
                Exit Sub
            End If
            'Set some properties indicating the IP address, login & password
            'apriamo la connessione

            ftp.Hostname = hostDF
            ftp.Username = utenteDF
            ftp.Password = passWordDF
            ' Implicit FTPS on port 990, configured as in ConservaDocumenti.
            ftp.Port = 990
            ftp.AuthTls = False
            ftp.Ssl = True

            success = ftp.Connect()

            ftp.ChangeRemoteDir(Cartella)
            If (success <> True) Then
                MsgBox("Connessione non riuscita: " & Environment.NewLine & ftp.LastErrorText, MsgBoxStyle.Information, "Controllo:")
                Exit Sub
            End If

            success = ftp.CreateRemoteDir(NomeConservazione)
            If (success <> True) Then
                MsgBox(ftp.LastErrorText)
                Exit Sub
            End If
            ftp.ChangeRemoteDir(NomeConservazione)

            'you can track the file transfer using OnPercentDone method/function

            success = ftp.PutTree(CartellaPack)
            ' On any upload failure the local pack folder stays on disk and is wiped on the next
            ' run with the same name.
            If (success <> True) Then
                MsgBox(ftp.LastErrorText)
                Exit Sub
            End If

            ftp.Disconnect()

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ConservaRicevute")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the base64 SHA-256 of the file's bytes. It returns an empty string if unlocking
    ''' fails or an exception occurs, for example when the file is missing.
    ''' </summary>
    Public Function RestituisciSHA256(NomeFile As String) As String
        Dim HashFile As String = ""
        Try
            Dim crypt As Crypt2 = New Crypt2()

            Dim success As Boolean = crypt.UnlockComponent("CHILKAT_UNLOCK_CODE")
            If (success <> True) Then
                MsgBox(crypt.LastErrorText)
                ' Exit Try jumps past the Catch to the final assignment, so the empty HashFile is
                ' returned.
                Exit Try
            End If

            Dim Filename As String = NomeFile
            ' Base64 output mode is why the manifest's hash values are base64 rather than hex.
            crypt.EncodingMode = "base64"

            Dim encodedHash As String
            encodedHash = crypt.HashFileENC(Filename)

            crypt.HashAlgorithm = "sha256"

            ' Only this result, computed after HashAlgorithm is set to sha256, is kept in
            ' HashFile.
            encodedHash = crypt.HashFileENC(Filename)

            HashFile = encodedHash

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "RestituisciSHA256")
        End Try

        RestituisciSHA256 = HashFile
    End Function

    ''' <summary>
    ''' Formats the Date's own fields as yyyy-MM-ddTHH:mm:ss.fffZ without any time-zone conversion.
    ''' Example: hour 9, minute 5, second 3, millisecond 7 gives T09:05:03.007Z.
    ''' </summary>
    Public Function ConvertiDataSZ(Data As Date) As String
        Dim DataSZ = ""
        Try
            DataSZ = Format(Data.Year, "0000") & "-" & Format(Data.Month, "00") & "-" & Format(Data.Day, "00") & "T" & Format(Data.Hour, "00") & ":" & Format(Data.Minute, "00") & ":" & Format(Data.Second, "00") & "." & Format(Data.Millisecond, "000") & "Z"
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ConvertiDataSZ")
        End Try

        Return DataSZ
    End Function

    ''' <summary>
    ''' Opens ILink with the system's default handler. If that throws, the link is opened through a
    ''' platform opener instead.
    ''' </summary>
    Public Sub ApriSito(ILink As String)
        Dim p As New Process
        Dim ProgInBox As String

        ProgInBox = System.Environment.GetFolderPath(Environment.SpecialFolder.System)

        Try

            p.StartInfo.FileName = ILink
            p.StartInfo.Arguments = ""
            ' UseShellExecute lets the operating system choose the handler for a URL or document
            ' path.
            p.StartInfo.UseShellExecute = True
            p.Start()

        Catch ex As Exception
            ' (on Linux, where Mono does not open web addresses, the desktop's opener xdg-open)
            p.StartInfo.FileName = If(IO.Path.DirectorySeparatorChar = "/"c, "xdg-open", "rundll32.exe")
            ' On Windows, rundll32 with shell32's OpenAs_RunDLL shows the "Open with" dialog for
            ' the link. Exceptions from this second Start reach the caller.
            p.StartInfo.Arguments = If(IO.Path.DirectorySeparatorChar = "/"c, """" & ILink.Trim().Replace("\", "/") & """", "shell32.dll,OpenAs_RunDLL " & ILink)
            p.Start()
        End Try

    End Sub


    ''' <summary>
    ''' Makes free text fit for insertion into XML text nodes. An empty or Nothing input returns an
    ''' empty string.
    ''' </summary>
    Public Function ControlloCaratteri(ByVal p_Str As String, Optional ByVal TogliNR As Boolean = False) As String
        Dim Str1 As String = ""
        Dim Str2 As String = ""
        Dim strRegex As String
        ControlloCaratteri = ""

        Str2 = p_Str
        If Len(p_Str) = 0 Then Exit Function

        ' The three XML-special characters and CR/LF become spaces, not escapes. Example: "A&B" +
        ' CR + LF + "Srl" becomes "A B  Srl".
        Str2 = Replace(Str2, "<", " ")
        Str2 = Replace(Str2, ">", " ")
        Str2 = Replace(Str2, "&", " ")

        Str2 = Replace(Str2, vbCr, " ")
        Str2 = Replace(Str2, vbLf, " ")

        ' Keeps only characters in the Basic Latin through Latin Extended Additional blocks.
        ' Characters in any other block, such as Greek, Cyrillic or emoji, are dropped by
        ' rebuilding the string from the matches.
        strRegex = "[\p{IsBasicLatin}\p{IsLatin-1Supplement}\p{IsLatinExtended-A}\p{IsLatinExtended-B}\p{IsLatinExtendedAdditional}]"

        Str1 = ""

        For Each match As System.Text.RegularExpressions.Match In Regex.Matches(Str2, strRegex)
            Str1 += match.Value
        Next

        ' Trim runs after filtering, so spaces created by the replacements at either end are
        ' removed too.
        Str1 = Trim(Str1)

        ' With TogliNR, every digit 0–9 is also removed, wherever it appears.
        If TogliNR = True Then
            For jj As Integer = 0 To 9
                Str1 = Replace(Str1, jj.ToString(), "")
            Next
        End If

        ControlloCaratteri = Str1

    End Function

    ''' <summary>
    ''' Builds length characters drawn from digits, then uppercase, then lowercase letters: 62
    ''' symbols at indexes 0..61. If an exception occurs, the fixed "12345" is returned instead.
    ''' </summary>
    Public Function GenerateRandomAlphaNumeric(ByVal length As Integer) As String
        Dim pass As String = "12345"
        Try
            Dim pattern_num As String = "0123456789"
            Dim pattern_upper As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            Dim pattern_lower As String = "abcdefghijklmnopqrstuvwxyz"
            Dim pattern_all As String = Convert.ToString(pattern_num & pattern_upper) & pattern_lower

            Dim r As Random = New Random()
            r = New Random

            ' A length of 0 gives an empty array and an empty string. A negative length throws and
            ' falls back to "12345".
            Dim chars As Char() = New Char(length - 1) {}

            For i As Integer = 0 To length - 1
                ' The index is 61 times NextDouble rounded by Convert.ToInt32 using banker's
                ' rounding. Example: 0.5 gives 30.5, which rounds to 30, the letter U.
                chars(i) = pattern_all(Convert.ToInt32((pattern_all.Length - 1) * r.NextDouble()))
            Next i

            Dim pass1 As String = New String(chars)

            pass = pass1

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "GenerateRandomAlphaNumeric")

        End Try
        Return pass
    End Function

    ''' <summary>
    ''' Sets the progress control to the percentage Chilkat reports during a transfer.
    ''' </summary>
    Private Sub ftp_OnPercentDone(sender As Object, args As PercentDoneEventArgs) Handles ftp.OnPercentDone
        Dim n As Integer

        ' The PercentDoneEventArgs is defined in the ChilkatDotNet4, 
        ' ChilkatDotNet2.XX.dll, or ChilkatDotNetSuite2.XX.dll library.
        n = args.PercentDone

        Try
            ProgressBar.Value = n
            ProgressBar.Refresh()
        Catch ex As Exception

        End Try

        ' You may or may not set the Abort property depending on your needs.
        ' While this event callback is firing, you may call the Ftp2.Abort 
        ' method to abort.  To abort from a different thread (not the thread calling the Ftp2 methods),
        ' use a separate Chilkat.Socket object to connect to the FTP server. Then while the transfer
        ' is happening, send the string "ABOR" + vbCrLf to the FTP server via the socket. 
        ' Chilkat will then know that the upload or download was aborted by the user.
    End Sub

    ''' <summary>
    ''' Advances the bar by one step on every progress-info event; the event's name and value are
    ''' read but do not affect the bar.
    ''' </summary>
    Private Sub ftp_OnProgressInfo(sender As Object, args As ProgressInfoEventArgs) Handles ftp.OnProgressInfo
        Dim name As String
        Dim valore As String

        ' The ProgressInfoEventArgs is defined in the ChilkatDotNet4, 
        ' ChilkatDotNet2.XX.dll, or ChilkatDotNetSuite2.XX.dll library.
        name = args.Name
        valore = args.Value

        Try
            ' When the bar is full, it wraps to 1 and its maximum grows by 10. Example: Max 100,
            ' Value 100 becomes Value 1, Max 110, then 2 after the increment.
            If ProgressBar.Value >= ProgressBar.Maximum Then
                ProgressBar.Value = 1
                ProgressBar.Maximum = ProgressBar.Maximum + 10
            End If
            ProgressBar.Value = ProgressBar.Value + 1
            ProgressBar.Refresh()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Totals the bytes of every file under Cartella, subfolders included, and converts to
    ''' megabytes rounded to the nearest whole number. It returns 0 if the folder cannot be read.
    ''' </summary>
    Public Function RestituisciDimensioneCartella(Cartella As String) As Long
        Dim Dimensione As Long = 0
        Try
            Dim dirInfo As New System.IO.DirectoryInfo(Cartella)
            Dim ar As System.IO.FileInfo() = dirInfo.GetFiles("*.*", System.IO.SearchOption.AllDirectories)
            Dim DimCartella As Long = 0

            For Each file As System.IO.FileInfo In ar
                DimCartella = DimCartella + file.Length
            Next
            'Trasformo in MB
            Dimensione = CLng(DimCartella / 1024.0F / 1024.0F)

        Catch ex As Exception

        End Try

        ' Example: 10,223,616 bytes is 9.75 MB, which rounds to 10.
        Return Dimensione

    End Function

    ''' <summary>
    ''' Opens Rst on a command with exactly one bound parameter, so Sql must contain a single ?. The
    ''' Recordset object is passed ByVal, but it is a reference, so the caller's Rst is the one
    ''' opened.
    ''' </summary>
    Friend Sub ApriConParametro(ByVal Rst As ADODB.Recordset, ByVal Sql As String, ByVal Cn As ADODB.Connection, ByVal Blocco As LockTypeEnum, ByVal Valore As String)
        Dim Cmd As New ADODB.Command
        ' A Nothing value binds as an empty string.
        Dim Testo As String = If(Valore, "")
        Cmd.ActiveConnection = Cn
        Cmd.CommandText = Sql
        ' The size is at least 1 because ADO needs a positive size for a variable-length string
        ' parameter; an empty value would otherwise give 0.
        Cmd.Parameters.Append(Cmd.CreateParameter("CODICEAZ", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Testo.Length), Testo))
        ' Keyset cursor; the caller's lock type decides whether the rows can be updated, as the
        ' oversize branch does.
        Rst.Open(Cmd, Type.Missing, CursorTypeEnum.adOpenKeyset, Blocco)
    End Sub
End Module
