' basModulo: the FatturaPA file of an invoice (CreaFileXML), the VAT summary of the invoice being
' edited, the values picked in frmRicerca and the running-process check.
Partial Module basModulo
    ''' <summary>Values picked in frmRicerca (Cessionario): PEC, VAT number and fiscal code.</summary>
    Public RisultatoRicerca1 As String = ""
    Public RisultatoRicerca2 As String = ""
    Public RisultatoRicerca3 As String = ""

    Private mDTriepilogo As DataTable

    ''' <summary>Runs a statement that returns no rows on Base, with its ? parameters bound to Valori in order.</summary>
    Friend Sub EseguiConParametri(Sql As String, ParamArray Valori() As Object)
        Dim Cmd As New ADODB.Command With {.ActiveConnection = Base, .CommandText = Sql}
        For Each v In Valori
            Cmd.Parameters.Append(Cmd.CreateParameter("", , , , v))
        Next
        Cmd.Execute()
    End Sub

    ''' <summary>
    ''' Extra summary data of the invoice being edited, one row per VAT rate followed by the nature
    ''' code (ALIQUOTAIVA), with SPESEACCESSORIE and RIFERIMENTONORMATIVO. Emptied when an invoice opens.
    ''' </summary>
    Public ReadOnly Property DTriepilogo As DataTable
        Get
            If mDTriepilogo Is Nothing Then
                mDTriepilogo = New DataTable("DTriepilogo")
                mDTriepilogo.Columns.Add("ALIQUOTAIVA", GetType(String))
                mDTriepilogo.Columns.Add("SPESEACCESSORIE", GetType(String))
                mDTriepilogo.Columns.Add("RIFERIMENTONORMATIVO", GetType(String))
            End If
            Return mDTriepilogo
        End Get
    End Property

    ''' <summary>
    ''' Writes the FatturaPA file of invoice Ntestata in CartellaDtb\Filexml, named
    ''' IT&lt;IdCodice&gt;_&lt;progressive&gt;.xml. The send progressive is ProgressivoInvio when given,
    ''' else the one the invoice already has, else the next one of the company's counter
    ''' (PROGRESSIVOINVIO, keyed on the company's IdCodice); it is stamped on the invoice. 002 then
    ''' writes, archives (FILECREATI) and validates the file; Stampa previews it. FoglioStile puts the
    ''' stylesheet reference in the file; Silente keeps 002's notices quiet.
    ''' </summary>
    Public Sub CreaFileXML(ByVal Ntestata As Long, ByVal ProgressivoInvio As Long, ByVal Stampa As Boolean, ByVal FoglioStile As Boolean, ByVal Silente As Boolean)
        Try
            Dim cmd As New ADODB.Command With {.ActiveConnection = Base, .CommandText = "SELECT IDCODICE, NAZIONE, PARTITAIVA, CODICEFISCALE FROM AZIENDE WHERE CODICEAZ=?"}
            cmd.Parameters.Append(cmd.CreateParameter("CODICEAZ", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 6, CodAnaAzienda))
            Dim rs As New ADODB.Recordset
            rs.Open(cmd, Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If rs.EOF Then
                rs.Close()
                Exit Sub
            End If
            Dim IdCodice As String = rs.Fields("IDCODICE").Value & ""
            If Len(IdCodice) = 0 Then IdCodice = rs.Fields("PARTITAIVA").Value & ""
            If Len(IdCodice) = 0 Then IdCodice = rs.Fields("CODICEFISCALE").Value & ""
            Dim Nazione As String = rs.Fields("NAZIONE").Value & ""
            If Len(Nazione) = 0 Then Nazione = "IT"
            rs.Close()

            Dim Testata As New ADODB.Command With {.ActiveConnection = Base, .CommandText = "SELECT * FROM T_DATIGENERALI WHERE NTESTATA=? AND CODICEAZ=?"}
            Testata.Parameters.Append(Testata.CreateParameter("NTESTATA", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, Ntestata))
            Testata.Parameters.Append(Testata.CreateParameter("CODICEAZ", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 6, CodAnaAzienda))
            If ProgressivoInvio = 0 Then
                rs = New ADODB.Recordset
                rs.Open(Testata, Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                If Not rs.EOF AndAlso Not IsDBNull(rs.Fields("PROGRESSIVOINVIO").Value) Then ProgressivoInvio = CLng(rs.Fields("PROGRESSIVOINVIO").Value)
                rs.Close()
            End If
            If ProgressivoInvio = 0 Then
                cmd = New ADODB.Command With {.ActiveConnection = Base, .CommandText = "SELECT * FROM PROGRESSIVOINVIO WHERE CODICEFISCALE=?"}
                cmd.Parameters.Append(cmd.CreateParameter("CODICEFISCALE", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 28, IdCodice))
                rs = New ADODB.Recordset
                rs.Open(cmd, Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                If rs.EOF Then
                    rs.AddNew()
                    rs.Fields("CODICEFISCALE").Value = IdCodice
                    rs.Fields("NRPROGRESSIVOINVIO").Value = 0
                End If
                ProgressivoInvio = CLng(If(IsDBNull(rs.Fields("NRPROGRESSIVOINVIO").Value), 0, rs.Fields("NRPROGRESSIVOINVIO").Value)) + 1
                rs.Fields("NRPROGRESSIVOINVIO").Value = ProgressivoInvio
                rs.Update()
                rs.Close()
            End If
            ' 002 reads the invoice by its send progressive.
            For Each Tabella In {"T_DATIGENERALI", "T_CESSIONARIO"}
                Testata.CommandText = "SELECT * FROM " & Tabella & " WHERE NTESTATA=? AND CODICEAZ=?"
                rs = New ADODB.Recordset
                rs.Open(Testata, Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                If Not rs.EOF Then
                    rs.Fields("PROGRESSIVOINVIO").Value = ProgressivoInvio
                    rs.Update()
                End If
                rs.Close()
            Next

            Dim Cartella As String = CartellaDtb & "\Filexml"
            If Not IO.Directory.Exists(Cartella) Then IO.Directory.CreateDirectory(Cartella)
            Dim Alfa As String = Format(ProgressivoInvio, "00000")
            Dim NomeFile As String = Cartella & "\" & Nazione & IdCodice & "_" & Alfa & ".xml"
            Dim FileXml As New quaviRel.clsFIleFattureXml
            FileXml.ImpostaSilenteApi(Silente)
            FileXml.ApriFileXML(StrConnessione, CodAnaAzienda, CartellaDtb, PathAllegati, UtenteUI)
            If FileXml.CreaFile(Nazione & IdCodice, CStr(ProgressivoInvio), FoglioStile, NomeFile) Then
                Dim Creato As String = FileXml.CreaFileFattureXML(ProgressivoInvio, Alfa, Ntestata)
                If Stampa AndAlso Len(Creato) > 0 Then StampaXml(Creato)
            End If
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CreaFileXML", False)
        End Try
    End Sub

    ''' <summary>True when a process with this name (the program's name without .exe) is running.</summary>
    Public Function TrovaProcesso(ByVal NomeProcesso As String) As Boolean
        If Process.GetProcessesByName(NomeProcesso).Length > 0 Then Return True
        ' Under Mono a program runs as "mono <name>.exe": its command line names it.
        For Each p In Process.GetProcessesByName("mono-sgen").Concat(Process.GetProcessesByName("mono"))
            Try
                If IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").ToLower.Contains(LCase(NomeProcesso) & ".exe") Then Return True
            Catch ex As Exception
            End Try
        Next
        Return False
    End Function
End Module
