' Entry points that let an outside caller open this program's forms and print, delete or check its
' electronic invoices, and ask a remote service for a count. The methods share state such as Base,
' BaseMAG, CodAnaAzienda and frmFattInviodev. Most of them call RiapriDTB and
' VerificaAziendaInJalvevioEnterprise before they read that state, and the form openers also call
' PrimoControlloLicenza first. The caller names a document by its own number and year.
' T_DatiGenerali maps that pair, through NTESTATAABACO and ANNOABACO, to the internal NTESTATA and
' PROGRESSIVOINVIO. Those two values then drive the file lookups, the archive checks and the
' deletes.
Partial Public Class clsImportEsternoJalvevioEnterprise

    ''' <summary>
    ''' Finds the nature code for a VAT code in CODICIIVA on BaseMAG. A non-blank NATURA column
    ''' wins. Otherwise Tipo is mapped, so a null NATURA with Tipo "Esente" gives "N4". An unknown
    ''' code, or a Tipo outside the four cases, returns "". Errors are reported and the value set so
    ''' far is returned.
    ''' </summary>
    Private Function TrovaNatura(ByVal CodIVA As String) As String
        TrovaNatura = ""
        Try
            Dim myrec As New ADODB.Recordset

            ' Single quotes are doubled so the code stays inside the SQL literal. Cursor type 1
            ' and lock type 1 are the ADO keyset cursor and read-only lock.
            myrec.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & Replace(CodIVA, "'", "''") & "'", BaseMAG, 1, 1)
            If Not myrec.EOF Then
                If Not IsDBNull(myrec.Fields("NATURA").Value) Then
                    TrovaNatura = CStr(myrec.Fields("NATURA").Value)
                End If
                ' Trim makes a NATURA made only of spaces count as missing, so the Tipo mapping
                ' still applies.
                If Trim(TrovaNatura) = "" Then
                    Select Case myrec.Fields("Tipo").Value
                        Case "Escluso"
                            TrovaNatura = "N1"
                        Case "Non IVA"
                            TrovaNatura = "N2.2"
                        Case "Non imponibile"
                            TrovaNatura = "N3.1"
                        Case "Esente"
                            TrovaNatura = "N4"
                    End Select
                End If
            End If

            myrec.Close()
            myrec = Nothing

        Catch err As Exception
            GestioneErroreNet(0, err.Message, "TrovaNatura", False)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Opens the company form with CodAnaAzienda already filled in. Show is modeless, so the method
    ''' returns while the form stays open.
    ''' </summary>
    Public Sub ApriAnagraficaAzienda()
        RiapriDTB()
        VerificaAziendaInJalvevioEnterprise(True)
        PrimoControlloLicenza()

        Dim frmNuovaAzienda As New frmAziendaCedente
        frmNuovaAzienda.txtCodiceAz.Text = CodAnaAzienda
        frmNuovaAzienda.Show()
    End Sub

    Public Sub ApriFattura(ByVal NtestataJalvevio As Long, ByVal AnnoJalvevio As String, ByVal TipoAV As String)
        Dim frmNuovaFatturaJALVEVIO As frmFatturadev
        RiapriDTB()
        VerificaAziendaInJalvevioEnterprise(True)
        PrimoControlloLicenza()
        frmNuovaFatturaJALVEVIO = New frmFatturadev
        ' The caller's number, year and TipoAV are turned into the internal header number the form
        ' loads.
        frmNuovaFatturaJALVEVIO.NTestata = TrovaTestataPerJalvevio(NtestataJalvevio, AnnoJalvevio, TipoAV)

        'Il seguente codice serve per non far riaggiornare i numeratori
        frmNuovaFatturaJALVEVIO.NumeratoriAggiornati = True
        frmNuovaFatturaJALVEVIO.Show()
    End Sub

    ''' <summary>
    ''' Keeps a single frmFattInviodev instance. The first Show displays an existing form. If the
    ''' reference is Nothing or the form can no longer be shown, the exception clears the reference.
    ''' A new frmEmesseDEV is then built, and only that new instance gets AttivaGestione(Stato).
    ''' </summary>
    Public Sub ApriInviMassivoXML(ByVal NtestataJalvevio As Long, ByVal AnnoJalvevio As String, ByVal Stato As Short, ByVal ScaricaRicevute As Boolean)
        RiapriDTB()
        VerificaAziendaInJalvevioEnterprise(True)
        PrimoControlloLicenza()
        Try
            frmFattInviodev.Show()
        Catch ex As Exception
            frmFattInviodev = Nothing
        End Try
        If frmFattInviodev Is Nothing Then
            frmFattInviodev = New frmEmesseDEV
            frmFattInviodev.FrmInvioMassivo.AttivaGestione(Stato)
        End If
        ' Only a positive number preselects a document; with 0 or less, any values set on an
        ' earlier call stay as they were.
        If NtestataJalvevio > 0 Then
            frmFattInviodev.FrmInvioMassivo.NTestataJalvevio = NtestataJalvevio
            frmFattInviodev.FrmInvioMassivo.AnnoJalvevio = AnnoJalvevio
        End If
        frmFattInviodev.Focus()
        ' The second Show displays a newly created form; errors from it are ignored.
        Try
            frmFattInviodev.Show()
        Catch ex As Exception

        End Try
        ' Stato picks the tab and the matching list. 1 selects Items(0) and ElencaFatture. 2 or 3
        ' select Items(1) and ElencaFattureFirmaInviare. 4 selects Items(2) and
        ' ElencaFattureInviate. Any other value leaves the tab and list unchanged.
        Select Case Stato
            'In Invii - Fatture Emesse
            Case 1
                frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.SelectedItem = frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.Items(0)
                frmFattInviodev.FrmInvioMassivo.ElencaFatture()

                'In Invii - Fatture Firmate da inviare
            Case 2, 3
                frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.SelectedItem = frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.Items(1)
                frmFattInviodev.FrmInvioMassivo.ElencaFattureFirmaInviare()

                'In Invii - Fatture inviate
            Case 4
                frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.SelectedItem = frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.Items(2)
                frmFattInviodev.FrmInvioMassivo.ElencaFattureInviate()

                ' ScaricaRicevute is only looked at when Stato is 4, after the sent list has been
                ' filled.
                If ScaricaRicevute Then
                    frmFattInviodev.FrmInvioMassivo.VerificaRicevute()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' A new form is created on each call, unlike the reused sending form.
    ''' </summary>
    Public Sub ApriElencoFattureRegistrazione()
        Dim frmRicevutadev As frmRicevuteDev
        RiapriDTB()

        VerificaAziendaInJalvevioEnterprise(True)
        PrimoControlloLicenza()

        frmRicevutadev = New frmRicevuteDev
        frmRicevutadev.FrmElencoFattureContabilita.AttivaGestione()
        frmRicevutadev.Show()
    End Sub

    ''' <summary>
    ''' Prints an invoice in four steps: find its XML file, extract it if signed, find its
    ''' transmission format, then convert and print it with the company stylesheet. TipoAV starts as
    ''' "A" with the FilexmlACQ folder. If no header matches, the purchase branch runs with NTestata
    ''' 0.
    ''' </summary>
    Public Sub StampaFatturaElettronica(ByVal NtestataJalvevio As Long, ByVal AnnoJalvevio As String)
        Dim NTestata As Long
        Try
            RiapriDTB()
            Call VerificaAziendaInJalvevioEnterprise(False)
            Dim NomeCartella As String = CartellaDtb & "\FilexmlACQ"
            Dim NomeFileXmlDaLeggere As String = ""
            Dim NomeFileDaLeggere As String = ""
            Dim NomeFileXmlDaStampare As String = ""
            Dim TipoAV As String = "A"
            Dim MyRec As New ADODB.Recordset
            Dim FoglioStile As String = ""
            Dim txtFormatoTrasmissione As String = ""
            Dim ProgressivoInvio As Long = 0
            MyRec = New ADODB.Recordset
            ' The header is matched by the caller's number and year within the current company;
            ' only the year is quote-escaped.
            MyRec.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATAABACO=" & NtestataJalvevio & " AND ANNOABACO='" & Replace(AnnoJalvevio, "'", "''") & "' AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 1)
            If Not MyRec.EOF Then
                NTestata = MyRec.Fields("NTESTATA").Value
                If Not IsDBNull(MyRec.Fields("PROGRESSIVOINVIO").Value) Then
                    ProgressivoInvio = MyRec.Fields("PROGRESSIVOINVIO").Value
                End If
                If Not IsDBNull(MyRec.Fields("TIPOAV").Value) Then
                    TipoAV = MyRec.Fields("TIPOAV").Value
                End If
            End If
            MyRec.Close()
            MyRec = Nothing
            MyRec = New ADODB.Recordset
            ' Sales documents ("V") are found in FILECREATI by PROGRESSIVOINVIO, column
            ' NOMEFILEXML, under Filexml. Any other TipoAV is looked up in FILECREATIACQ by
            ' NTESTATA, column NOMEFILE, under FilexmlACQ.
            If TipoAV = "V" Then
                NomeCartella = CartellaDtb & "\Filexml"
                MyRec.Open("SELECT * FROM FILECREATI WHERE PROGRESSIVOINVIO=" & ProgressivoInvio & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 1)
                If Not MyRec.EOF Then
                    If Not IsDBNull(MyRec.Fields("NOMEFILEXML").Value) Then
                        NomeFileXmlDaLeggere = NomeCartella & "\" & MyRec.Fields("NOMEFILEXML").Value
                    End If
                End If
                MyRec.Close()
                MyRec = Nothing
            Else
                MyRec.Open("SELECT * FROM FILECREATIACQ WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, 1, 1)
                If Not MyRec.EOF Then
                    If Not IsDBNull(MyRec.Fields("NOMEFILE").Value) Then
                        NomeFileXmlDaLeggere = NomeCartella & "\" & MyRec.Fields("NOMEFILE").Value
                    End If
                End If
                MyRec.Close()
                MyRec = Nothing
            End If

            MyRec = New ADODB.Recordset
            ' FOGLIOSTILE is the stylesheet passed to both conversion and printing; it stays ""
            ' when null or when no company row exists.
            MyRec.Open("SELECT * FROM Aziende WHERE CodiceAZ='" & CodAnaAzienda & "'", Base, 1, 3)
            If Not MyRec.EOF Then
                If Not IsDBNull(MyRec.Fields("FOGLIOSTILE").Value) Then
                    FoglioStile = MyRec.Fields("FOGLIOSTILE").Value
                End If
            End If
            MyRec.Close()
            MyRec = Nothing

            ' An empty path means no file row or a null file name, which gets a different message
            ' from a path whose file is missing on disk.
            If Len(NomeFileXmlDaLeggere) > 0 Then
                If System.IO.File.Exists(NomeFileXmlDaLeggere) = True Then
                    'Inizio verificare se lo devo prima de-firmare
                    Select Case LCase(System.IO.Path.GetExtension(NomeFileXmlDaLeggere))
                        ' The extension is compared in lower case, so ".P7M" also matches.
                        ' EstraiFileFirmato returns the path of the extracted content, and that
                        ' file is read in place of the signed one.
                        Case ".p7m"
                            Dim Filexml As New quaviRel.clsFIleFattureXml

                            NomeFileDaLeggere = Filexml.EstraiFileFirmato(NomeFileXmlDaLeggere)

                            Filexml = Nothing

                        Case Else
                            NomeFileDaLeggere = NomeFileXmlDaLeggere
                    End Select
                    'Fine verificare se lo devo prima de-firmare
                    Try
                        ' The file is deserialized only to read FormatoTrasmissione. Any failure,
                        ' such as a missing header or a file that does not match the schema, falls
                        ' back to "FSM10".
                        Dim serialisattore As New System.Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))
                        Dim recuperato As FatturaElettronicaType
                        ' legge da file
                        Using lettore As New System.IO.StreamReader(NomeFileDaLeggere)
                            recuperato = DirectCast(serialisattore.Deserialize(lettore), FatturaElettronicaType)
                        End Using
                        txtFormatoTrasmissione = recuperato.FatturaElettronicaHeader.DatiTrasmissione.FormatoTrasmissione.ToString
                    Catch ex As Exception
                        txtFormatoTrasmissione = "FSM10"
                    End Try
                    ' Conversion works on the unsigned file and returns the path of the file to
                    ' print.
                    NomeFileXmlDaStampare = ConvertiFileStampa(NomeFileDaLeggere, txtFormatoTrasmissione, FoglioStile)

                    ' The original path, possibly the .p7m, is passed alongside the printable
                    ' file.
                    StampaXml(NomeFileXmlDaStampare, FoglioStile, NomeFileXmlDaLeggere)
                Else
                    MsgBox("File non trovato " & NomeFileXmlDaLeggere, MsgBoxStyle.Information, "Controllo:")
                End If
            Else
                MsgBox("File elettronico non presente in archivio", MsgBoxStyle.Information, "Controllo:")
            End If
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes all rows of one document in the current company unless it is archived. It returns
    ''' False only in the archived case, and True otherwise, even when no header matched. There is
    ''' no Try here, so database errors, including a null ProgressivoInvio field, reach the caller.
    ''' </summary>
    Public Function EliminaDocumento(ByVal NtestataJalvevio As Long, ByVal AnnoJalvevio As String) As Boolean
        EliminaDocumento = True
        Call RiapriDTB()
        VerificaAziendaInJalvevioEnterprise(False)
        Dim NTestata As Long = 0
        ' -1 is what DocumentoArchiviato receives when no header matches; NTestata then stays 0
        ' and the deletes target NTESTATA=0.
        Dim ProgressivoInvio As Long = -1

        Dim MyRec As New ADODB.Recordset
        MyRec.Open("SELECT * FROM T_DATIGENERALI WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATAABACO=" & NtestataJalvevio & " AND ANNOABACO='" & Replace(AnnoJalvevio, "'", "''") & "'", Base, 1, 1)
        If Not MyRec.EOF Then
            NTestata = MyRec.Fields("NTESTATA").Value
            ProgressivoInvio = MyRec.Fields("ProgressivoInvio").Value
        End If
        MyRec.Close()
        MyRec = Nothing

        If DocumentoArchiviato(ProgressivoInvio) = True Then
            EliminaDocumento = False
        Else
            ' Each statement goes through ConvSQL and runs on its own. An exception partway leaves
            ' the rows already deleted gone and the later tables untouched.
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM R_altriDatiGestionali WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))

            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM R_ArticoliFornitore WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM R_Cassa_previdenziale WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM R_Contratti WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM R_Convenzioni WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM R_DatiBeniServizi WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM R_DATIRIEPILOGO WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM R_DDT WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM R_Fatturecollegate WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM R_LineaDDT WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM R_Ordini WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM R_Ricezioni WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))

            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM R_Sconti WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM R_ScontiMaggiorazione WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))

            ' The T_ tables come after the R_ tables. Once T_DatiGenerali is deleted, the caller's
            ' number no longer maps to this document.
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM T_Cessionario WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM T_DatiGenerali WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM T_DatiPagamento WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(BasConvSQL.ConvSQL("DELETE * FROM T_TRASPORTO WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
        End If
    End Function

    ''' <summary>
    ''' Returns True when the document may be changed, meaning DocumentoArchiviato is false for its
    ''' PROGRESSIVOINVIO. Cosa records the last step reached, so an error report shows where it
    ''' failed. On error the result stays True.
    ''' </summary>
    Public Function VerificaModificaDocumento(ByVal NTestataJalvevio As Long, ByVal AnnoJalvevio As String) As Boolean
        Dim MyRec As ADODB.Recordset
        Dim Cosa As String = "0"

        VerificaModificaDocumento = True

        Try
            MyRec = New ADODB.Recordset
            Dim ProgressivoInvio As Long = -1

            Cosa = "1"
            RiapriDTB()

            Cosa = "2"
            Call VerificaAziendaInJalvevioEnterprise(False)

            Cosa = "3"
            MyRec.Open("SELECT * FROM T_DATIGENERALI WHERE NTESTATAABACO=" & NTestataJalvevio & " AND CODICEAZ='" & CodAnaAzienda & "' AND ANNOABACO='" & Replace(AnnoJalvevio, "'", "''") & "'", Base, 1, 1)
            If Not MyRec.EOF Then
                ProgressivoInvio = MyRec.Fields("ProgressivoInvio").Value
            End If
            MyRec.Close()
            MyRec = Nothing
            Cosa = "4"
            ' When no header matches, -1 is checked as the send number.
            VerificaModificaDocumento = Not DocumentoArchiviato(ProgressivoInvio)
            Cosa = "5"
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaModificaDocumento " & Cosa, False)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Passes the connection strings and company code to RaccordoGestionali and returns the string
    ''' its ApriPDC gives. The result is "" on error, reported with the Cosa step.
    ''' </summary>
    Public Function ApriPDC() As String
        Dim RaccordoGestionali As clsRaccordoGestionali.RaccordoGestionali
        ApriPDC = ""
        Dim Cosa As String = "0"

        Try
            Cosa = "1"
            RaccordoGestionali = New clsRaccordoGestionali.RaccordoGestionali

            Cosa = "2"
            RaccordoGestionali.InizializzaDll(BaseConnStr, StrConnessioneTMP, CodAnaAzienda)

            Cosa = "3"
            ApriPDC = RaccordoGestionali.ApriPDC

            Cosa = "4"
            RaccordoGestionali = Nothing

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ApriPDC " & Cosa, False)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Same flow as ApriPDC, but returns the string from RaccordoGestionali.ApriCodiciIVA, or "" on
    ''' error.
    ''' </summary>
    Public Function ApriCodiciIVA() As String
        Dim RaccordoGestionali As clsRaccordoGestionali.RaccordoGestionali
        ApriCodiciIVA = ""
        Try
            RaccordoGestionali = New clsRaccordoGestionali.RaccordoGestionali
            RaccordoGestionali.InizializzaDll(BaseConnStr, StrConnessioneTMP, CodAnaAzienda)

            ApriCodiciIVA = RaccordoGestionali.ApriCodiciIVA

            RaccordoGestionali = Nothing

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ApriCodiciIVA", False)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Returns how many purchase invoices the web service has for the company's VAT number. The
    ''' result is 0 in demo mode, when either authorization is false, when NumeroWB has no case, or
    ''' on error. Each authorization flag is only checked again while it is False, so a True result
    ''' is kept for later calls.
    ''' </summary>
    Public Function NrFattureAcqDaScaricare() As Integer
        NrFattureAcqDaScaricare = 0
        VerificaAziendaInJalvevioEnterprise(False)
        Try
            If VersioneDemoSenzaMess() = False Then
                RiapriDTB()
                If GuidAutorizzato = False Then
                    GuidAutorizzato = VerificaGiudAutorizzato()
                End If

                If GuidAutorizzatoPIVA = False Then
                    GuidAutorizzatoPIVA = VerificaGiudPartitaIVAAutorizzato()
                End If

                If GuidAutorizzato = True Then
                    If GuidAutorizzatoPIVA = True Then
                        Dim StrSql As String
                        Dim RsAziende As ADODB.Recordset
                        Dim Piva As String = ""

                        StrSql = "SELECT * FROM AZIENDE WHERE CODICEAZ='" & CodAnaAzienda & "'"

                        RsAziende = New ADODB.Recordset
                        RsAziende.Open(StrSql, Base, 1, 1)
                        If RsAziende.EOF = False Then
                            ' With no company row, Piva stays "" and is still sent to the service.
                            Piva = RsAziende.Fields("PARTITAIVA").Value
                        End If
                        RsAziende.Close()
                        RsAziende = Nothing

                        ' The service URL is set before the three proxies are created.
                        ImpostaUrlWebService()

                        Dim WB As New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA

                        Dim WBNEW As New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA
                        Dim WBTEST As New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA

                        ' NumeroWB picks one of three service proxies, all of which are created on
                        ' every call; values other than 0, 1 or 2 leave the count at 0.
                        Select Case NumeroWB
                            Case 0
                                NrFattureAcqDaScaricare = WB.ContaFattureACQ(GuidWB, "PASSWORD_SERVIZIO", Piva)
                            Case 1
                                NrFattureAcqDaScaricare = WBNEW.ContaFattureACQ(GuidWB, "PASSWORD_SERVIZIO", Piva)
                            Case 2
                                NrFattureAcqDaScaricare = WBTEST.ContaFattureACQ(GuidWB, "PASSWORD_SERVIZIO", Piva)
                        End Select
                        WB = Nothing
                        WBNEW = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "NrFattureAcqDaScaricare", False)
        Finally
        End Try
    End Function

End Class
