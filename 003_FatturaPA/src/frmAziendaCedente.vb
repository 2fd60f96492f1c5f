Partial Public Class frmAziendaCedente
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub cmdCambioAzienda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCambioAzienda.Click
        If ControllaDati() Then

            ' The field is in minutes and is stored in milliseconds, e.g. 5 becomes 5 * 60 * 1000
            ' = 300000.
            SaveSetting("FatturaPAUI", "Costanti", "TimerSDI", CInt(txtScaricaRicevute.Text) * 60 * 1000)

            Dim aq As String
            ' Stays "0" when neither numbering option is checked; otherwise "1" or "2" is passed
            ' to SalvaAzienda as the numbering mode.
            Dim s As String = "0"

            aq = ""

            If optNumerazione1.Checked Then s = "1"
            If optNumerazione2.Checked Then s = "2"

            If chkNuoveFattRicevute.Checked Then
                SaveSetting("FatturaPAUI", "Costanti", "VerificaNFE", "SI")

            Else
                SaveSetting("FatturaPAUI", "Costanti", "VerificaNFE", "NO")
            End If
            ' StampaPDF is 0 for Chrome, 1 for Edge and 2 when neither option is checked.
            If optStampaChrome.Checked Then
                SaveSetting("FatturaPAUI", "Costanti", "StampaPDF", "0")
                'imposto edge stampa pdf
            ElseIf optStampaEdge.Checked Then
                SaveSetting("FatturaPAUI", "Costanti", "StampaPDF", "1")
            Else
                SaveSetting("FatturaPAUI", "Costanti", "StampaPDF", "2")
            End If

            ' Arguments are positional and must follow SalvaAzienda's parameter order. The
            ' representative block passes the VAT number before the fiscal code, the reverse of
            ' the company block. The returned code replaces CodAnaAzienda.
            CodAnaAzienda = SalvaAzienda(txtCodiceAz.Text, txtTITOLO.Text, txtRAGIONESOCIALE.Text, txtNOME.Text, txtCOGNOME.Text, txtCODICEFISCALE.Text, txtPARTITAIVA.Text, txtCODEORI.Text, txtFrazione.Text, txtINDIRIZZO.Text, txtNUMEROCIVICO.Text, txtCOMUNE.Text, txtCAP.Text, txtPROVINCIA.Text, txtNAZIONE.Text, txtEMAIL.Text,
                                      txtTELEFONO.Text, txtFAX.Text, txtALBOPROFESSIONALE.Text, txtPROVINCIAALBO.Text, txtNUMEROISCRIZIONEALBO.Text, txtDATAISCRIZIONEALBO.Text, cmbRegimeFiscale.EditValue, txtINDIRIZZOSTABILE.Text, txtNUMEROCIVICOSTABILE.Text, txtCOMUNESTABILE.Text, txtCAPSTABILE.Text,
                                      txtPROVINCIASTABILE.Text, txtNazioneStabile.Text, txtUFFICIOREA.Text, txtNUMEROREA.Text, txtCAPITALESOCIALE.Text, cmbSocioUnico.EditValue, cmbStatoLiquodazione.EditValue, "", txtTITOLORF.Text, txtRAGIONESOCIALERF.Text, txtNOMERF.Text, txtCOGNOMERF.Text, txtPARTITAIVARF.Text, txtCODICEFISCALERF.Text, txtNazioneRF.Text, txtCODEORIRF.Text, txtIDCodice.Text, txtEmailT.Text, txtTelefonoT.Text,
                                      txtProgressivoInvio.Text, s, "SDI", aq, cmbStampa.EditValue, txtDescrizionebollo.Text, chkWB2.Checked, chkWBDiretto.Checked, chkScaricaAzMT.Checked)
            ' The form closes only after a successful check and save; if ControllaDati fails, it
            ' stays open with the edits intact.
            Me.Close()

        End If
    End Sub

    ''' <summary>
    ''' Checked means the company is a natural person. The group being disabled is also cleared, so
    ''' its old text is never sent to SalvaAzienda.
    ''' </summary>
    Private Sub chkPF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPF.CheckedChanged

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
    ''' The same rule applies to the tax representative: only the enabled group keeps its values.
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
    ''' "IT" is resolved without a query. An unknown code, or an error, leaves the description
    ''' empty.
    ''' </summary>
    Private Sub txtNAZIONE_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNAZIONE.TextChanged
        Try

            txtDescNazione.Text = ""
            ' Unlike the other two country fields, an empty code still runs the lookup here and
            ' simply finds no row.
            If txtNAZIONE.Text = "IT" Then
                txtDescNazione.Text = "ITALIA"
                Exit Sub
            Else

                Dim aR As New ADODB.Recordset
                ' Single quotes are doubled so the code stays inside the SQL string literal.
                aR.Open("SELECT * FROM STATIESTERI WHERE SIGLASTATO='" & Replace(txtNAZIONE.Text, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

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

    Private Sub txtNAZIONESTABILE_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNazioneStabile.TextChanged
        Try

            txtDescNazioneSTABILE.Text = ""
            If txtNazioneStabile.Text = "IT" Then
                txtDescNazioneSTABILE.Text = "ITALIA"
                Exit Sub
            Else

                ' An empty code skips the query, so the description stays blank.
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
    ''' Once a REA office is entered, the REA number, liquidation status and share capital are
    ''' marked as required. They are reset to white first, so clearing the office removes the
    ''' marking.
    ''' </summary>
    Private Sub txtUFFICIOREA_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUFFICIOREA.TextChanged
        Try
            txtNUMEROREA.BackColor = Color.White
            cmbStatoLiquodazione.BackColor = Color.White
            txtCAPITALESOCIALE.BackColor = Color.White

            If Len(txtUFFICIOREA.Text) > 0 Then
                txtNUMEROREA.BackColor = txtOBB.BackColor
                cmbStatoLiquodazione.BackColor = txtOBB.BackColor
                txtCAPITALESOCIALE.BackColor = txtOBB.BackColor
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' If any representative field has text, every empty one is marked as required. When all are
    ''' empty, none is marked. txtNazioneRF.TextChanged is also handled by txtNAZIONERF_TextChanged.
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


            If Len(txtRAGIONESOCIALERF.Text) > 0 Then blnControllo = True
            If Len(txtNOMERF.Text) > 0 Then blnControllo = True
            If Len(txtCOGNOMERF.Text) > 0 Then blnControllo = True
            If Len(txtCODICEFISCALERF.Text) > 0 Then blnControllo = True
            If Len(txtPARTITAIVARF.Text) > 0 Then blnControllo = True
            If Len(txtNazioneRF.Text) > 0 Then blnControllo = True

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

    Private Sub txtCAPITALESOCIALE_LostFocus(sender As Object, e As EventArgs) Handles txtCAPITALESOCIALE.LostFocus
        Try
            ' Non-numeric text is left as typed. Numbers are reformatted with two decimals using
            ' the current culture's separators, e.g. 10000 becomes 10,000.00 under an en-US
            ' culture.
            If IsNumeric(txtCAPITALESOCIALE.Text) Then
                txtCAPITALESOCIALE.Text = FormatNumber(txtCAPITALESOCIALE.Text, 2)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtCAPITALESOCIALE_TextChanged(sender As Object, e As EventArgs) Handles txtCAPITALESOCIALE.TextChanged

    End Sub
End Class
