' Checks that one invoice, stored in header tables (T_...) and row tables (R_...), is formally
' valid; every query filters on NTESTATA and nearly all also filter on the company code
' CodAnaAzienda. ControlloFormale drives the run. It sets the log name in NfileLOG and reads the
' document type from T_DatiGenerali. It then passes each record of every table to a checker, ANDs
' the results into a 22-slot flag array, and runs the cross-table total checks Controllo00419,
' Controllo00422 and Controllo00423. Each checker returns False on failure and appends a message
' through ScriviLogImport, labelled by CreaStringaFatt. ApriLog then opens the log if anything was
' written.
Option Explicit On

Imports ADODB
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports System.IO
Imports DevExpress.XtraEditors
Imports System.Text.RegularExpressions

Module basControlli
    ''' <summary>
    ''' Name of the log file inside CartellaDtb, shared by ApriLog and ScriviLogImport.
    ''' ControlloFormale sets it to a timestamp-based name unless UnicoFile asks to keep the current
    ''' one, so it has to be set before any checker writes.
    ''' </summary>
    Public NfileLOG As String

    ''' <summary>
    ''' Shows the outcome of a run. ScriviLogImport creates the file on its first write, so an
    ''' existing file means messages were logged under this name; the user is told and the file is
    ''' opened with ApriFile. Messaggio = -1 asks for a confirmation box when no log exists.
    ''' ControlloFormale passes a Boolean here, and True converts to -1 in Visual Basic.
    ''' </summary>
    Sub ApriLog(Optional Messaggio As ADODB.BookmarkEnum = 0)
        ' apre il file di log degli errori riscontrati durante l'import
        ' OUTPUT  : Nessuno
        ' RETURN  : Nessuno
        ' ----------------------------------------------------------------
        Try
            Dim NomeFilelog As String
            NomeFilelog = CartellaDtb & "\" & NfileLOG
            ' File existence, not a flag, decides the branch. A name kept from an earlier invoice
            ' through UnicoFile therefore also shows that invoice's messages.
            If System.IO.File.Exists(NomeFilelog) = True Then
                Call MsgBox("Attenzione, verrà visualizzato un file di log con l'elenco degli errori riscontrati durante l'import.", MsgBoxStyle.Information, "Controllo:")
                Call ApriFile(CartellaDtb & "\" & NfileLOG)
            Else
                ' With any other value, including the default 0, a clean run shows nothing.
                If Messaggio = -1 Then
                    Call MsgBox("Controllo superato", MsgBoxStyle.Information, "Controllo:")
                End If
            End If
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ApriLog", False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the log in append mode, which creates the file if it does not exist yet, writes one
    ''' line and closes it again. Each message is therefore on disk at once and no handle stays open
    ''' between calls. A failure goes to GestioneErroreNet and that message is lost, while the
    ''' calling checker carries on.
    ''' </summary>
    Public Sub ScriviLogImport(ByVal SS As String)
        ' Inserisce una riga di testo al file di log della fase di import per segnalare un anomalia

        ' INPUT   : SS = Riga di testo da scrivere sul log
        ' ----------------------------------------------------------------
        Dim NomeFilelog As String

        Try
            NomeFilelog = CartellaDtb & "\" & NfileLOG
            Dim LogFT As System.IO.StreamWriter
            LogFT = System.IO.File.AppendText(NomeFilelog)
            LogFT.WriteLine(SS)
            LogFT.Flush()
            LogFT.Close()
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ScriviLogImport", False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the label " Fattura Nr. &lt;NUMERO&gt; del &lt;DATA&gt;" that the checkers append to
    ''' their messages, so each log line names its invoice. It returns an empty string when
    ''' T_DATIGENERALI has no row for this NTESTATA and company, or when the query fails. Ntestata
    ''' goes into the SQL unquoted as a number, while the company code is quoted.
    ''' </summary>
    Public Function CreaStringaFatt(Ntestata As Long) As String
        Dim Rstemp As ADODB.Recordset
        CreaStringaFatt = ""
        Try
            Rstemp = New ADODB.RecordsetClass
            Rstemp.Open("SELECT * FROM T_DATIGENERALI WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not Rstemp.EOF Then
                CreaStringaFatt = " Fattura Nr. " & Rstemp.Fields("NUMERO").Value & " del " & Rstemp.Fields("DATA").Value
            End If
            Rstemp.Close()
            Rstemp = Nothing
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "CreaStringaFatt", False)
        End Try
    End Function

    ''' <summary>
    ''' Checks one T_CESSIONARIO record passed by ControlloFormale. Each failed rule logs its own
    ''' message and clears the result, but checking continues, so one call can log several problems.
    ''' semplificata skips the name and address block. TipoDoc is the header's document type and
    ''' selects the rules that compare this party with the company's own AZIENDE record. A few
    ''' messages leave the result unchanged: an invalid non-IT partita IVA and the 00476 case.
    ''' </summary>
    Public Function ControlloT_Cessionario(RS As ADODB.Recordset, semplificata As Boolean, TipoDoc As String) As Boolean
        Dim Rstemp As ADODB.Recordset
        Dim StringaFatt As String
        Dim FIniziale As String
        ControlloT_Cessionario = True

        Try
            Rstemp = New ADODB.RecordsetClass
            StringaFatt = CreaStringaFatt(RS.Fields("NTESTATA").Value)
            ' Only a null code or one shorter than 6 characters is rejected; any longer length
            ' passes this check.
            If IsDBNull(RS.Fields("CODICEDESTINATARIOPA").Value) Then
                Call ScriviLogImport("CESSIONARIO: Il codice ufficio amministrazione deve essere di 6 caratteri per fatture alla PA, 7 caratteri per fatture a privati " & StringaFatt)
                ControlloT_Cessionario = False
            ElseIf Len(RS.Fields("CODICEDESTINATARIOPA").Value) < 6 Then
                Call ScriviLogImport("CESSIONARIO: Il codice ufficio amministrazione deve essere di 6 caratteri per fatture alla PA, 7 caratteri per fatture a privati " & StringaFatt)
                ControlloT_Cessionario = False
            End If

            ' When the header row is missing, the label falls back to the company name so the
            ' messages below still identify the party. The code-length messages above were already
            ' written with the earlier, possibly empty, label.
            If Len(StringaFatt) = 0 Then StringaFatt = RS.Fields("RAGIONESOCIALE").Value

            ' Simplified documents (TD07, TD08, TD09, as decided by ControlloFormale) skip the
            ' whole name, address and nation block.
            If semplificata = False Then
                ' A missing company name is an error only when the surname field is present but
                ' empty; a null surname lets the record through. Example: RAGIONESOCIALE empty
                ' with cognome empty logs the message, while RAGIONESOCIALE empty with cognome
                ' null does not.
                If Len(RS.Fields("RAGIONESOCIALE").Value) = 0 Then
                    If IsDBNull(RS.Fields("cognome").Value) = False Then
                        If Len(RS.Fields("cognome").Value) = 0 Then
                            Call ScriviLogImport("CESSIONARIO: Ragione sociale non inserita " & StringaFatt)
                            ControlloT_Cessionario = False
                        End If
                    End If
                End If

                If Len(RS.Fields("INDIRIZZO").Value) = 0 Then
                    Call ScriviLogImport("CESSIONARIO: indirizzo non inserito " & StringaFatt)
                    ControlloT_Cessionario = False
                End If

                If Len(RS.Fields("COMUNE").Value) = 0 Then
                    Call ScriviLogImport("CESSIONARIO: comune non inserito " & StringaFatt)
                    ControlloT_Cessionario = False
                End If
                If Len(RS.Fields("CAP").Value) = 0 Then
                    Call ScriviLogImport("CESSIONARIO: CAP non inserito " & StringaFatt)
                    ControlloT_Cessionario = False
                End If
                ' ControlloNazione only checks that the code has at most three characters and is
                ' upper case. So IT and DE pass, while it or ITALIA fail.
                If ControlloNazione(RS.Fields("NAZIONE").Value) = False Then
                    Call ScriviLogImport("CESSIONARIO: nazione non riconosciuta, inserire la sigla della nazione, es. IT, DE, CH... " & StringaFatt)
                    ControlloT_Cessionario = False
                End If
            End If

            ' All document-type rules below sit inside this test. A null PARTITAIVA therefore
            ' skips them entirely, including the check that a fiscal code or VAT number is given.
            If IsDBNull(RS.Fields("PARTITAIVA").Value) = False Then
                ' Both codes empty is the only failing case; either one filled in is enough here.
                If Len(RS.Fields("CODICEFISCALE").Value) = 0 And Len(RS.Fields("PARTITAIVA").Value) = 0 Then
                    Call ScriviLogImport("CESSIONARIO: Indicare il codice fiscale o la partita IVA " & StringaFatt)
                    ControlloT_Cessionario = False
                End If
                ' For these types the party must differ from the company: its VAT number is
                ' compared with the PARTITAIVA stored in AZIENDE for CodAnaAzienda. If AZIENDE has
                ' no row for the company, nothing is compared.
                Select Case TipoDoc
                    Case "TD01", "TD02", "TD03", "TD06", "TD07", "TD16", "TD17", "TD18", "TD19", "TD20", "TD24", "TD25", "TD28", "TD29"
                        Rstemp = New ADODB.RecordsetClass()
                        Rstemp.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                        If Not Rstemp.EOF Then
                            If RS.Fields("PARTITAIVA").Value = Rstemp.Fields("PARTITAIVA").Value Then
                                Call ScriviLogImport("CESSIONARIO: Codice: 00471 in caso di TD01, TD02, TD03, TD06, TD07, TD16, TD17, TD18, TD19, TD20, TD24, TD25, TD28 il cedente/prestatore non può essere uguale al cessionario/committente " & StringaFatt)
                                ControlloT_Cessionario = False
                            End If
                        End If
                        Rstemp.Close()
                        Rstemp = Nothing
                End Select
                ' These types require a VAT number on the party. This list adds TD22 and TD23 to
                ' the one above and drops TD01, TD02, TD03, TD06, TD07, TD24 and TD25, so a type
                ' can fall under one list, both or neither.
                Select Case TipoDoc
                    Case "TD16", "TD17", "TD18", "TD19", "TD20", "TD22", "TD23", "TD28", "TD29"
                        If Len(RS.Fields("PARTITAIVA").Value) = 0 Then
                            Call ScriviLogImport("CESSIONARIO: Codice: 00475 in caso di TD16, TD17, TD18, TD19, TD20, TD22, TD23, TD28, TD29 è obbligatorio l'indicazione della partita iva " & StringaFatt)
                            ControlloT_Cessionario = False
                        End If
                End Select
                ' Third pass by type, on the party's nation. A Select Case runs only the first
                ' matching Case, and each type here appears in a single Case.
                Select Case TipoDoc
                    Case "TD17", "TD18", "TD19"
                        ' For TD17, TD18 and TD19, a foreign party is compared with the company's
                        ' nation in AZIENDE. When both are non-IT the 00476 message is written,
                        ' but the result is not changed by it.
                        If RS.Fields("NAZIONE").Value <> "IT" Then
                            Rstemp = New ADODB.RecordsetClass()
                            Rstemp.Open("Select * FROM AZIENDE WHERE CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                            If Not Rstemp.EOF Then
                                If Rstemp.Fields("NAZIONE").Value <> "IT" Then
                                    Call ScriviLogImport("CESSIONARIO: Codice: 00476 in caso di TD17, TD18, TD19, TD28 il cedente e il cessionario non possono avete tutti e due la nazione diversa da IT " & StringaFatt)
                                End If
                            End If
                            Rstemp.Close()
                            Rstemp = Nothing
                        End If
                        ' An IT party is itself an error for these three types, independently of
                        ' the company-nation test just above.
                        If RS.Fields("NAZIONE").Value = "IT" Then
                            Call ScriviLogImport("CESSIONARIO: Codice: 00473 i documenti TD17 TD18 TD19 TD28 non ammettono l'indicazione in fattura di un cedente italiano " & StringaFatt)
                            ControlloT_Cessionario = False
                        End If
                    Case "TD16", "TD20", "TD29"
                        ' TD16, TD20 and TD29 need an IT party; any other nation code fails.
                        If RS.Fields("NAZIONE").Value <> "IT" Then
                            Call ScriviLogImport("CESSIONARIO: i documenti TD16 TD20 ammettono solo l'indicazione in fattura di un cedente italiano " & StringaFatt)
                            ControlloT_Cessionario = False
                        End If

                    ' TD21 and TD27 require the opposite of the first block: the party's VAT
                    ' number must equal the company's own.
                    Case "TD21", "TD27"
                        Rstemp = New ADODB.RecordsetClass()
                        Rstemp.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                        If Not Rstemp.EOF Then
                            If RS.Fields("PARTITAIVA").Value <> Rstemp.Fields("PARTITAIVA").Value Then
                                Call ScriviLogImport("CESSIONARIO: Codice: 00472 in caso di TD21 TD27 il cedente/prestatore deve essere uguale al cessionario/committente " & StringaFatt)
                                ControlloT_Cessionario = False
                            End If
                        End If
                        Rstemp.Close()
                        Rstemp = Nothing

                    Case "TD28"
                        ' TD28 has its own Case, so it needs the party nation SM and is not
                        ' subject to the TD17-TD19 nation rules, even though their messages
                        ' mention it.
                        If RS.Fields("NAZIONE").Value <> "SM" Then
                            Call ScriviLogImport("CESSIONARIO: Codice: 00473 per il documento TD28 inserire nel cessionario la sigla stato SM " & StringaFatt)
                            ControlloT_Cessionario = False
                        End If
                End Select
            End If

            ' The fiscal code is checked with CheckCodFiscale only for IT parties; for other
            ' nations it is accepted as given.
            If RS.Fields("NAZIONE").Value = "IT" Then
                If Len(RS.Fields("CODICEFISCALE").Value) > 0 Then
                    If CheckCodFiscale(RS.Fields("CODICEFISCALE").Value) = False Then
                        Call ScriviLogImport("CESSIONARIO: Codice Fiscale errato " & StringaFatt & " " & RS.Fields("CODICEFISCALE").Value)
                        ControlloT_Cessionario = False
                    End If
                End If
            End If
            If IsDBNull(RS.Fields("PARTITAIVA").Value) = False Then
                If Len(RS.Fields("PARTITAIVA").Value) > 0 Then
                    ' An invalid VAT number is logged whatever the nation, but it fails the record
                    ' only when the nation is IT. For other nations the message acts as a warning.
                    If CheckPartitaIVA(RS.Fields("PARTITAIVA").Value, RS.Fields("NAZIONE").Value, False) = False Then
                        Call ScriviLogImport("CESSIONARIO: Partita IVA errata " & StringaFatt & " " & RS.Fields("PARTITAIVA").Value)
                        If RS.Fields("NAZIONE").Value = "IT" Then
                            ControlloT_Cessionario = False
                        End If
                    End If
                End If
            End If
            ' The ...SE fields describe the third-party intermediary or issuing subject. Its
            ' fiscal code is checked whatever its nation. Its VAT number is validated against
            ' NAZIONESE and follows the same IT-only failure rule as the party's own.
            If Len(RS.Fields("CODICEFISCALESE").Value) > 0 Then
                If CheckCodFiscale(RS.Fields("CODICEFISCALESE").Value) = False Then
                    Call ScriviLogImport("CESSIONARIO: Terzo intermediario soggetto emittente: Codice Fiscale errato " & StringaFatt)
                    ControlloT_Cessionario = False
                End If
            End If
            If Len(RS.Fields("PARTITAIVASE").Value) > 0 Then
                If CheckPartitaIVA(RS.Fields("PARTITAIVASE").Value, RS.Fields("NAZIONESE").Value, False) = False Then
                    Call ScriviLogImport("CESSIONARIO: Terzo intermediario soggetto emittente: Partita IVA errata " & StringaFatt)
                    If RS.Fields("NAZIONESE").Value = "IT" Then
                        ControlloT_Cessionario = False
                    End If
                End If
            End If

            ' An empty subject type is accepted; when a value is given it must be CC or TZ.
            Select Case RS.Fields("TIPOSOGG").Value
                Case "CC", "TZ", ""
                Case Else
                    Call ScriviLogImport("CESSIONARIO: tipo soggetto emittente non riconosciuto, previsto CC, TZ " & StringaFatt)
                    ControlloT_Cessionario = False
            End Select
            ' EORI codes are optional. When present they need at least 13 characters, and no upper
            ' limit is checked here.
            If Len(RS.Fields("CODEORI").Value) > 0 Then
                If Len(RS.Fields("CODEORI").Value) < 13 Then
                    Call ScriviLogImport("CESSIONARIO: Il codice EORI  deve avere minimo 13 caratteri " & StringaFatt)
                    ControlloT_Cessionario = False
                End If
            End If
            If Len(RS.Fields("CODEORISE").Value) > 0 Then
                If Len(RS.Fields("CODEORISE").Value) < 13 Then
                    Call ScriviLogImport("CESSIONARIO: terzo intermediario sogg.emittente: Il codice EORI  avere minimo 13 caratteri " & StringaFatt)
                    ControlloT_Cessionario = False
                End If
            End If

        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloT_Cessionario", False)
        End Try
    End Function

    ''' <summary>
    ''' Checks the T_DatiGenerali header row: document type, currency, date and number, withholding
    ''' data, SAL phase references, stamp duty, linked main invoice and vehicle data. Most failures
    ''' log and continue. The main-invoice and vehicle checks at the end leave at the first failure,
    ''' so later ones in that group are not reported in the same run.
    ''' </summary>
    Public Function ControlloT_DatiGenerali(RS As ADODB.Recordset) As Boolean
        Dim StringaFatt As String
        Dim numerofatt As Boolean
        Dim s As Short
        ControlloT_DatiGenerali = True

        Try
            StringaFatt = CreaStringaFatt(RS.Fields("NTESTATA").Value)
            ' The accepted document types are listed literally; any value outside the list,
            ' including empty, fails as unrecognised.
            Select Case RS.Fields("TIPODOC").Value
                Case "TD01", "TD02", "TD03", "TD04", "TD05", "TD06", "TD07", "TD08", "TD09", "TD16", "TD17", "TD18", "TD19", "TD20", "TD21", "TD22", "TD23", "TD24", "TD25", "TD26", "TD27", "TD28", "TD29"
                Case Else
                    Call ScriviLogImport("DATI GENERALI: tipo documento non riconosciuto, previsto:  TD01 TD02 TD03 TD04 TD05 TD06 TD07 TD08 TD09 TD16 TD17 TD18 TD19 TD20 TD21 TD22 TD23 TD24 TD25 TD26 TD27 TD28 TD29 " & StringaFatt)
                    ControlloT_DatiGenerali = False
            End Select

            ' ControlloDivise looks the code up in the DIVISE table, so an empty or unknown
            ' currency fails here.
            If ControlloDivise(RS.Fields("DIVISA").Value) = False Then
                Call ScriviLogImport("DATI GENERALI: divisa non riconosciuta. " & StringaFatt)
                ControlloT_DatiGenerali = False
            End If

            ' Or evaluates both sides; an empty value already fails on its length.
            If Len(RS.Fields("DATA").Value) = 0 Or IsDate(RS.Fields("DATA").Value) = False Then
                Call ScriviLogImport("DATI GENERALI: data documento non valida. " & StringaFatt)
                ControlloT_DatiGenerali = False
            End If
            ' An empty number fails here and again in the digit test below, so it produces two
            ' messages.
            If Len(RS.Fields("NUMERO").Value) = 0 Then
                Call ScriviLogImport("DATI GENERALI: numero documento non valida. " & StringaFatt)
                ControlloT_DatiGenerali = False
            End If

            ' The number must contain at least one digit. Each of 0 to 9 is searched as a
            ' substring, and the loop stops at the first hit. Example: A/12 matches at s = 1,
            ' while ABC finds none and logs 00425.
            numerofatt = False
            If Len(RS.Fields("NUMERO").Value) > 0 Then
                For s = 0 To 9
                    If CStr(RS.Fields("NUMERO").Value).Contains(s.ToString) Then
                        numerofatt = True
                        Exit For
                    End If
                Next
            End If
            If numerofatt = False Then
                Call ScriviLogImport("DATI GENERALI codice 00425: Il numero della fattura deve contenere almeno un carattere numerico. " & StringaFatt)
                ControlloT_DatiGenerali = False
            End If

            ' Empty means no withholding; any non-empty value must be one of the listed causali.
            Select Case RS.Fields("CAUSALEPAGAMENTO").Value
                Case "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "L1", "M", "M1", "M2", "N", "O", "O1", "P", "Q", "R", "S", "T", "U", "V", "V1", "V2", "W", "X", "Y", "Z", "ZO", ""
                Case Else
                    Call ScriviLogImport("DATI GENERALI: causale di pagamento non riconosciuto, previsto: A, B, C, D, E, F, G, H, I, J, K, L, L1, M, M1, M2, N, O, O1, P, Q, R, S, T, U, V, V1, V2, W, X, Y, Z, ZO " & StringaFatt)
                    ControlloT_DatiGenerali = False
            End Select

            ' A causale makes both the type and the rate of the withholding mandatory.
            If Len(RS.Fields("CAUSALEPAGAMENTO").Value) > 0 Then
                If Len(RS.Fields("TIPORITENUTA").Value) = 0 Then
                    Call ScriviLogImport("DATI GENERALI: indicare il tipo di ritenuta. " & StringaFatt)
                    ControlloT_DatiGenerali = False
                End If
                If Len(RS.Fields("ALIQUOTARITENUTA").Value) = 0 Then
                    Call ScriviLogImport("DATI GENERALI: indicare l'aliquota della ritenuta. " & StringaFatt)
                    ControlloT_DatiGenerali = False
                End If

            End If
            ' An unknown withholding type is logged, but the result is not changed.
            Select Case RS.Fields("TIPORITENUTA").Value
                Case "", "RT01", "RT02", "RT03", "RT04", "RT05", "RT06"
                Case Else
                    Call ScriviLogImport("DATI GENERALI: causale di pagamento non riconosciuto, previsto: RT01, RT02, RT03, RT04, RT05, RT06  " & StringaFatt)
            End Select
            ' The six SAL phase references are optional, but each one that is given must be
            ' numeric.
            If Len(RS.Fields("RIFERIMENTOFASE1").Value) > 0 Then
                If Not IsNumeric(RS.Fields("RIFERIMENTOFASE1").Value) Then
                    Call ScriviLogImport("DATI GENERALI: riferimento fase SAL: il valore 1 non è numerico. " & StringaFatt)
                    ControlloT_DatiGenerali = False
                End If
            End If
            If Len(RS.Fields("RIFERIMENTOFASE2").Value) > 0 Then
                If Not IsNumeric(RS.Fields("RIFERIMENTOFASE2").Value) Then
                    Call ScriviLogImport("DATI GENERALI: riferimento fase SAL: il valore 2 non è numerico. " & StringaFatt)
                    ControlloT_DatiGenerali = False
                End If
            End If
            If Len(RS.Fields("RIFERIMENTOFASE3").Value) > 0 Then
                If Not IsNumeric(RS.Fields("RIFERIMENTOFASE3").Value) Then
                    Call ScriviLogImport("DATI GENERALI: riferimento fase SAL: il valore 3 non è numerico. " & StringaFatt)
                    ControlloT_DatiGenerali = False
                End If
            End If
            If Len(RS.Fields("RIFERIMENTOFASE4").Value) > 0 Then
                If Not IsNumeric(RS.Fields("RIFERIMENTOFASE4").Value) Then
                    Call ScriviLogImport("DATI GENERALI: riferimento fase SAL: il valore 4 non è numerico. " & StringaFatt)
                    ControlloT_DatiGenerali = False
                End If
            End If
            If Len(RS.Fields("RIFERIMENTOFASE5").Value) > 0 Then
                If Not IsNumeric(RS.Fields("RIFERIMENTOFASE5").Value) Then
                    Call ScriviLogImport("DATI GENERALI: riferimento fase SAL: il valore 5 non è numerico. " & StringaFatt)
                    ControlloT_DatiGenerali = False
                End If
            End If
            If Len(RS.Fields("RIFERIMENTOFASE6").Value) > 0 Then
                If Not IsNumeric(RS.Fields("RIFERIMENTOFASE6").Value) Then
                    Call ScriviLogImport("DATI GENERALI: riferimento fase SAL: il valore 6 non è numerico. " & StringaFatt)
                    ControlloT_DatiGenerali = False
                End If
            End If
            ' A stamp amount without a stamp number fails; a stamp number without an amount is
            ' accepted.
            If Len(RS.Fields("IMPORTOBOLLO").Value) > 0 And Len(RS.Fields("NUMEROBOLLO").Value) = 0 Then
                Call ScriviLogImport("DATI GENERALI:Numero bollo: dato obbligatorio. " & StringaFatt)
                ControlloT_DatiGenerali = False
            End If
            ' The main invoice number and date must be given together. From here on each failure
            ' exits at once, so after a mismatch here the date validity and vehicle checks are
            ' skipped.
            If Len(RS.Fields("NUMEROFATTURAPRINCIPALE").Value) = 0 And Len(RS.Fields("DATAFATTURAPRINCIPALE").Value) > 0 Then
                Call ScriviLogImport("DATI GENERALI: Campo obbligatorio numero fattura principale. " & StringaFatt)
                ControlloT_DatiGenerali = False
                Exit Function
            End If
            If Len(RS.Fields("NUMEROFATTURAPRINCIPALE").Value) > 0 And Len(RS.Fields("DATAFATTURAPRINCIPALE").Value) = 0 Then
                Call ScriviLogImport("DATI GENERALI: Campo obbligatorio data fattura principale. " & StringaFatt)
                ControlloT_DatiGenerali = False
                Exit Function
            End If
            ' Reached only when both or neither main-invoice fields are set; with both set, the
            ' date must be parseable.
            If Len(RS.Fields("DATAFATTURAPRINCIPALE").Value) > 0 Then
                If IsDate(RS.Fields("DATAFATTURAPRINCIPALE").Value) = False Then
                    Call ScriviLogImport("DATI GENERALI: Campo obbligatorio data fattura principale non valida. " & StringaFatt)
                    ControlloT_DatiGenerali = False
                    Exit Function
                End If
            End If
            ' Vehicle date and total distance are likewise a required pair, and the date must be
            ' valid.
            If Len(RS.Fields("VEICOLODATA").Value) > 0 And Len(RS.Fields("VEICOLOTOTALEPERCORSO").Value) = 0 Then
                Call ScriviLogImport("DATI GENERALI: Campo obbligatorio Km persorsi. " & StringaFatt)
                ControlloT_DatiGenerali = False
                Exit Function
            End If
            If Len(RS.Fields("VEICOLOTOTALEPERCORSO").Value) > 0 And Len(RS.Fields("VEICOLODATA").Value) = 0 Then
                Call ScriviLogImport("DATI GENERALI: Campo obbligatorio data veicolo. " & StringaFatt)
                ControlloT_DatiGenerali = False
                Exit Function
            End If
            If Len(RS.Fields("VEICOLODATA").Value) > 0 Then
                If IsDate(RS.Fields("VEICOLODATA").Value) = False Then
                    Call ScriviLogImport("DATI GENERALI: Campo obbligatorio data veicolo non valida. " & StringaFatt)
                    ControlloT_DatiGenerali = False
                    Exit Function
                End If
            End If

        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloT_DatiGenerali", False)
        End Try
    End Function

    ''' <summary>
    ''' Accepts any code of up to three characters that is already upper case; it does not look the
    ''' code up anywhere. Examples: IT passes, it fails and ITAL fails. An empty string passes,
    ''' because its length is 0 and it equals its upper-case form.
    ''' </summary>
    Public Function ControlloNazione(NA As String) As Boolean
        ControlloNazione = True
        If Len(NA) > 3 Then
            ControlloNazione = False
        Else
            If Not NA = NA.ToUpper() Then
                ControlloNazione = False
            Else
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the code exists in the DIVISE table. An empty code returns False
    ''' before any query. Quotes in the code are doubled so it can sit inside the SQL literal. A
    ''' query failure is reported and leaves the result False.
    ''' </summary>
    Public Function ControlloDivise(Divisa As String) As Boolean
        Dim Rstemp As ADODB.Recordset
        ControlloDivise = False
        If Len(Divisa) = 0 Then Exit Function
        Try
            Rstemp = New ADODB.RecordsetClass
            Rstemp.Open("SELECT * FROM DIVISE WHERE DIVISA='" & Replace(Divisa, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not Rstemp.EOF Then
                ControlloDivise = True
            End If
            Rstemp.Close()
            Rstemp = Nothing
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloDivise", False)
        End Try

    End Function

    ''' <summary>
    ''' Checks one R_Cassa_previdenziale row: fund type, rate, amount, and the pairing of VAT rate
    ''' with natura. The label, including the row number nrigo, is built before the Try, so a
    ''' failure there is not handled here and reaches the handler in ControlloFormale.
    ''' </summary>
    Public Function ControlloR_Cassa_previdenziale(RS As ADODB.Recordset)
        Dim StringaFatt As String
        ControlloR_Cassa_previdenziale = True
        StringaFatt = CreaStringaFatt(RS.Fields("NTESTATA").Value) & " riga: " & RS.Fields("nrigo").Value
        Try
            ' Fund types must be TC01 to TC22; an empty value also fails.
            Select Case RS.Fields("TIPOCASSA").Value
                Case "TC01", "TC02", "TC03", "TC04", "TC05", "TC06", "TC07", "TC08", "TC09", "TC10", "TC11", "TC12", "TC13", "TC14", "TC15", "TC16", "TC17", "TC18", "TC19", "TC20", "TC21", "TC22"
                Case Else
                    Call ScriviLogImport("DATI CASSA PREVIDENZIALE: tipo non riconoscuito, previsto: TC01, TC02, TC03, TC04, TC05, TC06, TC07, TC08, TC09, TC10, TC11, TC12, TC13, TC14, TC15, TC16, TC17, TC18, TC19, TC20 , TC21, TC22. " & StringaFatt)
                    ControlloR_Cassa_previdenziale = False
            End Select
            If Len(RS.Fields("ALIQUOTA").Value) = 0 Or Not IsNumeric(RS.Fields("ALIQUOTA").Value) Then
                Call ScriviLogImport("DATI CASSA PREVIDENZIALE: aliquota non presente. " & StringaFatt)
                ControlloR_Cassa_previdenziale = False
            End If
            If Len(RS.Fields("IMPORTOCASSA").Value) = 0 Or Not IsNumeric(RS.Fields("IMPORTOCASSA").Value) Then
                Call ScriviLogImport("DATI CASSA PREVIDENZIALE: importo non presente. " & StringaFatt)
                ControlloR_Cassa_previdenziale = False
            End If
            ' Rate, amount and VAT rate must all be present and numeric.
            If Len(RS.Fields("ALIQUOTAIVA").Value) = 0 Or Not IsNumeric(RS.Fields("ALIQUOTAIVA").Value) Then
                Call ScriviLogImport("DATI CASSA PREVIDENZIALE: aliquota IVA non presente. " & StringaFatt)
                ControlloR_Cassa_previdenziale = False
            End If
            ' A nonzero VAT rate must not carry a natura. If the rate is present but not numeric,
            ' the cast throws into the handler below. The previous check has already set the
            ' result to False, so it stays False.
            If Len(RS.Fields("ALIQUOTAIVA").Value) > 0 Then
                If CType(RS.Fields("ALIQUOTAIVA").Value, Decimal) <> 0 Then
                    If Len(RS.Fields("NATURA").Value) > 0 Then
                        Call ScriviLogImport("DATI CASSA PREVIDENZIALE: Nel blocco DatiCassaPrevidenziale con AliquotaIVA diversa da zero, il campo Natura NON deve essere presente " & StringaFatt)
                        ControlloR_Cassa_previdenziale = False
                    End If
                End If
            End If
            ' An empty VAT rate needs a natura. The same row has already failed the VAT rate check
            ' above, so this can add a second message.
            If Len(RS.Fields("ALIQUOTAIVA").Value) = 0 Then
                If Len(RS.Fields("NATURA").Value) = 0 Then
                    Call ScriviLogImport("DATI CASSA PREVIDENZIALE: Nel blocco DatiCassaPrevidenziale con AliquotaIVA diversa da zero, il campo Natura  deve essere presente " & StringaFatt)
                    ControlloR_Cassa_previdenziale = False
                End If
            End If
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloR_Cassa_previdenziale", False)
        End Try
    End Function

    ''' <summary>
    ''' Shared checker for the order, contract, convention, receipt and linked-invoice tables;
    ''' TabellaO is the table name used as the message prefix. Each row needs an order number and,
    ''' when given, a valid date. Controllo418 is True only for R_Fatturecollegate and adds the
    ''' credit-note date check.
    ''' </summary>
    Public Function ControlloR_OCCRF(RS As ADODB.Recordset, TabellaO As String, Controllo418 As Boolean)
        Dim StringaFatt As String
        Dim RS2 As ADODB.Recordset
        ControlloR_OCCRF = True
        StringaFatt = CreaStringaFatt(RS.Fields("NTESTATA").Value) & " riga: " & RS.Fields("nrigo").Value
        RS2 = New ADODB.RecordsetClass()
        Try
            If Len(RS.Fields("NUMEROORDINE").Value) = 0 Then
                Call ScriviLogImport(TabellaO & ": Numero ordine non valido. " & StringaFatt)
                ControlloR_OCCRF = False
            End If
            ' The date is optional; only a non-empty value is parsed.
            If Len(RS.Fields("DATAORDINE").Value) > 0 Then
                If IsDate(RS.Fields("DATAORDINE").Value) = False Then
                    Call ScriviLogImport(TabellaO & ": data ordine non valida. " & StringaFatt)
                    ControlloR_OCCRF = False
                End If
            End If
            ' For a TD04 header, the document date must not be earlier than the linked invoice's
            ' date. The header row is read again from T_DATIGENERALI for this comparison.
            If Controllo418 = True Then
                If Len(RS.Fields("DATAORDINE").Value) > 0 Then
                    If IsDate(RS.Fields("DATAORDINE").Value) = True Then
                        RS2 = New ADODB.RecordsetClass()
                        RS2.Open("SELECT * FROM T_DATIGENERALI WHERE NTESTATA=" & RS.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                        If Not RS2.EOF Then
                            If RS2.Fields("TipoDoc").Value = "TD04" Then
                                ' FormatDateTime with format 2 yields the short date, so both
                                ' values are compared by day without time. Example: a header on
                                ' day 10 against a linked invoice on day 12 logs the error, while
                                ' the same day passes.
                                If CType(FormatDateTime(RS2.Fields("DATA").Value, 2), Date) < CType(FormatDateTime(RS.Fields("DATAORDINE").Value, 2), Date) Then
                                    Call ScriviLogImport(TabellaO & ": La data del documento Nota di credito non può essere antecedente alla data della fattura collegata. " & StringaFatt)
                                    ControlloR_OCCRF = False
                                End If
                            End If
                        End If
                        RS2.Close()
                        RS2 = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloR_OCCRF", False)
        End Try
    End Function

    ''' <summary>
    ''' Checks one R_DatiBeniServizi line. For simplified documents it returns True at once, so none
    ''' of the line rules apply to them. Otherwise it needs a line number, a description, numeric
    ''' unit and total prices and a numeric VAT rate. It also checks natura against the list, pairs
    ''' rate with natura and rejects a negative quantity.
    ''' </summary>
    Public Function ControlloR_DatiBeniServizi(RS As ADODB.Recordset, Semplificata As Boolean)
        Dim StringaFatt As String

        ControlloR_DatiBeniServizi = True
        If Semplificata = True Then Exit Function
        StringaFatt = CreaStringaFatt(RS.Fields("NTESTATA").Value) & " riga: " & RS.Fields("nrigo").Value
        Try
            If Len(RS.Fields("NUMEROLINEA").Value) = 0 Then
                Call ScriviLogImport("DATI BENI E SERVIZI: numero linea non presente. " & StringaFatt)
                ControlloR_DatiBeniServizi = False
            End If
            If Len(RS.Fields("DESCRIZIONE").Value) = 0 Then
                Call ScriviLogImport("DATI BENI E SERVIZI: descrizione non presente. " & StringaFatt)
                ControlloR_DatiBeniServizi = False
            End If
            If Len(RS.Fields("PREZZOUNITARIO").Value) = 0 Or Not IsNumeric(RS.Fields("PREZZOUNITARIO").Value) Then
                Call ScriviLogImport("DATI BENI E SERVIZI: prezzo unitario non presente. " & StringaFatt)
                ControlloR_DatiBeniServizi = False
            End If
            If Len(RS.Fields("PREZZOTOTALE").Value) = 0 Or Not IsNumeric(RS.Fields("PREZZOTOTALE").Value) Then
                Call ScriviLogImport("DATI BENI E SERVIZI: prezzo totale non presente. " & StringaFatt)
                ControlloR_DatiBeniServizi = False
            End If
            If Len(RS.Fields("ALIQUOTAIVA").Value) = 0 Or Not IsNumeric(RS.Fields("ALIQUOTAIVA").Value) Then
                Call ScriviLogImport("DATI BENI E SERVIZI: aliquota IVA non presente. " & StringaFatt)
                ControlloR_DatiBeniServizi = False
            End If
            ' The short codes N2, N3 and N6 are accepted only while the current date is before a
            ' fixed cutoff. After it they fail with the same message as an unknown code. The empty
            ' value means no natura and passes here; the rate pairing below decides whether one is
            ' required.
            Select Case RS.Fields("NATURA").Value
                Case "N2", "N3", "N6"
                    If CType(FormatDateTime(Now, 2), Date) < CType(FormatDateTime("01/01/2021", 2), Date) Then
                    Else
                        Call ScriviLogImport("DATI BENI E SERVIZI: natura non riconoscuita, previsto N1, N2.1, N2.2, N3.1, N3.2, N3.3, N3.4, N3.5, N3.6, N4, N5, N6.1, N6.2, N6.3, N6.4, N6.5, N6.6, N6.7, N6.8, N6.9, N7 " & StringaFatt)
                        ControlloR_DatiBeniServizi = False
                    End If
                Case "", "N1", "N2.1", "N2.2", "N3.1", "N3.2", "N3.3", "N3.4", "N3.5", "N3.6", "N4", "N5", "N6.1", "N6.2", "N6.3", "N6.4", "N6.5", "N6.6", "N6.7", "N6.8", "N6.9", "N7"
                Case Else
                    Call ScriviLogImport("DATI BENI E SERVIZI: natura non riconoscuita, previsto N1, N2.1, N2.2, N3.1, N3.2, N3.3, N3.4, N3.5, N3.6, N4, N5, N6.1, N6.2, N6.3, N6.4, N6.5, N6.6, N6.7, N6.8, N6.9, N7 " & StringaFatt)
                    ControlloR_DatiBeniServizi = False
            End Select
            ' Always True at this point, because simplified documents returned at the start.
            If Semplificata = False Then
                If Len(RS.Fields("ALIQUOTAIVA").Value) > 0 Then
                    ' A zero rate needs a natura. A non-numeric rate makes the cast throw into the
                    ' handler, and the result is already False from the rate check.
                    If CType(RS.Fields("ALIQUOTAIVA").Value, Decimal) = 0 Then
                        If Len(RS.Fields("NATURA").Value) = 0 Then
                            Call ScriviLogImport("DATI BENI E SERVIZI: Con aliquota IVA a 0 deve essere presente il campo natura. " & StringaFatt)
                            ControlloR_DatiBeniServizi = False
                        End If
                    End If
                End If
                If Len(RS.Fields("ALIQUOTAIVA").Value) > 0 Then
                    ' A nonzero rate with a natura is an error unless the header's document type
                    ' is TD16. The query looks for a header row of any other type for this
                    ' NTESTATA, and finding one triggers the message.
                    If CType(RS.Fields("ALIQUOTAIVA").Value, Decimal) <> 0 Then
                        If Len(RS.Fields("NATURA").Value) > 0 Then
                            Dim RSesiste As New ADODB.Recordset
                            RSesiste = New ADODB.RecordsetClass()
                            RSesiste.Open("SELECT TIPODOC FROM T_DATIGENERALI WHERE TIPODOC<>'TD16' AND NTESTATA=" & RS.Fields("NTESTATA").Value & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                            If Not RSesiste.EOF Then
                                Call ScriviLogImport("DATI BENI E SERVIZI: Con aliquota IVA diversa da 0 NON deve essere presente il campo natura. " & StringaFatt)
                                ControlloR_DatiBeniServizi = False
                            End If
                            RSesiste.Close()
                            RSesiste = Nothing
                        End If
                    End If
                End If
            End If
            ' Quantity is optional; only a numeric negative value fails, and zero is accepted.
            If IsDBNull(RS.Fields("QTA").Value) = False Then
                If Len(RS.Fields("QTA").Value) > 0 Then
                    If IsNumeric(RS.Fields("QTA").Value) Then
                        If CType(RS.Fields("QTA").Value, Decimal) < 0 Then
                            Call ScriviLogImport("DATI BENI E SERVIZI: Quantità negativa non ammessa " & StringaFatt)
                            ControlloR_DatiBeniServizi = False
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloR_DatiBeniServizi", False)
        End Try
    End Function

    ''' <summary>
    ''' Checks one R_DATIRIEPILOGO row. Rate, taxable amount and tax must be numeric; extra charges
    ''' and rounding must be numeric when given; natura must be valid. For non-simplified documents
    ''' it also checks the rate/natura pairing, the VAT chargeability code, and whether the tax
    ''' matches rate times taxable amount. ControlloFormale sums the taxable amounts of simplified
    ''' documents after each call.
    ''' </summary>
    Public Function ControlloR_DATIRIEPILOGO(RS As ADODB.Recordset, semplificata As Boolean)
        Dim imposta As Decimal = 0
        Dim RS2 As New ADODB.Recordset
        Dim arrot As Decimal = 0
        Dim StringaFatt As String

        ControlloR_DATIRIEPILOGO = True
        StringaFatt = CreaStringaFatt(RS.Fields("NTESTATA").Value) & " riga: " & RS.Fields("nrigo").Value

        Try
            If Len(RS.Fields("ALIQUOTAIVA").Value) = 0 Or Not IsNumeric(RS.Fields("ALIQUOTAIVA").Value) Then
                Call ScriviLogImport("DATI RIEPILOGO: aliquota IVA non presente. " & StringaFatt)
                ControlloR_DATIRIEPILOGO = False
            End If
            If Len(RS.Fields("IMPONIBILEIMPORTO").Value) = 0 Or Not IsNumeric(RS.Fields("IMPONIBILEIMPORTO").Value) Then
                Call ScriviLogImport("DATI RIEPILOGO: imponibile non presente. " & StringaFatt)
                ControlloR_DATIRIEPILOGO = False
            End If

            If Len(RS.Fields("IMPOSTA").Value) = 0 Or Not IsNumeric(RS.Fields("IMPOSTA").Value) Then
                Call ScriviLogImport("DATI RIEPILOGO: imposta non presente. " & StringaFatt)
                ControlloR_DATIRIEPILOGO = False
            End If

            If Len(RS.Fields("SPESEACCESSORIE").Value) > 0 Then
                If Not IsNumeric(RS.Fields("SPESEACCESSORIE").Value) Then
                    Call ScriviLogImport("DATI RIEPILOGO: spese accessorie: indicare un vaolre numerico. " & StringaFatt)
                    ControlloR_DATIRIEPILOGO = False
                End If
            End If
            If Len(RS.Fields("ARROTONDAMENTO").Value) > 0 Then
                If Not IsNumeric(RS.Fields("ARROTONDAMENTO").Value) Then
                    Call ScriviLogImport("DATI RIEPILOGO: arrotondamento: indicare un vaolre numerico. " & StringaFatt)
                    ControlloR_DATIRIEPILOGO = False
                End If
            End If
            ' Same natura list and cutoff rule as ControlloR_DatiBeniServizi.
            Select Case RS.Fields("NATURA").Value
                Case "N2", "N3", "N6"
                    If CType(FormatDateTime(Now, 2), Date) < CType(FormatDateTime("01/01/2021", 2), Date) Then
                    Else
                        Call ScriviLogImport("DATI BENI E SERVIZI: natura non riconoscuita, previsto N1, N2.1, N2.2, N3.1, N3.2, N3.3, N3.4, N3.5, N3.6, N4, N5, N6.1, N6.2, N6.3, N6.4, N6.5, N6.6, N6.7, N6.8, N6.9, N7 " & StringaFatt)
                        ControlloR_DATIRIEPILOGO = False
                    End If
                Case "", "N1", "N2.1", "N2.2", "N3.1", "N3.2", "N3.3", "N3.4", "N3.5", "N3.6", "N4", "N5", "N6.1", "N6.2", "N6.3", "N6.4", "N6.5", "N6.6", "N6.7", "N6.8", "N6.9", "N7"
                Case Else
                    Call ScriviLogImport("DATI BENI E SERVIZI: natura non riconoscuita, previsto N1, N2.1, N2.2, N3.1, N3.2, N3.3, N3.4, N3.5, N3.6, N4, N5, N6.1, N6.2, N6.3, N6.4, N6.5, N6.6, N6.7, N6.8, N6.9, N7 " & StringaFatt)
                    ControlloR_DATIRIEPILOGO = False
            End Select
            ' Simplified documents skip the pairing, chargeability and tax-amount checks.
            If semplificata = False Then
                If Len(RS.Fields("ALIQUOTAIVA").Value) > 0 Then
                    If IsNumeric(RS.Fields("ALIQUOTAIVA").Value) Then
                        If CType(RS.Fields("ALIQUOTAIVA").Value, Decimal) = 0 Then
                            If Len(RS.Fields("NATURA").Value) = 0 Then
                                Call ScriviLogImport("DATI RIEPILOGO: Con aliquota IVA a 0 deve essere presente il campo natura. " & StringaFatt)
                                ControlloR_DATIRIEPILOGO = False
                            End If
                        End If
                    End If
                End If
                If Len(RS.Fields("ALIQUOTAIVA").Value) > 0 Then
                    If IsNumeric(RS.Fields("ALIQUOTAIVA").Value) Then
                        If CType(RS.Fields("ALIQUOTAIVA").Value, Decimal) <> 0 Then
                            If Len(RS.Fields("NATURA").Value) > 0 Then
                                Dim RSesiste As New ADODB.Recordset
                                RSesiste = New ADODB.RecordsetClass()
                                ' As for the lines, a nonzero rate with a natura fails unless the
                                ' header type is TD16.
                                RSesiste.Open("SELECT TIPODOC FROM T_DATIGENERALI WHERE TIPODOC<>'TD16' AND NTESTATA=" & RS.Fields("NTESTATA").Value & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                                If Not RSesiste.EOF Then
                                    Call ScriviLogImport("DATI RIEPILOGO: Con aliquota IVA maggiore di 0 NON deve essere presente il campo natura. " & StringaFatt)
                                    ControlloR_DATIRIEPILOGO = False
                                End If
                                RSesiste.Close()
                                RSesiste = Nothing
                            End If
                        End If
                    End If
                End If
                ' Chargeability may be empty, I, D or S. S combined with natura N6 writes the
                ' 00420 message but leaves the result unchanged. Only the short code N6 is
                ' compared, not N6.1 to N6.9, and any other chargeability code fails.
                Select Case RS.Fields("ESIGIBILITAIVA").Value
                    Case "", "I", "D"
                    Case "S"
                        If RS.Fields("NATURA").Value = "N6" Then
                            Call ScriviLogImport("DATI RIEPILOGO: Nel blocco DatiRiepilogo con EsigibilitaIVA uguale a S (scissione pagamenti), il campo Natura non può assumere valore N6 (inversione contabile). Codice 00420 " & StringaFatt)
                        End If
                    Case Else
                        Call ScriviLogImport("DATI RIEPILOGO: natura non riconosciuta, previsto I, D, S" & StringaFatt)
                        ControlloR_DATIRIEPILOGO = False
                End Select
                If Len(RS.Fields("ALIQUOTAIVA").Value) > 0 Then
                    If IsNumeric(RS.Fields("ALIQUOTAIVA").Value) Then
                        If Len(RS.Fields("IMPONIBILEIMPORTO").Value) > 0 Then
                            If IsNumeric(RS.Fields("IMPONIBILEIMPORTO").Value) Then

                                ' Expected tax is rate times taxable amount divided by 100. Both
                                ' it and the stored tax are rounded to two decimals, and the
                                ' absolute difference may be 0 or exactly 0.01. Example: rate 22
                                ' and taxable 100.05 give 22.011, rounded to 22.01. A stored tax
                                ' of 22.02 passes with a difference of 0.01, while 22.03 fails
                                ' with 00421 at 0.02.
                                imposta = CType(RS.Fields("ALIQUOTAIVA").Value, Decimal) * CType(RS.Fields("IMPONIBILEIMPORTO").Value, Decimal) / 100
                                ' If IMPOSTA is empty or not numeric, this cast throws into the
                                ' handler; the row has already failed the tax check above.
                                arrot = CType(FormatNumber(CType(FormatNumber(imposta, 2), Double) - CType(FormatNumber(CType(RS.Fields("IMPOSTA").Value, Decimal), 2), Double), 2), Decimal)

                                ' The sign is dropped so the tolerance applies whether the stored
                                ' tax is higher or lower.
                                If arrot < 0 Then arrot = arrot * -1
                                If arrot > 0 Then
                                    If arrot <> 0.01 Then
                                        ControlloR_DATIRIEPILOGO = False
                                        Call ScriviLogImport("DATI RIEPILOGO: Il valore del campo Imposta non risulta calcolato secondo le regole definite nelle specifiche tecniche. Codice 00421. " & StringaFatt)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloR_DATIRIEPILOGO", False)
        End Try

    End Function

    ''' <summary>
    ''' Checks one R_DDT row: the DDT number must be present, and the DDT date present and valid.
    ''' </summary>
    Public Function ControlloR_DDT(RS As ADODB.Recordset)
        Dim StringaFatt As String
        ControlloR_DDT = True
        StringaFatt = CreaStringaFatt(RS.Fields("NTESTATA").Value) & " riga: " & RS.Fields("nrigo").Value

        Try
            If Len(RS.Fields("NUMERODDT").Value) = 0 Then
                Call ScriviLogImport("DDT: numero DDT non presente. " & StringaFatt)
                ControlloR_DDT = False
            End If
            If Len(RS.Fields("DATADDT").Value) = 0 Or Not IsDate(RS.Fields("DATADDT").Value) Then
                Call ScriviLogImport("DDT: data DDT non presente. " & StringaFatt)
                ControlloR_DDT = False
            End If
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloR_DDT", False)
        End Try
    End Function

    ''' <summary>
    ''' Checks one R_LINEADDT row: the referenced line number must be present and numeric.
    ''' </summary>
    Public Function ControlloR_LINEADDT(RS As ADODB.Recordset)
        Dim StringaFatt As String
        ControlloR_LINEADDT = True
        StringaFatt = CreaStringaFatt(RS.Fields("NTESTATA").Value) & " riga: " & RS.Fields("nrigo").Value

        Try
            If Len(RS.Fields("RIFERIMENTONUMEROLINEADDT").Value) = 0 Or Not IsNumeric(RS.Fields("RIFERIMENTONUMEROLINEADDT").Value) Then
                Call ScriviLogImport("LINEA DDT: riferimento numero linEa non presente. " & StringaFatt)
                ControlloR_LINEADDT = False
            End If

        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloR_DDT", False)
        End Try
    End Function

    ''' <summary>
    ''' Checks one R_ArticoliFornitore row: both the code type and the code value must be present.
    ''' Here the label is built inside the Try, so a failure while building it is reported by this
    ''' routine.
    ''' </summary>
    Public Function ControlloR_ArticoliFornitore(RS As ADODB.Recordset)
        Dim StringaFatt As String
        ControlloR_ArticoliFornitore = True
        Try
            StringaFatt = CreaStringaFatt(RS.Fields("NTESTATA").Value) & " riga: " & RS.Fields("nrigo").Value
            If Len(RS.Fields("CODICETIPO").Value) = 0 Then
                Call ScriviLogImport("ARTICOLI FORNITORE: tipo articolo non presente. " & StringaFatt)
                ControlloR_ArticoliFornitore = False
            End If
            If Len(RS.Fields("CODICEVALORE").Value) = 0 Then
                Call ScriviLogImport("ARTICOLI FORNITORE: articolo non presente. " & StringaFatt)
                ControlloR_ArticoliFornitore = False
            End If
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloR_ArticoliFornitore", False)
        End Try
    End Function

    ''' <summary>
    ''' Checks one R_ScontiMaggiorazione row. The type must be SC or MG, and empty fails. Percentage
    ''' and amount are optional but must be numeric when given.
    ''' </summary>
    Public Function ControlloR_ScontiMaggiorazione(RS As ADODB.Recordset)
        Dim StringaFatt As String
        ControlloR_ScontiMaggiorazione = True
        Try
            StringaFatt = CreaStringaFatt(RS.Fields("NTESTATA").Value) & " riga: " & RS.Fields("nrigo").Value
            Select Case RS.Fields("TIPOSCONTO").Value
                Case "SC", "MG"
                Case Else
                    Call ScriviLogImport("SCONTI MAGGIORAZIONE: tipo sconto non riconoscuito, previsto SC, MG. " & StringaFatt)
                    ControlloR_ScontiMaggiorazione = False
            End Select
            If Len(RS.Fields("PERCENTUALESCONTO").Value) > 0 Then
                If Not IsNumeric(RS.Fields("PERCENTUALESCONTO").Value) Then
                    Call ScriviLogImport("SCONTI MAGGIORAZIONE: percentuale sconto non valida. " & StringaFatt)
                    ControlloR_ScontiMaggiorazione = False
                End If
            End If
            If Len(RS.Fields("IMPORTOSCONTO").Value) > 0 Then
                If Not IsNumeric(RS.Fields("IMPORTOSCONTO").Value) Then
                    Call ScriviLogImport("SCONTI MAGGIORAZIONE: importo sconto non valido. " & StringaFatt)
                    ControlloR_ScontiMaggiorazione = False
                End If
            End If
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloR_ArticoliFornitore", False)
        End Try
    End Function

    ''' <summary>
    ''' Checks one R_altriDatiGestionali row: the data type is mandatory, and the reference date, if
    ''' given, must be valid.
    ''' </summary>
    Public Function ControlloR_AltridatiGestionali(RS As ADODB.Recordset)
        Dim StringaFatt As String
        ControlloR_AltridatiGestionali = True
        Try
            StringaFatt = CreaStringaFatt(RS.Fields("NTESTATA").Value) & " riga: " & RS.Fields("nrigo").Value
            If Len(RS.Fields("TIPODATO").Value) = 0 Then
                Call ScriviLogImport("ALTRI DATI GESTIONALI: tipo non presente. " & StringaFatt)
                ControlloR_AltridatiGestionali = False
            End If
            If Len(RS.Fields("RIFERIMENTODATA").Value) > 0 Then
                If Not IsDate(RS.Fields("RIFERIMENTODATA").Value) Then
                    Call ScriviLogImport("ALTRI DATI GESTIONALI: riferimento data errata. " & StringaFatt)
                    ControlloR_AltridatiGestionali = False
                End If
            End If

        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloR_AltridatiGesionali", False)
        End Try
    End Function

    ''' <summary>
    ''' Same rules as ControlloR_ScontiMaggiorazione, applied to R_Sconti with the prefix SCONTI.
    ''' </summary>
    Public Function ControlloR_Sconti(RS As ADODB.Recordset)
        Dim StringaFatt As String
        ControlloR_Sconti = True
        Try
            StringaFatt = CreaStringaFatt(RS.Fields("NTESTATA").Value) & " riga: " & RS.Fields("nrigo").Value
            Select Case RS.Fields("TIPOSCONTO").Value
                Case "SC", "MG"
                Case Else
                    Call ScriviLogImport("SCONTI: tipo sconto non riconoscuito, previsto SC, MG. " & StringaFatt)
                    ControlloR_Sconti = False
            End Select
            If Len(RS.Fields("PERCENTUALESCONTO").Value) > 0 Then
                If Not IsNumeric(RS.Fields("PERCENTUALESCONTO").Value) Then
                    Call ScriviLogImport("SCONTI: percentuale sconto non valida. " & StringaFatt)
                    ControlloR_Sconti = False
                End If
            End If
            If Len(RS.Fields("IMPORTOSCONTO").Value) > 0 Then
                If Not IsNumeric(RS.Fields("IMPORTOSCONTO").Value) Then
                    Call ScriviLogImport("SCONTI: importo sconto non valido. " & StringaFatt)
                    ControlloR_Sconti = False
                End If
            End If

        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloR_Sconti", False)
        End Try
    End Function

    ''' <summary>
    ''' Checks one T_DatiPagamento row. campovuoto is advanced before each step, and the handler
    ''' appends it to the routine name, so an exception reports the phase it happened in. For
    ''' example, a failure while reading the IBAN fields is reported as Fase 7, and fine means every
    ''' step ran.
    ''' </summary>
    Public Function ControlloT_DatiPagamento(RS As ADODB.Recordset)
        Dim campovuoto As String = "1"
        ControlloT_DatiPagamento = True
        Dim StringaFatt As String
        ' The label is built outside the Try and reads nrigo, so a failure here is handled by the
        ' caller instead.
        StringaFatt = CreaStringaFatt(RS.Fields("NTESTATA").Value) & " riga: " & RS.Fields("nrigo").Value
        Try
            ' Conditions must be TP01, TP02 or TP03, and the method MP01 to MP23; empty values
            ' fail both.
            Select Case RS.Fields("CONDIZIONIPAGAMENTO").Value
                Case "TP01", "TP02", "TP03"
                Case Else
                    Call ScriviLogImport("DATI PAGAMENTO: condizioni di pagamento non riconosciute, previsto TP01, TP02, TP03. " & StringaFatt)
                    ControlloT_DatiPagamento = False
            End Select
            campovuoto = "2"
            Select Case RS.Fields("MODALITAPAGAMENTO").Value
                Case "MP01", "MP02", "MP03", "MP04", "MP05", "MP06", "MP07", "MP08", "MP09", "MP10", "MP11", "MP12", "MP13", "MP14", "MP15", "MP16", "MP17", "MP18", "MP19", "MP20", "MP21", "MP22", "MP23"
                Case Else
                    Call ScriviLogImport("DATI PAGAMENTO: modalità di pagamento non riconoscuito, previsto MP01, M0P2, MP03, MP04, MP05, MP06, MP07, MP08, MP09, MP10, MP11, MP12, MP13, MP14, MP15, MP16, MP17 , MP18, MP19, MP20, MP21, MP22, MP23 " & StringaFatt)
                    ControlloT_DatiPagamento = False
            End Select

            campovuoto = "3"
            ' Null and empty dates pass; only a non-empty value that IsDate rejects fails.
            If Not IsDBNull(RS.Fields("DATARIFPAGAMENTO").Value) Then
                If Len(RS.Fields("DATARIFPAGAMENTO").Value) > 0 Then
                    If IsDate(RS.Fields("DATARIFPAGAMENTO").Value) = False Then
                        Call ScriviLogImport("DATI PAGAMENTO: data riferimento pagamento non valida. " & StringaFatt)
                        ControlloT_DatiPagamento = False
                    End If
                End If
            End If
            campovuoto = "4"
            If Not IsDBNull(RS.Fields("DATASCADPAGAMENTO").Value) Then
                If Len(RS.Fields("DATASCADPAGAMENTO").Value) > 0 Then
                    If IsDate(RS.Fields("DATASCADPAGAMENTO").Value) = False Then
                        Call ScriviLogImport("DATI PAGAMENTO: data scadenza pagamento non valida. " & StringaFatt)
                        ControlloT_DatiPagamento = False
                    End If
                End If
            End If
            campovuoto = "5"
            ' The payment amount is mandatory and must be numeric.
            If Len(RS.Fields("IMPORTOPAG").Value) = 0 Or Not IsNumeric(RS.Fields("IMPORTOPAG").Value) Then
                Call ScriviLogImport("DATI PAGAMENTO: importo non trovato. " & StringaFatt)
                ControlloT_DatiPagamento = False
            End If

            campovuoto = "6"
            If Not IsDBNull(RS.Fields("CFQ").Value) Then
                If Len(RS.Fields("CFQ").Value) > 0 Then
                    ' The payee's fiscal code is optional here but, when given, must pass
                    ' CheckCodFiscale; method MP04 makes it mandatory further down.
                    If CheckCodFiscale(RS.Fields("CFQ").Value) = False Then
                        Call ScriviLogImport("DATI PAGAMENTO: Codice fiscale non valido. " & StringaFatt)
                        ControlloT_DatiPagamento = False
                    End If
                End If
            End If
            campovuoto = "7"
            If Not IsDBNull(RS.Fields("IBAN").Value) Then
                If Len(RS.Fields("IBAN").Value) > 0 Then
                    ' Bank codes are checked by length only: the IBAN must be exactly 27
                    ' characters, ABI and CAB exactly 5, and the BIC between 8 and 11. Example: an
                    ' 11-character BIC passes, while a 12-character one fails.
                    If Not Len(RS.Fields("IBAN").Value) = 27 Then
                        Call ScriviLogImport("DATI PAGAMENTO: il codice IBAN deve avere 27 caratteri. " & StringaFatt)
                        ControlloT_DatiPagamento = False
                    End If
                End If
            End If
            campovuoto = "8"
            If Not IsDBNull(RS.Fields("ABI").Value) Then
                If Len(RS.Fields("ABI").Value) > 0 Then
                    If Not Len(RS.Fields("ABI").Value) = 5 Then
                        Call ScriviLogImport("DATI PAGAMENTO: il codice ABI deve avere 5 caratteri. " & StringaFatt)
                        ControlloT_DatiPagamento = False
                    End If
                End If
            End If
            campovuoto = "9"
            If Not IsDBNull(RS.Fields("CAB").Value) Then
                If Len(RS.Fields("CAB").Value) > 0 Then
                    If Not Len(RS.Fields("CAB").Value) = 5 Then
                        Call ScriviLogImport("DATI PAGAMENTO: il codice CAB deve avere 5 caratteri. " & StringaFatt)
                        ControlloT_DatiPagamento = False
                    End If
                End If
            End If
            campovuoto = "10"
            If Not IsDBNull(RS.Fields("BIC").Value) Then
                If Len(RS.Fields("BIC").Value) > 0 Then
                    If Len(RS.Fields("BIC").Value) < 8 Or Len(RS.Fields("BIC").Value) > 11 Then
                        Call ScriviLogImport("DATI PAGAMENTO: il codice BIC ha una lunghezza da 8 a 11 caratteri. " & StringaFatt)
                        ControlloT_DatiPagamento = False
                    End If
                End If
            End If
            campovuoto = "11"
            ' Unlike the dates, the early-payment discount is mandatory, so an empty value fails.
            If Len(RS.Fields("SCONTOPAGAMENTOANTICIPATO").Value) = 0 Or Not IsNumeric(RS.Fields("SCONTOPAGAMENTOANTICIPATO").Value) Then
                Call ScriviLogImport("DATI PAGAMENTO: sconto pagamento anticipato non valido. " & StringaFatt)
                ControlloT_DatiPagamento = False
            End If
            campovuoto = "12"
            If Not IsDBNull(RS.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value) Then
                If Len(RS.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value) > 0 Then
                    If IsDate(RS.Fields("DATALIMITEPAGAMENTOANTICIPATO").Value) = False Then
                        Call ScriviLogImport("DATI PAGAMENTO: data limite pagamento non valida. " & StringaFatt)
                        ControlloT_DatiPagamento = False
                    End If
                End If
            End If
            campovuoto = "13"
            If Not IsDBNull(RS.Fields("DATADECORRENZAPENALE").Value) Then
                If Len(RS.Fields("DATADECORRENZAPENALE").Value) > 0 Then
                    If IsDate(RS.Fields("DATADECORRENZAPENALE").Value) = False Then
                        Call ScriviLogImport("DATI PAGAMENTO: data decorrenza penale non valida. " & StringaFatt)
                        ControlloT_DatiPagamento = False
                    End If
                End If
            End If
            campovuoto = "14"
            ' Method MP04 requires the surname, name and fiscal code of the person giving receipt,
            ' and a title of at least two characters.
            If Not IsDBNull(RS.Fields("MODALITAPAGAMENTO").Value) Then
                If RS.Fields("MODALITAPAGAMENTO").Value = "MP04" Then
                    If Len(RS.Fields("COGNOMEQ").Value) = 0 Then
                        Call ScriviLogImport("DATI PAGAMENTO: Cognome quietanzante obbligatorio. " & StringaFatt)
                        ControlloT_DatiPagamento = False
                    End If
                    If Len(RS.Fields("NOMEQ").Value) = 0 Then
                        Call ScriviLogImport("DATI PAGAMENTO: Nome quietanzante obbligatorio. " & StringaFatt)
                        ControlloT_DatiPagamento = False
                    End If
                    If Len(RS.Fields("CFQ").Value) = 0 Then
                        Call ScriviLogImport("DATI PAGAMENTO: codice fiscale quietanzante obbligatorio. " & StringaFatt)
                        ControlloT_DatiPagamento = False
                    End If
                    If Len(RS.Fields("TITOLOQ").Value) < 2 Then
                        Call ScriviLogImport("DATI PAGAMENTO: Titolo quietanzante obbligatorio (minimo 2 caratteri). " & StringaFatt)
                        ControlloT_DatiPagamento = False
                    End If
                End If
            End If
            campovuoto = "fine"
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloT_DatiPagamento Fase " & campovuoto, False)
        End Try
    End Function

    ''' <summary>
    ''' Checks the T_TRASPORTO row for the carrier. Its VAT number, fiscal code and EORI are
    ''' optional but validated when given. The nation is checked only alongside a VAT number. The
    ''' delivery term must be an accepted code or empty. A short EORI, an unknown term, or a nation
    ''' without a VAT number ends the check at once.
    ''' </summary>
    Public Function ControlloT_TRASPORTO(RS As ADODB.Recordset)
        Dim StringaFatt As String
        ControlloT_TRASPORTO = True
        Try
            StringaFatt = CreaStringaFatt(RS.Fields("NTESTATA").Value) & ""
            If Len(RS.Fields("PARTITAIVAVETTORE").Value) > 0 Then
                If CheckPartitaIVA(RS.Fields("PARTITAIVAVETTORE").Value, RS.Fields("NAZIONEVETTORE").Value, False) = False Then
                    Call ScriviLogImport("DATI TRASPORTO: partita IVA vettore errata. " & StringaFatt)
                    ControlloT_TRASPORTO = False
                End If
            End If
            If Len(RS.Fields("CODICEFISCALEVETTORE").Value) > 0 Then
                If CheckCodFiscale(RS.Fields("CODICEFISCALEVETTORE").Value) = False Then
                    Call ScriviLogImport("DATI TRASPORTO: codice fiscale vettore errata. " & StringaFatt)
                    ControlloT_TRASPORTO = False
                End If
            End If
            ' ControlloNazione is applied only when a VAT number is present; a nation given alone
            ' is handled at the end.
            If Len(RS.Fields("PARTITAIVAVETTORE").Value) > 0 Then
                If ControlloNazione(RS.Fields("NAZIONEVETTORE").Value) = False Then
                    Call ScriviLogImport("DATI TRASPORTO: nazione vettore non riconosciuta. " & StringaFatt)
                    ControlloT_TRASPORTO = False
                End If
            End If
            If Len(RS.Fields("CODEORIVETTORE").Value) > 0 Then
                If Len(RS.Fields("CODEORIVETTORE").Value) < 13 Then
                    Call ScriviLogImport("DATI TRASPORTO: Il codice EORI del vettore deve avere  minimo 13 caratteri. " & StringaFatt)
                    ControlloT_TRASPORTO = False
                    Exit Function
                End If
            End If
            ' Accepted delivery terms are the listed Incoterms codes; empty means none was given.
            Select Case RS.Fields("TIPORESA").Value
                Case "", "CFR", "CIF", "CIP", "CPT", "DAF", "DDP", "DDU", "DEQ", "DES", "EXW", "FAS", "FCA", "FOB", "DPU", "DAP"
                Case Else
                    Call ScriviLogImport("DATI TRASPORTO: tipo Resa non riuconosciuto (Codifica del termine di resa espresso secondo lo standard ICC-Camera di Commercio Internazionale (Incoterms)), previsto  CFR, CIF, CIP, CPT, DAF, DDP, DDU, DEQ, DES, EXW, FAS, FCA, FOB, DPU, DAP. " & StringaFatt)
                    ControlloT_TRASPORTO = False
                    Exit Function
            End Select
            ' An exception in this last test is caught and ignored, so the result keeps whatever
            ' the earlier steps set.
            Try
                If Len(RS.Fields("NAZIONEVETTORE").Value) > 0 Then
                    If Len(RS.Fields("PARTITAIVAVETTORE").Value) = 0 Then
                        ' A nation code without a carrier VAT number is rejected.
                        Call ScriviLogImport("DATI TRASPORTO: è stata inserita la sigla stato senza partita iva, rimuovere la sigla stato " & RS.Fields("NAZIONEVETTORE").Value & ". " & StringaFatt)
                        ControlloT_TRASPORTO = False
                        Exit Function
                    End If
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "ControlloT_TRASPORTO", False)
        End Try
    End Function

    ''' <summary>
    ''' Runs every check for one invoice and returns True only when all 22 slots of ControlliSuper
    ''' stay True. Slots: 0 party, 1 header, 2 pension fund, 3 to 7 the five reference tables, 8
    ''' supplier articles, 9 line discounts, 10 other data, 11 lines, 12 summary, 13 DDT lines, 14
    ''' DDT, 15 discounts, 16 payment, 17 transport, 18 missing lines, and 19 to 21 the 00419, 00422
    ''' and 00423 totals. ERRORI in T_DatiGenerali is reset to 0, then set to -1 when a slot is
    ''' False.
    ''' </summary>
    Public Function ControlloFormale(Ntestata As Long, UnicoFile As String, ApriFIleLog As String, MessaggioControllOSuperato As Boolean) As Boolean
        ' Per ogni tabella controlla che tutti i campi obbligatori siano compilati
        ' OUTPUT  : Errori di compilazione
        ' RETURN  : TRUE = controllo formalmente corretto
        '           FALSE = file data non formnalmente corretto
        ' ----------------------------------------------------------------
        ControlloFormale = True
        Dim RsDatiT As ADODB.Recordset
        Dim tabella As String = "INIZIO"
        Dim Controllo418 As Boolean = False
        ' The label is built once for the messages written by this routine; each checker builds
        ' its own.
        Dim StringaFatt As String = CreaStringaFatt(Ntestata)
        Dim semplificata As Boolean = False
        Dim TipoDoc As String
        Dim Controllo420 As Boolean
        Dim TotTestata As Decimal = 0
        Dim Controllo421 As Boolean
        Dim TabellaO As String
        Dim control As Boolean
        ' UnicoFile is a String compared with False, so it is converted to Boolean. When False, a
        ' new name is built from the current date and time with separators and spaces removed,
        ' giving one .txt log per run. Otherwise NfileLOG keeps its previous value, so several
        ' invoices write into the same log.
        If UnicoFile = False Then
            NfileLOG = Now.ToString
            NfileLOG = Replace(NfileLOG, "/", "")
            NfileLOG = Replace(NfileLOG, ".", "")
            NfileLOG = Replace(NfileLOG, ":", "")
            NfileLOG = Replace(NfileLOG, "\", "")
            NfileLOG = Replace(NfileLOG, " ", "")
            NfileLOG = NfileLOG & ".txt"
        End If

        Try
            Dim s As String
            ' Each slot starts True and is ANDed with the result of every record of its table, so
            ' one failing record keeps it False.
            Dim ControlliSuper(21) As Boolean
            Dim RSesiste As New ADODB.Recordset
            Dim RSesiste2 As New ADODB.Recordset
            Dim TipoDocTesta As String = ""
            Dim cntC As Integer = 0
            For cntC = 0 To 21
                ControlliSuper(cntC) = True
            Next
            'leggo il tipo documento in testata
            RsDatiT = New ADODB.RecordsetClass()
            ' The header is read first because its document type decides which rules the party,
            ' line and summary checks apply.
            RsDatiT.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not RsDatiT.EOF Then
                TipoDocTesta = RsDatiT.Fields("tipodoc").Value
                ' TD07, TD08 and TD09 are treated as simplified, which relaxes or skips several
                ' checks downstream. If the header row is missing, TipoDocTesta stays empty and no
                ' type-specific party rule matches.
                Select Case RsDatiT.Fields("tipodoc").Value
                    Case "TD07", "TD08", "TD09"
                        semplificata = True
                End Select
            End If
            RsDatiT.Close()
            RsDatiT = Nothing
            '---------------------------------------------------------------------------------------
            tabella = "T_CESSIONARIO"
            RsDatiT = New ADODB.RecordsetClass()
            ' tabella is updated before each table, so an exception reports the table being read.
            RsDatiT.Open("SELECT * FROM T_CESSIONARIO WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            Do While Not RsDatiT.EOF
                ' And, unlike AndAlso, evaluates both sides. Every record is therefore checked and
                ' its problems logged even after the slot has turned False.
                ControlliSuper(0) = ControlliSuper(0) And ControlloT_Cessionario(RsDatiT, semplificata, TipoDocTesta)

                RsDatiT.MoveNext()
            Loop
            RsDatiT.Close()
            RsDatiT = Nothing
            '---------------------------------------------------------------------------------------
            tabella = "T_DatiGenerali"
            RsDatiT = New ADODB.RecordsetClass()
            RsDatiT.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            Do While Not RsDatiT.EOF
                ControlliSuper(1) = ControlliSuper(1) And ControlloT_DatiGenerali(RsDatiT)
                RsDatiT.MoveNext()
            Loop
            RsDatiT.Close()
            RsDatiT = Nothing
            '---------------------------------------------------------------------------------------
            tabella = "R_Cassa_previdenziale"
            RsDatiT = New ADODB.RecordsetClass()
            RsDatiT.Open("SELECT * FROM R_Cassa_previdenziale WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not RsDatiT.EOF
                ControlliSuper(2) = ControlliSuper(2) And ControlloR_Cassa_previdenziale(RsDatiT)

                RsDatiT.MoveNext()
            Loop
            RsDatiT.Close()
            RsDatiT = Nothing
            '---------------------------------------------------------------------------------------
            s = ""
            ' The five reference tables share one checker. cntC selects the table and its flag
            ' slot cntC + 3, and only R_Fatturecollegate (cntC = 4) turns on the linked-invoice
            ' date check.
            For cntC = 0 To 4
                Controllo418 = False
                Select Case cntC
                    Case 0
                        s = "R_Ordini"
                    Case 1
                        s = "R_Contratti"
                    Case 2
                        s = "R_Convenzioni"
                    Case 3
                        s = "R_Ricezioni"
                    Case 4
                        s = "R_Fatturecollegate"
                        Controllo418 = True
                End Select
                tabella = s
                ' control is reset for each table. After the loop it only records whether
                ' R_Fatturecollegate had rows, and when it did, the no-lines check below is
                ' skipped.
                control = False
                RsDatiT = New ADODB.RecordsetClass()
                RsDatiT.Open("SELECT * FROM " & s & " WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                Do While Not RsDatiT.EOF
                    control = True
                    ControlliSuper(cntC + 3) = ControlliSuper(cntC + 3) And ControlloR_OCCRF(RsDatiT, s, Controllo418)

                    RsDatiT.MoveNext()
                Loop
                RsDatiT.Close()
                RsDatiT = Nothing
            Next
            '---------------------------------------------------------------------------------------
            tabella = "R_DatiBeniServizi"
            RsDatiT = New ADODB.RecordsetClass()
            RsDatiT.Open("SELECT * FROM R_DatiBeniServizi WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            ' A non-simplified invoice without lines fails slot 18, unless control is True.
            If semplificata = False Then
                If control = False Then
                    If RsDatiT.EOF Then
                        ControlliSuper(18) = False
                        Call ScriviLogImport("DATI BENI E SERVIZI: non è stato inserito nessun rigo " & CreaStringaFatt(Ntestata))
                    End If
                End If
            End If
            ' For each line, the supplier article, line discount and other-data tables are read
            ' again in full for the whole invoice, not just for this line. With three lines, each
            ' of their rows is checked, and any message logged, three times. The line itself is
            ' checked after these three tables.
            Do While Not RsDatiT.EOF
                tabella = "R_ArticoliFornitore"
                RSesiste = New ADODB.RecordsetClass()
                RSesiste.Open("SELECT * FROM R_ArticoliFornitore WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                Do While Not RSesiste.EOF
                    ControlliSuper(8) = ControlliSuper(8) And ControlloR_ArticoliFornitore(RSesiste)
                    RSesiste.MoveNext()
                Loop
                RSesiste.Close()
                RSesiste = Nothing
                '---------------------------------------------------------------------------------------------
                tabella = "R_ScontiMaggiorazione"
                RSesiste = New ADODB.RecordsetClass()
                RSesiste.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                Do While Not RSesiste.EOF
                    ControlliSuper(9) = ControlliSuper(9) And ControlloR_ScontiMaggiorazione(RSesiste)
                    RSesiste.MoveNext()
                Loop
                RSesiste.Close()
                RSesiste = Nothing
                '---------------------------------------------------------------------------------------
                tabella = "R_altriDatiGestionali"
                RSesiste = New ADODB.RecordsetClass()
                RSesiste.Open("SELECT * FROM R_altriDatiGestionali WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                Do While Not RSesiste.EOF
                    ControlliSuper(10) = ControlliSuper(10) And ControlloR_AltridatiGestionali(RSesiste)
                    RSesiste.MoveNext()
                Loop
                RSesiste.Close()
                RSesiste = Nothing
                '---------------------------------------------------------------------------------------
                ControlliSuper(11) = ControlliSuper(11) And ControlloR_DatiBeniServizi(RsDatiT, semplificata)
                RsDatiT.MoveNext()
            Loop
            RsDatiT.Close()
            RsDatiT = Nothing
            '---------------------------------------------------------------------------------------
            TotTestata = 0
            tabella = "R_DATIRIEPILOGO"
            RsDatiT = New ADODB.RecordsetClass()
            RsDatiT.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            ' For simplified documents, the numeric taxable amounts of all summary rows are added
            ' up for the 100 limit check below.
            Do While Not RsDatiT.EOF
                ControlliSuper(12) = ControlliSuper(12) And ControlloR_DATIRIEPILOGO(RsDatiT, semplificata)
                If semplificata = True Then
                    If IsDBNull(RsDatiT.Fields("IMPONIBILEIMPORTO").Value) = False Then
                        If Len(RsDatiT.Fields("IMPONIBILEIMPORTO").Value) > 0 Then
                            If IsNumeric(RsDatiT.Fields("IMPONIBILEIMPORTO").Value) Then
                                TotTestata = TotTestata + CType(RsDatiT.Fields("IMPONIBILEIMPORTO").Value, Decimal)
                            End If
                        End If
                    End If
                End If
                RsDatiT.MoveNext()
            Loop
            RsDatiT.Close()
            RsDatiT = Nothing
            Controllo420 = False
            If semplificata = True Then
                ' Example: two simplified summary rows of 60 and 50 total 110, which exceeds 100
                ' and fails slot 12 with 00460; a total of exactly 100 passes.
                If TotTestata > 100 Then Controllo420 = True
            End If

            If Controllo420 = True Then
                ControlliSuper(12) = False
                Call ScriviLogImport("DATI RIEPILOGO: errore 00460: per i documenti semplificati il totale documento non può eccedere 100 Euro (art. 21 bis del DPR 633/72). " & CreaStringaFatt(Ntestata))
            End If
            RsDatiT = New ADODB.RecordsetClass()
            ' A second pass over the lines checks each one against the summary rows.
            RsDatiT.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not RsDatiT.EOF
                ' A nonzero numeric rate is looked up by ALIQUOTAIVA; AndAlso keeps the cast from
                ' running on a non-numeric rate. Appending an empty string turns a null into empty
                ' text, and quotes are doubled for the SQL literal.
                If IsNumeric(RsDatiT.Fields("ALIQUOTAIVA").Value) AndAlso CType(RsDatiT.Fields("ALIQUOTAIVA").Value, Decimal) <> 0 Then
                    RSesiste2 = New ADODB.RecordsetClass()
                    RSesiste2.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "' AND ALIQUOTAIVA='" & Replace(RsDatiT.Fields("ALIQUOTAIVA").Value & "", "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If RSesiste2.EOF Then
                        ControlliSuper(12) = False
                        Call ScriviLogImport("DATI RIEPILOGO: errore 00440: Non c'è corrispondenza tra i valori indicati nell'elemento 2.2.1.14 <Natura> o 2.1.1.7.7 <Natura> e quelli dell'elemento 2.2.2.2 <Natura> " & CreaStringaFatt(Ntestata))
                        RSesiste2.Close()
                        RSesiste2 = Nothing
                        ' Exit Do leaves after the first mismatch, so this pass writes at most one
                        ' 00440 message.
                        Exit Do
                    Else
                        RSesiste2.Close()
                        RSesiste2 = Nothing
                    End If
                Else
                    ' A zero or non-numeric rate is matched by natura instead. With an empty
                    ' natura the line is not looked up at all.
                    If Len(RsDatiT.Fields("NATURA").Value) > 0 Then
                        RSesiste2 = New ADODB.RecordsetClass()
                        RSesiste2.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "' AND NATURA='" & Replace(RsDatiT.Fields("NATURA").Value & "", "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                        If RSesiste2.EOF Then
                            ControlliSuper(12) = False
                            Call ScriviLogImport("DATI RIEPILOGO: errore 00440: Non c'è corrispondenza tra i valori indicati nell'elemento 2.2.1.14 <Natura> o 2.1.1.7.7 <Natura> e quelli dell'elemento 2.2.2.2 <Natura> " & CreaStringaFatt(Ntestata))
                            RSesiste2.Close()
                            RSesiste2 = Nothing
                            Exit Do
                        Else
                            RSesiste2.Close()
                            RSesiste2 = Nothing
                        End If
                    End If
                End If
                RsDatiT.MoveNext()
            Loop
            RsDatiT.Close()
            RsDatiT = Nothing

            tabella = "R_DDT"
            RsDatiT = New ADODB.RecordsetClass()
            RsDatiT.Open("SELECT * FROM R_DDT WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            ' Every DDT row reruns the check of all R_LINEADDT rows of the invoice, so those rows
            ' are checked once per DDT. When R_DDT is empty, they are not checked at all.
            Do While Not RsDatiT.EOF
                tabella = "R_LINEADDT"
                RSesiste2 = New ADODB.RecordsetClass()
                RSesiste2.Open("SELECT * FROM R_LINEADDT WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                Do While Not RSesiste2.EOF
                    ControlliSuper(13) = ControlliSuper(13) And ControlloR_LINEADDT(RSesiste2)
                    RSesiste2.MoveNext()
                Loop
                RSesiste2.Close()
                RSesiste2 = Nothing
                ' The DDT row itself is checked after its line pass.
                ControlliSuper(14) = ControlliSuper(14) And ControlloR_DDT(RsDatiT)
                RsDatiT.MoveNext()
            Loop
            RsDatiT.Close()
            RsDatiT = Nothing
            '---------------------------------------------------------------------------------------
            tabella = "R_Sconti"
            RsDatiT = New ADODB.RecordsetClass()
            RsDatiT.Open("SELECT * FROM R_Sconti WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not RsDatiT.EOF
                ControlliSuper(15) = ControlliSuper(15) And ControlloR_Sconti(RsDatiT)
                RsDatiT.MoveNext()
            Loop
            RsDatiT.Close()
            RsDatiT = Nothing
            '---------------------------------------------------------------------------------------
            tabella = "T_DatiPagamento"
            RsDatiT = New ADODB.RecordsetClass()
            RsDatiT.Open("SELECT * FROM T_DatiPagamento WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not RsDatiT.EOF
                ControlliSuper(16) = ControlliSuper(16) And ControlloT_DatiPagamento(RsDatiT)
                RsDatiT.MoveNext()
            Loop
            RsDatiT.Close()
            RsDatiT = Nothing
            '---------------------------------------------------------------------------------------
            tabella = "T_TRASPORTO"
            RsDatiT = New ADODB.RecordsetClass()
            RsDatiT.Open("SELECT * FROM T_TRASPORTO WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not RsDatiT.EOF
                ControlliSuper(17) = ControlliSuper(17) And ControlloT_TRASPORTO(RsDatiT)
                RsDatiT.MoveNext()
            Loop
            RsDatiT.Close()
            RsDatiT = Nothing
            '---------------------------------------------------------------------------------------

            Base.Execute("UPDATE T_DatiGenerali SET ERRORI=0 WHERE NTESTATA=" & Ntestata)
            ' The header's ERRORI flag has just been reset to 0. The shared connection Base is
            ' then closed and reopened before the cross-table checks.
            Base.Close()
            Base.Open()

            ' Controllo00419 requires a summary row for every VAT rate used by lines or
            ' pension-fund rows; its one message is written here.
            ControlliSuper(19) = Controllo00419(Ntestata)
            If ControlliSuper(19) = False Then Call ScriviLogImport("Codice 00419: è presente nel documento un'aliquota IVA per la quale non esiste il relativo blocco dati riepologo. " & StringaFatt)

            ' The 00422 taxable-amount match is skipped for simplified documents, and slot 20 then
            ' stays True.
            If semplificata = False Then
                ControlliSuper(20) = Controllo00422(Ntestata)
                If ControlliSuper(20) = False Then Call ScriviLogImport("Codice 00422: Il valore del campo ImponibileImporto non risulta calcolato secondo le regole definite nelle specifiche tecniche. " & StringaFatt)

            End If


            ' Controllo00423 writes its own per-line messages, so no message is added here.
            ControlliSuper(21) = Controllo00423(Ntestata, StringaFatt)

            ' The first False slot sets the result and marks ERRORI = -1; the loop stops there
            ' because one update is enough.
            For cntC = 0 To 21
                If ControlliSuper(cntC) = False Then
                    ControlloFormale = False
                    Base.Execute("UPDATE T_DatiGenerali SET ERRORI=-1 WHERE NTESTATA=" & Ntestata)
                    Exit For
                End If
            Next
            ' ApriFIleLog is a String used as a Boolean condition. MessaggioControllOSuperato
            ' reaches ApriLog as -1 when True, which shows the passed message when no log exists.
            If ApriFIleLog Then Call ApriLog(MessaggioControllOSuperato)
        Catch ex As Exception
            ' Any exception makes the whole check fail and reports the table being read. ERRORI
            ' keeps whatever value was written last.
            ControlloFormale = False
            Call GestioneErroreNet(0, ex.Message, "ControlloFormale " & tabella, False)
        End Try
    End Function

    ''' <summary>
    ''' Recomputes each line's total with the line-editing form and compares it with the stored
    ''' PREZZOTOTALE. For each R_DATIBENISERVIZI row, a frmFTRigheDEV is created, loaded through
    ''' CaricaRigo, asked to CalcolaPrezzoTotale, read from txtPREZZOTOTALE, and then disposed. A
    ''' difference above 0.01 logs 00423 with the line number and fails the check, and the remaining
    ''' lines are still checked.
    ''' </summary>
    Public Function Controllo00423(NTestata As Long, stringaFatt As String) As Boolean
        Dim sommatot As Decimal
        Dim RsBenialt As ADODB.Recordset
        Dim Diff As Decimal
        Dim FrmRigoImm As frmFTRigheDEV
        Controllo00423 = True

        Try
            sommatot = 0
            RsBenialt = New ADODB.RecordsetClass()
            RsBenialt.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not RsBenialt.EOF
                FrmRigoImm = New frmFTRigheDEV
                FrmRigoImm.CaricaRigo(NTestata, RsBenialt.Fields("NRIGO").Value, False, False, False, "")
                ' The form is shrunk and hidden so the calculation runs without anything appearing
                ' to the user.
                FrmRigoImm.Width = 0
                FrmRigoImm.Height = 0
                FrmRigoImm.Visible = False
                FrmRigoImm.Hide()
                FrmRigoImm.CalcolaPrezzoTotale()
                ' sommatot takes the computed total only when the text is numeric; otherwise it
                ' keeps the previous line's value. The comparison below also requires numeric
                ' text, so that stale value is not used.
                If Len(FrmRigoImm.txtPREZZOTOTALE.Text) > 0 Then
                    If IsNumeric(FrmRigoImm.txtPREZZOTOTALE.Text) Then
                        sommatot = FrmRigoImm.txtPREZZOTOTALE.Text
                    End If
                End If
                If Len(RsBenialt.Fields("PREZZOTOTALE").Value) > 0 AndAlso IsNumeric(FrmRigoImm.txtPREZZOTOTALE.Text) Then
                    If IsNumeric(RsBenialt.Fields("PREZZOTOTALE").Value) Then
                        ' Both totals are rounded to two decimals, and the absolute difference may
                        ' be at most 0.01. Example: a computed 10.004 (10.00) passes against a
                        ' stored 10.01, but fails against a stored 10.02 with a difference of
                        ' 0.02.
                        Diff = FormatNumber(sommatot, 2) - FormatNumber(CType(RsBenialt.Fields("PREZZOTOTALE").Value, Decimal), 2)
                        If Math.Round(Diff, 2) < 0 Then Diff = Diff * -1
                        If Diff > 0 Then
                            If Math.Round(Diff, 2) > 0.01 Then
                                Call ScriviLogImport("Codice 00423 DETTAGLIO LINEE: Il valore del campo PrezzoTotale non risulta calcolato secondo le regole definite nelle specifiche tecniche. Linea " & RsBenialt.Fields("NUMEROLINEA").Value & " " & stringaFatt & "")
                                Controllo00423 = False
                            End If
                        End If
                    End If
                End If
                ' Errors while closing are swallowed, so one form problem does not stop the loop
                ' over the remaining lines.
                Try
                    FrmRigoImm.Close()
                    FrmRigoImm.Dispose()
                Catch ex As Exception

                End Try
                RsBenialt.MoveNext()
            Loop
            RsBenialt.Close()
            RsBenialt = Nothing

        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "Controllo00423 ", False)
        End Try
    End Function

    ''' <summary>
    ''' Returns False when any line or pension-fund row has a VAT rate with no R_DATIRIEPILOGO row
    ''' of the same rate for this invoice. Rates are matched as text literals and natura is not
    ''' considered; a null rate is searched as empty text. Every row is still queried after a miss,
    ''' and the caller writes a single message.
    ''' </summary>
    Public Function Controllo00419(NTestata As Long) As Boolean
        Dim RSBeniAlt As ADODB.Recordset
        Dim RSRiepilogo As ADODB.Recordset
        Controllo00419 = True

        Try
            RSBeniAlt = New ADODB.RecordsetClass()
            RSRiepilogo = New ADODB.RecordsetClass()
            RSBeniAlt.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not RSBeniAlt.EOF
                RSRiepilogo = New ADODB.RecordsetClass()
                RSRiepilogo.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "' AND ALIQUOTAIVA='" & Replace(RSBeniAlt.Fields("ALIQUOTAIVA").Value & "", "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                If RSRiepilogo.EOF Then

                    Controllo00419 = False
                End If
                RSRiepilogo.Close()
                RSRiepilogo = Nothing
                RSBeniAlt.MoveNext()
            Loop
            RSBeniAlt.Close()
            RSBeniAlt = Nothing

            RSBeniAlt = New ADODB.RecordsetClass()
            RSBeniAlt.Open("SELECT * FROM R_Cassa_previdenziale WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not RSBeniAlt.EOF
                RSRiepilogo = New ADODB.RecordsetClass()
                RSRiepilogo.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "' AND ALIQUOTAIVA='" & Replace(RSBeniAlt.Fields("ALIQUOTAIVA").Value & "", "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                If RSRiepilogo.EOF Then
                    Controllo00419 = False
                End If
                RSRiepilogo.Close()
                RSRiepilogo = Nothing
                RSBeniAlt.MoveNext()
            Loop
            RSBeniAlt.Close()
            RSBeniAlt = Nothing
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "Controllo00419", False)
        End Try


    End Function

    ''' <summary>
    ''' Checks that the summary's taxable amounts match the document's own totals per VAT rate and
    ''' natura. Two ListViews act as keyed tables. lstBeni collects line totals, pension-fund
    ''' amounts and nonzero roundings. lstRiep collects summary amounts when the server is not
    ''' Access. For each key present on both sides the absolute difference may be up to 1; keys
    ''' found on one side only are not compared.
    ''' </summary>
    Public Function Controllo00422(Ntestata As Long) As Boolean
        Dim lstBeni As New System.Windows.Forms.ListView
        Dim lstRiep As New System.Windows.Forms.ListView
        Dim objItm As System.Windows.Forms.ListViewItem
        Dim objItm2 As System.Windows.Forms.ListViewItem
        Dim Diff As Decimal = 0
        Controllo00422 = True
        Try
            lstBeni.Columns.Add("aliquota")
            lstBeni.Columns.Add("importo")
            lstRiep.Columns.Add("aliquota")
            lstRiep.Columns.Add("importo")
            Dim RS As New ADODB.Recordset
            RS = New ADODB.RecordsetClass()
            RS.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not RS.EOF
                If Not IsDBNull(RS.Fields("PREZZOTOTALE").Value) Then
                    If Len(RS.Fields("PREZZOTOTALE").Value) > 0 Then
                        If IsNumeric(RS.Fields("PREZZOTOTALE").Value) Then
                            ' Keys are rate and natura wrapped in § marks. FindItemWithText
                            ' matches by prefix, so the closing § makes a key find only the same
                            ' whole text. Without it, the key for rate 0 with natura N2 would also
                            ' find rate 0 with N2.1.
                            objItm = lstBeni.FindItemWithText("§" & RS.Fields("ALIQUOTAIVA").Value & " " & RS.Fields("NATURA").Value & "§")
                            If objItm Is Nothing Then
                                objItm = New ListViewItem
                                objItm.Text = "§" & RS.Fields("ALIQUOTAIVA").Value & " " & RS.Fields("NATURA").Value & "§"

                                objItm.SubItems.Add(RS.Fields("PREZZOTOTALE").Value)
                                lstBeni.Items.Add(objItm)
                            Else
                                ' The running sum is kept as text in subitem 1 and converted back
                                ' to Decimal on every addition.
                                objItm.SubItems.Item(1).Text = CType(objItm.SubItems.Item(1).Text, Decimal) + CType(RS.Fields("PREZZOTOTALE").Value, Decimal)
                            End If
                        End If
                    End If
                End If
                RS.MoveNext()
            Loop
            RS.Close()
            RS = Nothing
            RS = New ADODB.RecordsetClass()
            ' Pension-fund amounts are added into the same keys, so the summary amount for a rate
            ' must cover the lines plus the fund amounts.
            RS.Open("SELECT * FROM R_Cassa_previdenziale WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not RS.EOF
                If Not IsDBNull(RS.Fields("IMPORTOCASSA").Value) Then
                    If Len(RS.Fields("IMPORTOCASSA").Value) > 0 Then
                        If IsNumeric(RS.Fields("IMPORTOCASSA").Value) Then
                            objItm = lstBeni.FindItemWithText("§" & RS.Fields("ALIQUOTAIVA").Value & " " & RS.Fields("NATURA").Value & "§")
                            If objItm Is Nothing Then
                                objItm = New ListViewItem
                                objItm.Text = "§" & RS.Fields("ALIQUOTAIVA").Value & " " & RS.Fields("NATURA").Value & "§"

                                objItm.SubItems.Add(RS.Fields("IMPORTOCASSA").Value)
                                lstBeni.Items.Add(objItm)
                            Else
                                objItm.SubItems.Item(1).Text = CType(objItm.SubItems.Item(1).Text, Decimal) + CType(RS.Fields("IMPORTOCASSA").Value, Decimal)
                            End If
                        End If
                    End If
                End If
                RS.MoveNext()
            Loop
            RS.Close()
            RS = Nothing
            RS = New ADODB.RecordsetClass()
            RS.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not RS.EOF
                ' Only nonzero roundings are added. They go to the line side, so a summary row's
                ' rounding is expected to be included in its taxable amount.
                If Not IsDBNull(RS.Fields("ARROTONDAMENTO").Value) Then
                    If Len(RS.Fields("ARROTONDAMENTO").Value) > 0 Then
                        If IsNumeric(RS.Fields("ARROTONDAMENTO").Value) Then
                            If Not CType(RS.Fields("ARROTONDAMENTO").Value, Decimal) = 0 Then
                                objItm = lstBeni.FindItemWithText("§" & RS.Fields("ALIQUOTAIVA").Value & " " & RS.Fields("NATURA").Value & "§")
                                If objItm Is Nothing Then
                                    objItm = New ListViewItem
                                    objItm.Text = "§" & RS.Fields("ALIQUOTAIVA").Value & " " & RS.Fields("NATURA").Value & "§"
                                    objItm.SubItems.Add(RS.Fields("ARROTONDAMENTO").Value)
                                    lstBeni.Items.Add(objItm)
                                Else
                                    objItm.SubItems.Item(1).Text = CType(objItm.SubItems.Item(1).Text, Decimal) + CType(RS.Fields("ARROTONDAMENTO").Value, Decimal)
                                End If
                            End If
                        End If
                    End If
                End If
                RS.MoveNext()
            Loop
            RS.Close()
            RS = Nothing
            RS = New ADODB.RecordsetClass()
            Dim ConnessioneSQL As String
            ' GetSetting reads the server type from the application's registry settings,
            ' defaulting to ACCESS. With Access the query sums summary rows per rate and natura in
            ' the database.
            ConnessioneSQL = GetSetting("FatturaPAUI", "Costanti", "TipoServer", ("ACCESS"))
            If ConnessioneSQL = "ACCESS" Then
                RS.Open("SELECT SUM(IMPONIBILEIMPORTO) AS IMPORTO, ALIQUOTAIVA, NATURA  FROM R_DATIRIEPILOGO WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "' GROUP BY ALIQUOTAIVA, NATURA", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                Do While Not RS.EOF
                    objItm = lstBeni.FindItemWithText("§" & RS.Fields("ALIQUOTAIVA").Value & " " & RS.Fields("NATURA").Value & "§")
                    If Not objItm Is Nothing Then
                        ' Example: lines at rate 22 total 150.50. A summary sum of 151.20 differs
                        ' by 0.70 and passes, while 152.00 differs by 1.50 and fails.
                        Diff = CType(FormatNumber(CType(RS.Fields("IMPORTO").Value, Decimal) - CType(objItm.SubItems.Item(1).Text, Decimal), 2), Decimal)

                        If Diff < 0 Then Diff = Diff * -1
                        If Diff > 0 Then
                            If Diff > 1 Then Controllo00422 = False
                        End If
                    End If
                    RS.MoveNext()
                Loop
                RS.Close()
                RS = Nothing
            Else
                ' Every summary row is read on its own, and the amounts are summed per rate and
                ' natura into lstRiep below.
                RS.Open("SELECT IMPONIBILEIMPORTO AS IMPORTO, ALIQUOTAIVA, NATURA  FROM R_DATIRIEPILOGO WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                Do While Not RS.EOF

                    objItm = lstRiep.FindItemWithText("§" & RS.Fields("ALIQUOTAIVA").Value & " " & RS.Fields("NATURA").Value & "§")
                    If objItm Is Nothing Then
                        objItm = New ListViewItem
                        objItm.Text = "§" & RS.Fields("ALIQUOTAIVA").Value & " " & RS.Fields("NATURA").Value & "§"
                        objItm.SubItems.Add(RS.Fields("IMPORTO").Value)
                        lstRiep.Items.Add(objItm)
                    Else
                        objItm.SubItems(1).Text = CType(objItm.SubItems.Item(1).Text, Decimal) + CType(RS.Fields("IMPORTO").Value, Decimal)
                    End If
                    RS.MoveNext()
                Loop
                RS.Close()
                ' Each summary key is compared with the line key of the same text, using the same
                ' tolerance of 1 as the Access branch.
                For Each objItm2 In lstRiep.Items
                    objItm = lstBeni.FindItemWithText(objItm2.Text)
                    If Not objItm Is Nothing Then
                        Diff = CType(FormatNumber(CType(objItm2.SubItems.Item(1).Text, Decimal) - CType(objItm.SubItems.Item(1).Text, Decimal), 2), Decimal)
                        If Diff < 0 Then Diff = Diff * -1
                        If Diff > 0 Then
                            If Diff > 1 Then Controllo00422 = False
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Call GestioneErroreNet(0, ex.Message, "Controllo00422", False)
        End Try
    End Function

End Module
