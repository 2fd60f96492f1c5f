' Brings the invoicing database schema up to the layout the running program expects, then stores
' the program version in the Release table. Conversioni builds a nine-digit version key from the
' program and compares it with the key stored in Release. When the database is older, it runs
' every conversion step in a fixed order. Most steps guard each change with
' VerificaEsistenzaTabella, VerificaEsistenzaCampo or VerificaDimensioneCampo, so a repeated run
' adds only what is missing. All steps share the ADODB connection Base and close and reopen it
' around schema changes. Many steps read the TipoServer registry setting and emit either Access
' DDL or SQL Server syntax.
Imports System.IO
Imports ADODB
Module basConversioni
    ''' <summary>
    ''' Version key of the running program: Major, Minor and Revision, each padded to three digits.
    ''' Version 4.5.3 becomes "004005003". Compared with VersioneDatabase as a Long, which keeps
    ''' versions in order while each part stays below 1000.
    ''' </summary>
    Private VersioneCheConverte As String
    ''' <summary>
    ''' Version key of the database, in the same nine-digit format. Conversioni sets it on every
    ''' call: from Release, from the "001000000" fallback when no valid row is found, or to
    ''' "002000000" when the run is forced.
    ''' </summary>
    Private VersioneDatabase As String
    Private Fase As String = ""
    ''' <summary>
    ''' Returns True when the database is already current or every step finished without an error
    ''' reaching the handler. Returns False when no connection could be opened or any step raised an
    ''' error. Forzatura skips reading Release and treats the database as version 2.0.0.
    ''' </summary>
    Public Function Conversioni(ByVal Forzatura As Boolean) As Boolean
        ' Errors raised inside any Conversioni step land here, because those steps have no handler
        ' of their own. Resume Next then continues with the step after the failing call, so the
        ' rest of that step is skipped and the remaining steps still run. The function returns
        ' False and Release is not rewritten at the end, so a later start runs the steps again.
        On Error GoTo ErrH
        ' Starts optimistic; only the missing-connection exit or the error handler below set the
        ' result to False.
        Conversioni = True
        Dim RSLocal As New ADODB.Recordset
        ' Example: program version 4.5.3 gives "004005003", which compares as 4005003.
        VersioneCheConverte = Format(My.Application.Info.Version.Major, "000") & Format(My.Application.Info.Version.Minor, "000") & Format(My.Application.Info.Version.Revision, "000")
        ' Fallback when Release has no row or any of its three fields is null or non-numeric. Such
        ' a database is converted whenever the program is newer than 1.0.0.
        VersioneDatabase = "001000000"
        ' A non-empty FC value in the registry forces one conversion run. The key is cleared at
        ' once, so the force applies to this start only.
        Dim stringa As String = GetSetting("FatturaPAUI", "Costanti", "FC", "")
        If Len(stringa) > 0 Then
            Forzatura = True
            SaveSetting("FatturaPAUI", "Costanti", "FC", "")
        End If
        ' A forced run skips both the connection check and the Release read.
        If Not Forzatura Then
            ' RiapriDTB gets one chance to open the shared connection. If Base is still Nothing
            ' afterwards, the function returns False without running any step.
            If Base Is Nothing Then
                RiapriDTB()
            End If
            If Base Is Nothing Then
                Conversioni = False
                Exit Function
            End If
            'VERIFICO VERSIONE DATABASE
            RSLocal.Open("SELECT * FROM Release", Base, CursorTypeEnum.adOpenKeyset, 3)
            ' Only the first Release row is read, and all three fields must be present and
            ' numeric, otherwise the fallback key stays. Example: Major 2, Minor 1, Revision 95
            ' gives "002001095".
            If Not RSLocal.EOF Then
                If Not IsDBNull(RSLocal.Fields("Major").Value) Then
                    If IsNumeric(RSLocal.Fields("Major").Value) Then
                        If Not IsDBNull(RSLocal.Fields("Minor").Value) Then
                            If IsNumeric(RSLocal.Fields("Minor").Value) Then
                                If Not IsDBNull(RSLocal.Fields("Revision").Value) Then
                                    If IsNumeric(RSLocal.Fields("Revision").Value) Then
                                        VersioneDatabase = Format(CInt(RSLocal.Fields("Major").Value), "000") & Format(CInt(RSLocal.Fields("Minor").Value), "000") & Format(CInt(RSLocal.Fields("Revision").Value), "000")
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            RSLocal.Close()
        Else
            ' Forced key: any program version above 2.0.0 runs all steps again. The existence and
            ' size checks inside the steps make most already-applied changes do nothing.
            VersioneDatabase = "002000000"
        End If
        'ESEGUO LE CONVERSIONI DELLE VERSIONI PIù VECCHIE DELLA VERSIONE CHE CONVERTE
        If CLng(VersioneDatabase) < CLng(VersioneCheConverte) Then
            AggiornaTMP(True)
            ' Order matters because later steps read what earlier ones create. Conversioni107
            ' reads AZIENDE.IDCODICE added in Conversioni106, and Conversioniv1038 filters on
            ' DATAREALE from Conversioni106. Conversioniv2115 reads ALTRERICEVUTE created in
            ' Conversioniv1038.
            Conversioni106()
            Conversioni107()
            Conversioni108()
            ' Conversioniv11 acts only when TipoServer is ACCESS. VerificaCampoDescrzione1000
            ' further down acts only when it is not.
            Conversioniv11()
            Conversioniv1038()
            Conversioniv1054()
            Conversioniv1063()
            Conversioniv1064()
            Conversioniv2006()
            Conversioniv2007()
            Conversioniv2015()
            Conversioniv2115()
            Conversioniv2153()
            Conversioniv2157()
            Conversioniv2162()
            Conversioniv2174()
            Conversioniv2177()
            Conversioniv2178()
            Conversioniv2186()
            Conversioniv2195()
            Conversioniv2200()
            Conversioniv3000()
            Conversioniv4503()
            VerificaCampoDescrzione1000()
            ' Must stay after Conversioniv2157, which adds the WB2 and WBDIRETTO columns this step
            ' sets.
            ConversioniCanaleInvio()
            'AGGIORNO NUMERO VERSIONE DATABASE
            If Conversioni Then
            ' Keyset cursor with lock type 3 (adLockOptimistic), so the single Release row can be
            ' edited, or added when the table is empty.
            RSLocal.Open("SELECT * FROM Release", Base, CursorTypeEnum.adOpenKeyset, 3)
            If RSLocal.EOF Then
                RSLocal.AddNew(Reflection.Missing.Value, Reflection.Missing.Value)
            End If
            ' Stored as three padded strings. The read path above turns them back into numbers
            ' with CInt, so "004" and 4 lead to the same key.
            RSLocal.Fields("Major").Value = Format(My.Application.Info.Version.Major, "000")
            RSLocal.Fields("Minor").Value = Format(My.Application.Info.Version.Minor, "000")
            RSLocal.Fields("Revision").Value = Format(My.Application.Info.Version.Revision, "000")
            RSLocal.Update(Reflection.Missing.Value, Reflection.Missing.Value)
            RSLocal.Close()
            End If
        End If
        Exit Function
ErrH:
        Conversioni = False
        GestioneErroreNet(Err.Number, Err.Description, "Conversioni", False)
        Resume Next
    End Function
    ''' <summary>
    ''' Oldest step. It adds the AZIENDE id and contact columns, rebuilds OPZIONI when it lacks
    ''' ARUBA or ALTRO, creates FILECREATI, PROFILIPOSTA and ALLEGATIDOC, and adds the FILECREATI
    ''' status and file-name columns. Each change is guarded by an existence check.
    ''' </summary>
    Private Sub Conversioni106()
        Dim RSLocal As New ADODB.Recordset
        If Not VerificaEsistenzaCampo("AZIENDE", "IDCODICE") Then
            Base.Execute("ALTER TABLE AZIENDE ADD COLUMN IDCODICE TEXT(25)")
            Base.Close() : Base.Open()
            ' The new IDCODICE starts as a copy of CODICEFISCALE for every existing company.
            ' Conversioni107 then keys its counters on it.
            Base.Execute("UPDATE AZIENDE SET IDCODICE=CODICEFISCALE")
        End If
        If Not VerificaEsistenzaCampo("AZIENDE", "EMAILT") Then
            Base.Execute("ALTER TABLE AZIENDE ADD COLUMN EMAILT TEXT(255)")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("AZIENDE", "TELEFONOT") Then
            Base.Execute("ALTER TABLE AZIENDE ADD COLUMN TELEFONOT TEXT(50)")
            Base.Close() : Base.Open()
        End If
        ' An OPZIONI table missing either column is dropped rather than altered, so any settings
        ' it held are lost. The table is then recreated with defaults just below.
        If VerificaEsistenzaTabella("OPZIONI") Then
            If Not VerificaEsistenzaCampo("OPZIONI", "ARUBA") Then
                Base.Close() : Base.Open()
                Base.Execute("DROP TABLE OPZIONI")
                Base.Close() : Base.Open()
            ElseIf Not VerificaEsistenzaCampo("OPZIONI", "ALTRO") Then
                Base.Close() : Base.Open()
                Base.Execute("DROP TABLE OPZIONI")
                Base.Close() : Base.Open()
            End If
        End If
        If Not VerificaEsistenzaTabella("OPZIONI") Then
            ' OPZIONI holds one settings row, which is seeded right after creation.
            Base.Execute("CREATE TABLE OPZIONI (ID COUNTER, DIKE TEXT(255), NOPIN BIT, MARCA BIT, ARUBA TEXT(255), ALTRO TEXT(255), CONSTRAINT PK_OPZIONI PRIMARY KEY (ID))")
            Base.Close() : Base.Open()
            RSLocal = New ADODB.Recordset
            RSLocal.Open("SELECT * FROM OPZIONI", Base, CursorTypeEnum.adOpenKeyset, 3)
            RSLocal.AddNew(Reflection.Missing.Value, Reflection.Missing.Value)
            RSLocal.Fields("DIKE").Value = ""
            ' DIKE path: the Program Files (x86) location is checked first. The plain Program
            ' Files location is tried only when that file is absent. If neither exists, the field
            ' stays empty.
            If System.IO.File.Exists("C:\Program Files (x86)\InfoCert\DiKe\Dike.exe") Then
                RSLocal.Fields("DIKE").Value = "C:\Program Files (x86)\InfoCert\DiKe\Dike.exe"
            End If
            RSLocal.Fields("nopin").Value = False
            RSLocal.Fields("marca").Value = True
            Try
                If Not System.IO.File.Exists("C:\Program Files (x86)\InfoCert\DiKe\Dike.exe") Then
                    If System.IO.File.Exists("C:\Program Files\InfoCert\DiKe\Dike.exe") Then
                        RSLocal.Fields("DIKE").Value = "C:\Program Files\InfoCert\DiKe\Dike.exe"
                    End If
                End If
            Catch ex As Exception
            End Try
            RSLocal.Fields("ARUBA").Value = ""
            ' ARUBA gets the signing tool path only when that exact file exists, otherwise an
            ' empty string.
            If System.IO.File.Exists("C:\Program Files\ArubaSign\users\apps\ArubaSign.exe") Then
                RSLocal.Fields("ARUBA").Value = "C:\Program Files\ArubaSign\users\apps\ArubaSign.exe"
            End If
            RSLocal.Fields("ALTRO").Value = ""
            RSLocal.Update(Reflection.Missing.Value, Reflection.Missing.Value)
            RSLocal.Close()
            RSLocal = Nothing
        End If
        ' FIRMACERTA is checked after OPZIONI may have been recreated above, so a freshly created
        ' table also receives it, filled with an empty string.
        If Not VerificaEsistenzaCampo("OPZIONI", "FIRMACERTA") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE OPZIONI ADD COLUMN FIRMACERTA TEXT (255)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE OPZIONI SET FIRMACERTA=''")
        End If
        If Not VerificaEsistenzaTabella("FILECREATI") Then
            ' The composite key allows one FILECREATI row per company code and send progressive.
            Base.Execute("CREATE TABLE FILECREATI (CODICEAZ TEXT(6), PROGRESSIVOINVIO LONG, NOMEFILEXML TEXT(255), NOMEFILEFIRMATO TEXT(255), MARCATO BIT, NOMEFILEEMAIL TEXT(255), CONSTRAINT PK_FILECREATI PRIMARY KEY (CODICEAZ, PROGRESSIVOINVIO))")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaTabella("PROFILIPOSTA") Then
            ' The key on CODICEAZ and EMAIL allows one mail profile per address within a company.
            Base.Execute("CREATE TABLE PROFILIPOSTA (CODICEAZ TEXT(6), POP TEXT(255), SMTP TEXT(255), UTENTEPOP TEXT(255), PASSWORDPOP TEXT(255), NOMEPOP TEXT(255), EMAIL TEXT(255), AUTSMTP bit, PASSWORDSMTP TEXT(255), LOGINSMTP TEXT(255), TIPO TEXT(50), SALVAPWDPOP BIT, SALVAPWDSMTP BIT, TIMEOUTR LONG,  PREDEFINITO BIT, SSL BIT, MINAUTO INT, PORTAINGRESSO TEXT(3), PORTAUSCITA TEXT(3), SSLSMTP TEXT(10), CONSTRAINT PK_PROFILIPOSTA_1 PRIMARY KEY (CODICEAZ, EMAIL))")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "NOMEFILEEMAIL") Then
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN NOMEFILEEMAIL TEXT(255)")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("AZIENDE", "ELIMINATA") Then
            Base.Execute("ALTER TABLE AZIENDE ADD COLUMN ELIMINATA BIT")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE AZIENDE SET ELIMINATA=0")
        End If
        ' DATAREALE is a real date column filled from the text field DATA. Rows whose DATA is
        ' null, empty or rejected by IsDate keep DATAREALE null, so later queries using
        ' YEAR(DATAREALE) skip them.
        If Not VerificaEsistenzaCampo("T_DatiGenerali", "DATAREALE") Then
            Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN DATAREALE DATETIME")
            Base.Close() : Base.Open()
            RSLocal = New ADODB.Recordset
            RSLocal.Open("SELECT * FROM T_DatiGenerali", Base, CursorTypeEnum.adOpenKeyset, 3)
            Do While Not RSLocal.EOF()
                If Not IsDBNull(RSLocal.Fields("DATA").Value) Then
                    If Len(RSLocal.Fields("DATA").Value) > 0 Then
                        If IsDate(RSLocal.Fields("DATA").Value) Then
                            ' CDate parses with the current regional settings, so the same DATA
                            ' text can give different dates on machines with different settings.
                            RSLocal.Fields("DATAREALE").Value = CDate(RSLocal.Fields("DATA").Value)
                            RSLocal.Update(Reflection.Missing.Value, Reflection.Missing.Value)
                        End If
                    End If
                End If
                RSLocal.MoveNext()
            Loop
            RSLocal.Close()
            RSLocal = Nothing
        End If
        ' FORZASTATO1 to FORZASTATO4 are added one at a time and set to 0, so existing FILECREATI
        ' rows read as False rather than null.
        If Not VerificaEsistenzaCampo("FILECREATI", "FORZASTATO1") Then
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN FORZASTATO1 BIT")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE FILECREATI SET FORZASTATO1=0")
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "FORZASTATO2") Then
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN FORZASTATO2 BIT")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE FILECREATI SET FORZASTATO2=0")
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "FORZASTATO3") Then
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN FORZASTATO3 BIT")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE FILECREATI SET FORZASTATO3=0")
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "FORZASTATO4") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN FORZASTATO4 BIT")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE FILECREATI SET FORZASTATO4=0")
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "NOMEFILERICEVUTA") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN NOMEFILERICEVUTA TEXT(255)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE FILECREATI SET NOMEFILERICEVUTA=''")
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "NOMEFILESCARTO") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN NOMEFILESCARTO TEXT(255)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE FILECREATI SET NOMEFILESCARTO=''")
        End If
        ' Both updates run on every conversion run, giving profiles with a null or empty TIPO the
        ' value POP3.
        Base.Execute("UPDATE PROFILIPOSTA SET TIPO='POP3' WHERE TIPO IS NULL")
        Base.Execute("UPDATE PROFILIPOSTA SET TIPO='POP3' WHERE TIPO=''")
        If Not VerificaEsistenzaCampo("PROFILIPOSTA", "IMAPSENT") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE PROFILIPOSTA ADD COLUMN IMAPSENT TEXT(50)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE PROFILIPOSTA SET IMAPSENT=''")
        End If
        Dim RSPROF As Boolean = False
        If Not VerificaEsistenzaTabella("ALLEGATIDOC") Then
            Base.Close() : Base.Open()
            Base.Execute("CREATE TABLE ALLEGATIDOC (NTESTATA LONG, NOMEFILE TEXT(255), CHIAVE COUNTER, CONSTRAINT PK_ALLEGATIDOC PRIMARY KEY (CHIAVE))")
        End If
    End Sub
    ''' <summary>
    ''' Creates PROGRESSIVOINVIO, one counter per tax code held in AZIENDE.IDCODICE. It seeds the
    ''' counter with the highest AZIENDE.PROGRESSIVOINVIO among the companies that share that code.
    ''' The seeding happens only when the table is first created.
    ''' </summary>
    Private Sub Conversioni107()
        Dim RSLocal As New ADODB.Recordset
        Dim RSTMP As New ADODB.Recordset
        If Not VerificaEsistenzaTabella("PROGRESSIVOINVIO") Then
            Base.Close() : Base.Open()
            Base.Execute("CREATE TABLE PROGRESSIVOINVIO (NRPROGRESSIVOINVIO LONG, CODICEFISCALE TEXT(28), CONSTRAINT PK_PROGRESSIVOINVIO PRIMARY KEY (CODICEFISCALE))")
            Base.Close() : Base.Open()
            RSLocal = New ADODB.Recordset
            ' Lock type 1 (adLockReadOnly): AZIENDE is only read here.
            RSLocal.Open("SELECT * FROM AZIENDE", Base, CursorTypeEnum.adOpenKeyset, 1)
            Do While Not RSLocal.EOF()
                RSTMP = New ADODB.Recordset
                ' Apostrophes are doubled to keep the literal valid. The & "" turns a null
                ' IDCODICE into an empty string.
                RSTMP.Open("SELECT * FROM PROGRESSIVOINVIO WHERE CODICEFISCALE='" & Replace(RSLocal.Fields("IDCODICE").Value & "", "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, 3)
                ' For a new code, a row starting at 0 is added, so the comparison below always has
                ' a number to compare against.
                If RSTMP.EOF Then
                    RSTMP.AddNew(Reflection.Missing.Value, Reflection.Missing.Value)
                    RSTMP.Fields("CODICEFISCALE").Value = RSLocal.Fields("IDCODICE").Value
                    RSTMP.Fields("NRPROGRESSIVOINVIO").Value = 0
                End If
                ' Keeps the maximum: two companies with the same IDCODICE and progressives 12 then
                ' 30 leave 30. In the order 30 then 12, the second comparison fails and 30 stays.
                ' A null PROGRESSIVOINVIO makes CDec raise, and that error ends in the Conversioni
                ' handler.
                If CDec(RSLocal.Fields("PROGRESSIVOINVIO").Value) > CDec(RSTMP.Fields("NRPROGRESSIVOINVIO").Value) Then
                    RSTMP.Fields("NRPROGRESSIVOINVIO").Value = RSLocal.Fields("PROGRESSIVOINVIO").Value
                End If
                RSTMP.Update(Reflection.Missing.Value, Reflection.Missing.Value)
                RSTMP.Close()
                RSTMP = Nothing
                RSLocal.MoveNext()
            Loop
            RSLocal.Close()
            RSLocal = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Creates DOCEASY, adds four SaveDoc id columns to FILECREATI, and creates CONTATORETESTATA
    ''' with one seeded row. It also adds COPIATO to T_DatiGenerali.
    ''' </summary>
    Private Sub Conversioni108()
        Dim RSLocal As New ADODB.Recordset
        Dim RSTMP As New ADODB.Recordset
        If Not VerificaEsistenzaTabella("DOCEASY") Then
            Base.Close() : Base.Open()
            Base.Execute("CREATE TABLE DOCEASY (UTENTEDE TEXT(100), PASSWORDDE TEXT(100), DOMINIO TEXT(100), IDCARTELLA TEXT(5), IDCONTENTTYPE TEXT(5), CODICEAZ TEXT(6), CONSTRAINT PK_DOCEASY PRIMARY KEY (UTENTEDE, PASSWORDDE))")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "SessioneIDSaveDoc") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN SessioneIDSaveDoc TEXT(255)")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "OggettoIDSaveDoc") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN OggettoIDSaveDoc TEXT(255)")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "SessioneIDSaveDocRicevuta") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN SessioneIDSaveDocRicevuta TEXT(255)")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "OggettoIDSaveDocRicevuta") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN OggettoIDSaveDocRicevuta TEXT(255)")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaTabella("CONTATORETESTATA") Then
            Base.Close() : Base.Open()
            Base.Execute("CREATE TABLE CONTATORETESTATA (NTESTATA LONG, CONSTRAINT PK_CONTATORETESTATA PRIMARY KEY (NTESTATA))")
            Base.Close() : Base.Open()
            ' Counter seed is the highest NTESTATA in T_CESSIONARIO plus one, so 57 gives 58. With
            ' no rows it stays 1.
            Dim count As Long = 1
            RSLocal = New ADODB.Recordset
            RSLocal.Open("SELECT TOP 1 NTESTATA FROM T_CESSIONARIO ORDER BY NTESTATA DESC;", Base, CursorTypeEnum.adOpenKeyset, 1)
            If Not RSLocal.EOF Then
                count = CLng(RSLocal.Fields("NTESTATA").Value + 1)
            End If
            RSLocal.Close()
            RSLocal = Nothing
            RSLocal = New ADODB.Recordset
            ' Opened by table name. Fields(0) is the table's only column, NTESTATA.
            RSLocal.Open("CONTATORETESTATA", Base, CursorTypeEnum.adOpenKeyset, 3)
            RSLocal.AddNew(Reflection.Missing.Value, Reflection.Missing.Value)
            RSLocal.Fields(0).Value = count
            RSLocal.Update(Reflection.Missing.Value, Reflection.Missing.Value)
            RSLocal.Close()
            RSLocal = Nothing
        End If
        If Not VerificaEsistenzaCampo("T_DatiGenerali", "COPIATO") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN COPIATO DATETIME")
            Base.Close() : Base.Open()
        End If
    End Sub
    ''' <summary>
    ''' Reports whether every given column exists in Tabella by running a query that names them all,
    ''' and treats any error as absence. With several names the result is True only when all of them
    ''' exist, as in the CAUSALE2 to CAUSALE9 check. Base is closed and reopened on both outcomes,
    ''' which in ADO also closes recordsets still open on it.
    ''' </summary>
    Public Function VerificaEsistenzaCampo(ByVal Tabella As String, ByVal ParamArray Campo() As Object) As Boolean
        On Error Resume Next
        Dim rs As New ADODB.Recordset
        Dim i As Integer
        Dim sql As String
        Dim stringoneCampo As String = ""
        ' Joins the names with commas: ("A", "B") produces SELECT TOP 10 A, B FROM [T] ORDER BY A,
        ' B. With no names the list is empty, the query is invalid and the result is False.
        For i = LBound(Campo) To UBound(Campo)
            If i = LBound(Campo) Then
                stringoneCampo = Campo(i)
            Else
                stringoneCampo = stringoneCampo & ", " & Campo(i)
            End If
        Next
        sql = "SELECT TOP 10 " & stringoneCampo & " FROM [" & Tabella & "] ORDER BY " & stringoneCampo & ""
        rs.Open(sql, Base, CursorTypeEnum.adOpenKeyset, 1)
        ' On Error Resume Next lets a failed Open fall through to this test instead of raising to
        ' the caller.
        If Err.Number <> 0 Then
            VerificaEsistenzaCampo = False
            rs = Nothing
            Base.Close() : Base.Open()
        Else
            rs.Close()
            Base.Close() : Base.Open()
            VerificaEsistenzaCampo = True
        End If
    End Function
    ''' <summary>
    ''' Writes schema.ini into sPath, describing sFileName for the Microsoft text driver. The layout
    ''' is headerless, ANSI, semicolon-delimited, with iNCampi text columns. sPath is joined
    ''' directly, so it must end with a path separator. An existing schema.ini there is overwritten,
    ''' leaving only this one section.
    ''' </summary>
    Public Function CreateSchemaFile(ByVal sPath As String, ByVal sFileName As String, ByVal iNCampi As Integer) As Boolean
        Dim i As Integer
        Using swWriteSchema As New IO.StreamWriter(sPath & "schema.ini")
            swWriteSchema.WriteLine("[" & sFileName & "]")
            swWriteSchema.WriteLine("ColNameHeader = False")
            swWriteSchema.WriteLine("CharacterSet = ANSI")
            swWriteSchema.WriteLine("Format = Delimited(" & ";" & ")")
            ' MaxScanRows = 0 tells the driver to scan the whole file, though every column is
            ' declared explicitly below.
            swWriteSchema.WriteLine("MaxScanRows = 0")
            ' Example with iNCampi 3: writes Col1=Col1  Text, Col2=Col2  Text and Col3=Col3  Text.
            ' With 0 or less, no column lines are written.
            For i = 0 To iNCampi - 1
                swWriteSchema.WriteLine("Col" & Format(i + 1) & "=Col" & Format(i + 1) & "  Text")
            Next
            ' Errors while creating or writing the file propagate to the caller, so True is
            ' reached only after every line is written.
            CreateSchemaFile = True
            swWriteSchema.Close()
        End Using
    End Function
    ''' <summary>
    ''' Returns True unless SELECT TOP 1 * on the table throws. The name is not bracketed, so it
    ''' must be a plain identifier. The recordset is closed only when Open succeeded, which is
    ''' tested through the adStateOpen bit of State.
    ''' </summary>
    Private Function VerificaEsistenzaTabella(ByVal NOME As String) As Boolean
        Dim RSLocal As New Recordset
        VerificaEsistenzaTabella = True
        Try
            RSLocal.Open("SELECT TOP 1 * FROM " & NOME & "", Base, CursorTypeEnum.adOpenKeyset, 1)
        Catch ex As Exception
            VerificaEsistenzaTabella = False
        End Try
        If (RSLocal.State And ObjectStateEnum.adStateOpen) <> 0 Then
            RSLocal.Close()
        End If
        RSLocal = Nothing
    End Function
    ''' <summary>
    ''' Returns True only when Tabella has a column named NOME, matched case-insensitively, whose
    ''' DefinedSize as text equals Dimensione. A missing column and any other size both give False,
    ''' and callers then ALTER the column. A missing table makes Open throw to the caller. Example:
    ''' a 50-character CODICEPAGAMENTO gives "50", not "60", so Conversioniv11 alters it.
    ''' </summary>
    Private Function VerificaDimensioneCampo(ByVal Tabella As String, ByVal NOME As String, ByVal Dimensione As String) As Boolean
        Dim rst As Boolean = False
        Dim objField As Field
        Dim RsLocal As New Recordset
        ' Opens the whole table read-only just to walk its Fields metadata.
        RsLocal.Open("[" & Tabella & "]", Base, CursorTypeEnum.adOpenKeyset, 1)
        For Each objField In RsLocal.Fields
            If UCase(objField.Name) = UCase(NOME) Then
                If CStr(objField.DefinedSize) = Dimensione Then
                    rst = True
                    Exit For
                End If
            End If
        Next
        RsLocal.Close()
        RsLocal = Nothing
        VerificaDimensioneCampo = rst
    End Function
    ''' <summary>
    ''' Access only: sets T_DatiPagamento.CODICEPAGAMENTO to 60 and R_DATIBENISERVIZI.DESCRIZIONE to
    ''' 255 characters whenever their size differs. Any other TipoServer returns at once.
    ''' VerificaCampoDescrzione1000 handles DESCRIZIONE on the other server type.
    ''' </summary>
    Private Sub Conversioniv11()
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If TipoServer <> "ACCESS" Then
            Exit Sub
        End If
        If Not VerificaDimensioneCampo("T_DatiPagamento", "CODICEPAGAMENTO", "60") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_DatiPagamento ALTER COLUMN CODICEPAGAMENTO TEXT(60)")
            Base.Close() : Base.Open()
        End If
        If Not VerificaDimensioneCampo("R_DATIBENISERVIZI", "DESCRIZIONE", "255") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE R_DATIBENISERVIZI ALTER COLUMN DESCRIZIONE TEXT(255)")
            Base.Close() : Base.Open()
        End If
    End Sub
    ''' <summary>
    ''' Adds TIPONUMERAZIONE with '0' for every company and creates ALTRERICEVUTE. It creates and
    ''' seeds NUMERATORI, and adds OPZIONI.FILEPROTECTOR filled with an empty string.
    ''' </summary>
    Private Sub Conversioniv1038()
        Dim RSLocal As New ADODB.Recordset
        Dim RSTMP As New ADODB.Recordset
        If Not VerificaEsistenzaCampo("AZIENDE", "TIPONUMERAZIONE") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE AZIENDE ADD COLUMN TIPONUMERAZIONE TEXT(1)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE AZIENDE SET TIPONUMERAZIONE='0'")
        End If
        If Not VerificaEsistenzaTabella("ALTRERICEVUTE") Then
            Base.Execute("CREATE TABLE ALTRERICEVUTE (ID COUNTER, CODICEAZ TEXT(6), PROGRESSIVOINVIO LONG, NOMEFILERICEVUTA TEXT(255), CONSTRAINT PK_ALTRERICEVUTE PRIMARY KEY (ID))")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaTabella("NUMERATORI") Then
            Base.Execute("CREATE TABLE NUMERATORI (CODICEAZ TEXT(6), ANNO TEXT(6), ULTIMONREMESSO LONG, CONSTRAINT PK_NUMERATORI PRIMARY KEY (CODICEAZ,  ANNO))")
            Base.Close() : Base.Open()
            ' Seeding runs only when NUMERATORI is new. The first pass adds one row per company
            ' for 2014 and one for 2015. The second pass over AZIENDE then switches
            ' TIPONUMERAZIONE to '2' for companies with non-numeric document numbers.
            RSLocal.Open("SELECT * FROM AZIENDE", Base, CursorTypeEnum.adOpenKeyset, 1)
            Do While Not RSLocal.EOF()
                ' CODICEAZ is converted to the String parameter at the call. A null value fails
                ' that conversion here, outside the callee's Try, and reaches the Conversioni
                ' handler.
                AggiornaContatoriConversioni("2014", RSLocal.Fields("CODICEAZ").Value)
                AggiornaContatoriConversioni("2015", RSLocal.Fields("CODICEAZ").Value)
                RSLocal.MoveNext()
            Loop
            RSLocal.Close()
            RSLocal = New Recordset
            RSLocal = Nothing
            RSLocal = New Recordset
            RSLocal.Open("SELECT * FROM AZIENDE", Base, CursorTypeEnum.adOpenKeyset, 1)
            Do While Not RSLocal.EOF()
                VerificaForzaturaContatori(RSLocal.Fields("CODICEAZ").Value)
                RSLocal.MoveNext()
            Loop
            RSLocal.Close()
            RSLocal = Nothing
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("OPZIONI", "FILEPROTECTOR") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE OPZIONI ADD COLUMN FILEPROTECTOR TEXT(255)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE OPZIONI SET FILEPROTECTOR=''")
        End If
    End Sub
    ''' <summary>
    ''' Sets the NUMERATORI row for one company and year to the last issued number, adding the row
    ''' when absent. The value is NUMERO from the row with the highest NTESTATA among that company's
    ''' rows that have a numeric NUMERO and a DATAREALE in that year; it is 0 when no row matches.
    ''' Errors are logged here and not passed on, so they do not make Conversioni return False.
    ''' </summary>
    Private Sub AggiornaContatoriConversioni(ByVal ANNO As String, ByVal CodiceAzienda As String)
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim RSNumeratori As New ADODB.Recordset
            Dim RSTestata As New ADODB.Recordset
            RSTestata = New ADODB.Recordset
            RSNumeratori = New ADODB.Recordset
            RSNumeratori.Open("SELECT * FROM NUMERATORI WHERE CODICEAZ='" & Replace(CodiceAzienda, "'", "''") & "' AND ANNO='" & Replace(ANNO, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, 3)
            If RSNumeratori.EOF Then
                RSNumeratori.AddNew(Reflection.Missing.Value, Reflection.Missing.Value)
            End If
            RSNumeratori.Fields("CODICEAZ").Value = CodiceAzienda
            RSNumeratori.Fields("ANNO").Value = ANNO
            ' Reset to 0 first, so a year with no matching invoices ends at 0 instead of keeping
            ' an older value.
            RSNumeratori.Fields("ULTIMONREMESSO").Value = 0
            ' Ordered by NTESTATA, not by NUMERO: NTESTATA 10 with NUMERO "7" and NTESTATA 12 with
            ' NUMERO "5" give 5. ANNO is inserted unquoted because YEAR() returns a number.
            RSTestata.Open("SELECT TOP 1 NUMERO FROM T_DATIGENERALI WHERE ISNUMERIC(NUMERO) AND CODICEAZ='" & Replace(CodiceAzienda, "'", "''") & "' AND YEAR(DATAREALE)=" & ANNO & " ORDER BY NTESTATA DESC", Base, CursorTypeEnum.adOpenKeyset, 1)
            If Not RSTestata.EOF Then
                RSNumeratori.Fields("ULTIMONREMESSO").Value = CInt(RSTestata.Fields("NUMERO").Value)
            End If
            RSTestata.Close()
            RSTestata = Nothing
            RSNumeratori.Update(Reflection.Missing.Value, Reflection.Missing.Value)
            RSNumeratori.Close()
            RSNumeratori = Nothing
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "basCostanti - AggiornaContatori", False)
        End Try
    End Sub
    ''' <summary>
    ''' Sets TIPONUMERAZIONE to '2' for a company when any of its T_DATIGENERALI rows has a
    ''' non-numeric NUMERO. Companies with only numeric numbers keep their current value. The TOP 1
    ''' query only tests whether such a row exists.
    ''' </summary>
    Private Sub VerificaForzaturaContatori(ByVal CodiceAzienda As String)
        Dim RSForzaAz As New ADODB.Recordset
        RSForzaAz = New ADODB.Recordset
        RSForzaAz.Open("SELECT TOP 1 NUMERO FROM T_DATIGENERALI WHERE NOT ISNUMERIC(NUMERO) AND CODICEAZ='" & Replace(CodiceAzienda, "'", "''") & "' ORDER BY NTESTATA DESC", Base, CursorTypeEnum.adOpenKeyset, 1)
        If Not RSForzaAz.EOF Then
            Base.Execute("UPDATE AZIENDE SET TIPONUMERAZIONE='2' WHERE CODICEAZ='" & Replace(CodiceAzienda, "'", "''") & "'")
        End If
        RSForzaAz.Close()
        RSForzaAz = Nothing
    End Sub
    ''' <summary>
    ''' Adds RIFERIMENTOAMMINISTRAZIONE to T_Cessionario and fills it with empty text.
    ''' </summary>
    Private Sub Conversioniv1054()
        If Not VerificaEsistenzaCampo("T_Cessionario", "RIFERIMENTOAMMINISTRAZIONE") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_Cessionario ADD COLUMN RIFERIMENTOAMMINISTRAZIONE TEXT(20)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_Cessionario SET RIFERIMENTOAMMINISTRAZIONE=''")
        End If
    End Sub
    ''' <summary>
    ''' Sets CODICEDESTINATARIOPA to 7 characters. It adds the ...STABILE and ...RF columns and PEC
    ''' to T_Cessionario, each filled with an empty string so existing rows hold no nulls.
    ''' </summary>
    Private Sub Conversioniv1063()
        If Not VerificaDimensioneCampo("T_Cessionario", "CODICEDESTINATARIOPA", "7") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_Cessionario ALTER COLUMN CODICEDESTINATARIOPA TEXT(7)")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("T_Cessionario", "PEC") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_Cessionario ADD COLUMN PEC TEXT(255)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_Cessionario SET PEC=''")
        End If
        If Not VerificaEsistenzaCampo("T_Cessionario", "INDIRIZZOSTABILE") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_Cessionario ADD COLUMN INDIRIZZOSTABILE TEXT(60)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_Cessionario SET INDIRIZZOSTABILE=''")
        End If
        If Not VerificaEsistenzaCampo("T_Cessionario", "NUMEROCIVICOSTABILE") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_Cessionario ADD COLUMN NUMEROCIVICOSTABILE TEXT(8)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_Cessionario SET NUMEROCIVICOSTABILE=''")
        End If
        If Not VerificaEsistenzaCampo("T_Cessionario", "CAPSTABILE") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_Cessionario ADD COLUMN CAPSTABILE TEXT(5)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_Cessionario SET CAPSTABILE=''")
        End If
        If Not VerificaEsistenzaCampo("T_Cessionario", "COMUNESTABILE") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_Cessionario ADD COLUMN COMUNESTABILE TEXT(60)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_Cessionario SET COMUNESTABILE=''")
        End If
        If Not VerificaEsistenzaCampo("T_Cessionario", "PROVINCIASTABILE") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_Cessionario ADD COLUMN PROVINCIASTABILE TEXT(2)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_Cessionario SET PROVINCIASTABILE=''")
        End If
        If Not VerificaEsistenzaCampo("T_Cessionario", "NAZIONESTABILE") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_Cessionario ADD COLUMN NAZIONESTABILE TEXT(2)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_Cessionario SET NAZIONESTABILE=''")
        End If
        If Not VerificaEsistenzaCampo("T_Cessionario", "NAZIONERF") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_Cessionario ADD COLUMN NAZIONERF TEXT(2)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_Cessionario SET NAZIONERF=''")
        End If
        If Not VerificaEsistenzaCampo("T_Cessionario", "PARTITAIVARF") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_Cessionario ADD COLUMN PARTITAIVARF TEXT(11)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_Cessionario SET PARTITAIVARF=''")
        End If
        If Not VerificaEsistenzaCampo("T_Cessionario", "RAGIONESOCIALERF") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_Cessionario ADD COLUMN RAGIONESOCIALERF TEXT(80)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_Cessionario SET RAGIONESOCIALERF=''")
        End If
        If Not VerificaEsistenzaCampo("T_Cessionario", "NOMERF") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_Cessionario ADD COLUMN NOMERF TEXT(60)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_Cessionario SET NOMERF=''")
        End If
        If Not VerificaEsistenzaCampo("T_Cessionario", "COGNOMERF") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE T_Cessionario ADD COLUMN COGNOMERF TEXT(60)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_Cessionario SET COGNOMERF=''")
        End If
    End Sub
    ''' <summary>
    ''' TIPOINVIO gets one value for the whole database, not per company. If T_CESSIONARIO has any
    ''' row, every company gets 'PEC', otherwise every company gets 'SDI'. The choice is made only
    ''' when the column is first added.
    ''' </summary>
    Private Sub Conversioniv1064()
        Dim RSLocal As New ADODB.Recordset
        Dim TipoInvio As String = "SDI"
        If Not VerificaEsistenzaCampo("AZIENDE", "TIPOINVIO") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE AZIENDE ADD COLUMN TIPOINVIO TEXT(3)")
            Base.Close() : Base.Open()
            RSLocal.Open("SELECT TOP 1 NTESTATA FROM T_CESSIONARIO", Base, CursorTypeEnum.adOpenKeyset, 1)
            If Not RSLocal.EOF Then
                TipoInvio = "PEC"
            End If
            RSLocal.Close() : RSLocal = Nothing
            Base.Execute("UPDATE AZIENDE SET TIPOINVIO='" & TipoInvio & "'")
        End If
        ' The SDI reception columns are added without a backfill, so existing FILECREATI rows hold
        ' null in them.
        If Not VerificaEsistenzaCampo("FILECREATI", "DataOraRicezione") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN DataOraRicezione DATETIME")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "IdentificativoSdI") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN IdentificativoSdI TEXT(100)")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "ErroreSDI") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN ErroreSDI TEXT(255)")
            Base.Close() : Base.Open()
        End If
    End Sub
    ''' <summary>
    ''' Adds NOMEFILEZIP and PROGRESSIVOINVIOZIP to FILECREATI.
    ''' </summary>
    Private Sub Conversioniv2006()
        If Not VerificaEsistenzaCampo("FILECREATI", "NOMEFILEZIP") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN NOMEFILEZIP TEXT(255)")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "PROGRESSIVOINVIOZIP") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN PROGRESSIVOINVIOZIP LONG")
            Base.Close() : Base.Open()
        End If
    End Sub
    ''' <summary>
    ''' Creates CREDENZIALIDF and adds DOCFLY, STATODF and NOMECONSERVAZIONE to FILECREATI. It sets
    ''' PREZZOUNITARIO to 30 characters, adds AZIENDE.CONSERVAZIONE with 'A', and then clears
    ''' duplicated discard file names.
    ''' </summary>
    Private Sub Conversioniv2007()
        Dim rs As New Recordset
        If Not VerificaEsistenzaTabella("CREDENZIALIDF") Then
            Base.Execute("CREATE TABLE CREDENZIALIDF (CODICEAZ TEXT(6), HOSTDF TEXT(50), UTENTEDF TEXT(50), PASSWORDDF TEXT(50), CARTELLA TEXT(50), CONSTRAINT PK_CREDENZIALIDF PRIMARY KEY (CODICEAZ))")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "DOCFLY") Then
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN DOCFLY BIT")
            Base.Close() : Base.Open()
        End If
        If Not VerificaDimensioneCampo("R_DatiBeniServizi", "PREZZOUNITARIO", "30") Then
            Base.Execute("ALTER TABLE R_DatiBeniServizi ALTER COLUMN PREZZOUNITARIO TEXT(30)")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("AZIENDE", "CONSERVAZIONE") Then
            Base.Execute("ALTER TABLE AZIENDE ADD COLUMN CONSERVAZIONE TEXT(2)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE AZIENDE SET CONSERVAZIONE='A'")
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "STATODF") Then
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN STATODF TEXT(50)")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("FILECREATI", "NOMECONSERVAZIONE") Then
            Base.Execute("ALTER TABLE FILECREATI ADD COLUMN NOMECONSERVAZIONE TEXT(50)")
            Base.Close() : Base.Open()
        End If
        rs = New Recordset
        ' Runs on every conversion run: wherever NOMEFILESCARTO repeats a non-empty
        ' NOMEFILERICEVUTA, it is blanked. Cleared rows no longer match, so a second run changes
        ' nothing.
        rs.Open("SELECT * FROM FILECREATI WHERE NOMEFILERICEVUTA=NOMEFILESCARTO AND LEN(NOMEFILERICEVUTA)>0", Base, CursorTypeEnum.adOpenKeyset, 3)
        Do While Not rs.EOF
            rs.Fields("NOMEFILESCARTO").Value = ""
            rs.Update(Reflection.Missing.Value, Reflection.Missing.Value)
            rs.MoveNext()
        Loop
        rs.Close() : rs = Nothing
    End Sub
    ''' <summary>
    ''' Adds many columns to T_DatiGenerali, R_DATIRIEPILOGO, R_DatiBeniServizi and AZIENDE. It
    ''' creates FILECREATIACQ, CONTI and CONTIRIEPILOGO, and sets PREZZOTOTALE to 30 characters.
    ''' Several updates outside the guards, such as the TIPOAV backfill and the STATIESTERI code,
    ''' run on every conversion run.
    ''' </summary>
    Private Sub Conversioniv2015()
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If Not VerificaEsistenzaCampo("T_DatiGenerali", "NTESTATAABACO") Then
            Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN NTESTATAABACO LONG")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("T_DatiGenerali", "ANNOABACO") Then
            Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN ANNOABACO TEXT(4)")
            Base.Close() : Base.Open()
        End If
        ' Sets a fixed value, so repeating it on each run leaves the same result.
        Base.Execute("UPDATE STATIESTERI SET SIGLASTATO='LY' WHERE CODICESTATO='045'")
        If Not VerificaEsistenzaCampo("T_DatiGenerali", "TIPOAV") Then
            Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN TIPOAV TEXT(1)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_DatiGenerali SET TIPOAV='V'")
        End If
        If Not VerificaEsistenzaTabella("FILECREATIACQ") Then
            Base.Execute("CREATE TABLE FILECREATIACQ (CODICEAZ TEXT(6),  NTESTATA LONG, NOMEFILE TEXT(255), EC TEXT(255), PROGRESSIVOINVIO LONG, IDENTIFICATIVOSDI TEXT(255), PRIMARY KEY (CODICEAZ, NTESTATA))")
            Base.Close() : Base.Open()
        End If
        ' Also backfills empty or null TIPOAV values in rows written after the column was added,
        ' not only the rows present when it was created.
        Base.Execute("UPDATE T_DatiGenerali SET TIPOAV='V' WHERE TIPOAV=''")
        Base.Execute("UPDATE T_DatiGenerali SET TIPOAV='V' WHERE TIPOAV IS NULL")
        If Not VerificaEsistenzaCampo("T_DatiGenerali", "NumeroFR") Then
            Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN NumeroFR TEXT(20)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_DatiGenerali SET NumeroFR=''")
        End If
        If Not VerificaEsistenzaCampo("T_DatiGenerali", "DataFR") Then
            Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN DataFR TEXT(10)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_DatiGenerali SET DataFR=''")
        End If
        If Not VerificaEsistenzaCampo("T_DatiGenerali", "ElementiRettificati") Then
            Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN ElementiRettificati TEXT(255)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_DatiGenerali SET ElementiRettificati=''")
        End If
        If Not VerificaEsistenzaCampo("R_DATIRIEPILOGO", "DESCRIZIONE") Then
            Base.Execute("ALTER TABLE R_DATIRIEPILOGO ADD COLUMN DESCRIZIONE TEXT(255)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE R_DATIRIEPILOGO SET DESCRIZIONE=''")
        End If
        ' Checked even though the CREATE above already lists EC, IDENTIFICATIVOSDI and
        ' PROGRESSIVOINVIO, so an existing FILECREATIACQ lacking them still receives them.
        If Not VerificaEsistenzaCampo("FILECREATIACQ", "EC") Then
            Base.Execute("ALTER TABLE FILECREATIACQ ADD COLUMN EC TEXT(255)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE FILECREATIACQ SET EC=''")
        End If
        If Not VerificaEsistenzaCampo("FILECREATIACQ", "IDENTIFICATIVOSDI") Then
            Base.Execute("ALTER TABLE FILECREATIACQ ADD COLUMN IDENTIFICATIVOSDI TEXT(255)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE FILECREATIACQ SET IDENTIFICATIVOSDI=''")
        End If
        If Not VerificaEsistenzaCampo("FILECREATIACQ", "PROGRESSIVOINVIO") Then
            Base.Execute("ALTER TABLE FILECREATIACQ ADD PROGRESSIVOINVIO LONG")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE FILECREATIACQ SET PROGRESSIVOINVIO=0")
        End If
        If Not VerificaEsistenzaCampo("AZIENDE", "FOGLIOSTILE") Then
            Base.Execute("ALTER TABLE AZIENDE ADD COLUMN FOGLIOSTILE TEXT(50)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE AZIENDE SET FOGLIOSTILE='Ministeriale'")
        End If
        If Not VerificaEsistenzaTabella("CONTI") Then
            Base.Execute("CREATE TABLE CONTI (ID COUNTER, CODICEAZ TEXT(6), PARTITAIVACEDENTE TEXT(11), CODICEFISCALECEDENTE TEXT(28), PARTITAIVACESSIONARIO TEXT(11), CODICEFISCALECESSIONARIO TEXT(28), DESCRIZIONE TEXT(255), CONTO TEXT(18), CONSTRAINT PK_CONTI PRIMARY KEY (ID))")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("R_DatiBeniServizi", "CONTO") Then
            Base.Execute("ALTER TABLE R_DatiBeniServizi ADD COLUMN CONTO TEXT(18)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE R_DatiBeniServizi SET CONTO=''")
        End If
        If Not VerificaEsistenzaCampo("T_DatiGenerali", "CodiceAZJalvevio") Then
            Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN CodiceAZJalvevio TEXT(6)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_DatiGenerali SET CodiceAZJalvevio=''")
        End If
        If Not VerificaEsistenzaCampo("T_DatiGenerali", "DATARICEZIONE") Then
            Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN DATARICEZIONE DATETIME")
            Base.Close() : Base.Open()
            ' DATARICEZIONE starts as a copy of DATAREALE, so rows with a null DATAREALE stay
            ' null.
            Base.Execute("UPDATE T_DatiGenerali SET DATARICEZIONE=DATAREALE")
            Try
                ' StampaFattureElettronicheLista in CartellaDtb is deleted whenever DATARICEZIONE
                ' or CONTIRIEPILOGO is created. Delete errors are ignored so they cannot stop the
                ' conversion.
                If System.IO.File.Exists(CartellaDtb & "\StampaFattureElettronicheLista") Then
                    Kill(CartellaDtb & "\StampaFattureElettronicheLista")
                End If
            Catch ex As Exception
            End Try
        End If
        If Not VerificaEsistenzaCampo("T_DatiGenerali", "LETTO") Then
            Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN LETTO BIT")
            Base.Close() : Base.Open()
            ' -1 is how Access stores True in a BIT column, so every existing row gets True.
            Base.Execute("UPDATE T_DatiGenerali SET LETTO=-1")
        End If
        If Not VerificaEsistenzaTabella("CONTIRIEPILOGO") Then
            Base.Execute("CREATE TABLE CONTIRIEPILOGO (ID COUNTER, CODICEAZ TEXT(6), PARTITAIVACEDENTE TEXT(11), CODICEFISCALECEDENTE TEXT(28), PARTITAIVACESSIONARIO TEXT(11), CODICEFISCALECESSIONARIO TEXT(28), ALIQUOTA DOUBLE, NATURA TEXT(2), DETRAIBILE DOUBLE, CODICEIVA TEXT(6), CONSTRAINT PK_CONTIRIEPILOGO PRIMARY KEY (ID))")
            Base.Close() : Base.Open()
            Try
                If System.IO.File.Exists(CartellaDtb & "\StampaFattureElettronicheLista") Then
                    Kill(CartellaDtb & "\StampaFattureElettronicheLista")
                End If
            Catch ex As Exception
            End Try
        End If
        If Not VerificaEsistenzaCampo("R_DATIRIEPILOGO", "CODICEIVA") Then
            Base.Execute("ALTER TABLE R_DATIRIEPILOGO ADD COLUMN CODICEIVA TEXT(6)")
            Base.Close() : Base.Open()
            Base.Execute("UPDATE R_DATIRIEPILOGO SET CODICEIVA=''")
        End If
        If Not VerificaEsistenzaCampo("R_DATIRIEPILOGO", "DETRAIBILE") Then
            Base.Execute("ALTER TABLE R_DATIRIEPILOGO ADD COLUMN DETRAIBILE DECIMAL")
            Base.Close() : Base.Open()
            ' Existing summary rows get DETRAIBILE 100.
            Base.Execute("UPDATE R_DATIRIEPILOGO SET DETRAIBILE=100")
        End If
        If Not VerificaEsistenzaCampo("FILECREATIACQ", "STATODF") Then
            Base.Execute("ALTER TABLE FILECREATIACQ ADD COLUMN STATODF TEXT(50)")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("FILECREATIACQ", "NOMECONSERVAZIONE") Then
            Base.Execute("ALTER TABLE FILECREATIACQ ADD COLUMN NOMECONSERVAZIONE TEXT(50)")
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("FILECREATIACQ", "DOCFLY") Then
            Base.Execute("ALTER TABLE FILECREATIACQ ADD COLUMN DOCFLY BIT")
            Base.Close() : Base.Open()
        End If
        ' The only change in this step that branches on TipoServer: Access uses TEXT(30), the
        ' other server type NVARCHAR(30) NULL.
        If Not VerificaDimensioneCampo("R_DatiBeniServizi", "PREZZOTOTALE", "30") Then
            If TipoServer = "ACCESS" Then
                Base.Execute("ALTER TABLE R_DatiBeniServizi ALTER COLUMN PREZZOTOTALE TEXT(30)")
            Else
                Base.Execute("ALTER TABLE R_DatiBeniServizi ALTER COLUMN PREZZOTOTALE NVARCHAR(30) NULL")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds PINVIONOME, MC, CONTO, DETRAIBILE and CONTODESCRIZIONE, using Access or SQL Server
    ''' syntax depending on TipoServer, and sets two STATIESTERI codes. The ARROTONDAMENTO size
    ''' change also depends on TipoServer. The MC flag is rebuilt from ALTRERICEVUTE while a
    ''' progress form is shown.
    ''' </summary>
    Private Sub Conversioniv2115()
        Dim TIPOSERVER As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        Dim rstCliForAz As New ADODB.Recordset
        Dim rst As New ADODB.Recordset
        Dim posizione As Short
        Dim ID As Long = 0
        If Not VerificaEsistenzaCampo("FILECREATI", "PINVIONOME") Then
            If TIPOSERVER = "ACCESS" Then
                Base.Execute("ALTER TABLE FILECREATI ADD COLUMN PINVIONOME TEXT(5)")
            Else
                Base.Execute("ALTER TABLE FILECREATI ADD PINVIONOME NVARCHAR(5) NULL")
            End If
            Base.Close() : Base.Open()
            ' PINVIONOME becomes a text copy of the numeric PROGRESSIVOINVIO, so 42 becomes "42".
            Base.Execute("UPDATE FILECREATI SET PINVIONOME=PROGRESSIVOINVIO")
        End If
        If Not VerificaDimensioneCampo("T_DatiGenerali", "ARROTONDAMENTO", "15") Then
            If TIPOSERVER = "ACCESS" Then
                Base.Execute("ALTER TABLE T_DatiGenerali ALTER COLUMN ARROTONDAMENTO TEXT(15)")
            Else
                Base.Execute("ALTER TABLE T_DatiGenerali ALTER COLUMN ARROTONDAMENTO NVARCHAR(15) NULL")
            End If
        End If
        Base.Execute("UPDATE STATIESTERI SET SIGLASTATO='US' WHERE ID=65")
        If Not VerificaEsistenzaCampo("FILECREATI", "MC") Then
            ' The progress form is shown and kept on top only during the MC backfill. It is closed
            ' at the end with any errors ignored.
            Dim frm As New frmConversioni()
            frm.lblDesc.Text = "Conversioni documenti mancata consegna, attendere...."
            frm.Show()
            frm.TopMost = True
            If TIPOSERVER = "ACCESS" Then
                Base.Execute("ALTER TABLE FILECREATI ADD COLUMN MC BIT")
            Else
                Base.Execute("ALTER TABLE FILECREATI ADD MC BIT NULL")
            End If
            Base.Close() : Base.Open()
            ' Every row starts at 0. The loop then sets True only on FILECREATI rows that have a
            ' matching receipt.
            Base.Execute("UPDATE FILECREATI SET MC=0")
            Base.Close() : Base.Open()
            rstCliForAz = New ADODB.Recordset
            rstCliForAz.Open("SELECT * FROM ALTRERICEVUTE", Base, CursorTypeEnum.adOpenKeyset, 1)
            Do While Not rstCliForAz.EOF
                If Not rstCliForAz.EOF Then
                    If Not IsDBNull(rstCliForAz.Fields("NOMEFILERICEVUTA").Value) Then
                        If Len(rstCliForAz.Fields("NOMEFILERICEVUTA").Value) > 0 Then
                            ' A receipt marks its invoice when its file name contains _MC_
                            ' anywhere. The FILECREATI row is found by the receipt's CODICEAZ and
                            ' PROGRESSIVOINVIO. Receipts without a matching row are skipped.
                            posizione = CShort(InStr(1, rstCliForAz.Fields("NOMEFILERICEVUTA").Value, "_MC_"))
                            If posizione > 0 Then
                                rst = New ADODB.Recordset
                                rst.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(rstCliForAz.Fields("CODICEAZ").Value & "", "'", "''") & "' AND PROGRESSIVOINVIO=" & rstCliForAz.Fields("PROGRESSIVOINVIO").Value & "", Base, CursorTypeEnum.adOpenKeyset, 3)
                                If Not rst.EOF Then
                                    rst.Fields("mc").Value = True
                                    rst.Update(Reflection.Missing.Value, Reflection.Missing.Value)
                                End If
                                rst.Close()
                                rst = Nothing
                            End If
                        End If
                    End If
                End If
                ' ID counts processed receipts for the label, and DoEvents lets the form repaint
                ' during the loop. UI errors are swallowed so the conversion continues.
                Try
                    frm.lblID.Text = ID.ToString
                    Application.DoEvents()
                Catch ex As Exception
                End Try
                Try
                    frm.lblID.Refresh()
                    frm.Refresh()
                Catch ex As Exception
                End Try
                ID = ID + 1
                rstCliForAz.MoveNext()
            Loop
            rstCliForAz.Close()
            rstCliForAz = Nothing
            Try
                frm.Close()
                frm.Dispose()
            Catch ex As Exception
            End Try
        End If
        If Not VerificaEsistenzaCampo("T_DATIGENERALI", "CONTO") Then
            If TIPOSERVER = "ACCESS" Then
                Base.Execute("ALTER TABLE T_DATIGENERALI ADD COLUMN CONTO TEXT(18)")
            Else
                Base.Execute("ALTER TABLE T_DATIGENERALI ADD CONTO NVARCHAR(18) NULL")
            End If
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("T_DATIGENERALI", "DETRAIBILE") Then
            If TIPOSERVER = "ACCESS" Then
                Base.Execute("ALTER TABLE T_DATIGENERALI ADD COLUMN DETRAIBILE TEXT(5)")
            Else
                Base.Execute("ALTER TABLE T_DATIGENERALI ADD DETRAIBILE NVARCHAR(5) NULL")
            End If
            Base.Close() : Base.Open()
        End If
        If Not VerificaEsistenzaCampo("R_DATIBENISERVIZI ", "CONTODESCRIZIONE") Then
            If TIPOSERVER = "ACCESS" Then
                Base.Execute("ALTER TABLE R_DATIBENISERVIZI ADD COLUMN CONTODESCRIZIONE TEXT(50)")
            Else
                Base.Execute("ALTER TABLE R_DATIBENISERVIZI ADD CONTODESCRIZIONE NVARCHAR(50) NULL")
            End If
            Base.Close() : Base.Open()
        End If
        ' Fixed-value update keyed on the description, repeated on every conversion run.
        Base.Execute("UPDATE STATIESTERI SET SIGLASTATO='CH' WHERE DescrizioneStato='SVIZZERA'")
    End Sub
    ''' <summary>
    ''' Sets T_Cessionario.PARTITAIVA to 28 characters, using syntax for the active server type.
    ''' </summary>
    Private Sub Conversioniv2153()
        Dim TIPOSERVER As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If Not VerificaDimensioneCampo("T_Cessionario", "PARTITAIVA", "28") Then
            If TIPOSERVER = "ACCESS" Then
                Base.Execute("ALTER TABLE T_Cessionario ALTER COLUMN PARTITAIVA TEXT(28)")
            Else
                Base.Execute("ALTER TABLE T_Cessionario ALTER COLUMN PARTITAIVA NVARCHAR(28) NULL")
            End If
            Base.Close() : Base.Open()
        End If
    End Sub
    ''' <summary>
    ''' Adds DESCRIZIONEBOLLO with a default text for every company, CAUSALE1, and the WB2 and
    ''' WBDIRETTO flags set to 0. ConversioniCanaleInvio later sets both flags to 1 once per
    ''' database, which relies on this step having run first.
    ''' </summary>
    Private Sub Conversioniv2157()
        Dim TIPOSERVER As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If Not VerificaEsistenzaCampo("AZIENDE", "DESCRIZIONEBOLLO") Then
            If TIPOSERVER = "ACCESS" Then
                Base.Execute("ALTER TABLE AZIENDE ADD COLUMN DESCRIZIONEBOLLO TEXT(255)")
            Else
                Base.Execute("ALTER TABLE AZIENDE ADD DESCRIZIONEBOLLO NVARCHAR(255) NULL")
            End If
            Base.Close() : Base.Open()
            Base.Execute("UPDATE AZIENDE SET DESCRIZIONEBOLLO='Imposta di bollo di euro 2,00 assolta in modo virtuale'")
        End If
        If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE1") Then
            If TIPOSERVER = "ACCESS" Then
                Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN CAUSALE1 TEXT(200)")
            Else
                Base.Execute("ALTER TABLE T_DatiGenerali ADD CAUSALE1 NVARCHAR(200) NULL")
            End If
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_DatiGenerali SET CAUSALE1='' WHERE CAUSALE1 IS NULL")
        End If
        If Not VerificaEsistenzaCampo("AZIENDE", "WB2") Then
            If TIPOSERVER = "ACCESS" Then
                Base.Execute("ALTER TABLE AZIENDE ADD COLUMN WB2 BIT")
            Else
                Base.Execute("ALTER TABLE AZIENDE ADD WB2 BIT NULL")
            End If
            Base.Close() : Base.Open()
            Base.Execute("UPDATE AZIENDE SET WB2=0")
        End If
        If Not VerificaEsistenzaCampo("AZIENDE", "WBDIRETTO") Then
            If TIPOSERVER = "ACCESS" Then
                Base.Execute("ALTER TABLE AZIENDE ADD COLUMN WBDIRETTO BIT")
            Else
                Base.Execute("ALTER TABLE AZIENDE ADD WBDIRETTO BIT NULL")
            End If
            Base.Close() : Base.Open()
            Base.Execute("UPDATE AZIENDE SET WBDIRETTO=0")
        End If
    End Sub
    ''' <summary>
    ''' Inserts a STATIESTERI row with SiglaStato MC when none exists, with an empty CodiceStato and
    ''' BL and IntraUE at 0. It then sets T_DatiGenerali.CausalePagamento to 2 characters.
    ''' </summary>
    Private Sub Conversioniv2162()
        Dim TIPOSERVER As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        Dim Rst As New Recordset
        Rst.Open("SELECT * FROM STATIESTERI WHERE SiglaStato='MC'", Base, CursorTypeEnum.adOpenKeyset, 3)
        If Rst.EOF Then
            Rst.AddNew(Reflection.Missing.Value, Reflection.Missing.Value)
            Rst.Fields("CodiceStato").Value = ""
            Rst.Fields("DescrizioneStato").Value = "PRINCIPATO DI MONACO"
            Rst.Fields("DescrizioneInglese").Value = "PRINCIPATO DI MONACO"
            Rst.Fields("SiglaStato").Value = "MC"
            Rst.Fields("BL").Value = 0
            Rst.Fields("IntraUE").Value = 0
            Rst.Update(Reflection.Missing.Value, Reflection.Missing.Value)
        End If
        Rst.Close() : Rst = Nothing
        If Not VerificaDimensioneCampo("T_DatiGenerali", "CausalePagamento", "2") Then
            Base.Close() : Base.Open()
            If TIPOSERVER = "ACCESS" Then
                Base.Execute("ALTER TABLE T_DatiGenerali ALTER COLUMN CausalePagamento TEXT(2)")
            Else
                Base.Execute("ALTER TABLE T_DatiGenerali ALTER COLUMN CausalePagamento NVARCHAR(2) NULL")
            End If
            Base.Close() : Base.Open()
        End If
    End Sub
    ''' <summary>
    ''' For the non-Access server only, rebuilds R_LineaDDT with IDDDT in its primary key. A
    ''' COSTANTI row with CODICE 'IDDDT' marks the rebuild as done, so it happens once per database,
    ''' and the marker is written before the copy starts. Rows are copied into R_LineaDDTNEW. Two
    ''' sp_rename calls on a separate SqlClient connection then move the old table to R_LineaDDTOLD
    ''' and put the new one in its place.
    ''' </summary>
    Private Sub ConversioniIDDDT()
        Dim TIPOSERVER As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If TIPOSERVER = "ACCESS" Then
            Exit Sub
        End If
        Dim Count As Integer
        Dim RSL As New Recordset
        Dim RSR As New Recordset
        RSL.Open("SELECT * FROM COSTANTI WHERE CODICE='IDDDT'", Base, CursorTypeEnum.adOpenKeyset, 3)
        If RSL.EOF Then
            RSL.AddNew(Reflection.Missing.Value, Reflection.Missing.Value)
            RSL.Fields("CODICE").Value = "IDDDT"
            RSL.Fields("DESCRIZIONE").Value = Now()
            RSL.Update(Reflection.Missing.Value, Reflection.Missing.Value)
            RSL.Close() : RSL = Nothing
            '----- CREAZIONE DELLA NUOVA TABELLA X INSERIMENTO DELLA CHIAVE
            Base.Execute("CREATE TABLE R_LineaDDTNEW ([NTESTATA] [int] NOT NULL, [NRIGO] [int] NOT NULL, [CODICEAZ] [nvarchar](6) NOT NULL, [IDDDT] [int] NOT NULL, [RIFERIMENTONUMEROLINEADDT] [nvarchar](10) NULL, CONSTRAINT [PK_R_LineaDDTEW] PRIMARY KEY CLUSTERED  ([NTESTATA] ASC, [NRIGO] ASC, [CODICEAZ] ASC, [IDDDT] ASC))")
            Base.Close() : Base.Open()
            '----- CONVERSIONE DELLE TABELLE
            Dim frm As New frmConversioni()
            frm.lblDesc.Text = "Conversioni linee ddt, attendere...."
            frm.Show()
            frm.TopMost = True
            RSL = New Recordset
            RSL.Open("SELECT * FROM R_LineaDDT", Base, CursorTypeEnum.adOpenKeyset, 1)
            RSR = New Recordset
            RSR.Open("SELECT * FROM R_LineaDDTNEW", Base, CursorTypeEnum.adOpenKeyset, 3)
            Do While Not RSL.EOF()
                RSR.AddNew(Reflection.Missing.Value, Reflection.Missing.Value)
                ' Copies by column position, so R_LineaDDT must have its columns in the same order
                ' as R_LineaDDTNEW and no more of them.
                For i As Integer = 0 To RSL.Fields.Count - 1
                    RSR.Fields(i).Value = RSL.Fields(i).Value
                Next
                RSR.Update(Reflection.Missing.Value, Reflection.Missing.Value)
                Count = Count + 1
                frm.lblID.Text = Count.ToString
                Try
                    frm.lblID.Refresh()
                    frm.Refresh()
                Catch ex As Exception
                End Try
                RSL.MoveNext()
            Loop
            RSL.Close() : RSL = Nothing
            RSR.Close() : RSR = Nothing
            ' Server and database names come from the registry. The ADODB connection Base is not
            ' used for the renames.
            Dim NomeDb As String = GetSetting("FatturaPAUI", "Costanti", "NomeDBSQL")
            Dim NomeServerSQL As String = GetSetting("FatturaPAUI", "Costanti", "NomeServerSQL")
            Dim myConnectionString As String = "Data Source=" & NomeServerSQL & ";Initial Catalog=" & NomeDb & ";Persist Security Info=True;User ID=<SQL_USER>;Password=<SQL_PASSWORD>"
            Dim Asqlconnection As New System.Data.SqlClient.SqlConnection(myConnectionString)
            Dim sqlas As String = "EXEC sp_rename 'R_LineaDDT', 'R_LineaDDTOLD'"
            Dim cmddelas As New SqlClient.SqlCommand(sqlas, Asqlconnection)
            Asqlconnection.Open()
            ' The first rename frees the name R_LineaDDT; the second gives that name to the new
            ' table.
            cmddelas.ExecuteNonQuery()
            sqlas = "EXEC sp_rename 'R_LineaDDTNEW', 'R_LineaDDT'"
            cmddelas = New SqlClient.SqlCommand(sqlas, Asqlconnection)
            cmddelas.ExecuteNonQuery()
            Try
                Asqlconnection.Close()
                cmddelas.Dispose()
            Catch ex As Exception
            End Try
            Try
                frm.Close()
                frm.Dispose()
            Catch ex As Exception
            End Try
        Else
            ' Marker found, so the rebuild already ran and only the lookup recordset is closed.
            RSL.Close() : RSL = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Sets IMPORTOTOTALEDOCUMENTO to 15 characters, using syntax for the active server type.
    ''' </summary>
    Private Sub Conversioniv2174()
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If Not VerificaDimensioneCampo("T_DatiGenerali", "IMPORTOTOTALEDOCUMENTO", "15") Then
            If TipoServer = "ACCESS" Then
                Base.Execute("ALTER TABLE T_DatiGenerali ALTER COLUMN IMPORTOTOTALEDOCUMENTO TEXT(15)")
            Else
                Base.Execute("ALTER TABLE T_DatiGenerali ALTER COLUMN IMPORTOTOTALEDOCUMENTO NVARCHAR(15) NULL")
            End If
        End If
    End Sub
    ''' <summary>
    ''' The combined check is True only when CAUSALE2 to CAUSALE9 all exist. Otherwise each column
    ''' is checked and added on its own, so a table that has some of them gets only the missing
    ''' ones. The backfill below then turns nulls into empty text in all eight.
    ''' </summary>
    Private Sub Conversioniv2177()
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE2", "CAUSALE3", "CAUSALE4", "CAUSALE5", "CAUSALE6", "CAUSALE7", "CAUSALE8", "CAUSALE9") Then
            If TipoServer = "ACCESS" Then
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE2") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN CAUSALE2 TEXT(200)")
                End If
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE3") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN CAUSALE3 TEXT(200)")
                End If
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE4") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN CAUSALE4 TEXT(200)")
                End If
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE5") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN CAUSALE5 TEXT(200)")
                End If
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE6") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN CAUSALE6 TEXT(200)")
                End If
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE7") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN CAUSALE7 TEXT(200)")
                End If
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE8") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN CAUSALE8 TEXT(200)")
                End If
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE9") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN CAUSALE9 TEXT(200)")
                End If
            Else
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE2") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD CAUSALE2 NVARCHAR(200) NULL")
                End If
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE3") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD CAUSALE3 NVARCHAR(200) NULL")
                End If
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE4") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD CAUSALE4 NVARCHAR(200) NULL")
                End If
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE5") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD CAUSALE5 NVARCHAR(200) NULL")
                End If
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE6") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD CAUSALE6 NVARCHAR(200) NULL")
                End If
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE7") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD CAUSALE7 NVARCHAR(200) NULL")
                End If
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE8") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD CAUSALE8 NVARCHAR(200) NULL")
                End If
                If Not VerificaEsistenzaCampo("T_DatiGenerali", "CAUSALE9") Then
                    Base.Execute("ALTER TABLE T_DatiGenerali ADD CAUSALE9 NVARCHAR(200) NULL")
                End If
            End If
            Base.Close() : Base.Open()
            Base.Execute("UPDATE T_DatiGenerali SET CAUSALE2='' WHERE CAUSALE2 IS NULL")
            Base.Execute("UPDATE T_DatiGenerali SET CAUSALE3='' WHERE CAUSALE3 IS NULL")
            Base.Execute("UPDATE T_DatiGenerali SET CAUSALE4='' WHERE CAUSALE4 IS NULL")
            Base.Execute("UPDATE T_DatiGenerali SET CAUSALE5='' WHERE CAUSALE5 IS NULL")
            Base.Execute("UPDATE T_DatiGenerali SET CAUSALE6='' WHERE CAUSALE6 IS NULL")
            Base.Execute("UPDATE T_DatiGenerali SET CAUSALE7='' WHERE CAUSALE7 IS NULL")
            Base.Execute("UPDATE T_DatiGenerali SET CAUSALE8='' WHERE CAUSALE8 IS NULL")
            Base.Execute("UPDATE T_DatiGenerali SET CAUSALE9='' WHERE CAUSALE9 IS NULL")
        End If
    End Sub
    ''' <summary>
    ''' Sets NATURA to 5 characters in R_Cassa_previdenziale, R_DATIRIEPILOGO and R_DatiBeniServizi,
    ''' using syntax for the active server type.
    ''' </summary>
    Private Sub Conversioniv2178()
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If Not VerificaDimensioneCampo("R_Cassa_previdenziale", "NATURA", "5") Then
            If TipoServer = "ACCESS" Then
                Base.Execute("ALTER TABLE R_Cassa_previdenziale ALTER COLUMN NATURA TEXT(5)")
            Else
                Base.Execute("ALTER TABLE R_Cassa_previdenziale ALTER COLUMN NATURA NVARCHAR(5)")
            End If
        End If
        If Not VerificaDimensioneCampo("R_DATIRIEPILOGO", "NATURA", "5") Then
            If TipoServer = "ACCESS" Then
                Base.Execute("ALTER TABLE R_DATIRIEPILOGO ALTER COLUMN NATURA TEXT(5)")
            Else
                Base.Execute("ALTER TABLE R_DATIRIEPILOGO ALTER COLUMN NATURA NVARCHAR(5)")
            End If
        End If
        If Not VerificaDimensioneCampo("R_DatiBeniServizi", "NATURA", "5") Then
            If TipoServer = "ACCESS" Then
                Base.Execute("ALTER TABLE R_DatiBeniServizi ALTER COLUMN NATURA TEXT(5)")
            Else
                Base.Execute("ALTER TABLE R_DatiBeniServizi ALTER COLUMN NATURA NVARCHAR(5)")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds the FORZATURATOTDOC flag to T_DatiGenerali without a backfill.
    ''' </summary>
    Private Sub Conversioniv2186()
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If Not VerificaEsistenzaCampo("T_DatiGenerali", "FORZATURATOTDOC") Then
            If TipoServer = "ACCESS" Then
                Base.Execute("ALTER TABLE T_DatiGenerali ADD COLUMN FORZATURATOTDOC BIT")
            Else
                Base.Execute("ALTER TABLE T_DatiGenerali ADD FORZATURATOTDOC BIT NULL")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates R_DatiRitenuta keyed on NTESTATA, NRIGO and CODICEAZ. On the non-Access server every
    ''' column is NOT NULL and the numeric keys are NUMERIC(18,0).
    ''' </summary>
    Private Sub Conversioniv2195()
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If Not VerificaEsistenzaTabella("R_DatiRitenuta") Then
            If TipoServer = "ACCESS" Then
                Base.Execute("CREATE TABLE R_DatiRitenuta (NTESTATA LONG, NRIGO LONG, CODICEAZ TEXT(6), TIPORITENUTA TEXT(4), IMPORTORITENUTA TEXT(15), ALIQUOTARITENUTA TEXT(6), CAUSALEPAGAMENTO TEXT(2), CONSTRAINT PK_R_DatiRitenuta PRIMARY KEY (NTESTATA, NRIGO, CODICEAZ))")
            Else
                Base.Execute("CREATE TABLE R_DatiRitenuta (NTESTATA NUMERIC(18,0) NOT NULL, NRIGO NUMERIC(18,0) NOT NULL, CODICEAZ NVARCHAR(6) NOT NULL, TIPORITENUTA NVARCHAR(4) NOT NULL, IMPORTORITENUTA NVARCHAR(15) NOT NULL, ALIQUOTARITENUTA NVARCHAR(6) NOT NULL, CAUSALEPAGAMENTO NVARCHAR(2) NOT NULL, CONSTRAINT PK_R_DatiRitenuta PRIMARY KEY (NTESTATA, NRIGO, CODICEAZ))")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the size of four R_DATIRIEPILOGO amount columns. It adds NOMEFILEMT to FILECREATIACQ
    ''' and ScaricaAzMT to AZIENDE, without a backfill.
    ''' </summary>
    Private Sub Conversioniv2200()
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If Not VerificaDimensioneCampo("R_DATIRIEPILOGO", "SPESEACCESSORIE", "15") Then
            If TipoServer = "ACCESS" Then
                Base.Execute("ALTER TABLE R_DATIRIEPILOGO ALTER COLUMN SPESEACCESSORIE TEXT(15)")
            Else
                Base.Execute("ALTER TABLE R_DATIRIEPILOGO ALTER COLUMN SPESEACCESSORIE NVARCHAR(15)")
            End If
        End If
        If Not VerificaDimensioneCampo("R_DATIRIEPILOGO", "ARROTONDAMENTO", "21") Then
            If TipoServer = "ACCESS" Then
                Base.Execute("ALTER TABLE R_DATIRIEPILOGO ALTER COLUMN ARROTONDAMENTO TEXT(21)")
            Else
                Base.Execute("ALTER TABLE R_DATIRIEPILOGO ALTER COLUMN ARROTONDAMENTO NVARCHAR(21)")
            End If
        End If
        If Not VerificaDimensioneCampo("R_DATIRIEPILOGO", "IMPONIBILEIMPORTO", "15") Then
            If TipoServer = "ACCESS" Then
                Base.Execute("ALTER TABLE R_DATIRIEPILOGO ALTER COLUMN IMPONIBILEIMPORTO TEXT(15)")
            Else
                Base.Execute("ALTER TABLE R_DATIRIEPILOGO ALTER COLUMN IMPONIBILEIMPORTO NVARCHAR(15)")
            End If
        End If
        If Not VerificaDimensioneCampo("R_DATIRIEPILOGO", "IMPOSTA", "15") Then
            If TipoServer = "ACCESS" Then
                Base.Execute("ALTER TABLE R_DATIRIEPILOGO ALTER COLUMN IMPOSTA TEXT(15)")
            Else
                Base.Execute("ALTER TABLE R_DATIRIEPILOGO ALTER COLUMN IMPOSTA NVARCHAR(15)")
            End If
        End If
        If Not VerificaEsistenzaCampo("FILECREATIACQ", "NOMEFILEMT") Then
            If TipoServer = "ACCESS" Then
                Base.Execute("ALTER TABLE FILECREATIACQ ADD COLUMN NOMEFILEMT TEXT(255)")
            Else
                Base.Execute("ALTER TABLE FILECREATIACQ ADD NOMEFILEMT NVARCHAR(255)")
            End If
        End If
        If Not VerificaEsistenzaCampo("AZIENDE", "ScaricaAzMT") Then
            If TipoServer = "ACCESS" Then
                Base.Execute("ALTER TABLE AZIENDE ADD COLUMN ScaricaAzMT BIT")
            Else
                Base.Execute("ALTER TABLE AZIENDE ADD ScaricaAzMT BIT NULL")
            End If
        End If
    End Sub
    ''' <summary>
    ''' One-time switch keyed on a COSTANTI row with CODICE 'CANALEM3'. The first run stores today's
    ''' short date as the marker and sets WBDIRETTO and WB2 to 1 for every company. Later runs find
    ''' the marker and change nothing.
    ''' </summary>
    Private Sub ConversioniCanaleInvio()
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        Dim RSLocal As New Recordset
        RSLocal = New Recordset
        RSLocal.Open("SELECT * FROM COSTANTI WHERE CODICE='CANALEM3'", Base, CursorTypeEnum.adOpenKeyset, 3)
        If RSLocal.EOF Then
            RSLocal.AddNew(Reflection.Missing.Value, Reflection.Missing.Value)
            RSLocal.Fields("CODICE").Value = "CANALEM3"
            RSLocal.Fields("DESCRIZIONE").Value = FormatDateTime(Now, DateFormat.ShortDate)
            RSLocal.Update(Reflection.Missing.Value, Reflection.Missing.Value)
            RSLocal.Close()
            RSLocal = Nothing
            Base.Execute("UPDATE AZIENDE SET WBDIRETTO=1")
            Base.Execute("UPDATE AZIENDE SET WB2=1")
        End If
        ' When the marker already existed, the recordset is still open and is closed here. After
        ' the first-run branch it is Nothing, and the resulting error is swallowed.
        Try
            RSLocal.Close()
            RSLocal = Nothing
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds IDSDI to FILECREATIACQ, using syntax for the active server type.
    ''' </summary>
    Private Sub Conversioniv3000()
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If Not VerificaEsistenzaCampo("FILECREATIACQ", "IDSDI") Then
            If TipoServer = "ACCESS" Then
                Base.Execute("ALTER TABLE FILECREATIACQ ADD COLUMN IDSDI TEXT(255)")
            Else
                Base.Execute("ALTER TABLE FILECREATIACQ ADD IDSDI NVARCHAR(255) NULL")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets R_ScontiMaggiorazione.IMPORTOSCONTO to 21 characters, using syntax for the active
    ''' server type.
    ''' </summary>
    Private Sub Conversioniv4503()
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If Not VerificaDimensioneCampo("R_ScontiMaggiorazione", "IMPORTOSCONTO", "21") Then
            If TipoServer = "ACCESS" Then
                Base.Execute("ALTER TABLE R_ScontiMaggiorazione ALTER COLUMN IMPORTOSCONTO TEXT(21)")
            Else
                Base.Execute("ALTER TABLE R_ScontiMaggiorazione ALTER COLUMN IMPORTOSCONTO NVARCHAR(21) NULL")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Non-Access only: changes R_DatiBeniServizi.DESCRIZIONE to NVARCHAR(1000) unless its
    ''' DefinedSize already reads 1000. On Access, Conversioniv11 keeps that column at 255.
    ''' </summary>
    Private Sub VerificaCampoDescrzione1000()
        Dim TIPOSERVER As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If TIPOSERVER = "ACCESS" Then
            Exit Sub
        End If
        If Not VerificaDimensioneCampo("R_DatiBeniServizi", "DESCRIZIONE", "1000") Then
            Base.Close() : Base.Open()
            Base.Execute("ALTER TABLE R_DatiBeniServizi ALTER COLUMN DESCRIZIONE NVARCHAR(1000)")
            Base.Close() : Base.Open()
        End If
    End Sub
End Module
