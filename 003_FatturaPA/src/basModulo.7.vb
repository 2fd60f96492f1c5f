Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

Partial Module basModulo

    Public MESSAlert As Boolean

    ''' <summary>
    ''' Decrypts a Base64 string with TripleDES and returns the text as UTF-16. The key and IV both
    ''' come from TruncateHash. Nothing here catches errors, so they reach the caller: a
    ''' FormatException from bad Base64, or a CryptographicException from a wrong key or bad
    ''' padding.
    ''' </summary>
    Public Function DecryptData(ByVal encryptedtext As String) As String
        Dim crsp As New TripleDESCryptoServiceProvider()
        ' KeySize is in bits, so \ 8 gives bytes. With TripleDES's default 192-bit key this asks
        ' TruncateHash for 24 bytes, which is more than SHA-1's 20.
        crsp.Key = TruncateHash("YOUR_ENCRYPTION_KEY", crsp.KeySize \ 8)
        ' BlockSize is 64 bits for TripleDES, so the IV is 8 bytes: the first 8 bytes of the hash
        ' TruncateHash returns.
        crsp.IV = TruncateHash("", crsp.BlockSize \ 8)

        Dim encryptedBytes() As Byte = Convert.FromBase64String(encryptedtext)
        Dim ms As New MemoryStream()
        ' In Write mode, each decrypted byte goes into ms, which is read after the last block is
        ' flushed.
        Dim cs As New CryptoStream(ms, crsp.CreateDecryptor(), CryptoStreamMode.Write)

        cs.Write(encryptedBytes, 0, encryptedBytes.Length)
        ' The final block is where the padding is checked and removed. A wrong key or damaged
        ' input usually fails here, not at Write.
        cs.FlushFinalBlock()

        ' Any matching encrypt step must have turned its text into bytes with Encoding.Unicode
        ' too, or the result is garbled.
        Return Encoding.Unicode.GetString(ms.ToArray())
    End Function

    ''' <summary>
    ''' Hashes the UTF-16 bytes of key with SHA-1, which gives 20 bytes, then resizes the array to
    ''' exactly length bytes. For 24, bytes 20 to 23 become zero. For 8, only the first 8 hash bytes
    ''' are kept.
    ''' </summary>
    Private Function TruncateHash(ByVal key As String, ByVal length As Integer) As Byte()
        Dim sha1 As New SHA1CryptoServiceProvider()

        ' Hash the key 
        Dim keyBytes() As Byte = Encoding.Unicode.GetBytes(key)
        Dim hash() As Byte = sha1.ComputeHash(keyBytes)

        ' Truncate or pad the hash 
        ReDim Preserve hash(0 To length - 1)

        Return hash

    End Function

    ''' <summary>
    ''' Opens a file for the user. When TsPlus is set, it copies the file to the client share under
    ''' \\tsclient\webfile and does nothing if the file does not exist. Otherwise it hands the file
    ''' to the shell's associated program.
    ''' </summary>
    Public Sub ApriFile(ByVal NomeFIle As String)
        If TsPlus = True Then
            If File.Exists(NomeFIle) = True Then
                Try
                    Dim strDestinationfile As String = "\\tsclient\webfile\"
                    ' GetDirectoryName returns the folder without a trailing backslash. For
                    ' example, "\\TSCLIENT\WebFile\a.pdf" gives "\\TSCLIENT\WebFile", which
                    ' matches after ToLower, so a file already on the share is not copied onto
                    ' itself.
                    If Path.GetDirectoryName(NomeFIle).ToString.ToLower = "\\tsclient\webfile" Then
                        Exit Sub
                    End If
                    ' Overwrite is True, so an earlier copy with the same name on the share is
                    ' replaced.
                    File.Copy(NomeFIle, strDestinationfile & Path.GetFileName(NomeFIle), True)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
        Else
            Dim myProcess As New Process()
            Dim MSWINDIRECTORY As String
            MSWINDIRECTORY = Environment.GetFolderPath(Environment.SpecialFolder.System)
            Try
                myProcess.StartInfo.FileName = NomeFIle
                myProcess.StartInfo.Arguments = ""
                ' With UseShellExecute the system opens the file with its registered program
                ' instead of trying to run it as an executable.
                myProcess.StartInfo.UseShellExecute = True
                myProcess.Start()
            Catch ex As Exception
                'Se non funziona provo col metodo al quale è necessario
                'inserire il programma con cui aprire il File
                ' (on Linux, where Mono does not open documents, the desktop's opener xdg-open)
                myProcess.StartInfo.FileName = If(Path.DirectorySeparatorChar = "/"c, "xdg-open", "rundll32.exe")
                ' A '/' separator means a Unix-like system, where xdg-open gets the path in quotes
                ' with backslashes turned into slashes. On Windows, rundll32 with OpenAs_RunDLL
                ' shows the "Open with" dialog. If this second Start fails, the exception is not
                ' caught here.
                myProcess.StartInfo.Arguments = If(Path.DirectorySeparatorChar = "/"c, """" & NomeFIle.Replace("\", "/") & """", "shell32.dll,OpenAs_RunDLL " & NomeFIle)
                myProcess.Start()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Works like the non-TsPlus branch of ApriFile but takes a link: first the shell's default
    ''' handler, then the same platform-dependent fallback.
    ''' </summary>
    Public Sub ApriSito(ByVal ILink As String)
        Dim myProcess As New Process()
        Dim MSWINDIRECTORY As String
        MSWINDIRECTORY = Environment.GetFolderPath(Environment.SpecialFolder.System)
        Try
            myProcess.StartInfo.FileName = ILink
            myProcess.StartInfo.Arguments = ""
            myProcess.StartInfo.UseShellExecute = True
            myProcess.Start()
        Catch ex As Exception
            'Se non funziona provo col metodo al quale è necessario
            'inserire il programma con cui aprire il File
            ' (on Linux, where Mono does not open web addresses, the desktop's opener xdg-open)
            myProcess.StartInfo.FileName = If(Path.DirectorySeparatorChar = "/"c, "xdg-open", "rundll32.exe")
            myProcess.StartInfo.Arguments = If(Path.DirectorySeparatorChar = "/"c, """" & ILink.Trim().Replace("\", "/") & """", "shell32.dll,OpenAs_RunDLL " & ILink)
            myProcess.Start()
        End Try
    End Sub


    ''' <summary>
    ''' Runs "net use" to map a network share. Start does not wait for the command, so only a
    ''' failure to launch it is caught, not a failed mapping.
    ''' </summary>
    Public Sub MappaServerDati()
        Dim myProcess As New Process()
        Try
            myProcess.StartInfo.FileName = "net"
            myProcess.StartInfo.Arguments = " use \\192.168.1.3\DatabaseNuvola /USER:serviceuser YOUR_SHARE_PASSWORD"
            myProcess.StartInfo.UseShellExecute = True
            myProcess.Start()
        Catch ex As Exception
            ' After logging, End stops the whole application at once, so any caller's code after
            ' this call never runs when the launch fails.
            GestioneErroreNet(0, ex.Message, "MappaServerDati", False)
            End
        End Try
    End Sub


    ''' <summary>
    ''' Returns the TIPORITENUTA field of the first AZIENDE row whose CodiceAna equals the code. It
    ''' returns "" when the code is not numeric, there is no row, the field is null, or an error
    ''' occurs. The numeric check matters because the code is placed unquoted in the SQL.
    ''' </summary>
    Function TipoRitenutaGestionale(ByVal CodiceAzEsterno As String, ByVal ConnessioneEsterna As ADODB.Connection) As String
        TipoRitenutaGestionale = ""
        Dim rsEstera As ADODB.Recordset
        Try
            If IsNumeric(CodiceAzEsterno) = False Then
                Exit Function
            End If
            rsEstera = New ADODB.Recordset
            rsEstera.Open("SELECT * FROM AZIENDE WHERE CodiceAna=" & CodiceAzEsterno & "", ConnessioneEsterna, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If rsEstera.EOF = False Then
                If IsDBNull(rsEstera("TIPORITENUTA").Value) = False Then
                    ' The field value is converted to String when it is assigned to the result.
                    TipoRitenutaGestionale = rsEstera("TIPORITENUTA").Value
                End If
            End If
            rsEstera.Close()
            rsEstera = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "TipoRitenutaGestionale", False)
        End Try
    End Function

    ''' <summary>
    ''' Runs the same query and reads the same column as TipoRitenutaGestionale. Only the label
    ''' passed to GestioneErroreNet differs.
    ''' </summary>
    Function TipoRitenutaParcellazione(ByVal CodiceAzEsterno As String, ByVal ConnessioneEsterna As ADODB.Connection) As String
        TipoRitenutaParcellazione = ""
        Dim rsEstera As ADODB.Recordset
        Try
            If IsNumeric(CodiceAzEsterno) = False Then
                Exit Function
            End If
            rsEstera = New ADODB.Recordset
            rsEstera.Open("SELECT * FROM AZIENDE WHERE CodiceAna=" & CodiceAzEsterno & "", ConnessioneEsterna, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If rsEstera.EOF = False Then
                If IsDBNull(rsEstera("TIPORITENUTA").Value) = False Then
                    TipoRitenutaParcellazione = rsEstera("TIPORITENUTA").Value
                End If
            End If
            rsEstera.Close()
            rsEstera = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "TipoRitenutaParcellazione", False)
        End Try
    End Function
    ''' <summary>
    ''' Keeps the invoice XSL stylesheets in CartellaDtb\Filexml in step with those beside the
    ''' executable. Each copy and delete has its own Try, so one failure does not stop the rest.
    ''' </summary>
    Public Sub AggiornaFoglioDiStile()
        Try
            ' File.Copy without overwrite would throw if the target existed, so each copy runs
            ' only after an Exists check.
            If File.Exists(CartellaDtb & "\Filexml\fatturapa_v1.0.xsl") = False Then
                Try
                    If File.Exists(Application.StartupPath & "\fatturapa_v1.0.xsl") = True Then
                        File.Copy(Application.StartupPath & "\fatturapa_v1.0.xsl", CartellaDtb & "\Filexml\fatturapa_v1.0.xsl")
                    End If
                Catch ex As Exception
                    GestioneErroreNet(0, ex.Message, "AggiornaFoglioDiStile", True)
                End Try
            End If
            If File.Exists(CartellaDtb & "\Filexml\fatturapa_v1.1.xsl") = False Then
                Try
                    If File.Exists(Application.StartupPath & "\fatturapa_v1.1.xsl") = True Then
                        File.Copy(Application.StartupPath & "\fatturapa_v1.1.xsl", CartellaDtb & "\Filexml\fatturapa_v1.1.xsl")
                    End If
                Catch ex As Exception
                    GestioneErroreNet(0, ex.Message, "AggiornaFoglioDiStile", True)
                End Try
            End If
            If File.Exists(CartellaDtb & "\Filexml\fatturapa_v1.2.xsl") = False Then
                Try
                    If File.Exists(Application.StartupPath & "\fatturapa_v1.2.xsl") = True Then
                        File.Copy(Application.StartupPath & "\fatturapa_v1.2.xsl", CartellaDtb & "\Filexml\fatturapa_v1.2.xsl")
                    End If
                Catch ex As Exception
                    GestioneErroreNet(0, ex.Message, "AggiornaFoglioDiStile", True)
                End Try
            End If
            If File.Exists(CartellaDtb & "\Filexml\fatturaordinaria_v1.2.xsl") = False Then
                Try
                    If File.Exists(Application.StartupPath & "\fatturaordinaria_v1.2.xsl") = True Then
                        File.Copy(Application.StartupPath & "\fatturaordinaria_v1.2.xsl", CartellaDtb & "\Filexml\fatturaordinaria_v1.2.xsl")
                    End If
                Catch ex As Exception
                    GestioneErroreNet(0, ex.Message, "AggiornaFoglioDiStile", True)
                End Try
            End If

            ' Kill throws when the file is missing, and that is ignored. The deletes come before
            ' the copies below, so these five stylesheets are taken fresh from the startup folder
            ' on each run.
            Try
                Kill(CartellaDtb & "\Filexml\FoglioStileAssoSoftware.xsl")
            Catch ex As Exception
                'DO NOTHING
            End Try
            Try
                Kill(CartellaDtb & "\Filexml\fatturaordinaria_v1.2.1.xsl")
            Catch ex As Exception
                'DO NOTHING
            End Try
            Try
                Kill(CartellaDtb & "\Filexml\fatturapa_v1.2.xsl")
            Catch ex As Exception
                'DO NOTHING
            End Try
            Try
                Kill(CartellaDtb & "\Filexml\fatturaordinaria_v1.2.3.xsl")
            Catch ex As Exception
                'DO NOTHING
            End Try
            Try
                Kill(CartellaDtb & "\Filexml\fatturapa_v1.2.3.xsl")
            Catch ex As Exception
                'DO NOTHING
            End Try

            ' If the startup folder lacks a file deleted above, it stays missing from Filexml
            ' after this call.
            If File.Exists(CartellaDtb & "\Filexml\FoglioStileAssoSoftware.xsl") = False Then
                Try
                    If File.Exists(Application.StartupPath & "\FoglioStileAssoSoftware.xsl") = True Then
                        File.Copy(Application.StartupPath & "\FoglioStileAssoSoftware.xsl", CartellaDtb & "\Filexml\FoglioStileAssoSoftware.xsl")
                    End If
                Catch ex As Exception
                    GestioneErroreNet(0, ex.Message, "AggiornaFoglioDiStile", False)
                End Try
            End If
            If File.Exists(CartellaDtb & "\Filexml\fatturaordinaria_v1.2.1.xsl") = False Then
                Try
                    If File.Exists(Application.StartupPath & "\fatturaordinaria_v1.2.1.xsl") = True Then
                        File.Copy(Application.StartupPath & "\fatturaordinaria_v1.2.1.xsl", CartellaDtb & "\Filexml\fatturaordinaria_v1.2.1.xsl")
                    End If
                Catch ex As Exception
                    GestioneErroreNet(0, ex.Message, "AggiornaFoglioDiStile", False)
                End Try
            End If

            If File.Exists(CartellaDtb & "\Filexml\fatturapa_v1.2.xsl") = False Then
                Try
                    If File.Exists(Application.StartupPath & "\fatturapa_v1.2.xsl") = True Then

                        File.Copy(Application.StartupPath & "\fatturapa_v1.2.xsl", CartellaDtb & "\Filexml\fatturapa_v1.2.xsl")
                    End If
                Catch ex As Exception
                    GestioneErroreNet(0, ex.Message, "AggiornaFoglioDiStile", False)
                End Try
            End If

            If File.Exists(CartellaDtb & "\Filexml\fatturaordinaria_v1.2.3.xsl") = False Then
                Try
                    If File.Exists(Application.StartupPath & "\fatturaordinaria_v1.2.3.xsl") = True Then
                        File.Copy(Application.StartupPath & "\fatturaordinaria_v1.2.3.xsl", CartellaDtb & "\Filexml\fatturaordinaria_v1.2.3.xsl")
                    End If
                Catch ex As Exception
                    GestioneErroreNet(0, ex.Message, "AggiornaFoglioDiStile", False)
                End Try
            End If

            If File.Exists(CartellaDtb & "\Filexml\fatturapa_v1.2.3.xsl") = False Then
                Try
                    If File.Exists(Application.StartupPath & "\fatturapa_v1.2.3.xsl") = True Then
                        File.Copy(Application.StartupPath & "\fatturapa_v1.2.3.xsl", CartellaDtb & "\Filexml\fatturapa_v1.2.3.xsl")
                    End If
                Catch ex As Exception
                    GestioneErroreNet(0, ex.Message, "AggiornaFoglioDiStile", False)
                End Try
            End If
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "AggiornaFoglioDiStile", False)
        End Try
    End Sub
    ''' <summary>
    ''' Runs at most one alert check per process, and none in the demo mode VersioneDemoSenzaMess
    ''' reports. If COSTANTI has no row with CODICE equal to "ALERT" plus the company code, it opens
    ''' frmAlert. For example, CodAnaAzienda "12" looks up 'ALERT12'.
    ''' </summary>
    Public Sub VerificaServizioAlert()
        Try
            If VersioneDemoSenzaMess() = True Then
                Exit Sub
            End If
            If MESSAlert = False Then
                ' The flag is set before the query, so a failed query is not tried again on a
                ' later call.
                MESSAlert = True
                Dim Rs As ADODB.Recordset
                Rs = New ADODB.Recordset
                Dim bServizioDisAttivato As Boolean
                bServizioDisAttivato = False
                ' Doubling each apostrophe keeps a quote in the company code inside the SQL string
                ' literal.
                Rs.Open("SELECT * FROM COSTANTI WHERE CODICE='ALERT" & Replace(CodAnaAzienda, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                If Rs.EOF = True Then
                    bServizioDisAttivato = True
                End If
                Rs.Close()
                Rs = Nothing
                If bServizioDisAttivato = True Then
                    Dim frmVerificaAlert As New frmAlert
                    ' When PROGRAMMADIORIGINE is non-empty the form opens modeless and the call
                    ' returns at once. Otherwise ShowDialog blocks until the form is closed.
                    If Len(PROGRAMMADIORIGINE) > 0 Then
                        frmVerificaAlert.Show()
                    Else
                        frmVerificaAlert.ShowDialog()
                    End If
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaServizioAlert", False)
        End Try
    End Sub
    ''' <summary>
    ''' Compares the version stored with GetSetting against the running build. When they differ, it
    ''' stores the new value, tells the user, and opens the release-notes page. On the first run the
    ''' stored value is "", so the notes always show. Every error is ignored.
    ''' </summary>
    Public Sub VerificaNoteDiRilascio()
        Try
            Dim VersioneSetting As String
            VersioneSetting = GetSetting("FatturaPAUI", "Costanti", "Versione", "")
            Dim VersioneFile As String
            ' & joins the numbers as text without separators and leaves out Build. For example,
            ' 1.2.x.5 gives "125".
            VersioneFile = My.Application.Info.Version.Major & My.Application.Info.Version.Minor & My.Application.Info.Version.Revision

            If VersioneSetting <> VersioneFile Then
                SaveSetting("FatturaPAUI", "Costanti", "Versione", VersioneFile)
                MsgBox("Il programma è stato aggiornato ad una nuova release." & Environment.NewLine & "Verranno visualizzate le note di rilascio.", MsgBoxStyle.Information, "Controllo:")

                ApriSito("https://www.software-house.example/prodotti/fatturapa/novitaversione")

            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Builds an OLE DB connection string from the JalvevioUI settings. Only the exact text
    ''' "ACCESS", which is also the default, picks the Jet file database at PathDBAccess. Any other
    ''' value picks the sqloledb provider with the stored server and catalog names.
    ''' </summary>
    Public Function CostruisciConnessioneZallaFenEnterprise() As String
        CostruisciConnessioneZallaFenEnterprise = ""

        Dim TipoServer As String

        Dim PathDBAccess As String
        Dim NomeServerSQL As String
        Dim NomeDBSQL As String
        Dim Connessione As String
        TipoServer = GetSetting("JalvevioUI", "Costanti", "TipoServer", "ACCESS")
        PathDBAccess = ""
        NomeServerSQL = ""
        NomeDBSQL = ""
        If TipoServer = "ACCESS" Then
            PathDBAccess = GetSetting("JalvevioUI", "Costanti", "PathDBAccess", "")
            NomeServerSQL = ""
            NomeDBSQL = ""
            Connessione = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & PathDBAccess & ";Mode=ReadWrite|Share Deny None;Persist Security Info=False;Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
        Else
            PathDBAccess = ""
            ' On the SQL branch the stored Access path is cleared as a side effect, so switching
            ' back to ACCESS later finds an empty path.
            SaveSetting("JalvevioUI", "Costanti", "PathDBAccess", "")
            NomeServerSQL = GetSetting("JalvevioUI", "Costanti", "NomeServerSQL", "")
            NomeDBSQL = GetSetting("JalvevioUI", "Costanti", "NomeDBSQL", "")
            Connessione = "Provider=sqloledb;Data Source=" & NomeServerSQL & ";Initial Catalog=" & NomeDBSQL & ";User Id=YOUR_DB_USER;Password=YOUR_DB_PASSWORD"
        End If
        CostruisciConnessioneZallaFenEnterprise = Connessione
    End Function
    ''' <summary>
    ''' Checks that an invoice XML file holds the given date and number by plain text search. It
    ''' returns False if either tag is missing or the file cannot be read.
    ''' </summary>
    Public Function ControlloDataNumerFIle(ByVal NomeFileXml As String, ByVal DataFattura As String, ByVal NumeroFattura As String) As Boolean
        ControlloDataNumerFIle = True
        Dim DFattura As String

        ' CDate runs outside the Try, so an unparsable date string throws to the caller instead of
        ' returning False. A date read by CDate as 29 December 2017 becomes "2017-12-29" to match
        ' the XML date format.
        DFattura = Format(CDate(DataFattura), "yyyy-MM-dd")
        Try
            Dim ResultCheckData As Long
            Dim strData As String
            strData = File.ReadAllText(NomeFileXml)
            'data>2017-12-29</Data>
            'Numero>1</Numero>
            ResultCheckData = InStr(1, strData, "<Data>" & DFattura & "</Data>")
            If ResultCheckData = 0 Then
                ControlloDataNumerFIle = False
            End If
            ResultCheckData = InStr(1, strData, "<Numero>" & NumeroFattura & "</Numero>")
            If ResultCheckData = 0 Then
                ControlloDataNumerFIle = False
            End If

        Catch ex As Exception
            ControlloDataNumerFIle = False
            GestioneErroreNet(0, ex.Message, "FatturaSempificata", False)
        End Try
    End Function
    ''' <summary>
    ''' Tells whether a VAT register is marked for electronic invoices, using its PASezionale field.
    ''' Only TipoRegistro "VE" queries the database; any other type returns False. There is no Try,
    ''' so database errors reach the caller.
    ''' </summary>
    Public Function RegistroIVAPerFattureElettronicheEnterprise(ByVal Anno As String, ByVal Nregistro As Integer, ByVal Basemag As ADODB.Connection, Optional ByVal TipoRegistro As String = "VE") As Boolean
        RegistroIVAPerFattureElettronicheEnterprise = False

        Dim ComandoSQL As String
        If TipoRegistro = "VE" Then
            Dim Rs As ADODB.Recordset
            Rs = New ADODB.Recordset
            ' The row is chosen by the current CodAnaAzienda together with type, year and register
            ' number. Apostrophes in the text values are doubled to keep them inside their quotes.
            ComandoSQL = "SELECT PASezionale FROM LibriContabili WHERE CodiceAz='" & Replace(CodAnaAzienda, "'", "''") & "' AND TipoRegistro='" & Replace(TipoRegistro, "'", "''") & "' AND Anno='" & Replace(Anno, "'", "''") & "' AND NRegistro=" & Nregistro & ""
            Rs.Open(ComandoSQL, Basemag, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            If Rs.EOF = False Then
                If IsDBNull(Rs("PASezionale").Value) = False Then
                    ' The field value is converted to Boolean on assignment. With no row or a null
                    ' field the result stays False.
                    RegistroIVAPerFattureElettronicheEnterprise = Rs("PASezionale").Value
                End If
            End If
            Rs.Close()

        End If

    End Function

End Module
