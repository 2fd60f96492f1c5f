' Links the management program's documents to the electronic-invoice data kept in the shared Base
' database. The code counts sales receipts waiting on a remote web service, opens the
' privacy/contract dialog, checks that invoices in a date range have a correct generated XML file,
' maps a header number to its internal NTESTATA, and starts XML creation. Most entry points call
' RiapriDTB and VerificaAziendaInJalvevioEnterprise before they query Base or use CodAnaAzienda.
' Each entry point passes exceptions to GestioneErroreNet and does not rethrow them, so callers
' get the default result, such as 0, instead of an error.
Imports System.Web.Services.Protocols
Imports System.IO
Imports FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA

Partial Public Class clsImportEsternoJalvevioEnterprise


    ''' <summary>
    ''' Returns how many issued-sales receipts the service reports for the company's VAT number. It
    ''' returns 0 in the demo version, when either authorization check fails, or on any error.
    ''' </summary>
    Function NrRicevuteEmesseDaScaricare() As Integer
        Dim Result As Integer = 0
        VerificaAziendaInJalvevioEnterprise(False)
        Try
            If Not VersioneDemoSenzaMess() Then
                RiapriDTB()

                ' The two authorization flags are kept between calls, so a check that has passed
                ' is not repeated. A failed check is tried again on the next call.
                If Not GuidAutorizzato Then
                    GuidAutorizzato = VerificaGiudAutorizzato()
                End If
                If Not GuidAutorizzatoPIVA Then
                    GuidAutorizzatoPIVA = VerificaGiudPartitaIVAAutorizzato()
                End If

                ' Jumps past the Try block straight to the return, with Result still 0.
                If Not GuidAutorizzato Then GoTo NonEnAbilitato
                If Not GuidAutorizzatoPIVA Then GoTo NonEnAbilitato

                Dim PIVA As String = ""

                Dim R As New ADODB.Recordset
                ' If no AZIENDE row matches the company code, PIVA stays empty and is still sent
                ' to the service.
                R.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, 1, 1)
                If Not R.EOF Then
                    PIVA = R.Fields("PARTITAIVA").Value
                End If
                R.Close()
                R = Nothing
                ' The service URL is set before the proxies are built. NumeroWB then picks one of
                ' the three proxies. Any value other than 0, 1 or 2 leaves Result at 0.
                ImpostaUrlWebService()

                Dim Webcall As New ScaricaRicevutaMAJ.ScaricaRicevutaMA
                Dim Webcall2 As New ScaricaRIcevutaMAJ2.ScaricaRicevutaMA
                Dim Webcall3 As New TESTScaricaRicevutaMAJ.ScaricaRicevutaMA
                Select Case NumeroWB
                    Case 0
                        Result = Webcall.VerificaRicevuteVen("YOUR_SERVICE_PASSWORD", PIVA, GuidWB, Now.Year)
                    Case 1
                        Result = Webcall2.VerificaRicevuteVen("YOUR_SERVICE_PASSWORD", PIVA, GuidWB, Now.Year)
                    Case 2
                        Result = Webcall3.VerificaRicevuteVen("YOUR_SERVICE_PASSWORD", PIVA, GuidWB, Now.Year)
                End Select

                ' In January the previous year's count is added as well. For example, with 3
                ' receipts for the current year and 5 for the last, the result is 8.
                If Now.Month = 1 Then
                    Select Case NumeroWB
                        Case 0
                            Result += Webcall.VerificaRicevuteVen("YOUR_SERVICE_PASSWORD", PIVA, GuidWB, Now.Year - 1)
                        Case 1
                            Result += Webcall2.VerificaRicevuteVen("YOUR_SERVICE_PASSWORD", PIVA, GuidWB, Now.Year - 1)
                        Case 2
                            Result += Webcall3.VerificaRicevuteVen("YOUR_SERVICE_PASSWORD", PIVA, GuidWB, Now.Year - 1)
                    End Select
                End If

                Webcall = Nothing
                Webcall2 = Nothing
            End If
        Catch ex As System.Exception
            GestioneErroreNet(0, ex.Message, "NrFattureAcqDaScaricare", False)
        End Try
NonEnAbilitato:
        Return Result
    End Function

    ''' <summary>
    ''' Stores the GUID and the origin marker before reopening the database and checking the
    ''' company. It then shows the privacy form modally, so the call waits until the form is closed.
    ''' </summary>
    Sub ApriFormContratto(GuiDGestionale As String)


        Try
            GuidWB = GuiDGestionale
            PROGRAMMADIORIGINE = "ENTERPRISE"
            RiapriDTB()
            VerificaAziendaInJalvevioEnterprise(False)
            Dim FormSit As New frmAvvisoPrivacy
            FormSit.ShowDialog()
        Catch ex As System.Exception
            GestioneErroreNet(0, ex.Message, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the documents dated from Da to A inclusive and stops at the first invoice that has no
    ''' correct XML file. It reports that invoice by showing a message form instead of returning a
    ''' value.
    ''' </summary>
    Sub VerificaCreazioneFatture(Da As Date, A As Date)
        Dim Connessione As New ADODB.Connection
        Try
            RiapriDTB()

            Dim ConnessioneDati As String
            Dim Rstest As New ADODB.Recordset
            Dim ldata As New ADODB.Recordset
            Dim Progressivo As Long
            Dim CartellaGeneratoXml As String
            Dim CodiceAz As String

            ' Generated XML files are looked up in the Filexml subfolder of CartellaDtb.
            CartellaGeneratoXml = CartellaDtb & "\Filexml"

            ' The header query uses the company code from the registry setting. The T_DATIGENERALI
            ' and FILECREATI lookups use CodAnaAzienda on Base.
            CodiceAz = GetSetting("JalvevioUI", "Costanti", "DBAzienda", "")

            VerificaAziendaInJalvevioEnterprise(False)

            ConnessioneDati = CostruisciConnessioneZallaFenEnterprise()

            Connessione.ConnectionString = ConnessioneDati
            Connessione.Open()

            '1	FATTURA DI VENTA
            '2	NOTE DI CREDITO
            '3	NOTE DI DEBITO
            '4	FATTURA DI ACQUISTO

            Rstest.Open(ConvSQL("SELECT * FROM TESTATEDOC" & " WHERE DATAFATTURA>=" & DQ(Da, "MM/dd/yyyy", "") & " AND DATAFATTURA<=" & DQ(A, "MM/dd/yyyy", "") & " AND CODICEAZ='" & Replace(CodiceAz, "'", "''") & "'", False, False), Connessione, 1, 1)
            Dim LoggerMess As String
            While Not Rstest.EOF
                Progressivo = 0
                LoggerMess = ""
                ' Only document types 1 to 4, listed above, are checked. Every other type goes
                ' straight to the next record.
                Select Case CStr(Rstest.Fields("tipodoc").Value)
                    Case "1", "2", "3", "4"
                    Case Else
                        GoTo ProxFat2
                End Select
                ' Documents whose VAT register is not set up for electronic invoices are skipped.
                If Not RegistroIVAPerFattureElettronicheEnterprise(Rstest.Fields("ANNO").Value, Rstest.Fields("NRegIVA").Value, Connessione, "VE") Then GoTo ProxFat2

                ldata = New ADODB.Recordset
                ldata.Open("SELECT * FROM T_DATIGENERALI WHERE NTESTATAABACO=" & Rstest.Fields("NTESTATA").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, 1, 1)


                ' A missing T_DATIGENERALI row flags the invoice. A row whose PROGRESSIVOINVIO is
                ' null leaves Progressivo at 0, and the invoice is not flagged.
                If ldata.EOF Then
                    LoggerMess = "Fattura nr " & Rstest.Fields("numeroFattura").Value & " del " & Rstest.Fields("DATAFATTURA").Value & " " & Rstest.Fields("RAGIONESOCIALE").Value
                Else
                    If Not IsDBNull(ldata.Fields("PROGRESSIVOINVIO").Value) Then
                        Progressivo = ldata.Fields("PROGRESSIVOINVIO").Value
                    End If
                End If
                ldata.Close()
                ldata = Nothing


                ' With a send number present, three checks must all pass: a FILECREATI row exists,
                ' its file is on disk, and ControlloDataNumerFIle confirms the file's date and
                ' number match the header.
                If Progressivo > 0 Then
                    ldata = New ADODB.Recordset
                    ldata.Open("SELECT * FROM FILECREATI WHERE PROGRESSIVOINVIO=" & Progressivo & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, 1, 1)
                    If ldata.EOF Then
                        LoggerMess = "Fattura nr " & Rstest.Fields("numeroFattura").Value & " del " & Rstest.Fields("DATAFATTURA").Value & " " & Rstest.Fields("RAGIONESOCIALE").Value
                    Else
                        Dim BBReadFili As Boolean = False
                        If Not IsDBNull(ldata.Fields("NOMEFILEXML").Value) Then
                            If Len(ldata.Fields("NOMEFILEXML").Value) > 0 Then
                                BBReadFili = File.Exists(CartellaGeneratoXml & "\" & ldata.Fields("NOMEFILEXML").Value)
                            End If
                        End If
                        If Not BBReadFili Then
                            LoggerMess = "Fattura nr " & Rstest.Fields("numeroFattura").Value & " del " & Rstest.Fields("DATAFATTURA").Value & " " & Rstest.Fields("RAGIONESOCIALE").Value
                        Else
                            If Not ControlloDataNumerFIle(CartellaGeneratoXml & "\" & ldata.Fields("NOMEFILEXML").Value, Rstest.Fields("DATAFATTURA").Value, Rstest.Fields("numeroFattura").Value) Then
                                LoggerMess = "Fattura nr " & Rstest.Fields("numeroFattura").Value & " del " & Rstest.Fields("DATAFATTURA").Value & " " & Rstest.Fields("RAGIONESOCIALE").Value & " File generato ma non corretto"
                            End If
                        End If
                    End If
                    ldata.Close()
                    ldata = Nothing

                End If

                ' The first flagged invoice opens a topmost, non-modal message form and ends the
                ' loop, so any later invoices are not checked.
                If Len(LoggerMess) > 0 Then
                    Dim FStampaNoMess As New frmMessaggiofattsenzaml
                    FStampaNoMess.TopMost = True
                    FStampaNoMess.Show()
                    Exit While
                End If
ProxFat2:
                Rstest.MoveNext()
            End While
            Rstest.Close()
            Rstest = Nothing
            Connessione.Close()
            Rstest = Nothing

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaCreazioneFatture", False)
            ' Closes the connection only if it is open, because the error may have happened before
            ' or during Open.
            If (Connessione.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then Connessione.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Finds the sales row (TIPOAV='V') for the given year and header number in T_DatiGenerali and
    ''' returns its internal NTESTATA. It returns 0 when there is no match or an error occurs.
    ''' </summary>
    Function RestituisciNrTestataVendite(AnnoJalvevio As String, NTestataJalvevio As Long) As Long
        Dim ProgressivoInterno As Long = 0
        Dim rsfile As New ADODB.Recordset
        Try

            RiapriDTB()
            VerificaAziendaInJalvevioEnterprise(False)
            rsfile = New ADODB.Recordset
            rsfile.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATAABACO=" & NTestataJalvevio & " AND ANNOABACO='" & Replace(AnnoJalvevio, "'", "''") & "' AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND TIPOAV='V'", Base, 1, 1)
            If Not rsfile.EOF Then
                ProgressivoInterno = rsfile.Fields("NTESTATA").Value
            End If
            rsfile.Close()
            rsfile = Nothing

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "RestituisciNrTestata", False)
        End Try
        Return ProgressivoInterno
    End Function


    ''' <summary>
    ''' Hands the work to CreaFileXML. Any nonzero Stampa becomes True, and the last two flags are
    ''' always passed as False.
    ''' </summary>
    Sub CreaFilexmlDaGestionale(Ntestata As Long, ProgressivoInvio As Long, Stampa As Long)
        Try

            CreaFileXML(Ntestata, ProgressivoInvio, Stampa <> 0, False, False)

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "CreaFilexmlDaGestionale", False)
        End Try
    End Sub


End Class
