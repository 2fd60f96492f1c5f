' Entry points that an external management program calls to open this application's forms, delete
' or unlink electronic invoice records, print an invoice XML file and look up VAT and account
' data. Most public methods first set the shared origin marker PROGRAMMADIORIGINE to "GESTIONALE"
' (and often GuidWB), call RiapriDTB and then VerificaAziendaMAGestionale with the caller's
' company code, and only then read CodAnaAzienda or open forms. The send and receive list forms
' are cached in shared fields, reused across calls and released by ChiudiForm. Lookups go through
' ComandoParametri, which binds user-supplied codes as "?" parameters while company codes are
' concatenated into the SQL text.
Imports ADODB
Imports quaviRel

Partial Public Class clsImportEsternoGestionale

    ''' <summary>
    ''' Builds a command on the given connection whose positional "?" placeholders are bound, in
    ''' order, to the supplied values, each as an input wide-string parameter.
    ''' </summary>
    Private Function ComandoParametri(Connessione As ADODB.Connection, Sql As String, ParamArray Valori() As String) As ADODB.Command
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = Connessione
        cmd.CommandText = Sql
        For Each Valore As String In Valori
            ' A Nothing value is bound as an empty string.
            Dim Testo As String = If(Valore, "")
            ' The declared size is the text length but never below 1, so an empty value still gets
            ' a positive size; "ABC" is declared with size 3.
            cmd.Parameters.Append(cmd.CreateParameter("", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Testo)), Testo))
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Returns the nature code for a VAT code of the current management company (CodiceAzG), read
    ''' from BaseMAG, which must already be open.
    ''' </summary>
    Private Function TrovaNatura(CodIVA As String) As String
        Dim rsArt As ADODB.Recordset
        Dim Natura As String = ""
        Try
            rsArt = New ADODB.Recordset
            rsArt.Open(ComandoParametri(BaseMAG, "SELECT * FROM CODICIIVA WHERE CodiceIVA=? AND CODICEAZ=" & CodiceAzG & "", CodIVA), , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not rsArt.EOF Then
                If Not IsDBNull(rsArt!NATURA) Then
                    Natura = rsArt!NATURA
                End If
                ' When the NATURA column is null or empty, the code is derived from the Tipo text:
                ' "Escluso" gives N1, "Non IVA" N2.2, "Non imponibile" N3.1, "Esente" N4; any
                ' other Tipo, or no matching row, leaves an empty string.
                If Len(Natura) = 0 Then
                    Select Case rsArt!Tipo
                        Case "Escluso"
                            Natura = "N1"
                        Case "Non IVA"
                            Natura = "N2.2"
                        Case "Non imponibile"
                            Natura = "N3.1"
                        Case "Esente"
                            Natura = "N4"
                    End Select
                End If
            End If
            rsArt.Close()
            rsArt = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "TrovaNatura", False)
        End Try
        Return Natura
    End Function
    ''' <summary>
    ''' Returns the VAT code description only when the row has a non-empty NATURA column. A row with
    ''' NATURA null and Tipo "Esente" gets "N4" from TrovaNatura but an empty description here.
    ''' </summary>
    Private Function TrovaDescrizioneIVA(CodIVA As String) As String
        Dim rsArt As ADODB.Recordset
        Dim Descrizione As String = ""
        Try
            rsArt = New ADODB.Recordset
            rsArt.Open(ComandoParametri(BaseMAG, "SELECT * FROM CODICIIVA WHERE CodiceIVA=? AND CODICEAZ=" & CodiceAzG & "", CodIVA), , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not rsArt.EOF Then
                If Not IsDBNull(rsArt!NATURA) Then
                    If Len(rsArt!NATURA) > 0 Then
                        If Not IsDBNull(rsArt!Descrizione) Then
                            Descrizione = rsArt!Descrizione
                        End If
                    End If
                End If
            End If
            rsArt.Close()
            rsArt = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "TrovaNatura", False)
        End Try
        Return Descrizione
    End Function


    ''' <summary>
    ''' Opens the company registry form without blocking the caller, after the common setup
    ''' sequence.
    ''' </summary>
    Public Sub ApriAnagraficaAzienda(CodiceAzienda As Long, GuiDGestionale As String)
        GuidWB = GuiDGestionale
        PROGRAMMADIORIGINE = "GESTIONALE"
        RiapriDTB()
        VerificaAziendaMAGestionale(CodiceAzienda, True)
        Dim f As New frmAziendaCedente
        ' CodAnaAzienda is read only after VerificaAziendaMAGestionale has run for the requested
        ' company.
        f.txtCodiceAz.Text = CodAnaAzienda
        f.Show()

    End Sub
    ''' <summary>
    ''' Opens the invoice form modally for the given header number on the third tab, with numbering
    ''' marked as already updated and the check button hidden.
    ''' </summary>
    Public Sub ApriFatturaCIGCUP(NtestataPA As Long, CodiceAzienda As Long, GuiDGestionale As String, TipoAV As String)
        GuidWB = GuiDGestionale
        PROGRAMMADIORIGINE = "GESTIONALE"
        RiapriDTB()
        VerificaAziendaMAGestionale(CodiceAzienda, True)
        Dim f1 As New frmFatturadev
        f1.NTestata = NtestataPA
        f1.NumeratoriAggiornati = True
        f1.tabFattura.SelectedIndex = 2
        f1.cmdControlla.Visible = False
        f1.ShowDialog()


    End Sub
    ''' <summary>
    ''' Shows the bulk send form, reusing the cached instance when it still works, and selects the
    ''' section matching Stato.
    ''' </summary>
    Public Sub ApriInviMassivoXML(NtestataJalvevio As Long, CodiceAz As Long, Stato As Int16, GuiDGestionale As String, VerificaRicevute As Boolean)
        Dim Esito As Boolean = False
        GuidWB = GuiDGestionale
        PROGRAMMADIORIGINE = "GESTIONALE"
        RiapriDTB()
        VerificaAziendaMAGestionale(CodiceAz, True)
        PrimoControlloLicenza()
        Try
            ' Show doubles as an existence probe: when the cached form is Nothing or can no longer
            ' be shown, the exception clears the field so a new form is built below.
            frmFattInviodev.Show()
        Catch ex As Exception
            frmFattInviodev = Nothing
        End Try
        If frmFattInviodev Is Nothing Then
            ' AttivaGestione runs only for a newly created form; a reused form keeps the state it
            ' already had.
            frmFattInviodev = New frmEmesseDEV
            frmFattInviodev.FrmInvioMassivo.AttivaGestione(Stato)
        End If
        ' A positive header number is handed to the form with an empty year; zero or negative
        ' leaves any earlier value in place.
        If NtestataJalvevio > 0 Then
            frmFattInviodev.FrmInvioMassivo.NTestataJalvevio = NtestataJalvevio
            frmFattInviodev.FrmInvioMassivo.AnnoJalvevio = ""
        End If
        frmFattInviodev.Focus()
        Try
            frmFattInviodev.Show()
        Catch ex As Exception
        End Try
        ' Stato 1 selects the first menu item and lists invoices, 2 or 3 the second item and the
        ' invoices to sign or send, 4 the third item and sent invoices, plus receipt checking when
        ' VerificaRicevute is True; other values change neither.
        Select Case Stato
            Case 1

                frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.SelectedItem = frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.Items(0)
                frmFattInviodev.FrmInvioMassivo.ElencaFatture()
            Case 2, 3
                frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.SelectedItem = frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.Items(1)
                frmFattInviodev.FrmInvioMassivo.ElencaFattureFirmaInviare()
            Case 4
                frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.SelectedItem = frmFattInviodev.FrmInvioMassivo.OfficeNavigationBarMenu.Items(2)
                frmFattInviodev.FrmInvioMassivo.ElencaFattureInviate()
                If VerificaRicevute Then
                    frmFattInviodev.FrmInvioMassivo.VerificaRicevute()
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Deletes every record of the invoice linked to the caller's document and returns False,
    ''' without deleting, when the send progressive is reported as archived.
    ''' </summary>
    Public Function EliminaDocumento(NtestataJalvevio As Long, CodiceAz As Long, TipoAV As String) As Boolean
        PROGRAMMADIORIGINE = "GESTIONALE"
        Dim Esito As Boolean = True
        RiapriDTB()
        VerificaAziendaMAGestionale(CodiceAz, False)

        Dim NTestata As Long
        Dim ProgressivoInvio As Long = -1
        Dim rs As New ADODB.Recordset
        ' The caller's document number and type select the invoice header of the current company;
        ' with no match NTestata stays 0 and ProgressivoInvio stays -1, which is then passed to
        ' DocumentoArchiviato.
        rs.Open(ComandoParametri(Base, "SELECT * FROM T_DATIGENERALI WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATAABACO=" & NtestataJalvevio & " AND TIPOAV=?", TipoAV), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        If Not rs.EOF Then
            NTestata = rs("NTESTATA").Value
            ProgressivoInvio = rs("ProgressivoInvio").Value
        End If
        rs.Close()
        rs = Nothing
        If DocumentoArchiviato(ProgressivoInvio) Then
            Esito = False
        Else
            ' Eighteen separate deletes, detail tables first and header tables last, each filtered
            ' by company and header number; they run without a transaction, and since the method
            ' has no error handler a failure propagates to the caller with earlier deletes already
            ' done.
            Base.Execute(ConvSQL("DELETE * FROM R_altriDatiGestionali WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM R_ArticoliFornitore WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM R_Cassa_previdenziale WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM R_Contratti WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM R_Convenzioni WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM R_DatiBeniServizi WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM R_DATIRIEPILOGO WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM R_DDT WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM R_Fatturecollegate WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM R_LineaDDT WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM R_Ordini WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM R_Ricezioni WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM R_Sconti WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM R_ScontiMaggiorazione WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM T_Cessionario WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM T_DatiGenerali WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM T_DatiPagamento WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))
            Base.Execute(ConvSQL("DELETE * FROM T_TRASPORTO WHERE CODICEAZ='" & CodAnaAzienda & "' AND NTESTATA=" & NTestata & "", True, False))

        End If
        Return Esito
    End Function
    ''' <summary>
    ''' Returns True when the caller's document may still be changed, meaning its invoice's send
    ''' progressive is not archived.
    ''' </summary>
    Public Function VerificaModificaDocumento(NTestataJalvevio As Long, CodiceAz As Long, TipoAV As String) As Boolean
        PROGRAMMADIORIGINE = "GESTIONALE"
        Dim Esito As Boolean = True
        Try

            Dim rs As New ADODB.Recordset
            Dim ProgressivoInvio As Long = -1
            RiapriDTB()
            VerificaAziendaMAGestionale(CodiceAz, False)
            rs.Open(ComandoParametri(Base, "SELECT * FROM T_DATIGENERALI WHERE NTESTATAABACO=" & NTestataJalvevio & " AND CODICEAZ='" & CodAnaAzienda & "' AND TIPOAV=?", TipoAV), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not rs.EOF Then
                ProgressivoInvio = rs("ProgressivoInvio").Value

            End If
            rs.Close()
            rs = Nothing
            ' Without a matching header the progressive stays -1, so the answer depends on
            ' DocumentoArchiviato(-1).
            Esito = Not DocumentoArchiviato(ProgressivoInvio)
        Catch ex As Exception
            ' On any error the failure is logged and the initial True is returned.
            GestioneErroreNet(0, ex.Message, "VerificaModificaDocumento", False)
        End Try
        Return Esito
    End Function

    ''' <summary>
    ''' Removes the link between purchase invoices and the caller's document number by setting
    ''' NTESTATAABACO to 0.
    ''' </summary>
    Public Sub ScollegaFatturaAcquisto(Ntestata As Long)

        PROGRAMMADIORIGINE = "GESTIONALE"
        Try
            RiapriDTB()
            ' The filter has only the document number and TIPOAV 'A', with no company condition,
            ' so matching purchase rows of every company are unlinked.
            Base.Execute("UPDATE T_DATIGENERALI SET NTESTATAABACO=0 WHERE NTESTATAABACO=" & Ntestata & " AND TIPOAV='A'")
            Base.Close()
            Base.Open()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ScollegaFatturaAcquisto", False)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the received invoices form for registration, reusing the cached instance through the
    ''' same Show probe as the send form.
    ''' </summary>
    Public Sub ApriElencoFattureRegistrazione(CodiceAz As Long, GuiDGestionale As String, VerificaSdi As Boolean)

        GuidWB = GuiDGestionale
        PROGRAMMADIORIGINE = "GESTIONALE"
        RiapriDTB()
        VerificaAziendaMAGestionale(CodiceAz, False)
        PrimoControlloLicenza()
        Try
            frmFattRicezione.Show()
        Catch ex As Exception
            frmFattRicezione = Nothing
        End Try
        ' A new form is activated and told the caller's company code; VerificaSdi is not applied
        ' to it.
        If frmFattRicezione Is Nothing Then
            frmFattRicezione = New frmRicevuteDev
            frmFattRicezione.FrmElencoFattureContabilita.AttivaGestione()
            frmFattRicezione.FrmElencoFattureContabilita.CodiceAzEsterno = CodiceAz
        Else
            ' On a reused form, VerificaSdi runs the menu command that imports invoices from the
            ' SDI system.
            If VerificaSdi Then
                frmFattRicezione.FrmElencoFattureContabilita.ComandiMenu("Importa fatture da sistema SDI")

            End If
        End If
        frmFattRicezione.Focus()
        Try
            frmFattRicezione.Show()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Disposes both cached forms, ignoring errors such as a field already being Nothing, and
    ''' clears the fields so the next open call creates fresh forms.
    ''' </summary>
    Public Sub ChiudiForm()
        Try
            frmFattInviodev.Dispose()
        Catch ex As Exception
        End Try
        frmFattInviodev = Nothing
        Try
            frmFattRicezione.Dispose()
        Catch ex As Exception
        End Try
        frmFattRicezione = Nothing
    End Sub
    ''' <summary>
    ''' After the common setup and licence check, shows the privacy notice form modally; errors are
    ''' logged with an empty routine name.
    ''' </summary>
    Public Sub ApriFormContratto(CodiceAz As Long, GuiDGestionale As String)
        Try
            GuidWB = GuiDGestionale
            PROGRAMMADIORIGINE = "GESTIONALE"
            RiapriDTB()
            VerificaAziendaMAGestionale(CodiceAz, False)
            PrimoControlloLicenza()
            Dim Form1 As New frmAvvisoPrivacy
            Form1.ShowDialog()

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Same sequence as ApriFormContratto, showing the free conservation form modally.
    ''' </summary>
    Public Sub ApriFormConservazione(CodiceAz As Long, GuiDGestionale As String)
        Try
            GuidWB = GuiDGestionale
            PROGRAMMADIORIGINE = "GESTIONALE"
            RiapriDTB()
            VerificaAziendaMAGestionale(CodiceAz, False)
            PrimoControlloLicenza()
            Dim Form1 As New frmConservazioneGratuita
            Form1.ShowDialog()

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "", False)
        End Try


    End Sub
    ''' <summary>
    ''' Prints an invoice XML or signed .p7m file using the company's style sheet and the
    ''' transmission format read from the file itself.
    ''' </summary>
    Public Sub StampaFatturaElettronica(NomeFilexml As String, GuiDGestionale As String, CodiceAz As Long)
        Try
            GuidWB = GuiDGestionale
            PROGRAMMADIORIGINE = "GESTIONALE"

            RiapriDTB()
            VerificaAziendaMAGestionale(CodiceAz, False)
            PrimoControlloLicenza()
            Dim FileDaImportare As String = ""
            Dim FileX As String = ""
            Dim rs99 As New ADODB.Recordset
            Dim FoglioStile As String = ""
            Dim FormatoTrasmissione As String = ""
            rs99 = New ADODB.Recordset
            ' Only the FOGLIOSTILE column is read; without a company row or with a null value the
            ' style sheet stays an empty string.
            rs99.Open("SELECT * FROM Aziende WHERE CodiceAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            If Not rs99.EOF Then
                If Not IsDBNull(rs99!FOGLIOSTILE) Then
                    FoglioStile = rs99!FOGLIOSTILE
                End If

            End If
            rs99.Close()
            rs99 = Nothing
            If Len(NomeFilexml) > 0 Then
                ' The extension test ignores case, so ".P7M" also goes through signature
                ' extraction; every other extension is used as given.
                Select Case LCase(IO.Path.GetExtension(NomeFilexml))

                    Case ".p7m"
                        Dim efx As New clsFIleFattureXml
                        FileDaImportare = efx.EstraiFileFirmato(NomeFilexml)
                        efx = Nothing

                    Case Else

                        FileDaImportare = NomeFilexml
                End Select
                Try
                    ' The file is deserialized as FatturaElettronicaType only to read
                    ' FormatoTrasmissione from its header.
                    Dim xmls As New Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))
                    Dim altreFatture As FatturaElettronicaType = Nothing
                    Using objStreamReader As New System.IO.StreamReader(FileDaImportare)
                        altreFatture = CType(xmls.Deserialize(objStreamReader), FatturaElettronicaType)
                        objStreamReader.Close()
                    End Using
                    FormatoTrasmissione = altreFatture.FatturaElettronicaHeader.DatiTrasmissione.FormatoTrasmissione.ToString
                Catch ex As Exception
                    ' Any failure, such as unreadable XML or a missing header section, falls back
                    ' to the format "FSM10" so printing still goes ahead.
                    FormatoTrasmissione = "FSM10"
                End Try
                ' The extracted XML is converted; the preview also gets the original file name.
                FileX = ConvertiFileStampa(FileDaImportare, FormatoTrasmissione, FoglioStile)
                StampaXml(FileX, FoglioStile, NomeFilexml)

            Else
                ' An empty file name shows a message and prints nothing.
                MsgBox("Generare il file xml prima di stampare", MsgBoxStyle.Information, "Controllo:")
            End If
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns an account description for the given management company; its CodiceAzG parameter,
    ''' not the shared value, goes into the SQL.
    ''' </summary>
    Public Function RestituisciDescrizioneConto(Conto As String, CodiceAzG As Long) As String
        Dim Descrizione As String = ""
        Try
            Dim rsArt As New ADODB.Recordset
            ' The shared BaseMAG connection is replaced by a new one built from the management
            ' connection string, which is also stored in ConnessioneMAG.
            BaseMAG = New ADODB.Connection
            ConnessioneMAG = basModulo.CostruisciConnessioneZallaFenGestionale()
            BaseMAG.ConnectionString = ConnessioneMAG
            BaseMAG.Open()
            ' The account code is bound as a parameter; a missing account or null description
            ' yields an empty string.
            rsArt.Open(ComandoParametri(BaseMAG, "SELECT * FROM CONTI WHERE CODICEAZ=" & CodiceAzG & " AND CODICE=?", Conto), , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not rsArt.EOF Then
                If Not IsDBNull(rsArt!DESCRIZIONE) Then
                    Descrizione = rsArt!DESCRIZIONE
                End If

            End If
            rsArt.Close()
            rsArt = Nothing
            ' After a normal return BaseMAG is closed and set to Nothing, so TrovaNatura and
            ' TrovaDescrizioneIVA need it reopened before they are used.
            BaseMAG.Close()
            BaseMAG = Nothing
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "", False)
        End Try
        Return Descrizione
    End Function



End Class
