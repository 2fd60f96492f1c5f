' Edits the invoicing company's record. Load fills the combo lists, the defaults and the
' program-wide options kept in the registry. Setting txtCodiceAz then fills the fields from the
' AZIENDE row through CaricaAzienda. While the user edits, the handlers look up country names in
' STATIESTERI, highlight required fields with txtOBB's colour, keep the ID code in step with the
' fiscal code and show the send counter stored in PROGRESSIVOINVIO for that ID code. The
' Caricamento flag switches those reactions off while fields are filled in code. On confirmation,
' ControllaDati must pass before the registry options and the SalvaAzienda call are written, and
' only then does the form close.
Partial Public Class frmAziendaCedente
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Nothing is written unless ControllaDati passes. On failure the form stays open with the
    ''' faulty field focused. The registry options are written before SalvaAzienda is called.
    ''' </summary>
    Private Sub cmdCambioAzienda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCambioAzienda.Click
        If ControllaDati() Then

            ' Minutes are stored as milliseconds, for example 5 becomes 5 * 60 * 1000 = 300000.
            ' Load divides by 60000 to show 5 again. ControllaDati only checks that the text is
            ' numeric, so CInt rounds a fractional entry, for example 2.5 becomes 2.
            SaveSetting("FatturaPAUI", "Costanti", "TimerSDI", CInt(txtScaricaRicevute.Text) * 60 * 1000)

            Dim aq As String
            ' The numbering type defaults to "0" when neither optNumerazione1 nor optNumerazione2
            ' is checked. CaricaAzienda maps "1" and "2" back to those options and any other value
            ' to optNumerazione0.
            Dim s As String = "0"

            aq = ""

            If optNumerazione1.Checked Then s = "1"
            If optNumerazione2.Checked Then s = "2"

            ' The values "SI" and "NO" must match what Load compares against. Load treats anything
            ' other than "SI", including a missing key, as unchecked.
            If chkNuoveFattRicevute.Checked Then
                SaveSetting("FatturaPAUI", "Costanti", "VerificaNFE", "SI")

            Else
                SaveSetting("FatturaPAUI", "Costanti", "VerificaNFE", "NO")
            End If
            ' Load maps "0" and "1" back to these two options and every other value to
            ' optStampaDev. The value "2" therefore matches Load's default.
            If optStampaChrome.Checked Then
                SaveSetting("FatturaPAUI", "Costanti", "StampaPDF", "0")
                'imposto edge stampa pdf
            ElseIf optStampaEdge.Checked Then
                SaveSetting("FatturaPAUI", "Costanti", "StampaPDF", "1")
            Else
                SaveSetting("FatturaPAUI", "Costanti", "StampaPDF", "2")
            End If

            ' The argument order must match SalvaAzienda's parameters, because each value is
            ' passed by position. The combo boxes pass their EditValue, which holds the code (for
            ' example "RF01"), not the description. Its result is kept in CodAnaAzienda.
            CodAnaAzienda = SalvaAzienda(txtCodiceAz.Text, txtTITOLO.Text, txtRAGIONESOCIALE.Text, txtNOME.Text, txtCOGNOME.Text, txtCODICEFISCALE.Text, txtPARTITAIVA.Text, txtCODEORI.Text, txtFrazione.Text, txtINDIRIZZO.Text, txtNUMEROCIVICO.Text, txtCOMUNE.Text, txtCAP.Text, txtPROVINCIA.Text, txtNAZIONE.Text, txtEMAIL.Text,
                                      txtTELEFONO.Text, txtFAX.Text, txtALBOPROFESSIONALE.Text, txtPROVINCIAALBO.Text, txtNUMEROISCRIZIONEALBO.Text, txtDATAISCRIZIONEALBO.Text, cmbRegimeFiscale.EditValue, txtINDIRIZZOSTABILE.Text, txtNUMEROCIVICOSTABILE.Text, txtCOMUNESTABILE.Text, txtCAPSTABILE.Text,
                                      txtPROVINCIASTABILE.Text, txtNazioneStabile.Text, txtUFFICIOREA.Text, txtNUMEROREA.Text, txtCAPITALESOCIALE.Text, cmbSocioUnico.EditValue, cmbStatoLiquodazione.EditValue, "", txtTITOLORF.Text, txtRAGIONESOCIALERF.Text, txtNOMERF.Text, txtCOGNOMERF.Text, txtPARTITAIVARF.Text, txtCODICEFISCALERF.Text, txtNazioneRF.Text, txtCODEORIRF.Text, txtIDCodice.Text, txtEmailT.Text, txtTelefonoT.Text,
                                      txtProgressivoInvio.Text, s, "SDI", aq, cmbStampa.EditValue, txtDescrizionebollo.Text, chkWB2.Checked, chkWBDiretto.Checked, chkScaricaAzMT.Checked)
            ' The form closes only after a successful save. A failed check leaves it open.
            Me.Close()

        End If
    End Sub

    ''' <summary>
    ''' Switches between the natural-person group and the company-name group. It clears the fields
    ''' of the group being disabled, so only one kind of name reaches SalvaAzienda.
    ''' </summary>
    Private Sub chkPF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPF.CheckedChanged

        ' ControllaDati follows the same flag: it requires surname and name when checked, and the
        ' company name otherwise.
        If chkPF.Checked Then
            gbPersona.Enabled = True
            gbRagSoc.Enabled = False
            txtRAGIONESOCIALE.Text = ""
        Else
            gbPersona.Enabled = False
            gbRagSoc.Enabled = True
            txtTITOLO.Text = ""
            txtNOME.Text = ""
            txtCOGNOME.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Does for the tax representative what chkPF_CheckedChanged does for the company.
    ''' ControllaDati checks the name fields matching this flag.
    ''' </summary>
    Private Sub chkPFisicaRL_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPFisicaRL.CheckedChanged
        If chkPFisicaRL.Checked Then
            GBDenominazioneLR.Enabled = False
            GBNomeCognome.Enabled = True
            txtRAGIONESOCIALERF.Text = ""
        Else
            GBDenominazioneLR.Enabled = True
            GBNomeCognome.Enabled = False
            txtNOMERF.Text = ""
            txtCOGNOMERF.Text = ""
            txtTITOLORF.Text = ""
        End If
    End Sub

    Private Sub txtNAZIONE_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNAZIONE.ButtonClick
        CercaStato(sender)
    End Sub

    ''' <summary>
    ''' Shows the country name for the code typed. The description is cleared first, so an unknown
    ''' code or any error in the lookup leaves it blank.
    ''' </summary>
    Private Sub txtNAZIONE_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNAZIONE.TextChanged
        Try

            txtDescNazione.Text = ""
            ' "IT" is resolved without a query. The comparison is case-sensitive, so "it" goes to
            ' STATIESTERI.
            If txtNAZIONE.Text = "IT" Then
                txtDescNazione.Text = "ITALIA"
                Exit Sub
            Else

                ' Single quotes in the code are doubled, so the typed value stays inside the SQL
                ' string literal.
                Dim aR As New ADODB.Recordset
                aR.Open("SELECT * FROM STATIESTERI WHERE SIGLASTATO='" & Replace(txtNAZIONE.Text, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                ' With no matching row the description stays empty, as cleared above.
                If aR.EOF = False Then
                    txtDescNazione.Text = aR("DescrizioneStato").Value
                End If
                aR.Close()
                aR = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtNAZIONESTABILE_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNazioneStabile.ButtonClick
        CercaStato(sender)
    End Sub

    ''' <summary>
    ''' Same lookup as txtNAZIONE_TextChanged, for the permanent establishment's country. An empty
    ''' code skips the query.
    ''' </summary>
    Private Sub txtNAZIONESTABILE_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNazioneStabile.TextChanged
        Try

            txtDescNazioneSTABILE.Text = ""
            If txtNazioneStabile.Text = "IT" Then
                txtDescNazioneSTABILE.Text = "ITALIA"
                Exit Sub
            Else

                If Len(txtNazioneStabile.Text) = 0 Then Exit Sub

                Dim aR As New ADODB.Recordset
                aR.Open("SELECT * FROM STATIESTERI WHERE SIGLASTATO='" & Replace(txtNazioneStabile.Text, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                If aR.EOF = False Then
                    txtDescNazioneSTABILE.Text = aR("DescrizioneStato").Value
                End If
                aR.Close()
                aR = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtNAZIONERF_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNazioneRF.ButtonClick
        CercaStato(sender)
    End Sub

    ''' <summary>
    ''' Same lookup, for the tax representative's country. txtNazioneRF.TextChanged is also handled
    ''' by txtRAGIONESOCIALERF_TextChanged, so both run on each change.
    ''' </summary>
    Private Sub txtNAZIONERF_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNazioneRF.TextChanged
        Try

            txtDescNazioneRF.Text = ""
            If txtNazioneRF.Text = "IT" Then
                txtDescNazioneRF.Text = "ITALIA"
                Exit Sub
            Else

                If Len(txtNazioneRF.Text) > 0 Then
                    Dim aR As New ADODB.Recordset
                    aR.Open("SELECT * FROM STATIESTERI WHERE SIGLASTATO='" & Replace(txtNazioneRF.Text, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                    If aR.EOF = False Then
                        txtDescNazioneRF.Text = aR("DescrizioneStato").Value
                    End If
                    aR.Close()
                    aR = Nothing
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Highlights the fields that go with an REA registration once an office is given. Everything
    ''' is reset to white first, so clearing the office removes the highlight.
    ''' </summary>
    Private Sub txtUFFICIOREA_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUFFICIOREA.TextChanged
        Try
            txtNUMEROREA.BackColor = Color.White
            cmbStatoLiquodazione.BackColor = Color.White
            txtCAPITALESOCIALE.BackColor = Color.White

            ' The required-field colour is copied from txtOBB, so changing that control's colour
            ' changes every highlight on the form.
            If Len(txtUFFICIOREA.Text) > 0 Then
                txtNUMEROREA.BackColor = txtOBB.BackColor
                cmbStatoLiquodazione.BackColor = txtOBB.BackColor
                txtCAPITALESOCIALE.BackColor = txtOBB.BackColor
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Any of the six representative fields being filled marks every empty one among them as
    ''' required. Both the company-name and the person-name fields can be marked, whichever group is
    ''' enabled.
    ''' </summary>
    Private Sub txtRAGIONESOCIALERF_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRAGIONESOCIALERF.TextChanged, _
                                                      txtNOMERF.TextChanged, _
                                                      txtCOGNOMERF.TextChanged, _
                                                      txtCODICEFISCALERF.TextChanged, _
                                                      txtPARTITAIVARF.TextChanged, _
                                                      txtNazioneRF.TextChanged
        Try

            Dim blnControllo As Boolean = False

            txtRAGIONESOCIALERF.BackColor = Color.White
            txtNOMERF.BackColor = Color.White
            txtCOGNOMERF.BackColor = Color.White
            txtCODICEFISCALERF.BackColor = Color.White
            txtPARTITAIVARF.BackColor = Color.White
            txtNazioneRF.BackColor = Color.White


            ' blnControllo becomes True if at least one field has text, the same condition
            ' ControllaDati uses to start checking the representative data.
            If Len(txtRAGIONESOCIALERF.Text) > 0 Then blnControllo = True
            If Len(txtNOMERF.Text) > 0 Then blnControllo = True
            If Len(txtCOGNOMERF.Text) > 0 Then blnControllo = True
            If Len(txtCODICEFISCALERF.Text) > 0 Then blnControllo = True
            If Len(txtPARTITAIVARF.Text) > 0 Then blnControllo = True
            If Len(txtNazioneRF.Text) > 0 Then blnControllo = True

            ' Only empty fields get the colour; the filled ones stay white from the reset above.
            If blnControllo Then
                If Len(txtRAGIONESOCIALERF.Text) = 0 Then txtRAGIONESOCIALERF.BackColor = txtOBB.BackColor
                If Len(txtNOMERF.Text) = 0 Then txtNOMERF.BackColor = txtOBB.BackColor
                If Len(txtCOGNOMERF.Text) = 0 Then txtCOGNOMERF.BackColor = txtOBB.BackColor
                If Len(txtCODICEFISCALERF.Text) = 0 Then txtCODICEFISCALERF.BackColor = txtOBB.BackColor
                If Len(txtPARTITAIVARF.Text) = 0 Then txtPARTITAIVARF.BackColor = txtOBB.BackColor
                If Len(txtNazioneRF.Text) = 0 Then txtNazioneRF.BackColor = txtOBB.BackColor
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reformats a numeric share capital to two decimals when the field is left, using the current
    ''' culture's separators. For example, 10000 becomes 10000 with two decimal places and digit
    ''' grouping. Text that is not numeric is left as typed.
    ''' </summary>
    Private Sub txtCAPITALESOCIALE_LostFocus(sender As Object, e As EventArgs) Handles txtCAPITALESOCIALE.LostFocus
        Try
            If IsNumeric(txtCAPITALESOCIALE.Text) Then
                txtCAPITALESOCIALE.Text = FormatNumber(txtCAPITALESOCIALE.Text, 2)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtCAPITALESOCIALE_TextChanged(sender As Object, e As EventArgs) Handles txtCAPITALESOCIALE.TextChanged

    End Sub

    ' Set while the form fills its fields, so that the handlers below do not treat the filling as
    ' user input.
    Private Caricamento As Boolean
    ' The fiscal code that txtIDCodice was last filled from (the ID code follows the fiscal code
    ' until the user types another one).
    Private IDCodiceDaCF As String = ""

    ''' <summary>
    ''' Caricamento is set for the whole method, so the defaults and registry values below fire no
    ''' user reactions such as the numbering message.
    ''' </summary>
    Private Sub frmAziendaCedente_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Caricamento = True
        ' Each item is added as description, stored code and image index 0. EditValue then reads
        ' and writes the code, which is what CaricaAzienda assigns and SalvaAzienda receives.
        cmbRegimeFiscale.Properties.Items.Add("RF01 Ordinario", "RF01", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF02 Contribuenti minimi", "RF02", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF04 Agricoltura e attività connesse e pesca", "RF04", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF05 Vendita sali e tabacchi", "RF05", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF06 Commercio fiammiferi", "RF06", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF07 Editoria", "RF07", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF08 Gestione servizi telefonia pubblica", "RF08", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF09 Rivendita documenti di trasporto pubblico e di sosta", "RF09", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF10 Intrattenimenti, giochi e altre attività di cui alla tariffa allegata al DPR 640/72", "RF10", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF11 Agenzie viaggi e turismo", "RF11", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF12 Agriturismo", "RF12", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF13 Vendite a domicilio", "RF13", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF14 Rivendita beni usati, oggetti d'arte, d'antiquariato o da collezione", "RF14", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF15 Agenzie di vendite all'asta di oggetti d'arte, antiquariato o da collezione", "RF15", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF16 IVA per cassa P.A.", "RF16", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF17 IVA per cassa", "RF17", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF18 Altro", "RF18", 0)
        cmbRegimeFiscale.Properties.Items.Add("RF19 Regime forfettario", "RF19", 0)
        cmbSocioUnico.Properties.Items.Add("SU socio unico", "SU", 0)
        cmbSocioUnico.Properties.Items.Add("SM più soci", "SM", 0)
        cmbStatoLiquodazione.Properties.Items.Add("LS in liquidazione", "LS", 0)
        cmbStatoLiquodazione.Properties.Items.Add("LN non in liquidazione", "LN", 0)
        cmbStampa.Properties.Items.Add("Ministeriale", "Ministeriale", 0)
        cmbStampa.Properties.Items.Add("AssoSoftware", "AssoSoftware", 0)

        ' A new company starts from these values; an existing one is loaded when the caller sets
        ' txtCodiceAz.
        txtNAZIONE.Text = "IT"
        ' These defaults stay in place for a new company. CaricaAzienda overwrites them, except
        ' that an empty style sheet keeps "Ministeriale".
        cmbRegimeFiscale.EditValue = "RF01"
        cmbStampa.EditValue = "Ministeriale"
        ' The handlers are called directly because setting Checked to the value it already has
        ' raises no event. This applies the initial enabled state of the groups.
        chkPF_CheckedChanged(chkPF, EventArgs.Empty)
        chkPFisicaRL_CheckedChanged(chkPFisicaRL, EventArgs.Empty)

        ' The program-wide options are kept in the registry (see cmdCambioAzienda_Click).
        Dim TimerSDI As String = GetSetting("FatturaPAUI", "Costanti", "TimerSDI", "0")
        ' Integer division turns the stored milliseconds back into whole minutes, for example
        ' 300000 \ 60000 = 5. A non-numeric stored value leaves the field as designed.
        If IsNumeric(TimerSDI) Then txtScaricaRicevute.Text = CStr(CLng(TimerSDI) \ 60000)
        chkNuoveFattRicevute.Checked = (GetSetting("FatturaPAUI", "Costanti", "VerificaNFE", "NO") = "SI")
        ' The default "2" for a missing key selects optStampaDev, the same value
        ' cmdCambioAzienda_Click writes for that option.
        Select Case GetSetting("FatturaPAUI", "Costanti", "StampaPDF", "2")
            Case "0" : optStampaChrome.Checked = True
            Case "1" : optStampaEdge.Checked = True
            Case Else : optStampaDev.Checked = True
        End Select
        Caricamento = False
    End Sub

    ''' <summary>Loads the company whose code the caller put in txtCodiceAz.</summary>
    Private Sub txtCodiceAz_TextChanged(sender As Object, e As EventArgs) Handles txtCodiceAz.TextChanged
        ' Clearing the code does nothing, so the fields keep what they hold.
        If Len(txtCodiceAz.Text) = 0 Then Exit Sub
        Try
            CaricaAzienda(txtCodiceAz.Text)
        Catch ex As Exception
            ' A load error is reported under the CaricaAzienda name and the fields keep whatever
            ' was filled before the failure.
            GestioneErroreNet(0, ex.Message, "frmAziendaCedente.CaricaAzienda", False)
        End Try
    End Sub

    ''' <summary>
    ''' Fills every field from the AZIENDE row with this code. An unknown code leaves the form
    ''' unchanged.
    ''' </summary>
    Private Sub CaricaAzienda(ByVal CodiceAzienda As String)
        Dim Rs As New ADODB.Recordset
        Rs.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & FmtSQLPar(CodiceAzienda) & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        If Rs.EOF Then
            Rs.Close()
            Exit Sub
        End If
        ' V turns a null or DBNull column into "" so that Len and the text assignments below need
        ' no null checks. B does the same with False for the check boxes.
        Dim V = Function(Campo As String) As String
                    Dim Valore As Object = Rs.Fields(Campo).Value
                    If IsDBNull(Valore) OrElse Valore Is Nothing Then Return ""
                    Return CStr(Valore)
                End Function
        Dim B = Function(Campo As String) As Boolean
                    Dim Valore As Object = Rs.Fields(Campo).Value
                    If IsDBNull(Valore) OrElse Valore Is Nothing Then Return False
                    Return CBool(Valore)
                End Function
        ' With Caricamento set, filling the fiscal code does not overwrite the ID code, the ID
        ' code triggers no counter lookup and optNumerazione1 shows no message. The check boxes
        ' are set before their groups' fields because their handlers clear the fields of the
        ' disabled group.
        Caricamento = True
        ' A natural person has a surname or name and no company name.
        chkPF.Checked = Len(V("RAGIONESOCIALE")) = 0 AndAlso (Len(V("COGNOME")) > 0 OrElse Len(V("NOME")) > 0)
        txtTITOLO.Text = V("TITOLO")
        txtRAGIONESOCIALE.Text = V("RAGIONESOCIALE")
        txtNOME.Text = V("NOME")
        txtCOGNOME.Text = V("COGNOME")
        txtCODICEFISCALE.Text = V("CODICEFISCALE")
        txtPARTITAIVA.Text = V("PARTITAIVA")
        txtCODEORI.Text = V("CODEORI")
        txtFrazione.Text = V("FRAZIONE")
        txtINDIRIZZO.Text = V("INDIRIZZO")
        txtNUMEROCIVICO.Text = V("NUMEROCIVICO")
        txtCOMUNE.Text = V("COMUNE")
        txtCAP.Text = V("CAP")
        txtPROVINCIA.Text = V("PROVINCIA")
        txtNAZIONE.Text = V("NAZIONE")
        txtEMAIL.Text = V("EMAIL")
        txtTELEFONO.Text = V("TELEFONO")
        txtFAX.Text = V("FAX")
        txtALBOPROFESSIONALE.Text = V("ALBOPROFESSIONALE")
        txtPROVINCIAALBO.Text = V("PROVINCIAALBO")
        txtNUMEROISCRIZIONEALBO.Text = V("NUMEROISCRIZIONEALBO")
        txtDATAISCRIZIONEALBO.Text = V("DATAISCRIZIONEALBO")
        cmbRegimeFiscale.EditValue = V("REGIMEFISCALE")
        txtINDIRIZZOSTABILE.Text = V("INDIRIZZOSTABILE")
        txtNUMEROCIVICOSTABILE.Text = V("NUMEROCIVICOSTABILE")
        txtCOMUNESTABILE.Text = V("COMUNESTABILE")
        txtCAPSTABILE.Text = V("CAPSTABILE")
        txtPROVINCIASTABILE.Text = V("PROVINCIASTABILE")
        txtNazioneStabile.Text = V("NAZIONESTABILE")
        txtUFFICIOREA.Text = V("UFFICIOREA")
        txtNUMEROREA.Text = V("NUMEROREA")
        txtCAPITALESOCIALE.Text = V("CAPITALESOCIALE")
        cmbSocioUnico.EditValue = V("SOCIOUNICO")
        cmbStatoLiquodazione.EditValue = V("STATOLIQUIDAZIONE")
        ' Set before the representative fields for the same reason as chkPF: setting it afterwards
        ' could clear values just loaded.
        chkPFisicaRL.Checked = Len(V("RAGIONESOCIALERF")) = 0 AndAlso (Len(V("COGNOMERF")) > 0 OrElse Len(V("NOMERF")) > 0)
        txtTITOLORF.Text = V("TITOLORF")
        txtRAGIONESOCIALERF.Text = V("RAGIONESOCIALERF")
        txtNOMERF.Text = V("NOMERF")
        txtCOGNOMERF.Text = V("COGNOMERF")
        txtPARTITAIVARF.Text = V("PARTITAIVARF")
        txtCODICEFISCALERF.Text = V("CODICEFISCALERF")
        txtNazioneRF.Text = V("NAZIONERF")
        txtCODEORIRF.Text = V("CODEORIRF")
        ' Emptying IDCodiceDaCF makes a stored non-empty ID code count as chosen by the user.
        ' Later fiscal code edits then leave it alone unless it is empty.
        IDCodiceDaCF = ""
        txtIDCodice.Text = V("IDCODICE")
        txtEmailT.Text = V("EMAILT")
        txtTelefonoT.Text = V("TELEFONOT")
        ' Val reads the leading number and gives 0 for an empty or null column, for example ""
        ' becomes "0" and "12abc" becomes "12".
        txtProgressivoInvio.Text = CStr(Val(V("PROGRESSIVOINVIO")))
        Select Case V("TIPONUMERAZIONE")
            Case "1" : optNumerazione1.Checked = True
            Case "2" : optNumerazione2.Checked = True
            Case Else : optNumerazione0.Checked = True
        End Select
        ' An empty style sheet or stamp description keeps the value already in the field, the
        ' default set by Load or the designer.
        If Len(V("FOGLIOSTILE")) > 0 Then cmbStampa.EditValue = V("FOGLIOSTILE")
        If Len(V("DESCRIZIONEBOLLO")) > 0 Then txtDescrizionebollo.Text = V("DESCRIZIONEBOLLO")
        chkWB2.Checked = B("WB2")
        chkWBDiretto.Checked = B("WBDIRETTO")
        chkScaricaAzMT.Checked = B("SCARICAAZMT")
        Rs.Close()
        ' The handler is called after Caricamento is cleared so it really runs. The counter read
        ' from PROGRESSIVOINVIO for the ID code replaces the one from the AZIENDE row when a
        ' stored value exists.
        Caricamento = False
        ' The send counter in use is the one kept for the ID code.
        txtIDCodice_TextChanged(txtIDCodice, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Checks the fields before SalvaAzienda: the name, the VAT number (required, checked for the
    ''' company's country), the fiscal code when given, the registered office, the tax regime, the
    ''' REA and tax representative data when given, the send counter. Tells the user the first
    ''' fault, moves to its field and returns False.
    ''' </summary>
    Private Function ControllaDati() As Boolean
        ' Errore shows the message, switches to the field's tab and focuses the field, then
        ' returns False. Each check can therefore report and stop with one Return. A focus failure
        ' is ignored so the message is still the result.
        Dim Errore = Function(Messaggio As String, Pagina As TabPage, Campo As Control) As Boolean
                         MsgBox(Messaggio, MsgBoxStyle.Information, "Controllo:")
                         Try
                             UiTab1.SelectedTab = Pagina
                             Campo.Focus()
                         Catch
                         End Try
                         Return False
                     End Function
        ' Checks that depend on Italian formats (fiscal code, CAP, province) run only when the
        ' country code is exactly "IT".
        Dim Italia As Boolean = (txtNAZIONE.Text = "IT")

        If chkPF.Checked Then
            If Len(Trim(txtCOGNOME.Text)) = 0 Then Return Errore("Campo cognome obbligatorio", UiTabPage1, txtCOGNOME)
            If Len(Trim(txtNOME.Text)) = 0 Then Return Errore("Campo nome obbligatorio", UiTabPage1, txtNOME)
        ElseIf Len(Trim(txtRAGIONESOCIALE.Text)) = 0 Then
            Return Errore("Campo denominazione/ragione sociale obbligatorio", UiTabPage1, txtRAGIONESOCIALE)
        End If
        ' The country is checked before the VAT number because CheckPartitaIVA validates against
        ' it.
        If Len(txtNAZIONE.Text) = 0 Then Return Errore("Campo sigla stato obbligatorio", UiTabPage1, txtNAZIONE)
        If Len(txtPARTITAIVA.Text) = 0 Then Return Errore("Campo partita IVA obbligatorio", UiTabPage1, txtPARTITAIVA)
        If CheckPartitaIVA(txtPARTITAIVA.Text, txtNAZIONE.Text, False) = False Then Return Errore("Partita IVA errata", UiTabPage1, txtPARTITAIVA)
        If Italia AndAlso Len(txtCODICEFISCALE.Text) > 0 Then
            If CheckCodFiscale(txtCODICEFISCALE.Text) = False Then Return Errore("Codice fiscale errato", UiTabPage1, txtCODICEFISCALE)
        End If
        If Len(cmbRegimeFiscale.EditValue & "") = 0 Then Return Errore("Campo regime fiscale obbligatorio", UiTabPage1, cmbRegimeFiscale)
        If Len(txtDATAISCRIZIONEALBO.Text) > 0 AndAlso Not IsDate(txtDATAISCRIZIONEALBO.Text) Then Return Errore("Data iscrizione albo errata", UiTabPage1, txtDATAISCRIZIONEALBO)

        If Len(Trim(txtINDIRIZZO.Text)) = 0 Then Return Errore("Campo indirizzo obbligatorio", UiTabPage2, txtINDIRIZZO)
        If Len(Trim(txtNUMEROCIVICO.Text)) = 0 Then Return Errore("Campo numero civico obbligatorio", UiTabPage2, txtNUMEROCIVICO)
        If Len(Trim(txtCOMUNE.Text)) = 0 Then Return Errore("Campo comune obbligatorio", UiTabPage2, txtCOMUNE)
        If Len(txtCAP.Text) = 0 Then Return Errore("Campo CAP obbligatorio", UiTabPage2, txtCAP)
        ' An Italian CAP must be five numeric characters, for example "00100" passes while "1234"
        ' or "0010A" fail.
        If Italia AndAlso (Len(txtCAP.Text) <> 5 OrElse Not IsNumeric(txtCAP.Text)) Then Return Errore("CAP errato", UiTabPage2, txtCAP)
        If Italia AndAlso Len(txtPROVINCIA.Text) <> 2 Then Return Errore("Campo provincia obbligatorio (sigla di due lettere)", UiTabPage2, txtPROVINCIA)

        ' Either REA value being filled requires the office (two characters), the number and the
        ' liquidation state together.
        If Len(txtUFFICIOREA.Text) > 0 Or Len(txtNUMEROREA.Text) > 0 Then
            If Len(txtUFFICIOREA.Text) <> 2 Then Return Errore("Sigla provincia dell'ufficio REA obbligatoria", UiTabPage4, txtUFFICIOREA)
            If Len(txtNUMEROREA.Text) = 0 Then Return Errore("Campo numero REA obbligatorio", UiTabPage4, txtNUMEROREA)
            If Len(cmbStatoLiquodazione.EditValue & "") = 0 Then Return Errore("Campo stato liquidazione obbligatorio", UiTabPage4, cmbStatoLiquodazione)
        End If

        ' The concatenated length is above zero when any of the six representative fields has
        ' text. This matches the highlighting in txtRAGIONESOCIALERF_TextChanged.
        If Len(txtRAGIONESOCIALERF.Text & txtNOMERF.Text & txtCOGNOMERF.Text & txtPARTITAIVARF.Text & txtCODICEFISCALERF.Text & txtNazioneRF.Text) > 0 Then
            If Len(txtNazioneRF.Text) = 0 Then Return Errore("Campo sigla stato del rappresentante fiscale obbligatorio", UiTabPage5, txtNazioneRF)
            If Len(txtPARTITAIVARF.Text) = 0 Then Return Errore("Campo partita IVA del rappresentante fiscale obbligatorio", UiTabPage5, txtPARTITAIVARF)
            If CheckPartitaIVA(txtPARTITAIVARF.Text, txtNazioneRF.Text, False) = False Then Return Errore("Partita IVA del rappresentante fiscale errata", UiTabPage5, txtPARTITAIVARF)
            If chkPFisicaRL.Checked Then
                If Len(txtCOGNOMERF.Text) = 0 Or Len(txtNOMERF.Text) = 0 Then Return Errore("Nome e cognome del rappresentante fiscale obbligatori", UiTabPage5, txtCOGNOMERF)
            ElseIf Len(txtRAGIONESOCIALERF.Text) = 0 Then
                Return Errore("Denominazione del rappresentante fiscale obbligatoria", UiTabPage5, txtRAGIONESOCIALERF)
            End If
        End If

        ' The ID code keys the send counter; like SalvaAzienda it falls back to the fiscal code,
        ' then to the VAT number.
        If Len(txtIDCodice.Text) = 0 Then txtIDCodice.Text = If(Len(txtCODICEFISCALE.Text) > 0, txtCODICEFISCALE.Text, txtPARTITAIVA.Text)
        ' Filling the ID code above raises txtIDCodice_TextChanged, which may replace the counter
        ' with the stored one before it is checked here. A negative value such as -1 is refused.
        If Not IsNumeric(txtProgressivoInvio.Text) OrElse Val(txtProgressivoInvio.Text) < 0 Then Return Errore("Ultimo progressivo inviato errato", UiTabPage6, txtProgressivoInvio)
        If Not IsNumeric(txtScaricaRicevute.Text) Then Return Errore("Intervallo di scarico delle ricevute errato", UiTabPage6, txtScaricaRicevute)
        Return True
    End Function

    ''' <summary>Marks the REA office as required once a REA number is given.</summary>
    Private Sub txtNUMEROREA_TextChanged(sender As Object, e As EventArgs) Handles txtNUMEROREA.TextChanged
        ' When the number is cleared, the office turns white only if it is also empty. A filled
        ' office keeps whatever colour it had.
        If Len(txtNUMEROREA.Text) > 0 Then
            txtUFFICIOREA.BackColor = txtOBB.BackColor
        ElseIf Len(txtUFFICIOREA.Text) = 0 Then
            txtUFFICIOREA.BackColor = Color.White
        End If
    End Sub

    ''' <summary>The ID code of the transmitter follows the fiscal code until another one is typed.</summary>
    Private Sub txtCODICEFISCALE_TextChanged(sender As Object, e As EventArgs) Handles txtCODICEFISCALE.TextChanged
        ' Clears the red mark that txtCODICEFISCALE_LostFocus may have set, since the code has
        ' changed.
        txtCODICEFISCALE.BackColor = Color.White
        If Caricamento Then Exit Sub
        ' The ID code follows only while it is empty or still equal to the last value copied. For
        ' example, typing "A" then "AB" copies each step, but once the user types a different ID
        ' code the two diverge and the ID code is kept. Each copy raises the counter lookup.
        If Len(txtIDCodice.Text) = 0 OrElse txtIDCodice.Text = IDCodiceDaCF Then
            IDCodiceDaCF = txtCODICEFISCALE.Text
            txtIDCodice.Text = txtCODICEFISCALE.Text
        End If
    End Sub

    ''' <summary>Shows a wrong Italian fiscal code on leaving the field.</summary>
    Private Sub txtCODICEFISCALE_LostFocus(sender As Object, e As EventArgs) Handles txtCODICEFISCALE.LostFocus
        ' Only a non-empty code for an Italian company is checked. A valid code keeps the white
        ' colour set when the text changed.
        If Len(txtCODICEFISCALE.Text) > 0 AndAlso txtNAZIONE.Text = "IT" AndAlso CheckCodFiscale(txtCODICEFISCALE.Text) = False Then
            txtCODICEFISCALE.BackColor = Color.LightCoral
        End If
    End Sub

    ''' <summary>Shows the last send counter kept for this ID code (shared by the companies that use it).</summary>
    Private Sub txtIDCodice_TextChanged(sender As Object, e As EventArgs) Handles txtIDCodice.TextChanged
        ' Skipped while fields are filled in code. CaricaAzienda calls it again afterwards.
        If Caricamento OrElse Len(txtIDCodice.Text) = 0 Then Exit Sub
        Try
            Dim Rs As New ADODB.Recordset
            Rs.Open("SELECT NRPROGRESSIVOINVIO FROM PROGRESSIVOINVIO WHERE CODICEFISCALE='" & FmtSQLPar(txtIDCodice.Text) & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            ' The counter is replaced only when a row with a non-null value exists. Otherwise the
            ' counter already shown stays, and any database error is ignored the same way.
            If Not Rs.EOF AndAlso Not IsDBNull(Rs.Fields("NRPROGRESSIVOINVIO").Value) Then txtProgressivoInvio.Text = CStr(Rs.Fields("NRPROGRESSIVOINVIO").Value)
            Rs.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>The ID code is a fiscal code: kept in capitals as it is typed.</summary>
    Private Sub txtIDCodice_KeyUp(sender As Object, e As KeyEventArgs) Handles txtIDCodice.KeyUp
        ' The text is reassigned only when it has lower-case letters, so keys that change nothing
        ' do not raise TextChanged and its counter query. Assigning Text resets the caret, so its
        ' position is saved and restored.
        If txtIDCodice.Text <> UCase(txtIDCodice.Text) Then
            Dim Posizione As Integer = txtIDCodice.SelectionStart
            txtIDCodice.Text = UCase(txtIDCodice.Text)
            txtIDCodice.SelectionStart = Posizione
        End If
    End Sub

    ''' <summary>Perpetual numbering never starts again from 1: the user is told when choosing it.</summary>
    Private Sub optNumerazione1_CheckedChanged(sender As Object, e As EventArgs) Handles optNumerazione1.CheckedChanged
        ' CheckedChanged also fires when the option is unchecked and while CaricaAzienda selects
        ' options, so the message appears only when the user picks this option.
        If Caricamento OrElse Not optNumerazione1.Checked Then Exit Sub
        MsgBox("Con la numerazione univoca perpetua il numero dei documenti non riparte da 1 ad ogni nuovo anno.", MsgBoxStyle.Information, "Numerazione documenti")
    End Sub

    ''' <summary>Help on the digital preservation of the invoices.</summary>
    Private Sub cmdHelpDF_Click(sender As Object, e As EventArgs) Handles cmdHelpDF.Click
        ' Opens the manual page through ApriSito.
        ApriSito("https://www.zallafen.it/prodotti/fatturapa/manuale.aspx")
    End Sub
End Class
