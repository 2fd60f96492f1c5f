' Guard checks and maintenance routines for the electronic invoice workflow, run against the
' shared ADODB connection Base and filtered by the current company code CodAnaAzienda.
' DocumentoArchiviato and DocumentoArchiviatozip decide whether a sent document may still be
' changed. They query FILECREATI and ALTRERICEVUTE and probe receipt files on disk; when the
' operation must be blocked they show a message and return True. AggiornaContatori advances the
' invoice counter in NUMERATORI, ControllaAltreRicevute classifies a receipt file name by its code
' fragment, and VerificaProgrammaFirma with AggiornaFirma records a detected signing program in
' OPZIONI. FormattaPrezzoTotale normalises an amount string, and SistemaDecimaliRigheImportate
' recalculates imported invoice rows through a hidden row form. Exceptions caught in these
' routines go to GestioneErroreNet instead of propagating.
Imports System.IO
Imports ADODB
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports DevExpress.Drawing
Imports System.Web.Services
Imports System.ServiceModel
Imports System.DirectoryServices.AccountManagement
Imports DevExpress.XtraBars
Imports Newtonsoft.Json

Partial Module basModulo

    ''' <summary>
    ''' Root folder for attachments; DocumentoArchiviato builds the archived SDI receipt folder
    ''' beneath it, so it must be assigned before that function is called.
    ''' </summary>
    Public PathAllegati As String

    ''' <summary>
    ''' Returns True when the document with this ProgressivoInvio must not be modified, after
    ''' telling the user why; False lets the caller go ahead. Checks run in a fixed order: archive
    ''' markers first, then receipt files on disk, then the "already sent" fallback. If an exception
    ''' is caught, the function returns whatever value was reached before it.
    ''' </summary>
    Public Function DocumentoArchiviato(ByVal ProgressivoInvio As Long) As Boolean
        'richiamo da varie  sub in frmFileXml
        Try
            ' Each early Exit Function below returns the value assigned so far, so exits that
            ' never set True (rejection file found, SDI error recorded) let the operation proceed.
            DocumentoArchiviato = False
            Dim Rs As ADODB.Recordset
            Dim sPdfScartoFirmato As String = ""
            ' Example: ProgressivoInvio 42 gives PathAllegati & "\RicevuteSDI\0000000042"; receipt
            ' files of SDI sends are looked up in this folder.
            Dim CartellaRicevuteArchiviate As String = PathAllegati & "\RicevuteSDI\" & Format(ProgressivoInvio, "0000000000")
            Dim sPdfRicevutaFirmata As String

            Rs = New ADODB.Recordset
            Dim Accettato As Boolean = False
            Dim Original As Boolean = False
            ' The channel stays PEC unless the FILECREATI row carries a non-empty
            ' IdentificativoSdI.
            Dim TipoInvio As String = "PEC"
            Dim Inviato As Boolean = False


            Rs = New ADODB.Recordset
            ' Two archive markers are checked, and either one is enough: a non-empty
            ' OggettoIDSaveDoc here, or DOCFLY=-1 in the next query. Apostrophes in the company
            ' code are doubled so they cannot end the SQL literal.
            Rs.Open("SELECT * FROM FILECREATI WHERE PROGRESSIVOINVIO=" & ProgressivoInvio & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND LEN(OggettoIDSaveDoc)>0", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                DocumentoArchiviato = True
            End If
            Rs.Close()
            Rs = Nothing

            Rs = New ADODB.Recordset
            Rs.Open("SELECT * FROM FILECREATI WHERE PROGRESSIVOINVIO=" & ProgressivoInvio & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND DOCFLY=-1", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                DocumentoArchiviato = True
            End If
            Rs.Close()
            Rs = Nothing

            ' The archive check comes before the receipt checks, so the conservation message takes
            ' priority over the SDI messages.
            If DocumentoArchiviato Then
                MsgBox("Non è possibile eseguire l'operazione perchè il documento è stato posto in conservazione sostitutiva", MsgBoxStyle.Information, "Controllo:")
                Exit Function
            End If

            Rs = New ADODB.Recordset
            ' Any row in ALTRERICEVUTE for this send sets Original, which skips the
            ' accepted-receipt block further down; the rejection checks still run.
            Rs.Open("SELECT * FROM ALTRERICEVUTE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & ProgressivoInvio & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If Not Rs.EOF Then
                Original = True
            End If
            Rs.Close()
            Rs = Nothing

            Rs = New ADODB.Recordset
            ''lettura filecreati
            Rs.Open("SELECT * FROM FILECREATI WHERE PROGRESSIVOINVIO=" & ProgressivoInvio & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                ''trasmissione via sdi --> identificativo sdi
                ''trasmissione via pec no.

                If Not IsDBNull(Rs.Fields("IdentificativoSdI").Value) Then
                    If Len(Rs.Fields("IdentificativoSdI").Value) > 0 Then
                        TipoInvio = "SDI"
                    End If
                End If

                ' PEC branch: receipt files live under CartellaDtb\Email\ followed by the
                ' ten-digit send number. A recorded e-mail file name marks the document as sent.
                If TipoInvio = "PEC" Then
                    If Not IsDBNull(Rs.Fields("NOMEFILEEMAIL").Value) Then
                        If Len(Rs.Fields("NOMEFILEEMAIL").Value) > 0 Then
                            Inviato = True
                        End If
                    End If

                    If Not IsDBNull(Rs.Fields("NOMEFILESCARTO").Value) Then
                        If Len(Rs.Fields("NOMEFILESCARTO").Value) > 0 Then
                            If Not IsDBNull(Rs.Fields("NOMEFILESCARTO").Value) Then
                                If Len(Rs.Fields("NOMEFILESCARTO").Value) > 0 Then
                                    ' When the rejection file exists, the early exit returns
                                    ' False, so a rejected PEC send may be changed even though the
                                    ' e-mail went out.
                                    sPdfScartoFirmato = CartellaDtb & "\Email\" & Format(CLng(Rs.Fields("PROGRESSIVOINVIO").Value), "0000000000") & "\" & Rs.Fields("NOMEFILESCARTO").Value
                                    If IO.File.Exists(sPdfScartoFirmato) Then
                                        Accettato = True
                                        Rs.Close()
                                        Rs = Nothing
                                        Exit Function
                                    End If

                                End If
                            End If
                            ' In the PEC branch the receipt file is probed only when a rejection
                            ' name is recorded but its file is absent. With no rejection name, the
                            ' flow falls through to the final Inviato check.
                            If Original = False Then
                                sPdfRicevutaFirmata = CartellaDtb & "\Email\" & Format(CLng(Rs.Fields("PROGRESSIVOINVIO").Value), "0000000000") & "\" & Rs.Fields("NOMEFILERICEVUTA").Value
                                If IO.File.Exists(sPdfRicevutaFirmata) Then
                                    DocumentoArchiviato = True
                                    Rs.Close()
                                    Rs = Nothing
                                    MsgBox("Non è possibile eseguire l'operazione perchè il documento è stato accettato correttamente dal sistema SDI", MsgBoxStyle.Information, "Controllo:")
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                Else  ''fatturazione elettronica.  siamo in sdi


                    ' A non-empty ErroreSDI means the send did not go through, so the function
                    ' exits with False and the document stays editable.
                    If Not IsDBNull(Rs.Fields("ErroreSDI").Value) Then
                        If Len(Rs.Fields("ErroreSDI").Value) > 0 Then ''fatturazione elettronica
                            Inviato = False
                            Rs.Close()
                            Rs = Nothing
                            Exit Function
                        End If
                    End If


                    ' An SDI identifier marks the document as sent for the final fallback check.
                    If Not IsDBNull(Rs.Fields("IdentificativoSdI").Value) Then
                        If Len(Rs.Fields("IdentificativoSdI").Value) > 0 Then
                            Inviato = True
                        End If
                    End If

                    ' The rejection file is looked for in the archived receipt folder. A name
                    ' containing "_NE_" is not treated as a rejection, so evaluation goes on to
                    ' the receipt check.
                    If Not IsDBNull(Rs.Fields("NOMEFILESCARTO").Value) Then
                        If Len(Rs.Fields("NOMEFILESCARTO").Value) > 0 Then
                            ''scarto signed
                            sPdfScartoFirmato = CartellaRicevuteArchiviate & "\" & Rs.Fields("NOMEFILESCARTO").Value
                            If IO.File.Exists(sPdfScartoFirmato) Then
                                ''scarto signed
                                If Not Rs.Fields("NOMEFILESCARTO").Value.ToString.Contains("_NE_") Then
                                    Accettato = True
                                    Rs.Close()
                                    Rs = Nothing
                                    Exit Function
                                End If
                            End If
                        End If
                    End If

                    ' An existing receipt file, with no rows in ALTRERICEVUTE, blocks the
                    ' operation with the "accepted" message.
                    If Not IsDBNull(Rs.Fields("NOMEFILERICEVUTA").Value) Then
                        If Len(Rs.Fields("NOMEFILERICEVUTA").Value) > 0 Then ''fatturazione elettronica
                            If Original = False Then

                                sPdfRicevutaFirmata = CartellaRicevuteArchiviate & "\" & Rs.Fields("NOMEFILERICEVUTA").Value
                                If IO.File.Exists(sPdfRicevutaFirmata) Then

                                    DocumentoArchiviato = True
                                    Rs.Close()
                                    Rs = Nothing
                                    MsgBox("Non è possibile eseguire l'operazione perchè il documento è stato accettato correttamente dal sistema SDI", MsgBoxStyle.Information, "Controllo:")
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Rs.Close()
            Rs = Nothing


            ' Fallback: a document marked as sent that reached this point without an early exit is
            ' blocked with the "sent" message. Example: an SDI row with IdentificativoSdI set, no
            ' ErroreSDI and no receipt files on disk returns True here.
            If Inviato Then
                If DocumentoArchiviato = False Then
                    If Accettato = False Then
                        MsgBox("Non è possibile eseguire l'operazione perchè il documento è stato inviato al sistema SDI", MsgBoxStyle.Information, "Controllo:")
                        DocumentoArchiviato = True
                        Exit Function
                    End If
                End If
            End If

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "DocumentoArchiviato", False)
        End Try
    End Function

    ''' <summary>
    ''' Batch counterpart of DocumentoArchiviato, keyed on PROGRESSIVOINVIOZIP. It runs the same
    ''' archive checks, then looks for receipts only in the CartellaDtb e-mail folder, and finally
    ''' asks for confirmation when the selected status is "4". Returns True to block.
    ''' </summary>
    Public Function DocumentoArchiviatozip(ByVal PROGRESSIVOINVIOZIP As Long, ByVal StatoNumericoSelezionato As String) As Boolean
        'richiamo da varie  sub in frmFileXml
        Try
            Dim Rs As ADODB.Recordset
            Dim sPdfScartoFirmato As String = ""
            Dim sPdfRicevutaFirmata As String

            Rs = New ADODB.Recordset
            Dim Accettato As Boolean = False
            Dim OriginalFatture As Boolean = False


            Rs = New ADODB.Recordset
            Rs.Open("SELECT * FROM FILECREATI WHERE PROGRESSIVOINVIOZIP=" & PROGRESSIVOINVIOZIP & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND LEN(OggettoIDSaveDoc)>0", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                DocumentoArchiviatozip = True
            End If
            Rs.Close()
            Rs = Nothing

            Rs = New ADODB.Recordset
            Rs.Open("SELECT * FROM FILECREATI WHERE PROGRESSIVOINVIOZIP=" & PROGRESSIVOINVIOZIP & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND DOCFLY=-1", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                DocumentoArchiviatozip = True
            End If
            Rs.Close()
            Rs = Nothing

            If DocumentoArchiviatozip Then
                MsgBox("Non è possibile eseguire l'operazione perchè il documento è stato posto in conservazione sostitutiva", MsgBoxStyle.Information, "Controllo:")
                Exit Function
            End If

            Rs = New ADODB.Recordset
            ' Any row found sets OriginalFatture, which skips the receipt block below.
            Rs.Open("SELECT * FROM ALTRERICEVUTE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & PROGRESSIVOINVIOZIP & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If Not Rs.EOF Then
                OriginalFatture = True
            End If
            Rs.Close()
            Rs = Nothing

            Rs = New ADODB.Recordset
            ''lettura filecreati
            Rs.Open("SELECT * FROM FILECREATI WHERE PROGRESSIVOINVIOZIP=" & PROGRESSIVOINVIOZIP & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND LEN(NOMEFILERICEVUTA)>0", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                If Not IsDBNull(Rs.Fields("NOMEFILESCARTO").Value) Then
                    If Len(Rs.Fields("NOMEFILESCARTO").Value) > 0 Then
                        sPdfScartoFirmato = CartellaDtb & "\Email\" & Format(CLng(Rs.Fields("PROGRESSIVOINVIOZIP").Value), "0000000000") & "\" & Rs.Fields("NOMEFILESCARTO").Value
                        If IO.File.Exists(sPdfScartoFirmato) Then
                            Accettato = True
                        End If
                    End If
                End If

                If OriginalFatture = False And Accettato = False Then
                    ' Example: batch 7 gives CartellaDtb & "\Email\0000000007\" followed by the
                    ' receipt file name.
                    sPdfRicevutaFirmata = CartellaDtb & "\Email\" & Format(CLng(Rs.Fields("PROGRESSIVOINVIOZIP").Value), "0000000000") & "\" & Rs.Fields("NOMEFILERICEVUTA").Value
                    If IO.File.Exists(sPdfRicevutaFirmata) Then
                        DocumentoArchiviatozip = True
                        Rs.Close()
                        Rs = Nothing
                        MsgBox("Non è possibile eseguire l'operazione perchè il documento è stato accettato correttamente dal sistema SDI", MsgBoxStyle.Information, "Controllo:")
                        Exit Function
                    End If
                End If
            End If
            Rs.Close()
            Rs = Nothing


            ' For status "4" with nothing blocking so far, the user must confirm. The default
            ' button is the second one (No); answering No returns True and blocks, while Yes
            ' leaves False.
            If StatoNumericoSelezionato = "4" Then
                If DocumentoArchiviatozip = False Then
                    If MsgBox("Attenzione, la modifica dello stato di un documento già inviato può generare un disallineamento della numerazione delle fatture con il sistema SDI, confermi?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Controllo:") = vbNo Then
                        DocumentoArchiviatozip = True
                    End If
                End If
            End If

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "DocumentoArchiviatozip", False)
        End Try
    End Function

    ''' <summary>
    ''' Increments the invoice counter for a company. TipoNumerazioneAz returning "1" keeps a single
    ''' counter stored under year "0000", "2" leaves NUMERATORI untouched, and any other value uses
    ''' ANNO as given. Example: a year with no row gets a new row with ULTIMONREMESSO 1, and the
    ''' next call raises it to 2.
    ''' </summary>
    Public Sub AggiornaContatori(ByVal ANNO As String, ByVal CodiceAzienda As String)
        Dim RsContatori As ADODB.Recordset
        Try
            Dim TipoNumerazione As String = TipoNumerazioneAz()

            If TipoNumerazione = "1" Then
                ANNO = "0000"
            End If

            If TipoNumerazione = "2" Then
                Exit Sub
            End If

            RsContatori = New ADODB.Recordset
            ' A keyset cursor with optimistic locking lets the routine either edit the found row
            ' or add a new one, then save with a single Update.
            RsContatori.Open("SELECT * FROM NUMERATORI WHERE CODICEAZ='" & Replace(CodiceAzienda, "'", "''") & "' AND ANNO='" & Replace(ANNO, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If RsContatori.EOF = True Then
                RsContatori.AddNew()
                RsContatori.Fields("ULTIMONREMESSO").Value = 1
                RsContatori.Fields("CODICEAZ").Value = CodiceAzienda
                RsContatori.Fields("ANNO").Value = ANNO
            Else
                RsContatori.Fields("ULTIMONREMESSO").Value = CLng(RsContatori.Fields("ULTIMONREMESSO").Value) + 1
            End If
            RsContatori.Update()
            RsContatori.Close()
            RsContatori = Nothing
        Catch Err As Exception
            GestioneErroreNet(0, Err.Message, "basCostanti - AggiornaContatori", False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the file name contains any of seven receipt codes, such as "_NE_" or
    ''' "_AT_"; a name with none of them returns False. Every test runs even after a match, and a
    ''' later match never resets the result.
    ''' </summary>
    Public Function ControllaAltreRicevute(ByVal Oggetto As Object) As Boolean
        ControllaAltreRicevute = False
        Try
            ' InStr is 1-based and returns 0 when the fragment is absent, hence the > 0 test.
            Dim PosizioneCarattere As Integer = InStr(1, Oggetto, "_MT_")
            If PosizioneCarattere > 0 Then
                ControllaAltreRicevute = True
            End If
            PosizioneCarattere = InStr(1, Oggetto, "_EC_")
            If PosizioneCarattere > 0 Then
                ControllaAltreRicevute = True
            End If
            ' notifica di esito
            PosizioneCarattere = InStr(1, Oggetto, "_NE_")
            If PosizioneCarattere > 0 Then
                ControllaAltreRicevute = True
            End If
            PosizioneCarattere = InStr(1, Oggetto, "_SE_")
            If PosizioneCarattere > 0 Then
                ControllaAltreRicevute = True
            End If
            PosizioneCarattere = InStr(1, Oggetto, "_MC_")
            If PosizioneCarattere > 0 Then
                ControllaAltreRicevute = True
            End If
            PosizioneCarattere = InStr(1, Oggetto, "_DT_")
            If PosizioneCarattere > 0 Then
                ControllaAltreRicevute = True
            End If
            ' avvenuta trasmissione
            PosizioneCarattere = InStr(1, Oggetto, "_AT_")
            If PosizioneCarattere > 0 Then
                ControllaAltreRicevute = True
            End If

        Catch Err As Exception
            GestioneErroreNet(0, Err.Message, "ControllaAltreRicevute", False)
        End Try
    End Function
    ''' <summary>
    ''' Auto-detects a signing program only when all five path fields read from OPZIONI are empty,
    ''' including when the table has no row. It probes fixed install locations product by product,
    ''' the 32-bit Program Files folder before the 64-bit one, and stores the first executable found
    ''' through AggiornaFirma. If none exists, nothing is written.
    ''' </summary>
    Public Sub VerificaProgrammaFirma()
        Try
            Dim Rs As ADODB.Recordset
            Dim Dike As String = ""
            Dim Aruba As String = ""
            Dim Altro As String = ""
            Dim FirmaCerta As String = ""
            Dim FileProtector As String = ""

            Rs = New ADODB.Recordset
            Rs.Open("SELECT * FROM OPZIONI", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                Dike = Rs.Fields("Dike").Value
                Aruba = Rs.Fields("aruba").Value
                Altro = Rs.Fields("altro").Value
                FirmaCerta = Rs.Fields("firmacerta").Value
                FileProtector = Rs.Fields("FILEPROTECTOR").Value
            End If
            Rs.Close()
            Rs = Nothing

            ' Any configured path, even one of the five, skips detection entirely, so a user
            ' choice is never overwritten.
            If Len(Dike) = 0 And Len(Aruba) = 0 And Len(Altro) = 0 And Len(FirmaCerta) = 0 And Len(FileProtector) = 0 Then
                Dike = "C:\Program Files (x86)\InfoCert\Dike 6\Dike.exe"
                If IO.File.Exists(Dike) Then
                    AggiornaFirma(Dike, "DIKE")
                    Exit Sub
                End If

                Dike = "C:\Program Files\InfoCert\Dike 6\Dike.exe"
                If IO.File.Exists(Dike) Then
                    AggiornaFirma(Dike, "DIKE")
                    Exit Sub
                End If


                FirmaCerta = "C:\Program Files (x86)\FirmaCerta\fcsign.exe"
                If IO.File.Exists(FirmaCerta) Then
                    AggiornaFirma(FirmaCerta, "FirmaCerta")
                    Exit Sub
                End If

                FirmaCerta = "C:\Program Files\FirmaCerta\fcsign.exe"
                If IO.File.Exists(FirmaCerta) Then
                    AggiornaFirma(FirmaCerta, "FirmaCerta")
                    Exit Sub
                End If

                Aruba = "C:\Program Files (x86)\ArubaSign\users\apps\sign.exe"
                If IO.File.Exists(Aruba) Then
                    AggiornaFirma(Aruba, "Aruba")
                    Exit Sub
                End If

                Aruba = "C:\Program Files\ArubaSign\users\apps\sign.exe"
                If IO.File.Exists(Aruba) Then
                    AggiornaFirma(Aruba, "Aruba")
                    Exit Sub
                End If

                FileProtector = "C:\Program Files (x86)\Actalis\FP6\FileProtector.exe"
                If IO.File.Exists(FileProtector) Then
                    AggiornaFirma(FileProtector, "FILEPROTECTOR")
                    Exit Sub
                End If

                FileProtector = "C:\Program Files\Actalis\FP6\FileProtector.exe"
                If IO.File.Exists(FileProtector) Then
                    AggiornaFirma(FileProtector, "FILEPROTECTOR")
                    Exit Sub
                End If
            End If

        Catch Err As Exception
            GestioneErroreNet(0, Err.Message, "VerificaProgrammaFirma", True)
        End Try
    End Sub
    ''' <summary>
    ''' Writes one signing program into the first OPZIONI row, or a new row if the table is empty.
    ''' All five path fields are cleared and nopin and marca reset to False before Campo is set, so
    ''' only the detected program remains configured. Campo must be one of those column names.
    ''' </summary>
    Private Sub AggiornaFirma(ByVal NomeFile As String, ByVal Campo As String)
        Try
            Dim Rs As ADODB.Recordset

            Rs = New ADODB.Recordset
            Rs.Open("SELECT * FROM OPZIONI", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If Rs.EOF Then
                Rs.AddNew()
            End If

            Rs.Fields("dike").Value = ""
            Rs.Fields("ARUBA").Value = ""
            Rs.Fields("ALTRO").Value = ""
            Rs.Fields("firmacerta").Value = ""
            Rs.Fields("FILEPROTECTOR").Value = ""
            Rs.Fields("nopin").Value = False
            Rs.Fields("marca").Value = False

            Rs.Fields(Campo).Value = NomeFile


            Rs.Update()
            Rs.Close()
            Rs = Nothing

        Catch Err As Exception
            GestioneErroreNet(0, Err.Message, "AggiornaFirma", True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns "0,00" for empty or non-numeric input. Otherwise it returns the value with two
    ''' decimals, formatted by FormatNumber using regional defaults for grouping and separators; for
    ''' example "1234,5" becomes "1.234,50" under Italian settings. If the conversion throws, the
    ''' input is returned unchanged after the error is reported.
    ''' </summary>
    Public Function FormattaPrezzoTotale(ByVal Prezzototale As String) As String
        Dim sPrezzoTotale As String = Prezzototale


        If Len(Prezzototale) = 0 Then
            sPrezzoTotale = "0,00"
        Else
            ' IsNumeric follows the current culture, so a value valid in one locale may fall back
            ' to "0,00" in another.
            If IsNumeric(Prezzototale) = False Then
                sPrezzoTotale = "0,00"
            Else
                Try
                    sPrezzoTotale = FormatNumber(CDec(Prezzototale), 2, , , )
                Catch ex As Exception
                    GestioneErroreNet(0, ex.Message, "Prezzototale", True)
                End Try
            End If
        End If

        Return sPrezzoTotale

    End Function

    ''' <summary>
    ''' Recalculates and saves every row of invoice NTestata for the current company by replaying it
    ''' through frmFTRigheDEV, so imported rows get the totals and decimals the row form computes.
    ''' </summary>
    Public Sub SistemaDecimaliRigheImportate(ByVal NTestata As Long)
        Try
            Dim Rs As ADODB.Recordset
            ' The row numbers are gathered and the recordset is closed before any form is opened,
            ' so each Salva runs while this routine holds no cursor on R_DATIBENISERVIZI.
            Dim ColRighe As Collection = New Collection

            Rs = New ADODB.Recordset
            Rs.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            While Not Rs.EOF
                ColRighe.Add(Rs.Fields("NRIGO").Value)
                Rs.MoveNext()
            End While
            Rs.Close()
            Rs = Nothing

            ' VB Collection indexes start at 1, so the loop runs from 1 to Count.
            For I As Integer = 1 To ColRighe.Count
                Dim FRRighe As FatturaPA.frmFTRigheDEV = New FatturaPA.frmFTRigheDEV
                ' CaricaRigo must run before CalcolaPrezzoTotale and Salva, because those act on
                ' the row it loads.
                FRRighe.CaricaRigo(NTestata, CLng(ColRighe.Item(I)), False, False, False, "")
                ' The form is shrunk to zero size and hidden so its calculation and save logic run
                ' without appearing on screen.
                FRRighe.Width = 0
                FRRighe.Height = 0
                FRRighe.Visible = False
                FRRighe.Hide()
                FRRighe.CalcolaPrezzoTotale()
                FRRighe.Salva()
                ' Errors from closing or disposing a form are ignored. An error while loading,
                ' calculating or saving goes to the outer handler instead and ends the loop, so
                ' later rows are left unprocessed.
                Try
                    FRRighe.Close()
                    FRRighe.Dispose()
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "SistemaDecimaliRigheImportate", True)
        End Try

    End Sub

End Module
