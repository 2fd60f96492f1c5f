' Links sales documents in an external management database (BaseMAG, or its own connection) with
' the invoicing database (Base). It reads company settings, maps external header numbers to local
' sales headers, copies delivery-note links, stores a discount on the document total, and checks
' that invoices in a date range have a usable XML file. The methods share state: CodiceAzG selects
' the AZIENDE row, CodAnaAzienda filters every local table, and PROGRAMMADIORIGINE is set during
' discount lookup. Several public entry points call RiapriDTB, and often
' VerificaAziendaMAGestionale, before they query anything. Most errors go to GestioneErroreNet and
' are not rethrown, so callers get the default return value.
Partial Public Class clsImportEsternoGestionale



    ''' <summary>
    ''' Returns True only when the AZIENDE row for CodiceAzG has TIPOSCORPORO=1. A missing row or a
    ''' failed query leaves the initial False.
    ''' </summary>
    Private Function VerificaAziendaPrezziIvati() As Boolean
        VerificaAziendaPrezziIvati = False
        Try
            Dim Rec As New ADODB.Recordset
            ' Cursor 1 and lock 1 open a keyset, read-only recordset. Only whether a row exists
            ' matters, so no field is read.
            Rec.Open("SELECT * FROM AZIENDE WHERE CodiceAna=" & CodiceAzG & " AND TIPOSCORPORO=1", BaseMAG, 1, 1)
            If Not Rec.EOF Then
                VerificaAziendaPrezziIvati = True
            End If
            Rec.Close()
            Rec = Nothing

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaAziendaPrezziIvati", False)
        End Try
    End Function

    ''' <summary>
    ''' Reopens the databases and then checks the company, passing True where the other callers in
    ''' this class pass False.
    ''' </summary>
    Public Sub VerificaUltimoAccessoASdi(CodiceAz As String)
        RiapriDTB()
        VerificaAziendaMAGestionale(CodiceAz, True)
    End Sub

    ''' <summary>
    ''' Returns ImportoValuta unchanged when the rate is 0, so a missing rate does not zero the
    ''' amount. Otherwise it multiplies and rounds to Ndec places through FormatNumber. Example: 100
    ''' at rate 1.0925 with Ndec 2 gives 109.25.
    ''' </summary>
    Public Function CalcolaCambio(ImportoValuta As Decimal, CambioDaValutaAEuro As Decimal, Ndec As Integer) As Decimal
        CalcolaCambio = ImportoValuta
        Try
            If CambioDaValutaAEuro <> 0 Then
                CalcolaCambio = FormatNumber(ImportoValuta * CambioDaValutaAEuro, Ndec)
            End If
        Catch ex As Exception
            ' Unlike the other members, a failure here shows a message box instead of calling
            ' GestioneErroreNet, and the unconverted amount is returned.
            MsgBox(ex.Message, vbInformation, "CalcolaCambio")
        End Try
    End Function

    ''' <summary>
    ''' Writes one discount row of type "SC" on R_SCONTI for the header, then marks the header total
    ''' as forced and sets its ecobonus wording.
    ''' </summary>
    Private Sub SalvaScontiMaggiorazioneSUTotDoc(Ntestata As Long, PERCENTUALESCONTO As Decimal, IMPORTOSCONTO As Decimal)
        Try
            ' A zero percentage exits before anything is written, so a discount given only as an
            ' amount is not stored.
            If PERCENTUALESCONTO = 0 Then
                Exit Sub
            End If
            Dim RR As New ADODB.Recordset
            Dim CONT As Short = 1
            RR = New ADODB.Recordset
            ' Lock type 3 is optimistic, so the recordset can be written. Because NRIGO is always
            ' 1, a repeat call edits the existing row instead of adding a second one.
            RR.Open("SELECT* FROM R_SCONTI WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "' AND NRIGO=" & CONT & "", Base, 1, 3)
            ' When the row already exists, the field assignments below change it in place.
            If RR.EOF Then RR.AddNew()
            RR.Fields("CODICEAZ").Value = CodAnaAzienda
            RR.Fields("NTESTATA").Value = Ntestata
            RR.Fields("NRIGO").Value = CONT
            RR.Fields("TIPOSCONTO").Value = "SC"
            RR.Fields("PERCENTUALESCONTO").Value = PERCENTUALESCONTO
            RR.Fields("IMPORTOSCONTO").Value = IMPORTOSCONTO
            RR.Update()
            RR.Close()
            RR = Nothing

            RR = New ADODB.Recordset
            ' Only the sales header (TIPOAV 'V') is changed. If it is missing, the discount row
            ' stays saved but no wording or forced total is set.
            RR.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATA=" & Ntestata & " AND TIPOAV='V' AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)
            If Not RR.EOF Then
                ' TrovaDicituraEcobonus looks up AZIENDE through CodiceAzG, so that field must
                ' already identify the company.
                RR.Fields("CAUSALE2").Value = TrovaDicituraEcobonus()
                RR.Fields("FORZATURATOTDOC").Value = True
                RR.Update()
            End If
            RR.Close()
            RR = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "SalvaScontiMaggiorazioneSUTotDoc", False)
        End Try
    End Sub
    ''' <summary>
    ''' Finds the local sales header whose NTESTATAABACO equals the external number. It returns that
    ''' header's discount as a two-item collection: percentage at index 1, amount at index 2. The
    ''' collection is empty when no header, no discount or an error is met.
    ''' </summary>
    Public Function RestituisciScontiMaggiorazioneSUTotDoc(NTestataJalvevio As Long) As Collection
        RestituisciScontiMaggiorazioneSUTotDoc = New Collection
        Dim Col As New Collection
        Dim Rec As New ADODB.Recordset
        Try
            Dim NTestata1 As Long = 0
            ' Sets the shared origin marker before the databases are reopened.
            PROGRAMMADIORIGINE = "GESTIONALE"
            RiapriDTB()
            Rec.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATAABACO=" & NTestataJalvevio & " AND TIPOAV='V' AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 1)
            If Not Rec.EOF Then
                NTestata1 = Rec.Fields("NTESTATA").Value
            End If
            Rec.Close()
            Rec = Nothing

            ' A result of 0 means no matching header. Exit Function returns the empty collection
            ' assigned at the start, not Col.
            If NTestata1 = 0 Then
                Exit Function
            End If

            Rec = New ADODB.Recordset
            Rec.Open("SELECT* FROM R_SCONTI WHERE NTESTATA=" & NTestata1 & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)
            ' Only the first row returned is read. With several discount rows, the database's row
            ' order decides which one is used.
            If Not Rec.EOF Then
                Col.Add(Rec.Fields("PERCENTUALESCONTO").Value)
                Col.Add(Rec.Fields("IMPORTOSCONTO").Value)
            End If
            Rec.Close()
            Rec = Nothing

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "RestituisciScontiMaggiorazioneSUTotDoc", False)
        End Try
        ' Reached both on success and after a caught error, so callers must check Count rather
        ' than expect an exception.
        RestituisciScontiMaggiorazioneSUTotDoc = Col
    End Function
    ''' <summary>
    ''' Copies the external header's delivery-note links into the local header. For each R_LINEADDT
    ''' row of NtestataVen whose DDT header exists, it adds an R_DDT row with that note's number and
    ''' date. It then adds a local R_LINEADDT row that points to the new R_DDT row and to the
    ''' external line number. Returns True once at least one note is copied.
    ''' </summary>
    Private Function InportaRighiBolle(Ntestata As Long, NtestataVen As Long) As Boolean
        InportaRighiBolle = False
        Dim RsBolle As New ADODB.Recordset
        Dim RR As New ADODB.Recordset
        Try
            Dim TrovatoDDT As Boolean = False
            Dim RR1 As New ADODB.Recordset
            Dim RR2 As New ADODB.Recordset
            Dim NUMERODDT As String = ""
            Dim DATADDT As String = ""
            ' Starts at the Long default 0 and is used as NRIGO. It goes up by one per copied
            ' note, so the rows are numbered 0, 1, 2 and so on.
            Dim IDDDT As Long

            RsBolle = New ADODB.Recordset
            RR = New ADODB.Recordset
            RsBolle.Open("SELECT * FROM R_LINEADDT WHERE NTESTATAVEN=" & NtestataVen & "", BaseMAG, 1, 1)
            ' R_DDT is opened once and every AddNew appends to this recordset. Existing rows are
            ' not removed first, so a second run adds the links again.
            RR.Open("SELECT * FROM R_DDT WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 3)
            While Not RsBolle.EOF
                Dim NTestataDDT As Long = RsBolle.Fields("NTESTATADDT").Value
                TrovatoDDT = False
                NUMERODDT = ""
                DATADDT = ""
                RR2 = New ADODB.Recordset
                ' NUMEROFATTURA and DATAFATTURA of the DDT header supply the note's number and
                ' date. A missing header skips the line without error.
                RR2.Open("SELECT * FROM TESTATEDOCDDT WHERE NTESTATA=" & NTestataDDT & "", BaseMAG, 1, 1)
                If Not RR2.EOF Then
                    TrovatoDDT = True
                    NUMERODDT = RR2.Fields("NUMEROFATTURA").Value
                    DATADDT = RR2.Fields("DATAFATTURA").Value
                End If
                RR2.Close()
                RR2 = Nothing

                If TrovatoDDT = True Then
                    RR.AddNew()
                    RR.Fields("NTESTATA").Value = Ntestata
                    RR.Fields("CODICEAZ").Value = CodAnaAzienda
                    RR.Fields("NRIGO").Value = IDDDT
                    RR.Fields("NUMERODDT").Value = NUMERODDT
                    RR.Fields("DATADDT").Value = DATADDT
                    RR.Update()

                    RR1 = New ADODB.Recordset
                    ' IDDDT is read from RR after Update and is never set by this code, so it
                    ' holds the value the database stored for the new R_DDT row.
                    RR1.Open("SELECT * FROM R_LINEADDT WHERE NTESTATA=" & Ntestata & " AND CODICEAZ='" & CodAnaAzienda & "' AND IDDDT=" & RR.Fields("IDDDT").Value & "", Base, 1, 3)
                    RR1.AddNew()
                    RR1.Fields("NTESTATA").Value = Ntestata
                    RR1.Fields("CODICEAZ").Value = CodAnaAzienda
                    RR1.Fields("NRIGO").Value = IDDDT
                    RR1.Fields("IDDDT").Value = RR.Fields("IDDDT").Value
                    ' NRIGOVEN ties the local link to the external line it came from.
                    RR1.Fields("RIFERIMENTONUMEROLINEADDT").Value = RsBolle.Fields("NRIGOVEN").Value
                    RR1.Update()
                    RR1.Close()
                    RR1 = Nothing
                    IDDDT = IDDDT + 1
                    InportaRighiBolle = True
                End If
                RsBolle.MoveNext()
            End While
            RsBolle.Close()
            RsBolle = Nothing
            RR.Close()
            RR = Nothing

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "InportaRighiBolle", False)
            ' On error, the open recordsets are closed. A pending AddNew on RR is cancelled first,
            ' because ADO refuses Close while an edit is in progress.
            If RsBolle IsNot Nothing AndAlso RsBolle.State = ADODB.ObjectStateEnum.adStateOpen Then RsBolle.Close()
            If RR IsNot Nothing AndAlso RR.State = ADODB.ObjectStateEnum.adStateOpen Then
                If RR.EditMode <> 0 Then RR.CancelUpdate()
                RR.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Scans the configured company's invoices dated Da through A, both ends inclusive, for
    ''' document types 1, 2, 4 and 8. It stops at the first invoice in an e-invoice register that
    ''' has no local header, no FILECREATI row, no XML file, or a file rejected by
    ''' ControlloDataNumerFIle. For that invoice it shows frmMessaggiofattsenzaml.
    ''' </summary>
    Public Sub VerificaCreazioneFatture(Da As Date, A As Date)
        Dim CN As New ADODB.Connection
        Dim RsFatture As New ADODB.Recordset
        Dim RsFr As New ADODB.Recordset
        Try
            RiapriDTB()
            Dim Stringa As String
            Dim Serv As String
            Dim PROGRINVIO As Long
            Dim Mess1 As String
            Dim cartellaFileXml As String
            Dim Messs As String = ""

            cartellaFileXml = CartellaDtb & "\Filexml"

            ' The company code is read from the registry under FatturazioneUI, Costanti, Azienda.
            ' A non-numeric value makes CLng fail, which ends in the error handler.
            Serv = GetSetting("FatturazioneUI", "Costanti", "Azienda", "")
            VerificaAziendaMAGestionale(Serv, False)
            Stringa = CostruisciConnessioneZallaFenGestionale()
            CN.ConnectionString = Stringa
            CN.Open()
            RsFatture.Open(ConvSQL("SELECT * FROM TESTATEDOC WHERE DATAFATTURA>=" & DQ(Da, "MM/dd/yyyy", "") & " AND DATAFATTURA<=" & DQ(A, "MM/dd/yyyy", "") & " AND CODICEAZ=" & CLng(Serv) & "", False, False), CN, 1, 1)
            While Not RsFatture.EOF
                PROGRINVIO = 0
                Mess1 = ""
                Select Case CStr(RsFatture.Fields("tipodoc").Value)

                    Case "1", "2", "4", "8"
                        Messs = ""
                        RsFr = New ADODB.Recordset
                        RsFr.Open("SELECT * FROM TESTATEDOC1 WHERE NTESTATA=" & RsFatture.Fields("NTESTATA").Value & "", CN, 1, 1)
                        If Not RsFr.EOF Then
                            ' The TESTATEDOC1 row only has to exist. The register code itself is
                            ' taken from the TESTATEDOC row.
                            If Not IsDBNull(RsFatture.Fields("SEZIONALE").Value) Then
                                Messs = RsFatture.Fields("SEZIONALE").Value
                            End If
                        End If
                        RsFr.Close()
                        RsFr = Nothing
                        RsFr = New ADODB.Recordset
                        ' Without a register code the literal NULL goes into the query.
                        ' CODICESEZIONALE=NULL matches no row, so such invoices are skipped.
                        If Messs = "" Then Messs = "NULL"
                        'CODICESEZIONALE
                        RsFr.Open("SELECT * FROM SEZIONALI WHERE CODICEAZ=" & CLng(Serv) & " AND CODICESEZIONALE=" & Messs & " AND TIPO='Fatture elettroniche' AND ANNO<=" & Year(Da) & "", CN, 1, 1)
                        ' Only registers of type 'Fatture elettroniche', with ANNO not after the
                        ' year of Da, are checked. Invoices in other registers pass silently.
                        If RsFr.EOF Then
                            RsFr.Close()
                            RsFr = Nothing
                        Else
                            RsFr.Close()
                            RsFr = Nothing
                            RsFr = New ADODB.Recordset
                            RsFr.Open("SELECT * FROM T_DATIGENERALI WHERE NTESTATAABACO=" & RsFatture.Fields("NTESTATA").Value & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 1)
                            If RsFr.EOF Then
                                ' Each failing check sets Mess1 to the invoice number, date and
                                ' company name. A non-empty Mess1 triggers the dialog below.
                                Mess1 = "Fattura nr " & RsFatture.Fields("numeroFattura").Value & " del " & RsFatture.Fields("DATAFATTURA").Value & " " & RsFatture.Fields("RAGIONESOCIALE").Value
                            Else
                                ' A null or zero PROGRESSIVOINVIO leaves PROGRINVIO at 0. The file
                                ' check is then skipped and no message is raised for that invoice.
                                If Not IsDBNull(RsFr.Fields("PROGRESSIVOINVIO").Value) Then
                                    PROGRINVIO = RsFr.Fields("PROGRESSIVOINVIO").Value
                                End If
                            End If
                            RsFr.Close()
                            RsFr = Nothing
                            If PROGRINVIO > 0 Then
                                RsFr = New ADODB.Recordset
                                RsFr.Open("SELECT * FROM FILECREATI WHERE PROGRESSIVOINVIO=" & PROGRINVIO & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 1)
                                If RsFr.EOF Then
                                    Mess1 = "Fattura nr " & RsFatture.Fields("numeroFattura").Value & " del " & RsFatture.Fields("DATAFATTURA").Value & " " & RsFatture.Fields("RAGIONESOCIALE").Value
                                Else
                                    Dim Esiste As Boolean = False
                                    ' A null or empty NOMEFILEXML counts as a missing file.
                                    If Not IsDBNull(RsFr.Fields("NOMEFILEXML").Value) Then
                                        If Len(RsFr.Fields("NOMEFILEXML").Value) > 0 Then
                                            Esiste = System.IO.File.Exists(cartellaFileXml & "\" & RsFr.Fields("NOMEFILEXML").Value)
                                        End If
                                    End If
                                    If Esiste = False Then
                                        Mess1 = "Fattura nr " & RsFatture.Fields("numeroFattura").Value & " del " & RsFatture.Fields("DATAFATTURA").Value & " " & RsFatture.Fields("RAGIONESOCIALE").Value
                                    Else
                                        ' Reached only when the file exists. A False result adds
                                        ' the note that the file was generated but is not correct.
                                        If Not ControlloDataNumerFIle(cartellaFileXml & "\" & RsFr.Fields("NOMEFILEXML").Value, RsFatture.Fields("DATAFATTURA").Value, RsFatture.Fields("numeroFattura").Value) Then
                                            Mess1 = "Fattura nr " & RsFatture.Fields("numeroFattura").Value & " del " & RsFatture.Fields("DATAFATTURA").Value & " " & RsFatture.Fields("RAGIONESOCIALE").Value & " File generato ma non corretto"
                                        End If
                                    End If
                                End If
                            End If

                            ' The first flagged invoice ends the scan after the dialog closes, so
                            ' at most one dialog appears per call.
                            If Len(Mess1) > 0 Then
                                Dim frmMessaggio As New frmMessaggiofattsenzaml
                                frmMessaggio.TopMost = True
                                frmMessaggio.ShowDialog()
                                Exit While
                            End If
                        End If
                End Select
                RsFatture.MoveNext()
            End While
            RsFatture.Close()
            RsFatture = Nothing
            CN.Close()
            RsFatture = Nothing

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaCreazioneFatture", False)
            ' Closes whichever recordsets and connection are still open when an error occurs.
            If RsFr IsNot Nothing AndAlso RsFr.State = ADODB.ObjectStateEnum.adStateOpen Then RsFr.Close()
            If RsFatture IsNot Nothing AndAlso RsFatture.State = ADODB.ObjectStateEnum.adStateOpen Then RsFatture.Close()
            If CN.State = ADODB.ObjectStateEnum.adStateOpen Then CN.Close()
        End Try
    End Sub
    Public Function RestituisciNrTestataVendite(CodiceAzAE As String, NTestataJalvevio As Long) As Long
        RestituisciNrTestataVendite = 0
        Dim Rec As New ADODB.Recordset

        Try
            ' Overwrites the shared CodiceAzG, so later calls that read AZIENDE, such as
            ' VerificaAziendaPrezziIvati and the wording lookups, use this company.
            CodiceAzG = CodiceAzAE
            RiapriDTB()
            VerificaAziendaMAGestionale(CodiceAzG, False)
            Rec = New ADODB.Recordset
            Rec.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATAABACO=" & NTestataJalvevio & " AND TIPOAV='V' AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 1)
            If Not Rec.EOF Then
                ' Returns 0 when no sales header matches or the lookup fails.
                RestituisciNrTestataVendite = Rec.Fields("NTESTATA").Value
            End If
            Rec.Close()
            Rec = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "RestituisciNrTestata", False)
        End Try
    End Function
    ''' <summary>
    ''' Calls CreaFileXML with both trailing flags False and catches its exceptions, so the caller
    ''' sees only the logged error.
    ''' </summary>
    Public Sub CreaFilexmlDaGestionale(Ntestata As Long, ProgressivoInvio As Long, Stampa As Long)
        Try
            CreaFileXML(Ntestata, ProgressivoInvio, Stampa, False, False)
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CreaFilexmlDaGestionale", False)
        End Try
    End Sub

    ''' <summary>
    ''' Starts from built-in wording and replaces it with the company's DICITURAALIMENTARE when that
    ''' is not null. There is no Try here, so a failed query reaches the caller.
    ''' </summary>
    Private Function TrovaDicituraAlimentare() As String
        TrovaDicituraAlimentare = "Assolve gli obblighi di cui all’articolo 62, comma 1, del decreto legge 24 gennaio 2012, n. 1, convertito, con modificazioni, dalla legge 24 marzo 2012, n. 27."
        Dim RecI As New ADODB.Recordset

        RecI.Open("SELECT * FROM AZIENDE WHERE CodiceAna=" & CodiceAzG & "", BaseMAG, 1, 1)
        If Not RecI.EOF Then
            If Not IsDBNull(RecI.Fields("DICITURAALIMENTARE").Value) Then
                TrovaDicituraAlimentare = RecI.Fields("DICITURAALIMENTARE").Value
            End If
        End If
        RecI.Close()
        RecI = Nothing
    End Function

    ''' <summary>
    ''' Same pattern with DICITURAECOBONUS. When called from SalvaScontiMaggiorazioneSUTotDoc, a
    ''' failure is caught and logged by that method's handler.
    ''' </summary>
    Private Function TrovaDicituraEcobonus() As String
        TrovaDicituraEcobonus = "Sconto praticato in applicazione delle previsioni degli articoli 119 e 121 del decreto legge n.34 del 2020"
        Dim RecI As New ADODB.Recordset

        RecI.Open("SELECT * FROM AZIENDE WHERE CodiceAna=" & CodiceAzG & "", BaseMAG, 1, 1)
        If Not RecI.EOF Then
            If Not IsDBNull(RecI.Fields("DICITURAECOBONUS").Value) Then
                TrovaDicituraEcobonus = RecI.Fields("DICITURAECOBONUS").Value
            End If
        End If
        RecI.Close()
        RecI = Nothing
    End Function

End Class
