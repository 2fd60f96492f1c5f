' Reads a company's master data from an external company database, checks that the fields an
' electronic invoice needs are present, and saves them into the local data through SalvaAzienda.
' The file also has helpers for a discount amount, the highest VAT rate on an item and the
' send-mode flags. Both Verifica routines follow the same path: open a source connection, read the
' company row, build a space-joined list of missing fields and optionally show it. They then read
' AZIENDE and PROGRESSIVOINVIO through Base, which must already be open, and save. Along the way
' they set module fields such as PIVAAzAutoFattura.
Imports System.IO

Partial Module basModulo

    ''' <summary>
    ''' Send channel, set to "SDI" by ImpostaTipoInvio.
    ''' </summary>
    Public TipoInvioAz As String
    ''' <summary>
    ''' Filled only by VerificaAziendaMAGestionale and only when the source column is not NULL, so
    ''' an earlier value survives a NULL read.
    ''' </summary>
    Public CAUSALERAGestionale As String
    ''' <summary>
    ''' Same rule as CAUSALERAGestionale, fed from the CAUSALERAena column.
    ''' </summary>
    Public CAUSALERAGestionaleENA As String
    ''' <summary>
    ''' VAT number of the last company read by either Verifica routine; it is written before any
    ''' validation runs.
    ''' </summary>
    Public PIVAAzAutoFattura As String
    ''' <summary>
    ''' True only when ImpostaTipoInvio finds its marker file.
    ''' </summary>
    Public AmbienteTest As Boolean

    ''' <summary>
    ''' Turns a percentage into an amount of the unit price, rounded to 8 decimals. For example,
    ''' price 12.50 with PSC 20 gives 12.50 * 20 / 100 = 2.5. If the arithmetic throws, for example
    ''' on Decimal overflow, the error is reported and PU keeps its initial 0, so the caller gets 0.
    ''' </summary>
    Public Function ConvertiScontoAPrezzoUnitario(ByVal PrezzoUntario As Decimal, ByVal PSC As Decimal) As Decimal

        Dim PU As Decimal = 0

        Try

            PU = (PrezzoUntario * PSC) / 100

            ' Eight decimals keep enough precision for later totals without carrying the full
            ' 28-digit Decimal scale.
            PU = Math.Round(PU, 8)

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ConvertiScontoAPrezzoUnitario", True)
        End Try

        ConvertiScontoAPrezzoUnitario = PU

    End Function

    Public Sub VerificaAziendaInJalvevioEnterprise(ByVal ControlloDati As Boolean)

        Try

            Conversioni(False)

            ' Defaults to "ACCESS" when the registry key is missing, so an unconfigured machine
            ' takes the Jet branch.
            Dim TipoServer As String = GetSetting("JalvevioUI", "Costanti", "TipoServer", "ACCESS")
            Dim ConnVFP As String = ""
            Dim ServerSQL As String = ""
            Dim DBAzSQL As String = ""
            Dim PathDBACCESS As String = ""
            Dim DBazAccess As String = ""
            Dim RSAzienda As ADODB.Recordset = New ADODB.Recordset
            Dim BaseAzienda As ADODB.Connection = New ADODB.Connection

            Dim CodFiscAz As String = ""
            Dim PIVAAz As String = ""
            Dim RSZenAz As String = ""
            Dim AmbienteTest As String = ""
            Dim CAP As String = ""
            Dim Citta As String = ""
            Dim Prov As String = ""
            Dim ProgAz As Long = 0
            Dim IDCodEDI As String = ""
            Dim NrProgInvioAz As String = ""
            Dim CodAnaAz As String = ""
            Dim RegimeFiscale As String = ""
            Dim CodiceEDI As String = "RF01"
            Dim Indirizzo As String = ""
            Dim Numerocivico As String = ""
            Dim Message As String = ""
            Dim CognomeTitolare As String = ""
            Dim NomeTitolare As String = ""
            Dim UsaTipoCessionePrestazione As Boolean = False
            Dim PosSpaNomeTitolare As Short
            Dim multi_au As Boolean = True
            Dim WBDIRETTO As Boolean = True
            Dim ScaricaAz As Boolean = True
            Dim DescBollo As String = "Ministeriale"


            ''DBAzienda azienda jalvevioEnterprise letto dal registro
            DBazAccess = GetSetting("JalvevioUI", "Costanti", "DBAzienda", "")

            If TipoServer = "ACCESS" Then
                PathDBACCESS = GetSetting("JalvevioUI", "Costanti", "PathDBAccess", "")
                ServerSQL = ""
                DBAzSQL = ""
                ' The Jet provider opens the Access file read/write without share locks.
                ConnVFP = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & PathDBACCESS & ";Mode=ReadWrite|Share Deny None;Persist Security Info=False;Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
                AmbienteTest = ""
            Else
                AmbienteTest = "SI"
                PathDBACCESS = ""
                ' Clears the stored Access path so that a later switch back to ACCESS does not
                ' reuse a stale file.
                SaveSetting("JalvevioUI", "Costanti", "PathDBAccess", "")
                ServerSQL = GetSetting("JalvevioUI", "Costanti", "NomeServerSQL", "")
                DBAzSQL = GetSetting("JalvevioUI", "Costanti", "NomeDBSQL", "")
                ConnVFP = "Provider=sqloledb;Data Source=" & ServerSQL & ";Initial Catalog=" & DBAzSQL & ";User Id=ABACOAZIENDALE;Password=YOUR_DB_PASSWORD"
            End If

            ''legge anagrafica az in base al codice letto nel registro
            BaseAzienda.ConnectionString = ConnVFP
            BaseAzienda.Open()
            ' The Finally closes BaseAzienda even when a query fails. The exception then still
            ' reaches the outer Catch, which skips the save.
            Try

            ''leggo anagrafica azienda x CodiceFisc e PI
            RSAzienda = New ADODB.Recordset

            ' Single quotes are doubled so a quote in the registry key cannot end the SQL literal
            ' early.
            RSAzienda.Open("SELECT * FROM Anagrafiche WHERE CODICEANA='" & Replace(DBazAccess, "'", "''") & "'", BaseAzienda, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If RSAzienda.EOF = False Then
                ' These columns are read without a NULL check. A NULL in any of them raises an
                ' error on assignment to String, which jumps to the outer Catch and skips
                ' SalvaAzienda. When no row matches, every field stays empty and each one is
                ' reported as missing.
                CodFiscAz = RSAzienda.Fields("CODICEFISCALE").Value
                PIVAAz = RSAzienda.Fields("PARTITAIVA").Value
                'SOLO PER AUTOFATTURA
                PIVAAzAutoFattura = PIVAAz

                RSZenAz = RSAzienda.Fields("RAGIONESOCIALE").Value
                Indirizzo = RSAzienda.Fields("Indirizzo").Value
                Numerocivico = RSAzienda.Fields("NumeroCivico").Value
                Citta = RSAzienda.Fields("Comune").Value
                CAP = RSAzienda.Fields("CAP").Value
                Prov = RSAzienda.Fields("Provincia").Value
            End If
            RSAzienda.Close()
            RSAzienda = Nothing
            Try
                RSAzienda = New ADODB.Recordset
                ' A failure in this block is swallowed by the empty Catch. In that case CodiceEDI
                ' keeps its "RF01" default and the company is treated as not a natural person.
                RSAzienda.Open("SELECT RegimeFiscale, PersonaFisica FROM AZIENDE WHERE CODICEAZ='" & Replace(DBazAccess, "'", "''") & "'", BaseAzienda, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                If RSAzienda.EOF = False Then
                    If IsDBNull(RSAzienda.Fields("RegimeFiscale").Value) = False Then CodiceEDI = RSAzienda.Fields("RegimeFiscale").Value
                    If IsDBNull(RSAzienda.Fields("PersonaFisica").Value) = False Then
                        ' For a natural person the company name is split at the first space.
                        ' "ROSSI MARIO" has its space at position 6, which gives CognomeTitolare
                        ' "ROSSI", NomeTitolare "MARIO" (Trim removes the leading space) and an
                        ' empty RSZenAz. With no space, the name is left as is and both parts stay
                        ' empty, so the checks below report them.
                        If RSAzienda.Fields("PersonaFisica").Value = True Then
                            'persona fisica
                            UsaTipoCessionePrestazione = True
                            'controlla che il campo ragionesociale sia in realtà cognome nome separati da spazio
                            PosSpaNomeTitolare = InStr(1, RSZenAz, " ")
                            If PosSpaNomeTitolare > 0 Then
                                CognomeTitolare = Mid(RSZenAz, 1, PosSpaNomeTitolare - 1)

                                NomeTitolare = Trim(Mid(RSZenAz, PosSpaNomeTitolare, 255))
                                RSZenAz = ""
                            End If

                        End If
                    End If

                End If
                RSAzienda.Close()
                RSAzienda = Nothing
            Catch ex As Exception

            End Try
            Finally
                BaseAzienda.Close()
            End Try
            Message = ""
            ' Each missing item is appended with a leading space and the whole text is trimmed at
            ' the end. Both empty codes produce two messages, because the VAT check that follows
            ' also fires.
            If Len(CodFiscAz) = 0 And Len(PIVAAz) = 0 Then
                Message = Message & " " & "Codice fiscale e partita iva non presente in azienda"
            End If
            If Len(PIVAAz) = 0 Then
                Message = Message & " " & "Partita IVA non presente in azienda"
            End If
            If Len(RSZenAz) = 0 Then
                Message = Message & " " & "Ragione sociale non presente in azienda"
            End If
            If Len(Indirizzo) = 0 Then
                Message = Message & " " & "Indirizzo non presente in azienda"
            End If
            If Len(Citta) = 0 Then
                Message = Message & " " & "Comune non presente in azienda"
            End If
            If Len(CAP) = 0 Then
                Message = Message & " " & "CAP non presente in azienda"
            End If
            If UsaTipoCessionePrestazione Then
                If Len(CognomeTitolare) = 0 Then
                    Message = Message & " " & "Cognome non presente in azienda"
                End If
                If Len(NomeTitolare) = 0 Then
                    Message = Message & " " & "Nome non presente in azienda"
                End If
            End If

            ' CodiceEDI starts as "RF01", so this fires only when the column holds a non-NULL
            ' empty string.
            If Len(CodiceEDI) = 0 Then
                Message = Message & " " & "Regime fiscale non presente in azienda"
            End If
            Message = Trim(Message)
            ' Missing data is only reported, and only when ControlloDati is set. Execution always
            ' continues to the save.
            If Len(Message) > 0 Then
                If ControlloDati Then
                    MsgBox(Message & ". Modificare l'anagrafica azienda prima di procedere con la creazione del file xml", vbInformation, "Controllo:")
                End If
            End If

            ' CodAnaAzienda is cleared first, so an error before SalvaAzienda returns leaves it
            ' empty.
            CodAnaAzienda = ""
            CodAnaAz = ""
            RSAzienda = New ADODB.Recordset
            ' Matches the local company by VAT number on Base, not by the source key. When there
            ' is no match, CodAnaAz and IDCodEDI stay empty and the four flags keep their defaults
            ' (True, True, True, "Ministeriale").
            RSAzienda.Open("SELECT * FROM AZIENDE WHERE PARTITAIVA='" & Replace(PIVAAz, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset)
            If RSAzienda.EOF = False Then
                CodAnaAz = RSAzienda.Fields("CODICEAZ").Value
                IDCodEDI = RSAzienda.Fields("idcodice").Value
                If IsDBNull(RSAzienda.Fields("WB2").Value) = False Then multi_au = RSAzienda.Fields("WB2").Value
                If IsDBNull(RSAzienda.Fields("WBDIRETTO").Value) = False Then WBDIRETTO = RSAzienda.Fields("WBDIRETTO").Value
                If IsDBNull(RSAzienda.Fields("ScaricaAzMT").Value) = False Then ScaricaAz = RSAzienda.Fields("ScaricaAzMT").Value
                If IsDBNull(RSAzienda.Fields("FOGLIOSTILE").Value) = False Then DescBollo = RSAzienda.Fields("FOGLIOSTILE").Value
            End If
            RSAzienda.Close()
            RSAzienda = Nothing
            RSAzienda = New ADODB.Recordset
            ' The send counter is keyed by idcodice from the row above. When no row exists, ProgAz
            ' stays 0.
            RSAzienda.Open("SELECT * FROM PROGRESSIVOINVIO WHERE CODICEFISCALE='" & Replace(IDCodEDI, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If RSAzienda.EOF = False Then
                ProgAz = RSAzienda.Fields("NRPROGRESSIVOINVIO").Value
            End If
            RSAzienda.Close()
            RSAzienda = Nothing

            ' CodFiscAz is passed twice, once as the tax code and once near the end beside ProgAz.
            ' The FOGLIOSTILE value goes into the slot that VerificaAziendaMAGestionale fills with
            ' DescFoglioStile, and the following slot gets "".
            CodAnaAzienda = SalvaAzienda(CodAnaAz, "", RSZenAz, "", "", CodFiscAz, PIVAAz, "", "", Indirizzo, Numerocivico, Citta, CAP, Prov, "IT", "", "", "", "", "", "", "", CodiceEDI, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", CodFiscAz, "", "", ProgAz, "2", "SDI", "", DescBollo, "", multi_au, WBDIRETTO, ScaricaAz)
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaAziendaInJalvevioEnterprise", False)
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as VerificaAziendaInJalvevioEnterprise, but the source is a different database.
    ''' The company is found by the numeric CodiceAzG. This version has no natural-person split, and
    ''' it also reads the reverse-charge causals and the stamp description.
    ''' </summary>
    Public Sub VerificaAziendaMAGestionale(ByVal CodiceAzG As Long, ByVal ControlloDati As Boolean, Optional ByVal ConnessioneProgramma As String = "")

        Try

            Conversioni(False)

            ' A non-empty ConnessioneProgramma overrides the built connection string; an empty one
            ' falls back to the builder.
            Dim ConnVFP9 As String = If(ConnessioneProgramma = "", CostruisciConnessioneZallaFenGestionale(), ConnessioneProgramma)

            Dim BaseMA As ADODB.Connection
            Dim RSAzienda As ADODB.Recordset
            Dim sSQL As String

            Dim CodFiscAz As String = ""
            Dim PIVAAz As String = ""
            Dim RSZenAz As String = ""
            Dim CAP As String = ""
            Dim Citta As String = ""
            Dim Prov As String = ""
            Dim ProgAz As Long
            Dim IDCodEDI As String = ""
            Dim NrProgInvioAz As String = ""
            Dim CodAnaAz As String = ""
            Dim RegimeFiscale As String = ""
            Dim CodiceEDI As String = ""
            Dim Indirizzo As String = ""
            Dim Numerocivico As String = ""
            Dim Message As String = ""
            Dim DescBollo As String = ""
            Dim multi_au As Boolean = True
            Dim WBDIRETTO As Boolean = True
            Dim ScaricaAz As Boolean = True
            Dim DescFoglioStile As String = "Ministeriale"


            BaseMA = New ADODB.Connection
            RSAzienda = New ADODB.Recordset

            BaseMA.ConnectionString = ConnVFP9
            BaseMA.Open()
            Try

            'PARTITAIVA, CODICEFISCALE, RAGIONESOCIALE

            sSQL = "SELECT * FROM AZIENDE WHERE CodiceAna=" & CodiceAzG & ""
            RSAzienda.Open(sSQL, BaseMA, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If RSAzienda.EOF = False Then
                ' As in the other routine, a NULL in these unchecked columns throws, which skips
                ' the save; only the columns tested with IsDBNull below may be NULL.
                CodFiscAz = RSAzienda.Fields("CODICEFISCALE").Value
                PIVAAz = RSAzienda.Fields("PARTITAIVA").Value
                'SOLO PER AUTOFATTURA
                PIVAAzAutoFattura = PIVAAz

                RSZenAz = RSAzienda.Fields("RAGIONESOCIALE").Value
                Indirizzo = RSAzienda.Fields("Indirizzo").Value
                Numerocivico = RSAzienda.Fields("NumeroCivico").Value
                Citta = RSAzienda.Fields("Comune").Value
                CAP = RSAzienda.Fields("CAP").Value
                Prov = RSAzienda.Fields("Provincia").Value

                If IsDBNull(RSAzienda.Fields("RegimeFiscale").Value) = False Then RegimeFiscale = RSAzienda.Fields("RegimeFiscale").Value
                If IsDBNull(RSAzienda.Fields("CAUSALERA").Value) = False Then
                    CAUSALERAGestionale = RSAzienda.Fields("CAUSALERA").Value
                End If
                If IsDBNull(RSAzienda.Fields("DescrizioneBollo").Value) = False Then DescBollo = RSAzienda.Fields("DescrizioneBollo").Value
                If IsDBNull(RSAzienda.Fields("CAUSALERAena").Value) = False Then
                    CAUSALERAGestionaleENA = RSAzienda.Fields("CAUSALERAena").Value
                End If

            End If

            RSAzienda.Close()
            RSAzienda = Nothing
            Finally
                BaseMA.Close()
            End Try

            Message = ""
            If Len(CodFiscAz) = 0 And Len(PIVAAz) = 0 Then
                Message = Message & " " & "Codice fiscale  e partita iva non presente in azienda"
            End If
            If Len(PIVAAz) = 0 Then
                Message = Message & " " & "Partita IVA non presente in azienda"
            End If
            If Len(RSZenAz) = 0 Then
                Message = Message & " " & "Ragione sociale non presente in azienda"
            End If
            If Len(Indirizzo) = 0 Then
                Message = Message & " " & "Indirizzo non presente in azienda"
            End If
            If Len(Citta) = 0 Then
                Message = Message & " " & "Comune non presente in azienda"
            End If
            If Len(CAP) = 0 Then
                Message = Message & " " & "CAP non presente in azienda"
            End If

            ' RegimeFiscale has no default here, so a NULL or empty column is always reported.
            If Len(RegimeFiscale) = 0 Then
                Message = Message & " " & "Regime fiscale non presente in azienda"
            End If
            Message = Trim(Message)
            If Len(Message) > 0 Then
                If ControlloDati Then
                    MsgBox(Message & ". Modificare l'anagrafica azienda prima di procedere con la creazione del file xml", vbInformation, "Controllo:")
                End If
            End If
            CodAnaAzienda = ""
            CodAnaAz = ""
            RSAzienda = New ADODB.Recordset
            ' Uses the shared Base connection, which must be open. A company missing locally
            ' leaves CodAnaAz "" and the default flags.
            RSAzienda.Open("SELECT * FROM AZIENDE WHERE PARTITAIVA='" & Replace(PIVAAz, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset)
            If RSAzienda.EOF = False Then
                CodAnaAz = RSAzienda.Fields("CODICEAZ").Value
                IDCodEDI = RSAzienda.Fields("idcodice").Value
                If IsDBNull(RSAzienda.Fields("WB2").Value) = False Then multi_au = RSAzienda.Fields("WB2").Value
                If IsDBNull(RSAzienda.Fields("WBDIRETTO").Value) = False Then WBDIRETTO = RSAzienda.Fields("WBDIRETTO").Value
                If IsDBNull(RSAzienda.Fields("ScaricaAzMT").Value) = False Then ScaricaAz = RSAzienda.Fields("ScaricaAzMT").Value
                If IsDBNull(RSAzienda.Fields("FOGLIOSTILE").Value) = False Then DescFoglioStile = RSAzienda.Fields("FOGLIOSTILE").Value
            End If
            RSAzienda.Close()
            RSAzienda = Nothing
            RSAzienda = New ADODB.Recordset
            ' ProgAz is declared without an initializer, so it is 0 when no counter row exists.
            RSAzienda.Open("SELECT * FROM PROGRESSIVOINVIO WHERE CODICEFISCALE='" & Replace(IDCodEDI, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If RSAzienda.EOF = False Then
                ProgAz = RSAzienda.Fields("NRPROGRESSIVOINVIO").Value
            End If

            RSAzienda.Close()
            RSAzienda = Nothing


            ' DescFoglioStile and DescBollo fill the two slots that
            ' VerificaAziendaInJalvevioEnterprise fills with DescBollo and "".
            CodAnaAzienda = SalvaAzienda(CodAnaAz, "", RSZenAz, "", "", CodFiscAz, PIVAAz, "", "", Indirizzo, Numerocivico, Citta, CAP, Prov, "IT", "", "", "", "", "", "", "", RegimeFiscale, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", CodFiscAz, "", "", ProgAz, "2", "SDI", "", DescFoglioStile, DescBollo, multi_au, WBDIRETTO, ScaricaAz)
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaAziendaMAGestionale", False)
        End Try


    End Sub

    ''' <summary>
    ''' Returns the highest Aliquota among the up to five VAT codes in RSmag's current row. Each
    ''' code is looked up in CODICIIVA on BaseMAG. RSmag must be positioned on a row that has
    ''' columns CodIVA1 to CodIVA5. Codes 4, 22 and 10 give 22. NULL, empty or unknown codes are
    ''' skipped, so with none valid the result is 0. On an error the function returns 0, because its
    ''' name is never assigned.
    ''' </summary>
    Public Function TrovaAliquotaMaggioreInJalvevioEnterprise(RSmag As ADODB.Recordset, BaseMAG As ADODB.Connection) As Decimal

        Try

            Dim RSIva As ADODB.Recordset = New ADODB.Recordset

            ' Starting at 0 means only positive rates can replace the initial value. On a tie the
            ' first code found is kept, because the comparison is strict.
            Dim AliquotaMax As Decimal = 0
            ' Each of the five blocks repeats the same pattern: check for NULL, check for an empty
            ' code, look it up, compare, then close the recordset before the next one reuses
            ' RSIva.
            If IsDBNull(RSmag.Fields("CodIVA1").Value) = False Then
                If Len(RSmag.Fields("CodIVA1").Value) > 0 Then
                    RSIva = New ADODB.Recordset
                    ' CStr lets a non-string code be quoted. Quotes are doubled so the code cannot
                    ' end the literal early.
                    RSIva.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & Replace(CStr(RSmag.Fields("CodIVA1").Value), "'", "''") & "'", BaseMAG, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If RSIva.EOF = False Then
                        If CDec(RSIva.Fields("Aliquota").Value) > AliquotaMax Then
                            AliquotaMax = RSIva.Fields("Aliquota").Value
                        End If
                    End If
                    RSIva.Close()
                    RSIva = Nothing
                End If
            End If

            ' Second code, same rules as CodIVA1.
            If IsDBNull(RSmag.Fields("CodIVA2").Value) = False Then
                If Len(RSmag.Fields("CodIVA2").Value) > 0 Then
                    RSIva = New ADODB.Recordset
                    RSIva.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & Replace(CStr(RSmag.Fields("CodIVA2").Value), "'", "''") & "'", BaseMAG, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If RSIva.EOF = False Then
                        If CDec(RSIva.Fields("Aliquota").Value) > AliquotaMax Then
                            AliquotaMax = RSIva.Fields("Aliquota").Value
                        End If
                    End If
                    RSIva.Close()
                    RSIva = Nothing
                End If
            End If

            ' Third code, same rules.
            If IsDBNull(RSmag.Fields("CodIVA3").Value) = False Then
                If Len(RSmag.Fields("CodIVA3").Value) > 0 Then
                    RSIva = New ADODB.Recordset
                    RSIva.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & Replace(CStr(RSmag.Fields("CodIVA3").Value), "'", "''") & "'", BaseMAG, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If RSIva.EOF = False Then
                        If CDec(RSIva.Fields("Aliquota").Value) > AliquotaMax Then
                            AliquotaMax = RSIva.Fields("Aliquota").Value
                        End If

                    End If
                    RSIva.Close()
                    RSIva = Nothing
                End If
            End If
            ' Fourth code, same rules.
            If IsDBNull(RSmag.Fields("CodIVA4").Value) = False Then
                If Len(RSmag.Fields("CodIVA4").Value) > 0 Then
                    RSIva = New ADODB.Recordset
                    RSIva.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & Replace(CStr(RSmag.Fields("CodIVA4").Value), "'", "''") & "'", BaseMAG, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If RSIva.EOF = False Then
                        If CDec(RSIva.Fields("Aliquota").Value) > AliquotaMax Then
                            AliquotaMax = RSIva.Fields("Aliquota").Value
                        End If

                    End If
                    RSIva.Close()
                    RSIva = Nothing
                End If
            End If

            ' Fifth and last code. No other column is examined.
            If IsDBNull(RSmag.Fields("CodIVA5").Value) = False Then
                If Len(RSmag.Fields("CodIVA5").Value) > 0 Then
                    RSIva = New ADODB.Recordset
                    RSIva.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & Replace(CStr(RSmag.Fields("CodIVA5").Value), "'", "''") & "'", BaseMAG, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If RSIva.EOF = False Then
                        If CDec(RSIva.Fields("Aliquota").Value) > AliquotaMax Then
                            AliquotaMax = RSIva.Fields("Aliquota").Value
                        End If

                    End If
                    RSIva.Close()
                    RSIva = Nothing
                End If
            End If
            ' Assigned only after all five lookups succeed.
            TrovaAliquotaMaggioreInJalvevioEnterprise = AliquotaMax

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "TrovaAliquotaMaggioreInJalvevioEnterprise", False)
        End Try

    End Function
    ''' <summary>
    ''' Sets both send-mode module fields. TipoInvioAz is always "SDI", and the environment flag
    ''' depends only on a local file.
    ''' </summary>
    Public Sub ImpostaTipoInvio()

        Try
            ' File.Exists returns False rather than throwing when the path is missing or cannot be
            ' accessed, so this line normally yields a plain True or False.
            AmbienteTest = File.Exists("C:\Welvanor\FatturaPATestI.sln")
            TipoInvioAz = "SDI"

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ImpostaTipoInvio", False)
        End Try
    End Sub


End Module
