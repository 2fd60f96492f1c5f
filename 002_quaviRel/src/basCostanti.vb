' Holds the shared state and helpers used to prepare and check electronic invoice data. The shared
' state is the ADO connection Base, the current company code CodAnaAzienda, the data folder
' CartellaDtb and the SilenteAPI switch. The helpers turn dates and numbers into dot-decimal XML
' strings, read invoice XML through XmlSerializer into FatturaElettronicaType, record files in
' FILECREATI, delete one header's rows from the R_ and T_ tables, and decide whether a sent
' document may still be changed. The database helpers send SQL through Base filtered by
' CodAnaAzienda, so both must be set up first. Most failures are caught and passed to
' GestioneErroreNet instead of being thrown.
Imports System.IO
Imports Chilkat
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Public Module basCostanti
    Public UtenteUI As String
    Public docXMLFatture As New Xml.XmlDocument
    ''' <summary>
    ''' Shared ADO connection used by every recordset and Execute call in this module; it must be
    ''' open before any of them run.
    ''' </summary>
    Public Base As New ADODB.Connection
    Public CollTestateImportEmesse As New Collection
    Public SovraScriviTutti As Boolean = False
    Public DTFileImport As New DataTable
    Public NomeFileXml As String
    ''' <summary>
    ''' Preset answer for self-invoice documents in VerificaTipoAV: -1 means ask through
    ''' frmAutofattura each time, 0 maps to "V", 1 maps to "A".
    ''' </summary>
    Public DomandaAutofattura As Short = -1
    Public BaseConnStr As String
    ''' <summary>
    ''' Company key that filters nearly every query here; its value is concatenated into SQL text
    ''' unchanged.
    ''' </summary>
    Public CodAnaAzienda As String
    Public FoglioStile As Boolean
    Public ErroriValidazione As String
    ''' <summary>
    ''' Root folder under which DocumentoArchiviato looks for the "Email" and "Allegati\RicevuteSDI"
    ''' receipt subfolders.
    ''' </summary>
    Public CartellaDtb As String
    Public PathAlllegati As String
    ''' <summary>
    ''' When True, VerificaTipoAV answers "V" without showing a form and DocumentoArchiviato shows
    ''' no MsgBox; the return values are otherwise the same.
    ''' </summary>
    Public SilenteAPI As Boolean = False

    ''' <summary>
    ''' Inserts or updates the FILECREATI row keyed by CODICEAZ and PROGRESSIVOINVIO. A new row gets
    ''' the signed file name, the alphanumeric send name and MARCATO/MC set to False. An existing
    ''' row keeps those values, and only NOMEFILEXML is replaced. Errors are logged, not thrown.
    ''' </summary>
    Sub ArchiviaFile(NomeFile As String, ProgressivoInvio As Long, ProgressivoInvioAlfa As String, NomeFileFirmato As String)

        Try
            Dim PathCartellaImportate As String = CartellaDtb & "\" & "Filexml"
            Dim ChiavePK As String = Path.GetFileName(NomeFile)
            Dim RwN As New ADODB.Recordset

            RwN = New ADODB.Recordset
            ' Cursor type 1 (keyset) with lock type 3 (optimistic) gives an updatable recordset,
            ' which AddNew and Update below require.
            RwN.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & CodAnaAzienda & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & "", Base, 1, 3)

            If RwN.EOF Then
                RwN.AddNew()
                RwN("PROGRESSIVOINVIO").Value = ProgressivoInvio
                RwN("CODICEAZ").Value = CodAnaAzienda
                RwN("NOMEFILEFIRMATO").Value = NomeFileFirmato
                RwN("MARCATO").Value = False
                RwN("PINVIONOME").Value = ProgressivoInvioAlfa
                RwN("MC").Value = False
            End If
            ' Only the bare file name is stored, so the caller's folder path is dropped.
            RwN("NOMEFILEXML").Value = Path.GetFileName(NomeFile)
            ' Runs before Update so that, on non-Access servers, any boolean column left empty on
            ' a new row is saved as False. ControlloBitNulli may itself call Update.
            ControlloBitNulli(RwN)
            RwN.Update()

            RwN.Close()
            RwN = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ArchiviaFile", False)
        End Try

    End Sub


    ''' <summary>
    ''' Returns an ISO-style date string: yyyy-MM-dd, or with ConOra the same followed by a literal
    ''' "T" and HH:mm:ss. Empty input and strings that IsDate rejects both give "". Parsing follows
    ''' the current culture.
    ''' </summary>
    Function FormattaData(ByVal DataC As String, Optional ConOra As Boolean = False) As String
        Dim DataFormattata As String = ""
        If Len(DataC) > 0 Then
            If IsDate(DataC) Then
                If ConOra Then
                    ' The "T" separator is added by the first pattern, and the time part is
                    ' formatted separately and appended.
                    DataFormattata = Format(CDate(DataC), "yyyy-MM-ddT") & Format(CDate(DataC), "HH:mm:ss")
                Else
                    DataFormattata = Format(CDate(DataC), "yyyy-MM-dd")
                End If
            End If
        End If
        FormattaData = DataFormattata
    End Function

    ''' <summary>
    ''' Converts a culture-formatted number into dot-decimal text with no thousands grouping. The
    ''' replacements assume "." groups thousands and "," marks decimals. Example with ContaDec
    ''' False: "1234,5" becomes "1.234,50" after FormatNumber, "1234,50" after removing dots, then
    ''' "1234.50". Non-numeric or empty input returns "".
    ''' </summary>
    Function FormattaNr(ByVal NumeroC As String, Optional ContaDec As Boolean = False) As String
        Dim x As Short
        Dim NumeroFormattato As String = ""

        If Len(NumeroC) > 0 Then
            If Not IsNumeric(NumeroC) Then
            Else

                ' With ContaDec True, a value that already has a comma keeps its own number of
                ' decimals, so "1,2345" becomes "1.2345". Without a comma it is still padded to
                ' two decimals.
                If Not ContaDec Then
                    NumeroC = FormatNumber(NumeroC, 2)
                Else
                    x = InStr(1, NumeroC, ",")
                    If x = 0 Then
                        NumeroC = FormatNumber(NumeroC, 2)
                    End If
                End If

                NumeroC = Replace(NumeroC, ".", "")
                NumeroFormattato = Replace(NumeroC, ",", ".")
                x = InStr(1, NumeroFormattato, ".")
                ' Guarantees the result always carries a decimal point, even if the formatting
                ' above produced none.
                If x = 0 Then
                    NumeroFormattato = NumeroFormattato & ".00"
                End If

            End If
        End If

        FormattaNr = NumeroFormattato

    End Function

    ''' <summary>
    ''' Pads a comma-decimal quantity to at least two decimals. The pad happens only when a comma is
    ''' present and zero or one characters follow it. For example, "3,5" becomes Format(3.5,
    ''' "###0.00"), which is "3,50" in a comma culture. "3" and "3,125" are returned unchanged.
    ''' </summary>
    Function FormattaQTAMin2Dec(ByVal qta As String) As String
        Dim Qta2Dec As String = qta
        Dim NumCaratteriDec As Integer = 0

        If Len(qta) = 0 Then Return Qta2Dec
        NumCaratteriDec = InStr(1, qta, ",")
        If NumCaratteriDec <= 0 Then Return Qta2Dec

        ' Measures the trimmed text after the comma. Anything of two or more characters is left as
        ' is.
        Select Case Len(Trim(Mid(qta, NumCaratteriDec + 1, 255)))
            Case Is <= 1
                Qta2Dec = Format(CDbl(qta), "###0.00")
            Case Else 'Qta ha almeno 2 dec
                'lascia così
                Qta2Dec = qta
        End Select

        Return Qta2Dec
    End Function

    ''' <summary>
    ''' Returns the whole file as one Base64 string. If the file cannot be read, the error is logged
    ''' and "" is returned.
    ''' </summary>
    Function ConvertiInFormato2045(ByVal NomeFile As String) As String
        Dim Stringa2045 As String = ""

        Try
            Stringa2045 = Convert.ToBase64String(System.IO.File.ReadAllBytes(NomeFile))
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ConvertiInFormato2045", False)
        End Try

        ConvertiInFormato2045 = Stringa2045
    End Function

    ''' <summary>
    ''' Normalises a comma-decimal price to at least two decimals, keeping extra significant
    ''' decimals. Empty, non-numeric or zero input gives "0,00". Trace for "12,5000": the comma is
    ''' at position 3 and four decimals follow, so trailing zeros are stripped to "12,5". The check
    ''' at the end then finds one decimal and formats it as "12,50". Input such as "12,000" is
    ''' stripped to "12," and then gets "00" appended.
    ''' </summary>
    Function FormattaPrezzoTotale(ByVal Prezzototale As String) As String
        Dim NumeroFormattato As String
        Dim ContaZ As Short
        Dim vuoto As Boolean
        Dim x As Short

        NumeroFormattato = Prezzototale

        ' The three early exits jump to ESCI, so the Try block below only ever sees a numeric,
        ' non-zero value.
        If Len(Prezzototale) = 0 Then NumeroFormattato = "0,00" : GoTo ESCI
        If Not IsNumeric(Prezzototale) Then NumeroFormattato = "0,00" : GoTo ESCI
        If CDec(NumeroFormattato) = 0 Then NumeroFormattato = "0,00" : GoTo ESCI
        Try

            vuoto = False
            x = InStr(Prezzototale, ",")

            If x = 0 Then
                NumeroFormattato = FormatNumber(CDec(Prezzototale), 2)
            Else
                ' One decimal digit is padded with FormatNumber. Exactly two digits skip both
                ' branches and are returned as given.
                If Len(Trim(Mid(Prezzototale, x + 1, 8))) = 1 Then
                    NumeroFormattato = FormatNumber(CDec(Prezzototale), 2)
                Else
                    If Len(Trim(Mid(Prezzototale, x + 1, 8))) > 2 Then
                        ' Removes trailing "0" characters one at a time until the last character
                        ' is something else. A string made only of zeros after the comma ends on
                        ' the comma itself.
                        Do While vuoto = False
                            vuoto = True
                            If Mid(NumeroFormattato, Len(NumeroFormattato), 1) = "0" Then
                                NumeroFormattato = Mid(NumeroFormattato, 1, Len(NumeroFormattato) - 1)
                                vuoto = False
                            End If
                        Loop
                        If Mid(NumeroFormattato, Len(NumeroFormattato), 1) = "," Then
                            NumeroFormattato = NumeroFormattato & "00"
                        End If
                    End If
                End If
                ' x still points at the original comma because stripping only shortened the tail,
                ' so this catches results such as "12,5" that are left with one decimal.
                If Len(Trim(Mid(NumeroFormattato, x + 1, 8))) = 1 Then
                    NumeroFormattato = FormatNumber(CDec(NumeroFormattato), 2)
                End If
            End If

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "Prezzototale", True)
        End Try
ESCI:
        FormattaPrezzoTotale = NumeroFormattato
    End Function

    ''' <summary>
    ''' Returns the next header number by incrementing the single NTESTATA value in CONTATORETESTATA
    ''' and saving it before reading it back. If the table has no row, nothing is written and 1 is
    ''' returned.
    ''' </summary>
    Function NumeraTestata() As Long
        Dim CT As New ADODB.Recordset

        NumeraTestata = 1


        CT.Open("SELECT * FROM CONTATORETESTATA", Base, 1, 3)
        If Not CT.EOF Then
            CT.Fields("NTESTATA").Value = CT.Fields("NTESTATA").Value + 1
            CT.Update()

            NumeraTestata = CT.Fields("NTESTATA").Value
        End If

        CT.Close()
        CT = Nothing

    End Function

    ''' <summary>
    ''' True when the DataSet has a table with this name. The DataTableCollection string indexer
    ''' returns Nothing for a missing name, and any exception, for example from a Nothing DataSet,
    ''' also gives False.
    ''' </summary>
    Function VerificaTabellaImport(DS As DataSet, Nometabella As String) As Boolean
        Dim TBImport As DataTable
        Dim RIGACONTROLLO As DataRow

        VerificaTabellaImport = True

        Try
            TBImport = DS.Tables(Nometabella)
            If TBImport Is Nothing Then VerificaTabellaImport = False : Exit Function
        Catch ex As Exception
            VerificaTabellaImport = False
        End Try

    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns Object holding a Boolean. Reading the column
    ''' into a String fails for a missing column and for DBNull, and either failure gives False.
    ''' </summary>
    Function VerificaCampoImport(DR As DataRow, NomeCampo As String)
        Dim VALORECAMPO As String

        VerificaCampoImport = True

        Try
            VALORECAMPO = DR(NomeCampo)

        Catch ex As Exception
            VerificaCampoImport = False
        End Try
    End Function

    ''' <summary>
    ''' Prepares every field of the current row for saving. DBNull becomes "". Numeric text
    ''' containing "." gets "," instead, except in the field named CONTO. The row is then passed to
    ''' ControlloBitNulli. On Error Resume Next skips any field that rejects the assignment, such as
    ''' a typed column refusing "". This routine calls no Update of its own.
    ''' </summary>
    Sub CONTROLLOSTRINGENULLE(RS As ADODB.Recordset)
        On Error Resume Next
        Dim I As Integer

        For I = 0 To RS.Fields.Count - 1
            If IsDBNull(RS.Fields(I).Value) Then
                RS.Fields(I).Value = ""
            End If
            If Len(RS.Fields(I).Value) > 0 Then
                If IsNumeric(RS.Fields(I).Value) Then
                    If InStr(1, RS.Fields(I).Value, ".") > 0 Then
                        'SERVIREBBE PER IL VALORE DELLO SCONTO 
                        Select Case RS.Fields(I).Name
                            ' CONTO is the single field name excluded, so its numeric text keeps
                            ' its dot.
                            Case "CONTO"
                            Case Else
                                'metto la virgola al posto del punto xchè ho problemi con access
                                RS.Fields(I).Value = Replace(RS.Fields(I).Value, ".", ",")
                        End Select
                    End If
                End If
            End If
        Next

        ControlloBitNulli(RS)

    End Sub

    ''' <summary>
    ''' False when the column is missing or its value is Nothing or has zero length, so a blank
    ''' discount is treated the same as an absent one.
    ''' </summary>
    Function VerificaCampoImportSconti(DR As DataRow, NomeCampo As String) As Boolean
        Dim VALORECAMPO As Object

        VerificaCampoImportSconti = True

        Try
            VALORECAMPO = DR(NomeCampo)
            If VALORECAMPO Is Nothing Then VerificaCampoImportSconti = False : Exit Function
            If Len(VALORECAMPO) = 0 Then VerificaCampoImportSconti = False : Exit Function

        Catch ex As Exception
            VerificaCampoImportSconti = False
        End Try
    End Function

    ''' <summary>
    ''' Builds a SQL date literal according to the TipoServer registry setting under
    ''' "FatturaPAUI\Costanti". An empty or "ACCESS" setting gives #...# in the Formato pattern,
    ''' which defaults to MM/dd/yyyy. Any other setting gives a quoted yyyy/MM/dd string and ignores
    ''' Formato.
    ''' </summary>
    Function DQ(ByVal DataVB As Date, Optional ByVal Formato As String = "MM/dd/yyyy") As String

        Dim TS As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")

        Select Case TS
            Case "", "ACCESS"
                DQ = "#" & Format(DataVB, Formato) & "#"
            Case Else
                DQ = "'" & Format(DataVB, "yyyy/MM/dd") & "'"

        End Select

    End Function

    ''' <summary>
    ''' Removes every row of one header for the current company, working through fourteen R_ detail
    ''' tables and then four T_ header tables. Each statement goes through ConvSQL before Execute.
    ''' The statements run one after another with no transaction in this code, so an exception stops
    ''' the sequence after the earlier deletes have already run.
    ''' </summary>
    Sub EliminaFattura(NTdaEliminare As Long)

        Base.Execute(ConvSQL("DELETE * FROM R_altriDatiGestionali WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM R_ArticoliFornitore WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM R_Cassa_previdenziale WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM R_Contratti WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM R_Convenzioni WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM R_DatiBeniServizi WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM R_DATIRIEPILOGO WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM R_DDT WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM R_Fatturecollegate WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM R_LineaDDT WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM R_Ordini WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM R_Ricezioni WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM R_Sconti WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM R_ScontiMaggiorazione WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM T_Cessionario WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM T_DatiGenerali WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM T_DatiPagamento WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))
        Base.Execute(ConvSQL("DELETE * FROM T_TRASPORTO WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTdaEliminare & "", True))

    End Sub

    ''' <summary>
    ''' Picks an unused CodiceAZ in Aziende. The starting candidate is the current row count; while
    ''' that code exists, it tries count+1, count+2, and so on. Example: with three companies coded
    ''' "1", "2" and "3", the candidate "3" is taken and "4" is returned. Errors are logged and then
    ''' rethrown to the caller.
    ''' </summary>
    Function CreaCodiceAzienda() As String
        On Error GoTo ERROREACODICE

        Dim IndiceAz As String
        Dim CT As New ADODB.Recordset
        Dim CONTAAzi As Integer

        CONTAAzi = 1

        CT.Open("SELECT COUNT(*) FROM Aziende", Base, 1, 1)

        IndiceAz = CT.Fields(0).Value

        CT.Close()

Ciclo:
        CT.Open("SELECT * FROM Aziende WHERE CodiceAZ='" & IndiceAz & "'", Base, 1, 1)
        If CT.EOF Then
            CT.Close()
            GoTo ESCI
        Else
            CT.Close()
            ' The count is read again on each pass and added to a growing offset, so the
            ' candidates climb one by one from the row count.
            CT.Open("SELECT COUNT(*) FROM Aziende", Base, 1, 1)
            IndiceAz = CT.Fields(0).Value + CONTAAzi
            CONTAAzi = CONTAAzi + 1
            CT.Close()
            GoTo Ciclo
        End If


        Exit Function
' Unlike most helpers here, this error path re-raises the original exception after logging it.
ERROREACODICE:
        Dim ErrCorrente As Exception = Err.GetException()
        GestioneErroreNet(Err.Number, Err.Description, "CreaCodiceAzienda", False)
        Throw ErrCorrente

ESCI:
        CreaCodiceAzienda = IndiceAz
        CT = Nothing
    End Function

    ''' <summary>
    ''' Extracts the signed content of a CAdES .p7m file. The output goes into a folder under TEMP
    ''' named after the lower-cased file name with ".p7m" and ".xml" removed. Example: "A.xml.p7m"
    ''' is written to TEMP\a\a.xml. The function returns the extracted path when VerifyP7M succeeds.
    ''' If unlocking or verification fails, it logs LastErrorText and returns the original path.
    ''' </summary>
    Function estraiP7m(ByVal NomeFileP7M As String) As String
        Dim crypt As New Chilkat.Crypt2
        Dim cert As New Chilkat.Cert
        Dim success As Boolean = crypt.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
        Dim TMP As String = System.Environment.GetEnvironmentVariable("TEMP")
        Dim NOMEF As String
        Dim NOEstraiP7m As String = NomeFileP7M
        Dim NOMEFILEFIRMATO As String = Path.GetFileName(NomeFileP7M)
        Dim PathFileEstratto As String = ""

        NOMEF = TMP & "\" & Replace(Replace(LCase(NOMEFILEFIRMATO), ".p7m", ""), ".xml", "")
        If Not success Then
            GestioneErroreNet(0, crypt.LastErrorText, "estraiP7m", False)
        Else

            If Not Directory.Exists(NOMEF) Then
                Directory.CreateDirectory(NOMEF)
            End If

            crypt.CadesEnabled = True

            crypt.HashAlgorithm = "sha1"
            crypt.HashAlgorithm = "sha256"

            Dim xArgs As String = NOMEF & "\" & Replace(LCase(NOMEFILEFIRMATO), ".p7m", "")

            ' Deletes any earlier extraction at the same path first, so a failed verification
            ' cannot leave an older file looking like fresh output.
            If File.Exists(xArgs) Then
                Kill(xArgs)
            End If

            success = crypt.VerifyP7M(NomeFileP7M, xArgs)

            If success = False Then
                GestioneErroreNet(0, crypt.LastErrorText, "estraiP7m", False)
            Else
                NOEstraiP7m = xArgs
            End If
        End If

        Return NOEstraiP7m
    End Function

    ''' <summary>
    ''' Decides whether an invoice XML is a sale ("V") or a purchase ("A") for the current company.
    ''' For the listed document types the answer comes from SilenteAPI, DomandaAutofattura or the
    ''' frmAutofattura dialog. For other types the company row is matched first on the seller's VAT
    ''' number and then on the buyer's, with a later match overriding an earlier one. Only if both
    ''' fail does it try the fiscal codes the same way. No match or any exception returns "". Only
    ''' the first invoice body is read.
    ''' </summary>
    Function VerificaTipoAV(NomeFileXml As String) As String
        Dim Serializer As Xml.Serialization.XmlSerializer
        Dim SR As StreamReader
        Dim FTPA As FatturaElettronicaType
        Dim PartitaIVACedente As String
        Dim PartitaIvaCessionario As String
        Dim RwN As ADODB.Recordset

        Dim strRiferimento As String
        Dim DataDoc As String
        Dim NumeroDoc As String
        Dim TipoDoc As String

        Dim CodiceFiscaleCedente As String
        Dim CodiceFiscaleCessionario As String

        Try
            VerificaTipoAV = ""
            Serializer = New Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))

            RwN = New ADODB.Recordset

            SR = New StreamReader(NomeFileXml)
            FTPA = CType(Serializer.Deserialize(SR), FatturaElettronicaType)
            SR.Close()

            With FTPA.FatturaElettronicaHeader.CessionarioCommittente

                Dim FFEEBODY As FatturaElettronicaBodyType

                ' Each header field is read inside its own Try, so a missing DatiAnagrafici or
                ' IdFiscaleIVA node becomes "" instead of aborting the whole check.
                Try
                    PartitaIVACedente = FTPA.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.IdFiscaleIVA.IdCodice
                Catch ex As Exception
                    PartitaIVACedente = ""
                End Try

                Try
                    PartitaIvaCessionario = .DatiAnagrafici.IdFiscaleIVA.IdCodice
                Catch ex As Exception
                    PartitaIvaCessionario = ""
                End Try

                FFEEBODY = FTPA.FatturaElettronicaBody(0)
                DataDoc = FFEEBODY.DatiGenerali.DatiGeneraliDocumento.Data
                NumeroDoc = FFEEBODY.DatiGenerali.DatiGeneraliDocumento.Numero

                Select Case FFEEBODY.DatiGenerali.DatiGeneraliDocumento.TipoDocumento.ToString
                    ' This list includes TD21 and TD27, which the type lists in
                    ' VerificaPArtitaIVaperAutoFattura and VerificaAutoFatturaEnterprise do not
                    ' contain.
                    Case "TD16", "TD17", "TD18", "TD19", "TD20", "TD21", "TD22", "TD23", "TD27", "TD28", "TD29"

                        If Not SilenteAPI Then

                            If DomandaAutofattura = -1 Then

                                Dim myForm As New frmAutofattura
                                myForm.lblRif.Text = "Documento nr. " & NumeroDoc & " del " & DataDoc
                                myForm.ShowDialog()
                                ' Selezione 0 maps to "V" and 1 to "A". Any other value leaves the
                                ' result empty.
                                Select Case myForm.Selezione
                                    Case 0
                                        VerificaTipoAV = "V"
                                    Case 1
                                        VerificaTipoAV = "A"
                                End Select
                            Else
                                Select Case DomandaAutofattura
                                    Case 0
                                        VerificaTipoAV = "V"
                                    Case 1
                                        VerificaTipoAV = "A"
                                End Select
                            End If

                        Else
                            VerificaTipoAV = "V"
                        End If
                        ' Skips the company lookups entirely, so for these types the database
                        ' match is never consulted.
                        GoTo ESCI
                End Select

                RwN = New ADODB.Recordset
                RwN.Open("SELECT PARTITAIVA FROM AZIENDE WHERE CODICEAZ='" & CodAnaAzienda & "' AND PARTITAIVA='" & Replace(PartitaIVACedente, "'", "''") & "'", Base, 1, 1)
                If Not RwN.EOF Then VerificaTipoAV = "V"
                RwN.Close()
                RwN = Nothing

                RwN = New ADODB.Recordset
                RwN.Open("SELECT PARTITAIVA FROM AZIENDE WHERE CODICEAZ='" & CodAnaAzienda & "' AND PARTITAIVA='" & Replace(PartitaIvaCessionario, "'", "''") & "'", Base, 1, 1)
                ' Checked after the seller match, so when both parties are the current company the
                ' result is "A".
                If Not RwN.EOF Then VerificaTipoAV = "A"
                RwN.Close()
                RwN = Nothing

                If Len(VerificaTipoAV) = 0 Then
                    Try
                        CodiceFiscaleCedente = FTPA.FatturaElettronicaHeader.CedentePrestatore.DatiAnagrafici.CodiceFiscale
                    Catch ex As Exception
                        CodiceFiscaleCedente = ""
                    End Try

                    Try
                        CodiceFiscaleCessionario = .DatiAnagrafici.CodiceFiscale
                    Catch ex As Exception
                        CodiceFiscaleCessionario = ""
                    End Try

                    RwN = New ADODB.Recordset
                    RwN.Open("SELECT PARTITAIVA FROM AZIENDE WHERE CODICEAZ='" & CodAnaAzienda & "' AND CODICEFISCALE='" & Replace(CodiceFiscaleCedente, "'", "''") & "'", Base, 1, 1)
                    If Not RwN.EOF Then VerificaTipoAV = "V"
                    RwN.Close()
                    RwN = Nothing

                    RwN = New ADODB.Recordset
                    RwN.Open("SELECT PARTITAIVA FROM AZIENDE WHERE CODICEAZ='" & CodAnaAzienda & "' AND CODICEFISCALE='" & Replace(CodiceFiscaleCessionario, "'", "''") & "'", Base, 1, 1)
                    If Not RwN.EOF Then VerificaTipoAV = "A"
                    RwN.Close()
                    RwN = Nothing

                End If
            End With

ESCI:
        Catch ex As Exception
            If SR IsNot Nothing Then SR.Close()
            GestioneErroreNet(0, ex.Message, "VerificaTipoAV", False)
        End Try
    End Function

    ''' <summary>
    ''' Returns the buyer's VAT number when the first body's document type is in the list below, and
    ''' otherwise returns PartitaIvaAz unchanged. A read or deserialisation error also leaves
    ''' PartitaIvaAz. A listed type with no buyer VAT in the XML returns "".
    ''' </summary>
    Function VerificaPArtitaIVaperAutoFattura(NomeFileXml As String, PartitaIvaAz As String) As String
        Dim Serializer As Xml.Serialization.XmlSerializer
        Dim SR As StreamReader
        Dim FTPA As FatturaElettronicaType
        Dim PartitaIvaCessionario As String


        VerificaPArtitaIVaperAutoFattura = PartitaIvaAz

        Try
            Serializer = New Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))


            SR = New StreamReader(NomeFileXml)
            FTPA = CType(Serializer.Deserialize(SR), FatturaElettronicaType)
            SR.Close()


            With FTPA.FatturaElettronicaHeader.CessionarioCommittente

                Dim FFEEBODY As FatturaElettronicaBodyType

                Try
                    PartitaIvaCessionario = .DatiAnagrafici.IdFiscaleIVA.IdCodice
                Catch ex As Exception
                    PartitaIvaCessionario = ""
                End Try

                FFEEBODY = FTPA.FatturaElettronicaBody(0)

                Select Case FFEEBODY.DatiGenerali.DatiGeneraliDocumento.TipoDocumento.ToString
                    Case "TD16", "TD17", "TD18", "TD19", "TD20", "TD22", "TD23", "TD28", "TD29"
                        VerificaPArtitaIVaperAutoFattura = PartitaIvaCessionario
                        GoTo ESCI
                End Select

            End With

ESCI:
        Catch ex As Exception
            If SR IsNot Nothing Then SR.Close()
            GestioneErroreNet(0, ex.Message, "VerificaPArtitaIVaperAutoFattura", False)
        End Try

    End Function

    ''' <summary>
    ''' Validates a file by content. Text containing the FSM10 transmission-format tag is handed to
    ''' clsFatturaSemplificata.ValidaFile. Text with the TD20 document-type tag is accepted without
    ''' further checks. Anything else passes only if XmlSerializer can deserialise it into
    ''' FatturaElettronicaType. The file is read outside any Try, so a missing file raises to the
    ''' caller.
    ''' </summary>
    Function ValidaFile(ByVal NomeFileXml As String) As Boolean
        ValidaFile = True
        Dim Stri As Long
        Dim ContenutoFile As String = File.ReadAllText(NomeFileXml)

        Stri = InStr(1, ContenutoFile, "<FormatoTrasmissione>FSM10</FormatoTrasmissione>")
        If Stri > 0 Then
            Dim FafatturaSemplificata As New clsSemplificataFSM10.clsFatturaSemplificata


            ValidaFile = FafatturaSemplificata.ValidaFile(NomeFileXml)
            FafatturaSemplificata = Nothing
        Else
            Stri = InStr(1, ContenutoFile, "<TipoDocumento>TD20</TipoDocumento>")
            If Stri > 0 Then
                'comunicazione rimozione AV
            Else
                Dim Serializer As Xml.Serialization.XmlSerializer
                Dim SR As StreamReader
                Dim FTPA As FatturaElettronicaType

                Try
                    Serializer = New Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))

                    SR = New StreamReader(NomeFileXml)
                    ' Deserialisation is the only check here. The result object is not inspected
                    ' further, so any XML the serializer accepts counts as valid.
                    FTPA = CType(Serializer.Deserialize(SR), FatturaElettronicaType)
                    SR.Close()
                Catch ex As Exception
                    If SR IsNot Nothing Then SR.Close()
                    ValidaFile = False
                    Exit Function
                End Try
            End If
        End If

    End Function

    ''' <summary>
    ''' True only when the raw text contains the exact FSM10 element string. Read errors are logged
    ''' and give False.
    ''' </summary>
    Function FatturaSempificata(ByVal NomeFileXml As String) As Boolean
        FatturaSempificata = False
        Try
            Dim Stri As Long
            Dim ContenutoFile As String

            FatturaSempificata = False
            ContenutoFile = File.ReadAllText(NomeFileXml)

            Stri = InStr(1, ContenutoFile, "<FormatoTrasmissione>FSM10</FormatoTrasmissione>")
            If Stri > 0 Then
                FatturaSempificata = True
                Exit Function
            End If

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "FatturaSempificata", False)
        End Try
    End Function

    ''' <summary>
    ''' Only ever set to True in this module, by ControlloCaratteri. Clearing it is left to whoever
    ''' reads it.
    ''' </summary>
    Public MessaggioAvvCaratteri As Boolean
    ''' <summary>
    ''' Cleans text for XML. "&lt;", "&gt;", "&amp;", CR and LF are turned into spaces. Only
    ''' characters in the Latin Unicode blocks are kept, and the result is trimmed. With TogliNR,
    ''' digits 0-9 are also removed. The warning flag is set when the final length differs from the
    ''' input. Example: "A€B" loses the € sign, which lies outside those blocks, and gives "AB";
    ''' since 2 is not 3, the flag is set. Trimming or digit removal also sets it.
    ''' </summary>
    Function ControlloCaratteri(ByVal p_Str As String, Optional TogliNR As Boolean = False) As String
        Dim CaraContr As String
        Dim CaraResto As String
        Dim strInput As String
        Dim Pattern As String
        Dim Controllato As String
        Dim AppCont As String
        Dim i As Integer

        ControlloCaratteri = ""
        CaraContr = ""
        Controllato = p_Str
        'Verifico se la stringa da controllare è vuota, evito così l'overflow
        If Len(p_Str) = 0 Then Exit Function
        Controllato = Replace(Controllato, "<", " ")
        Controllato = Replace(Controllato, ">", " ")
        Controllato = Replace(Controllato, "&", " ")

        'a capo confonde il contollo caratteri
        Controllato = Replace(Controllato, vbCr, " ")
        Controllato = Replace(Controllato, vbLf, " ")

        strInput = Controllato
        Pattern = "[\p{IsBasicLatin}\p{IsLatin-1Supplement}\p{IsLatinExtended-A}\p{IsLatinExtended-B}\p{IsLatinExtendedAdditional}]"
        CaraContr = ""
        ' Each match is one allowed character, so concatenating the matches rebuilds the string
        ' with disallowed characters dropped and the order kept.
        For Each mach3 As Match In Regex.Matches(strInput, Pattern)
            CaraContr += mach3.Value
        Next

        CaraContr = Trim(CaraContr)


        If TogliNR = True Then
            For i = 0 To 9
                CaraContr = Replace(CaraContr, i.ToString, "")
            Next
        End If

        If Not Len(p_Str) = Len(CaraContr) Then MessaggioAvvCaratteri = True
        ControlloCaratteri = CaraContr

    End Function

    ''' <summary>
    ''' Generates a code of the given length from the 62 digits and letters. It repeats until no
    ''' FILECREATI row, joined to Aziende with this IDCODICE, already uses that code as PINVIONOME.
    ''' On an exception it returns the last candidate, or "12345" if no candidate was made yet.
    ''' </summary>
    Public Function GenerateRandomAlphaNumeric(length As Integer, ByVal IDCODICE As String) As String
        Dim STri As String = "12345"
        Dim Ciclo As Boolean
        Dim XX As ADODB.Recordset

        Try
            Ciclo = True
            XX = New ADODB.Recordset

            ' Define characters which can be used in random generated string
            Dim NumericCharacters As String = "0123456789"
            Dim CapitalLetterCharacters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            Dim SmallLetterCharacters As String = "abcdefghijklmnopqrstuvwxyz"
            Dim AlphanumericCharacters As String = Convert.ToString(NumericCharacters & CapitalLetterCharacters) & SmallLetterCharacters

            ' Create new instance of Random class
            Dim random As New Random()

            While Ciclo
                random = New Random()

                ' Initialise a Character array of specified length
                Dim CharacterArray As Char() = New Char(length - 1) {}

                ' Randomly fill character array with alphanumerics
                For i As Integer = 0 To length - 1
                    ' Convert.ToInt32 rounds 61 × NextDouble() to the nearest whole number, giving
                    ' an index from 0 to 61. The two end characters, "0" and "z", each cover only
                    ' half a rounding interval, so they come up about half as often as the rest.
                    CharacterArray(i) = AlphanumericCharacters(Convert.ToInt32((AlphanumericCharacters.Length - 1) * random.NextDouble()))
                Next

                Dim chiave As String = New [String](CharacterArray)
                STri = chiave
                XX = New ADODB.Recordset
                XX.Open("SELECT PINVIONOME From FILECREATI INNER Join Aziende On FILECREATI.CODICEAZ = Aziende.CODICEAZ WHERE Aziende.IDCODICE='" & Replace(IDCODICE, "'", "''") & "' AND PINVIONOME='" & chiave & "'", Base, 1, 1)
                If XX.EOF Then
                    Ciclo = False
                End If
                XX.Close()
                XX = Nothing
            End While
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "GenerateRandomAlphaNumeric", False)
        End Try
        Return STri

    End Function

    ''' <summary>
    ''' On any server type other than "ACCESS", fills every adBoolean field whose value has zero
    ''' length with False. If any field changed, it calls Update, which also saves other pending
    ''' edits on the row. Per-field errors are skipped through Resume Next.
    ''' </summary>
    Sub ControlloBitNulli(RS As ADODB.Recordset)
        Dim TipoConnessione As String

        TipoConnessione = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If TipoConnessione = "ACCESS" Then Exit Sub

        On Error GoTo CBITN
        Dim CNT As Integer
        Dim fatto As Boolean = False

        For CNT = 0 To RS.Fields.Count - 1
            If RS.Fields(CNT).Type = ADODB.DataTypeEnum.adBoolean Then
                If Len(RS.Fields(CNT).Value) = 0 Then
                    RS.Fields(CNT).Value = False
                    fatto = True
                End If
            End If
        Next

        If fatto Then
            RS.Update()
        End If

        Exit Sub
CBITN:
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns True when the document must no longer be changed, and shows a message unless
    ''' SilenteAPI is set. That happens when the FILECREATI row has a non-empty OggettoIDSaveDoc or
    ''' DOCFLY = -1, when a receipt file exists and ALTRERICEVUTE has no row, or when the document
    ''' was sent and no rejection file is found. Folder names use the number padded to ten digits,
    ''' so 42 becomes "0000000042". Exceptions are logged and the value reached so far is returned.
    ''' </summary>
    Function DocumentoArchiviato(ProgressivoInvio As Long) As Boolean
        DocumentoArchiviato = False
        Dim Ris As Boolean
        Try

            Dim PathCartellaAllegati As String = CartellaDtb & "\" & "Allegati"
            Dim QUADOAccettato As Boolean = False
            Dim PathCartellaAllegatiAccettate As String = PathCartellaAllegati & "\" & "RicevuteSDI" & "\" & Format(ProgressivoInvio, "0000000000")
            Dim RwAllegato As New ADODB.Recordset
            Dim FileEmail As String = ""
            Dim FileRicevuta As String
            Dim Ricevuta As Boolean = False
            Dim ModalitàRivezuone As String = "PEC"
            Dim ADAllegare As Boolean = False

            RwAllegato = New ADODB.Recordset
            RwAllegato.Open("SELECT * FROM FILECREATI WHERE PROGRESSIVOINVIO=" & ProgressivoInvio & " AND CODICEAZ='" & CodAnaAzienda & "' AND LEN(OggettoIDSaveDoc)>0", Base, 1, 1)
            If Not RwAllegato.EOF Then
                DocumentoArchiviato = True
            End If
            RwAllegato.Close()
            RwAllegato = Nothing

            RwAllegato = New ADODB.Recordset
            RwAllegato.Open("SELECT * FROM FILECREATI WHERE PROGRESSIVOINVIO=" & ProgressivoInvio & " AND CODICEAZ='" & CodAnaAzienda & "' AND DOCFLY=-1", Base, 1, 1)
            If Not RwAllegato.EOF Then
                DocumentoArchiviato = True
            End If
            RwAllegato.Close()
            RwAllegato = Nothing


            ' A document held in conservation exits here, before any receipt or rejection check.
            If DocumentoArchiviato Then
                If Not SilenteAPI Then
                    MsgBox("Non è possibile eseguire l'operazione perchè il documento è stato posto in conservazione sostitutiva", MsgBoxStyle.Information, "Controllo:")
                End If
                Exit Function
            End If

            RwAllegato = New ADODB.Recordset
            ' Any ALTRERICEVUTE row for this number turns off the receipt-file checks below.
            RwAllegato.Open("SELECT * FROM ALTRERICEVUTE WHERE CODICEAZ='" & CodAnaAzienda & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & "", Base, 1, 3)
            If Not RwAllegato.EOF Then
                Ricevuta = True
            End If
            RwAllegato.Close()
            RwAllegato = Nothing


            RwAllegato = New ADODB.Recordset
            RwAllegato.Open("SELECT * FROM FILECREATI WHERE PROGRESSIVOINVIO=" & ProgressivoInvio & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 1)
            If Not RwAllegato.EOF Then

                If Not IsDBNull(RwAllegato("IdentificativoSdI").Value) Then
                    ' The mode switches to "SDI" when an IdentificativoSdI is recorded; otherwise
                    ' the PEC folder layout is used.
                    If Len(RwAllegato("IdentificativoSdI").Value) > 0 Then ModalitàRivezuone = "SDI"
                End If

                Select Case ModalitàRivezuone

                    Case "PEC"

                        If Not IsDBNull(RwAllegato("NOMEFILEEMAIL").Value) Then
                            If Len(RwAllegato("NOMEFILEEMAIL").Value) > 0 Then
                                ADAllegare = True
                            End If
                        End If

                        ' In PEC mode the receipt file is checked only when a rejection file name
                        ' is recorded but that file is missing.
                        If Not IsDBNull(RwAllegato("NOMEFILESCARTO").Value) Then
                            If Len(RwAllegato("NOMEFILESCARTO").Value) > 0 Then
                                If Not IsDBNull(RwAllegato("NOMEFILESCARTO").Value) Then
                                    If Len(RwAllegato("NOMEFILESCARTO").Value) > 0 Then
                                        FileEmail = CartellaDtb & "\" & "Email" & "\" & Format(CLng(RwAllegato("PROGRESSIVOINVIO").Value), "0000000000") & "\" & RwAllegato("NOMEFILESCARTO").Value
                                        ' An existing rejection file means the send was refused.
                                        ' Jumping to CHIUDI skips every blocking check, so the
                                        ' result stays False.
                                        If File.Exists(FileEmail) Then
                                            QUADOAccettato = True
                                            GoTo CHIUDI
                                        End If
                                    End If
                                End If
                                If Ricevuta = False Then
                                    FileRicevuta = CartellaDtb & "\" & "Email" & "\" & Format(CLng(RwAllegato("PROGRESSIVOINVIO").Value), "0000000000") & "\" & RwAllegato("NOMEFILERICEVUTA").Value
                                    If File.Exists(FileRicevuta) Then
                                        DocumentoArchiviato = True
                                        RwAllegato.Close()
                                        RwAllegato = Nothing
                                        If Not SilenteAPI Then
                                            MsgBox("Non è possibile eseguire l'operazione perchè il documento è stato accettato correttamente dal sistema SDI", MsgBoxStyle.Information, "Controllo:")
                                        End If
                                        Exit Function
                                    End If
                                End If

                            End If
                        End If

                    Case "SDI"

                        If Not IsDBNull(RwAllegato("IdentificativoSdI").Value) Then
                            If Len(RwAllegato("IdentificativoSdI").Value) > 0 Then
                                ' Rows marked "Importato" were not sent by this program and do not
                                ' count as sent.
                                If RwAllegato("IdentificativoSdI").Value <> "Importato" Then
                                    ADAllegare = True
                                End If
                            End If
                        End If

                        If Not IsDBNull(RwAllegato("NOMEFILESCARTO").Value) Then
                            If Len(RwAllegato("NOMEFILESCARTO").Value) > 0 Then

                                FileEmail = PathCartellaAllegatiAccettate & "\" & RwAllegato("NOMEFILESCARTO").Value
                                If File.Exists(FileEmail) Then
                                    QUADOAccettato = True
                                    GoTo CHIUDI
                                End If


                            End If
                        End If

                        If Not IsDBNull(RwAllegato("NOMEFILERICEVUTA").Value) Then
                            If Len(RwAllegato("NOMEFILERICEVUTA").Value) > 0 Then
                                If Ricevuta = False Then
                                    FileRicevuta = PathCartellaAllegatiAccettate & "\" & RwAllegato("NOMEFILERICEVUTA").Value
                                    If File.Exists(FileRicevuta) Then
                                        DocumentoArchiviato = True
                                        RwAllegato.Close()
                                        RwAllegato = Nothing
                                        If Not SilenteAPI Then
                                            MsgBox("Non è possibile eseguire l'operazione perchè il documento è stato accettato correttamente dal sistema SDI", MsgBoxStyle.Information, "Controllo:")
                                        End If
                                        Exit Function
                                    End If
                                End If
                            End If
                        End If

                End Select
            End If


' Shared exit that closes the FILECREATI recordset. The early-exit paths above close it themselves
' before leaving.
CHIUDI:
            RwAllegato.Close()
            RwAllegato = Nothing

            ' A sent document with no rejection file is blocked even though no receipt was found.
            If ADAllegare Then
                If DocumentoArchiviato = False Then
                    If QUADOAccettato = False Then
                        If Not SilenteAPI Then
                            MsgBox("Non è possibile eseguire l'operazione perchè il documento è stato inviato al sistema SDI", MsgBoxStyle.Information, "Controllo:")
                        End If
                        DocumentoArchiviato = True
                    End If

                End If

            End If

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "DocumentoArchiviato", False)
        End Try

    End Function

    ''' <summary>
    ''' Starts from an SDI identifier, finds its PROGRESSIVOINVIO in FILECREATI, then reads TIPODOC
    ''' from T_DATIGENERALI. For a listed type with a non-null NTESTATAABACO, it returns a
    ''' Collection holding NTESTATAABACO at index 1 and ANNOABACO at index 2. An empty identifier,
    ''' an unknown or zero number, another type or any error returns an empty Collection.
    ''' </summary>
    Function VerificaAutoFatturaEnterprise(IDsdi As String) As Collection
        VerificaAutoFatturaEnterprise = New Collection
        Dim RTD As ADODB.Recordset
        Dim PROGRESSIVOINVIO As Long

        Try

            If Len(IDsdi) = 0 Then GoTo ESCI

            RTD = New ADODB.Recordset
            PROGRESSIVOINVIO = 0

            RTD.Open("SELECT * FROM FILECREATI WHERE IdentificativoSdI='" & Replace(IDsdi, "'", "''") & "' AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 1)
            If Not RTD.EOF Then PROGRESSIVOINVIO = RTD.Fields("PROGRESSIVOINVIO").Value
            RTD.Close()
            RTD = Nothing

            ' A progressive of zero means no FILECREATI row matched, so the second query is
            ' skipped.
            If PROGRESSIVOINVIO > 0 Then

                RTD = New ADODB.Recordset
                RTD.Open("SELECT * FROM T_DATIGENERALI WHERE PROGRESSIVOINVIO=" & PROGRESSIVOINVIO & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 1)
                If Not RTD.EOF Then
                    Select Case RTD.Fields("TIPODOC").Value
                        Case "TD16", "TD17", "TD18", "TD19", "TD20", "TD22", "TD23", "TD28", "TD29"
                            If Not IsDBNull(RTD.Fields("NTESTATAABACO").Value) Then

                                VerificaAutoFatturaEnterprise.Add(RTD.Fields("NTESTATAABACO").Value)
                                VerificaAutoFatturaEnterprise.Add(RTD.Fields("ANNOABACO").Value)
                            End If
                    End Select
                End If
                RTD.Close()
                RTD = Nothing

            End If

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaAutoFatturaEnterprise", False)
        End Try
ESCI:
    End Function

End Module
