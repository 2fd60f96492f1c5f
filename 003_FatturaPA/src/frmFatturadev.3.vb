' Validates every section of the electronic invoice form before it is saved, and returns True only
' when all checks pass or the user forces past the checks that allow it. ControllaDati walks the
' tabs in a fixed order: recipient, general data, linked documents, transport, lines and summary,
' payments and withholdings. It stops at the first failure, shows a message, switches to the tab
' at fault and focuses the field or grid row. Along the way it also changes data in place: blank
' grid cells become empty strings or zeros, the date is reformatted and mutually exclusive fields
' are cleared. It relies on form helpers such as CheckCodFiscale, CheckPartitaIVA and the totals
' calculators, and on the shared ADODB connection Base.
Imports ADODB

Partial Public Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm
    ''' <summary>
    ''' Each failure path sets the result to False, shows a MsgBox, selects the tab and focuses the
    ''' control, then exits. The tab indices used are: tabFattura 0 for the recipient, 1 for general
    ''' data, 2 for linked documents, 3 for transport, 4 for goods and summary, and 5 for payment.
    ''' Most navigation sits in its own Try whose errors are ignored, so a focus problem does not
    ''' hide the message. Checks that ask "Forzatura?" use No as the default button: pressing Enter
    ''' rejects, and only an explicit Yes skips that check.
    ''' </summary>
    Private Function ControllaDati() As Boolean
        ' appControllo names the section being checked so the final handler can say where an
        ' exception arose. appTot2 accumulates the amounts typed into the payment grid for the
        ' comparison at the very end; Cont and t are reused as row and column counters by every
        ' grid loop.
        Dim appRs1 As New ADODB.Recordset, Cont As Integer, t As Integer, appControllo As String = "", appTot1 As Decimal = 0
        Dim appTot2 As Decimal = 0, AppControllo1 As Boolean = False, AppControllo2 As Boolean = False
        Dim AppControllo3 As Boolean = False, appTot4 As Decimal = 0, AppControllo4 As Boolean = False
        ' AppIndice receives the handles of the rows selected in the lines grid; the
        ' detailed-invoice path needs at least one of them.
        Dim AppIndice As Integer()
        ' The result starts as True and changes only through a failing check, the linked-document
        ' sub-checks (which write their own result into it) or the final Catch.
        ControllaDati = True
        Try
            ' Moving focus to the save button takes it away from whatever editor the user was
            ' typing in, so that editor's value is handed back to its control before the checks
            ' read it. Any error raised here is ignored, because validation should go on even if
            ' focus cannot move.
            cmdSalva.Focus()
        Catch
        End Try

        Try
            ' Each grid control is refreshed and updated before the loops below read their rows
            ' through the views; the withholdings grid only gets Update.
            grCassapControl.Refresh()
            grScontiControl.Refresh()
            grDDTControl.Refresh()
            GridPagamentoControl.Refresh()
            grRiepilogobsControl.Refresh()
            grCassapControl.Update()
            grScontiControl.Update()
            grDDTControl.Update()
            GridPagamentoControl.Update()
            grRiepilogobsControl.Update()
            grRitenuteControl.Update()

            ' An empty invoice date defaults to the current moment. The next line turns it into
            ' the short-date form, which drops the time part, so a value taken at 14:35 keeps only
            ' its day in the system's short date format.
            If Len(cmbDataFattura.Value) = 0 Then cmbDataFattura.Value = Now
            cmbDataFattura.Value = FormatDateTime(cmbDataFattura.Value, DateFormat.ShortDate)

            ' For a simplified invoice the document total is recalculated before any check runs,
            ' so the total checked for being numeric later reflects the current data.
            If Semplificata = True Then
                CalcolaImportoTotaleDocumento()
            End If
            'Controlli anagrafica cessionario
            appControllo = "cessionario"
            ' The administration office code is mandatory. The next check rejects any length below
            ' 6, so "ABC12" fails and "ABC123" passes. An exact length of 6 later selects the
            ' public-administration rules for the stable-organization and fiscal-representative
            ' sections.
            If Len(txtCodiceUffAmm.Text) = 0 Then
                MsgBox("Codice ufficio amministrazione obbligatorio", vbInformation, "Controllo:")
                ControllaDati = False
                Try
                    tabFattura.SelectedIndex = 0
                    UiTabCess.SelectedIndex = 0
                    txtCodiceUffAmm.Focus()
                Catch
                End Try
                Exit Function
            End If
            ' Only a minimum is enforced here. Codes longer than 7 characters are not rejected by
            ' this function, even though the message speaks of 6 or 7.
            If Len(txtCodiceUffAmm.Text) < 6 Then
                MsgBox("Il codice ufficio amministrazione deve essere di 6 caratteri per le fatture alla PA, 7 caratteri per fatture a privati", vbInformation, "Controllo:")
                ControllaDati = False
                Try
                    tabFattura.SelectedIndex = 0
                    UiTabCess.SelectedIndex = 0
                    txtCodiceUffAmm.Focus()
                Catch
                End Try
                Exit Function
            End If

            ' A company name and a personal name are alternatives. When a company name is present,
            ' a first name or a surname makes the record invalid; each case reports the same
            ' message and puts focus on the company name.
            If Len(txtRAGIONESOCIALE.Text) > 0 Then
                If Len(txtNome.Text) > 0 Then
                    MsgBox("Campo ragione sociale/nome cognome cessionario sono alternativi", vbInformation, "Controllo:")
                    ControllaDati = False
                    Try
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 0
                        txtRAGIONESOCIALE.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
                If Len(txtCognome.Text) > 0 Then
                    MsgBox("Campo ragione sociale/nome cognome cessionario sono alternativi", vbInformation, "Controllo:")
                    ControllaDati = False
                    Try
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 0
                        txtRAGIONESOCIALE.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
            End If

            ' Trimming here means a first name or surname made only of spaces counts as empty in
            ' the checks that follow, and the trimmed text is what stays in the fields.
            txtNome.Text = Trim(txtNome.Text)
            txtCognome.Text = Trim(txtCognome.Text)
            ' The full address block is required only for a detailed invoice; a simplified invoice
            ' goes straight to the tax-code checks. When there is no surname, the company name
            ' becomes mandatory.
            If Semplificata = False Then
                If Len(txtCognome.Text) = 0 Then
                    If Len(txtCognome.Text) = 0 Then
                        If Len(txtRAGIONESOCIALE.Text) = 0 Then
                            MsgBox("Campo ragione sociale cessionario obbligatorio", vbInformation, "Controllo:")
                            ControllaDati = False
                            Try
                                tabFattura.SelectedIndex = 0
                                UiTabCess.SelectedIndex = 0
                                txtRAGIONESOCIALE.Focus()
                            Catch
                            End Try
                            Exit Function
                        End If
                    End If
                End If
                ' Address, postal code, municipality and nation are each mandatory for a detailed
                ' invoice and are checked in that order, so the user is sent to the first missing
                ' one.
                If Len(txtINDIRIZZO.Text) = 0 Then
                    MsgBox("Campo indirizzo cessionario obbligatorio", vbInformation, "Controllo:")
                    ControllaDati = False
                    Try
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 0
                        txtINDIRIZZO.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
                If Len(txtCAP.Text) = 0 Then
                    MsgBox("Campo cap cessionario obbligatorio", vbInformation, "Controllo:")
                    ControllaDati = False
                    Try
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 0
                        txtCAP.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
                If Len(txtCOMUNE.Text) = 0 Then
                    MsgBox("Campo comune cessionario obbligatorio", vbInformation, "Controllo:")
                    ControllaDati = False
                    Try
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 0
                        txtCOMUNE.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
                If Len(txtNAZIONE.Text) = 0 Then
                    MsgBox("Campo nazione cessionario obbligatorio", vbInformation, "Controllo:")
                    ControllaDati = False
                    Try
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 0
                        txtNAZIONE.Focus()
                    Catch
                    End Try
                    Exit Function
                Else
                    Try
                        ' Once a nation is present, the province code is upper-cased in place, so
                        ' lowercase input is saved in capitals; any error here is ignored.
                        txtPROVINCIA.Text = UCase(txtPROVINCIA.Text)
                    Catch
                    End Try
                End If
            End If
            ' For every invoice type, at least one of the tax code or the VAT number must be
            ' filled.
            If Len(txtCODICEFISCALE.Text) = 0 And Len(txtPARTITAIVA.Text) = 0 Then
                MsgBox("Indicare il codice fiscale o la partita IVA del cessionario", vbInformation, "Controllo")
                ControllaDati = False
                Try
                    tabFattura.SelectedIndex = 0
                    UiTabCess.SelectedIndex = 0
                    txtPARTITAIVA.Focus()
                Catch
                End Try
                Exit Function
            End If
            ' For recipients whose nation is exactly "IT", a non-empty tax code is checked with
            ' CheckCodFiscale. A failure can be overridden by answering Yes. Other nations skip
            ' this test entirely.
            If txtNAZIONE.Text = "IT" Then
                If Len(txtCODICEFISCALE.Text) > 0 Then
                    If CheckCodFiscale(txtCODICEFISCALE.Text) = False Then
                        If MsgBox("Codice fiscale cessionario errato. Forzatura?", vbCritical + vbYesNo + vbDefaultButton2 + vbQuestion, "Controllo") = vbNo Then
                            ControllaDati = False
                            Try
                                tabFattura.SelectedIndex = 0
                                UiTabCess.SelectedIndex = 0
                                txtCODICEFISCALE.Focus()
                            Catch
                            End Try
                            Exit Function
                        End If
                    End If
                End If
            End If
            If txtNAZIONE.Text = "IT" Then
                If Len(txtPARTITAIVA.Text) > 0 Then
                    ' For Italian recipients, a VAT number whose first character is "8" or "9" is
                    ' refused outright with no override, because the message treats it as a tax
                    ' code. For example, "80012345678" stops here before CheckPartitaIVA is even
                    ' called.
                    If Mid(txtPARTITAIVA.Text, 1, 1) = "8" Then
                        MsgBox("Partita IVA errata, è stato inserito un codice fiscale", vbInformation, "Controllo:")
                        ControllaDati = False
                        Try
                            tabFattura.SelectedIndex = 0
                            UiTabCess.SelectedIndex = 0
                            txtPARTITAIVA.Focus()
                        Catch
                        End Try
                        Exit Function
                    End If
                    If Mid(txtPARTITAIVA.Text, 1, 1) = "9" Then
                        MsgBox("Partita IVA errata, è stato inserito un codice fiscale", vbInformation, "Controllo:")
                        ControllaDati = False
                        Try
                            tabFattura.SelectedIndex = 0
                            UiTabCess.SelectedIndex = 0
                            txtPARTITAIVA.Focus()
                        Catch
                        End Try
                        Exit Function
                    End If
                End If
            End If
            ' For any nation, a non-empty VAT number is then checked by CheckPartitaIVA with the
            ' nation code; a failure can be forced through.
            If Len(txtPARTITAIVA.Text) > 0 Then
                If CheckPartitaIVA(txtPARTITAIVA.Text, txtNAZIONE.Text, False) = False Then
                    If MsgBox("Partita IVA cessionario errata. Forzatura?", vbCritical + vbYesNo + vbDefaultButton2 + vbQuestion, "Controllo") = vbNo Then
                        ControllaDati = False
                        Try
                            tabFattura.SelectedIndex = 0
                            UiTabCess.SelectedIndex = 0
                            txtPARTITAIVA.Focus()
                        Catch
                        End Try
                        Exit Function
                    End If
                End If
            End If

            ' The issuing subject's tax code and VAT number, on recipient sub-tab 3, follow the
            ' same forceable pattern as the recipient's. The VAT check uses the issuing subject's
            ' own nation field.
            If Len(txtCODICEFISCALESE.Text) > 0 Then
                If CheckCodFiscale(txtCODICEFISCALESE.Text) = False Then
                    If MsgBox("Codice fiscale sogg.emittente errato. Forzatura?", vbCritical + vbYesNo + vbDefaultButton2 + vbQuestion, "Controllo") = vbNo Then
                        ControllaDati = False
                        Try
                            tabFattura.SelectedIndex = 0
                            UiTabCess.SelectedIndex = 3
                            txtCODICEFISCALESE.Focus()
                        Catch
                        End Try
                        Exit Function
                    End If
                End If
            End If

            If Len(txtPARTITAIVASE.Text) > 0 Then
                If CheckPartitaIVA(txtPARTITAIVASE.Text, txtNAZIONESE.Text, False) = False Then
                    If MsgBox("Partita IVA sogg.emittente errata. Forzatura?", vbCritical + vbYesNo + vbDefaultButton2 + vbQuestion, "Controllo") = vbNo Then
                        ControllaDati = False
                        Try
                            tabFattura.SelectedIndex = 0
                            UiTabCess.SelectedIndex = 3
                            txtPARTITAIVASE.Focus()
                        Catch
                        End Try
                        Exit Function
                    End If
                End If
            End If
            ' For document type "TD21" the recipient's VAT number must match the company's own row
            ' in AZIENDE for CodAnaAzienda. Single quotes are doubled before the values are joined
            ' into the SQL text, so a name with an apostrophe does not break the statement. An EOF
            ' result means no match, and the check fails.
            If cmbTipoDoc.EditValue = "TD21" Then
                appRs1 = New ADODB.Recordset
                appRs1.Open("SELECT * FROM AZIENDE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PARTITAIVA='" & Replace(txtPARTITAIVA.Text, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                If appRs1.EOF = True Then
                    ControllaDati = False
                    MsgBox("In caso di TD21 il cedente/prestatore deve essere uguale al cessionario/committente", vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 0
                        txtPARTITAIVA.Focus()
                    Catch
                    End Try
                    ' The recordset is closed and released on both the failure and the success
                    ' paths.
                    appRs1.Close()
                    appRs1 = Nothing
                    Exit Function
                End If
                appRs1.Close()
                appRs1 = Nothing
            End If
            ' An EORI code, when given, must have at least 13 characters. A 12-character code
            ' fails, while an empty one is accepted.
            If Len(txtCODEORI.Text) > 0 Then
                If Len(txtCODEORI.Text) < 13 Then
                    ControllaDati = False
                    MsgBox("Il codice EORI del cessionario deve avere minimo 13 caratteri", vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 0
                        txtCODEORI.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
            End If
            ' The same 13-character minimum applies to the issuing subject's EORI code, which is
            ' found on recipient sub-tab 3.
            If Len(txtCODEORISE.Text) > 0 Then
                If Len(txtCODEORISE.Text) < 13 Then
                    ControllaDati = False
                    MsgBox("Il codice EORI del terzo intermediario sogg.emittente deve avere minimo 13 caratteri", vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 3
                        txtCODEORISE.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
            End If
            ' Issuing-subject fields are required only when they are enabled and painted in the
            ' same back colour as txtOBB. That colour acts as the marker of a required field, so
            ' changing the styling changes which fields are enforced.
            If Len(txtRAGIONESOCIALESE.Text) = 0 And txtRAGIONESOCIALESE.Enabled = True And txtRAGIONESOCIALESE.BackColor = txtOBB.BackColor Then
                ControllaDati = False
                MsgBox("Campo obbligatorio", vbInformation, "Controllo:")
                Try
                    tabFattura.SelectedIndex = 0
                    UiTabCess.SelectedIndex = 3
                    txtRAGIONESOCIALESE.Focus()
                Catch
                End Try
                Exit Function
            End If
            ' The tax code, VAT number, nation, title, first name and surname of the issuing
            ' subject follow the same enabled-and-coloured rule, in that order, and all share the
            ' generic message.
            If Len(txtCODICEFISCALESE.Text) = 0 And txtCODICEFISCALESE.Enabled = True And txtCODICEFISCALESE.BackColor = txtOBB.BackColor Then
                ControllaDati = False
                MsgBox("Campo obbligatorio", vbInformation, "Controllo:")
                Try
                    tabFattura.SelectedIndex = 0
                    UiTabCess.SelectedIndex = 3
                    txtCODICEFISCALESE.Focus()
                Catch
                End Try
                Exit Function
            End If
            If Len(txtPARTITAIVASE.Text) = 0 And txtPARTITAIVASE.Enabled = True And txtPARTITAIVASE.BackColor = txtOBB.BackColor Then
                ControllaDati = False
                MsgBox("Campo obbligatorio", vbInformation, "Controllo:")
                Try
                    tabFattura.SelectedIndex = 0
                    UiTabCess.SelectedIndex = 3
                    txtPARTITAIVASE.Focus()
                Catch
                End Try
                Exit Function
            End If
            If Len(txtNAZIONESE.Text) = 0 And txtNAZIONESE.Enabled = True And txtNAZIONESE.BackColor = txtOBB.BackColor Then
                ControllaDati = False
                MsgBox("Campo obbligatorio", vbInformation, "Controllo:")
                Try
                    tabFattura.SelectedIndex = 0
                    UiTabCess.SelectedIndex = 3
                    txtNAZIONESE.Focus()
                Catch
                End Try
                Exit Function
            End If
            If Len(txtTITOLOSE.Text) = 0 And txtTITOLOSE.Enabled = True And txtTITOLOSE.BackColor = txtOBB.BackColor Then
                ControllaDati = False
                MsgBox("Campo obbligatorio", vbInformation, "Controllo:")
                Try
                    tabFattura.SelectedIndex = 0
                    UiTabCess.SelectedIndex = 3
                    txtTITOLOSE.Focus()
                Catch
                End Try
                Exit Function
            End If
            If Len(txtNOMESE.Text) = 0 And txtNOMESE.Enabled = True And txtNOMESE.BackColor = txtOBB.BackColor Then
                ControllaDati = False
                MsgBox("Campo obbligatorio", vbInformation, "Controllo:")
                Try
                    tabFattura.SelectedIndex = 0
                    UiTabCess.SelectedIndex = 3
                    txtNOMESE.Focus()
                Catch
                End Try
                Exit Function
            End If
            If Len(txtCOGNOMESE.Text) = 0 And txtCOGNOMESE.Enabled = True And txtCOGNOMESE.BackColor = txtOBB.BackColor Then
                ControllaDati = False
                MsgBox("Campo obbligatorio", vbInformation, "Controllo:")
                Try
                    tabFattura.SelectedIndex = 0
                    UiTabCess.SelectedIndex = 3
                    txtCOGNOMESE.Focus()
                Catch
                End Try
                Exit Function
            End If
            ' The PEC address is checked only when the office code is "0000000", and only loosely:
            ' it must contain a dot and an at sign. "name@host" fails for the missing dot, and an
            ' empty PEC is not checked at all.
            If txtCodiceUffAmm.Text = "0000000" Then
                If Len(TXTPec.Text) > 0 Then
                    If TXTPec.Text.Contains(".") = False Then
                        ControllaDati = False
                        MsgBox("Indirizzo PEC non valido", vbInformation, "Controllo:")
                        Try
                            tabFattura.SelectedIndex = 0
                            UiTabCess.SelectedIndex = 0
                            TXTPec.Focus()
                        Catch
                        End Try
                        Exit Function
                    End If
                    If TXTPec.Text.Contains("@") = False Then
                        ControllaDati = False
                        MsgBox("Indirizzo PEC non valido", vbInformation, "Controllo:")
                        Try
                            tabFattura.SelectedIndex = 0
                            UiTabCess.SelectedIndex = 0
                            TXTPec.Focus()
                        Catch
                        End Try
                        Exit Function
                    End If
                End If
            End If
            ' With a 6-character office code, the stable-organization and fiscal-representative
            ' sections must both be empty. The flag is not reset between the two groups, which
            ' works because the first group exits as soon as it clears the flag.
            AppControllo1 = True
            If Len(txtCodiceUffAmm.Text) = 6 Then
                If Len(txtINDIRIZZOSTABILE.Text) > 0 Then AppControllo1 = False
                If Len(txtCAPSTABILE.Text) > 0 Then AppControllo1 = False
                If Len(txtCOMUNESTABILE.Text) > 0 Then AppControllo1 = False
                If Len(txtNAZIONESTABILE.Text) > 0 Then AppControllo1 = False
                If AppControllo1 = False Then
                    ControllaDati = False
                    MsgBox("Stabile organizzazione cessionario: compilare questa sezione solo in caso di fattura elettronica tra privati", vbInformation, "Controllo:")
                    Try
                        ' The sub-tab is enabled before it is selected, so that selection and
                        ' focus can land on the offending section.
                        UiTabStabileCess.Enabled = True
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 1
                        txtINDIRIZZOSTABILE.Focus()
                    Catch
                    End Try
                    Exit Function
                End If

                ' Any of nation, VAT number, company name, first name or surname of the fiscal
                ' representative counts as a filled section.
                If Len(txtNAZIONERF.Text) > 0 Then AppControllo1 = False
                If Len(txtPARTITAIVARF.Text) > 0 Then AppControllo1 = False
                If Len(txtRAGIONESOCIALERF.Text) > 0 Then AppControllo1 = False
                If Len(txtNOMERF.Text) > 0 Then AppControllo1 = False
                If Len(txtCOGNOMERF.Text) > 0 Then AppControllo1 = False
                If AppControllo1 = False Then
                    ControllaDati = False
                    MsgBox("Dati rappresentante fiscale cessionario: compilare questa sezione solo in caso di fattura elettronica tra privati", vbInformation, "Controllo:")
                    Try
                        uiRFCess.Enabled = True
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 2
                        txtPARTITAIVARF.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
            End If
            ' These checks apply whatever the office code. A representative company name excludes
            ' both a representative surname and a first name; focus goes to the representative VAT
            ' number in either case.
            If Len(txtRAGIONESOCIALERF.Text) > 0 Then
                If Len(txtCOGNOMERF.Text) > 0 Then
                    ControllaDati = False
                    MsgBox("Dati rappresentante fiscale cessionario: i campi denominazione e cognome sono alternativi", vbInformation, "Controllo:")
                    Try
                        uiRFCess.Enabled = True
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 2
                        txtPARTITAIVARF.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
                If Len(txtNOMERF.Text) > 0 Then
                    ControllaDati = False
                    MsgBox("Dati rappresentante fiscale cessionario: i campi denominazione e nome sono alternativi", vbInformation, "Controllo:")
                    Try
                        uiRFCess.Enabled = True
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 2
                        txtPARTITAIVARF.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
            End If
            ' A representative VAT number must pass CheckPartitaIVA with the representative's
            ' nation. Unlike the recipient's, this failure has no override.
            If Len(txtPARTITAIVARF.Text) > 0 Then
                If CheckPartitaIVA(txtPARTITAIVARF.Text, txtNAZIONERF.Text, False) = False Then
                    ControllaDati = False
                    MsgBox("Dati rappresentante fiscale cessionario: partita IVA errata", vbInformation, "Controllo:")
                    Try
                        uiRFCess.Enabled = True
                        tabFattura.SelectedIndex = 0
                        UiTabCess.SelectedIndex = 2
                        txtPARTITAIVARF.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
            End If
            appControllo = "dati generali"
            ' Document type, currency, date and number are each mandatory, and the first one
            ' missing wins. The date can only be empty here if it was cleared after the default
            ' set at the top.
            If Len(cmbTipoDoc.Text) = 0 Then
                MsgBox("Tipo documento obbligatorio", vbInformation, "Controllo:")
                ControllaDati = False
                Try
                    tabFattura.SelectedIndex = 1
                    cmbTipoDoc.Focus()
                Catch
                End Try
                Exit Function
            End If
            If Len(cmbDivisa.Text) = 0 Then
                MsgBox("Dato divisa obbligatorio", vbInformation, "Controllo:")
                ControllaDati = False
                Try
                    tabFattura.SelectedIndex = 1
                    cmbDivisa.Focus()
                Catch
                End Try
                Exit Function
            End If
            If Len(cmbDataFattura.Value) = 0 Then
                MsgBox("Data documento obbligatorio", vbInformation, "Controllo:")
                ControllaDati = False
                Try
                    tabFattura.SelectedIndex = 1
                    cmbDataFattura.Focus()
                Catch
                End Try
                Exit Function
            End If
            If Len(txtNUMERO.Text) = 0 Then
                MsgBox("Numero documento obbligatorio", vbInformation, "Controllo:")
                ControllaDati = False
                Try
                    tabFattura.SelectedIndex = 1
                    txtNUMERO.Focus()
                Catch
                End Try
                Exit Function
            End If

            ' Choosing a withholding payment reason makes the withholding type, rate and amount
            ' all mandatory. Only the amount is also checked for being numeric.
            If Len(cmbCAUSALEPAGAMENTO.Text) > 0 Then
                If Len(cmbTipoRitenuta.Text) = 0 Then
                    MsgBox("Tipo ritenuta obbligatorio", vbInformation, "Controllo:")
                    ControllaDati = False
                    Try
                        tabFattura.SelectedIndex = 1
                        cmbTipoRitenuta.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
                If Len(txtALIQUOTARITENUTA.Text) = 0 Then
                    MsgBox("Aliquota ritenuta obbligatorio", vbInformation, "Controllo:")
                    ControllaDati = False
                    Try
                        tabFattura.SelectedIndex = 1
                        txtALIQUOTARITENUTA.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
                If Len(txtIMPORTORITENUTA.Text) = 0 Then
                    MsgBox("Importo ritenuta obbligatorio", vbInformation, "Controllo:")
                    ControllaDati = False
                    Try
                        tabFattura.SelectedIndex = 1
                        txtIMPORTORITENUTA.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
                If IsNumeric(txtIMPORTORITENUTA.Text) = False Then
                    MsgBox("Importo ritenuta: indicare un valore numerico", vbInformation, "Controllo:")
                    ControllaDati = False
                    Try
                        tabFattura.SelectedIndex = 1
                        txtIMPORTORITENUTA.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
            End If
            ' A stamp-duty amount, when entered, must be numeric and also requires chkBollo to be
            ' ticked. An empty amount skips both checks.
            If Len(txtIMPORTOBOLLO.Text) > 0 Then
                If IsNumeric(txtIMPORTOBOLLO.Text) = False Then
                    MsgBox("Importo bollo: indicare un valore numerico", vbInformation, "Controllo:")
                    ControllaDati = False
                    Try
                        tabFattura.SelectedIndex = 1
                        txtIMPORTOBOLLO.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
            End If
            If Len(txtIMPORTOBOLLO.Text) > 0 And chkBollo.Checked = False Then
                MsgBox("Bollo virtuale: dato obbligatorio", vbInformation, "Controllo:")
                ControllaDati = False
                Try
                    tabFattura.SelectedIndex = 1
                    chkBollo.Focus()
                Catch
                End Try
                Exit Function
            End If
            ' The document total is optional here, but any text in it must parse as a number.
            If Len(txtIMPORTOTOTALEDOCUMENTO.Text) > 0 Then
                If IsNumeric(txtIMPORTOTOTALEDOCUMENTO.Text) = False Then
                    MsgBox("Importo totale documento: indicare un valore numerico", vbInformation, "Controllo:")
                    ControllaDati = False
                    Try
                        tabFattura.SelectedIndex = 1
                        txtIMPORTOTOTALEDOCUMENTO.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
            End If
            If Semplificata = True Then
                ' For a simplified invoice the detail-lines grid is unbound, so its rows take no
                ' part in what is checked or saved afterwards.
                grLineeControl.DataSource = Nothing
                grLineeControl.Refresh()

                ' These are the rules for the corrected-invoice reference. With a number, both the
                ' date and the details are required. Without a number, any date or details make
                ' the user supply one.
                If Len(txtNfattRett.Text) > 0 Then
                    If Len(txtDataFattRett.Text) = 0 Then
                        MsgBox("Indicare la data della fattura rettificata", vbInformation, "Controllo:")
                        ControllaDati = False
                        Try
                            tabFattura.SelectedIndex = 1
                            UiTabDG.SelectedIndex = 3
                            txtDataFattRett.Focus()
                        Catch
                        End Try
                        Exit Function
                    End If
                    If Len(txtElRett.Text) = 0 Then
                        MsgBox("Indicare i dettagli della fattura rettificata", vbInformation, "Controllo:")
                        ControllaDati = False
                        Try
                            tabFattura.SelectedIndex = 1
                            UiTabDG.SelectedIndex = 3
                            txtElRett.Focus()
                        Catch
                        End Try
                        Exit Function
                    End If
                Else
                    If Len(txtDataFattRett.Text) > 0 Then
                        MsgBox("Indicare il numero della fattura rettificata", vbInformation, "Controllo:")
                        ControllaDati = False
                        Try
                            tabFattura.SelectedIndex = 1
                            UiTabDG.SelectedIndex = 3
                            txtNfattRett.Focus()
                        Catch
                        End Try
                        Exit Function
                    End If
                    If Len(txtElRett.Text) > 0 Then
                        MsgBox("Indicare il numero della fattura rettificata", vbInformation, "Controllo:")
                        ControllaDati = False
                        Try
                            tabFattura.SelectedIndex = 1
                            UiTabDG.SelectedIndex = 3
                            txtElRett.Focus()
                        Catch
                        End Try
                        Exit Function
                    End If
                    If Len(txtElRett.Text) > 0 Then
                        If Len(txtDataFattRett.Text) = 0 Then
                            MsgBox("Indicare la data della fattura rettificata", vbInformation, "Controllo:")
                            ControllaDati = False
                            Try
                                tabFattura.SelectedIndex = 1
                                UiTabDG.SelectedIndex = 3
                                txtDataFattRett.Focus()
                            Catch
                            End Try
                            Exit Function
                        End If
                        If Len(txtNfattRett.Text) = 0 Then
                            MsgBox("Indicare il numero della fattura rettificata", vbInformation, "Controllo:")
                            ControllaDati = False
                            Try
                                tabFattura.SelectedIndex = 1
                                UiTabDG.SelectedIndex = 3
                                txtNfattRett.Focus()
                            Catch
                            End Try
                            Exit Function
                        End If
                    End If
                End If
            Else
                ' A detailed invoice carries no corrected-invoice reference, so the three fields
                ' are emptied, discarding whatever the user typed.
                txtNfattRett.Text = ""
                txtDataFattRett.Text = ""
                txtElRett.Text = ""
            End If
            appControllo = "cassap"
            ' For each pension-fund row, every null cell first becomes an empty string inside a
            ' Try that swallows errors, and then the row is checked column by column. Going by the
            ' messages, column 0 is the fund type, 1 the rate, 2 the amount, 4 the VAT rate and 6
            ' the nature code; column 3 must simply be numeric.
            For Cont = 0 To grCassapView.RowCount - 1
                Dim recDv As DataRowView = grCassapView.GetRow(Cont)
                Try
                    recDv.BeginEdit()
                    For t = 0 To grCassapView.Columns.Count - 1
                        If IsDBNull(recDv(t)) = True Then recDv(t) = ""
                    Next
                    recDv.EndEdit()
                Catch ex As Exception

                End Try
                ' A null or empty value in a required column fails the row. The message counts
                ' rows from 1, so Cont 0 is shown as row 1, and FocusedRowHandle is set to Cont to
                ' bring that row into focus.
                If IsDBNull(recDv(0)) = True Then
                    MsgBox("Campo obbligatorio tipo cassa riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grCassapView.Focus()
                        grCassapView.ClearSelection()
                        grCassapView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If Len(recDv(0)) = 0 Then
                    MsgBox("Campo obbligatorio tipo cassa riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grCassapView.Focus()
                        grCassapView.ClearSelection()
                        grCassapView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If IsDBNull(recDv(1)) = True Then
                    MsgBox("Campo obbligatorio aliquota riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grCassapView.Focus()
                        grCassapView.ClearSelection()
                        grCassapView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If Len(recDv(1)) = 0 Then
                    MsgBox("Campo obbligatorio aliquota riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grCassapView.Focus()
                        grCassapView.ClearSelection()
                        grCassapView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If IsDBNull(recDv(2)) = True Then
                    MsgBox("Campo obbligatorio aliquota riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grCassapView.Focus()
                        grCassapView.ClearSelection()
                        grCassapView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If Len(recDv(2)) = 0 Then
                    MsgBox("Campo obbligatorio importo cassa riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grCassapView.Focus()
                        grCassapView.ClearSelection()
                        grCassapView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If IsDBNull(recDv(4)) = True Then
                    MsgBox("Campo obbligatorio aliquota riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grCassapView.Focus()
                        grCassapView.ClearSelection()
                        grCassapView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If Len(recDv(4)) = 0 Then
                    MsgBox("Campo obbligatorio aliquota iva riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grCassapView.Focus()
                        grCassapView.ClearSelection()
                        grCassapView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                ' Columns 2, 3 and 4 must all parse as numbers. Columns 2 and 4 were already
                ' tested for being empty, so this catches text such as "abc"; for column 3 an
                ' empty string also fails here, since IsNumeric of "" is False.
                If IsNumeric(recDv(2)) = False Then
                    MsgBox("Inserire un valore numerico riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grCassapView.Focus()
                        grCassapView.ClearSelection()
                        grCassapView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If IsNumeric(recDv(3)) = False Then
                    MsgBox("Inserire un valore numerico riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grCassapView.Focus()
                        grCassapView.ClearSelection()
                        grCassapView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If IsNumeric(recDv(4)) = False Then
                    MsgBox("Inserire un valore numerico riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grCassapView.Focus()
                        grCassapView.ClearSelection()
                        grCassapView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                ' The nature code and the VAT rate exclude each other. A nonzero rate, for example
                ' 22, with any nature text fails, while a zero rate needs a nature. Column 4 has
                ' already passed IsNumeric, so CDec receives a numeric value.
                If CDec(recDv(4)) <> 0 Then
                    If IsDBNull(recDv(6)) = False Then
                        If Len(recDv(6)) > 0 Then
                            MsgBox("Nel blocco DatiCassaPrevidenziale con AliquotaIVA diversa da zero, il campo Natura NON deve essere presente per la riga " & Cont + 1, vbInformation, "Controllo:")
                            Try
                                tabFattura.SelectedIndex = 1
                                UiTabDG.SelectedIndex = 0
                                grCassapView.Focus()
                                grCassapView.ClearSelection()
                                grCassapView.FocusedRowHandle = Cont
                            Catch
                            End Try
                            ControllaDati = False
                            Exit Function
                        End If
                    End If
                End If
                ' A zero rate with a null nature and a zero rate with an empty nature both fail
                ' with the same message.
                If CDec(recDv(4)) = 0 Then
                    If IsDBNull(recDv(6)) = True Then
                        MsgBox("Nel blocco DatiCassaPrevidenziale con AliquotaIVA diversa da zero, il campo Natura  deve essere presente per la riga " & Cont + 1, vbInformation, "Controllo:")
                        Try
                            tabFattura.SelectedIndex = 1
                            UiTabDG.SelectedIndex = 0
                            grCassapView.Focus()
                            grCassapView.ClearSelection()
                            grCassapView.FocusedRowHandle = Cont
                        Catch
                        End Try
                        ControllaDati = False
                        Exit Function
                    Else
                        If Len(recDv(6)) = 0 Then
                            MsgBox("Nel blocco DatiCassaPrevidenziale con AliquotaIVA diversa da zero, il campo Natura  deve essere presente per la riga " & Cont + 1, vbInformation, "Controllo:")
                            Try
                                tabFattura.SelectedIndex = 1
                                UiTabDG.SelectedIndex = 0
                                grCassapView.Focus()
                                grCassapView.ClearSelection()
                                grCassapView.FocusedRowHandle = Cont
                            Catch
                            End Try
                            ControllaDati = False
                            Exit Function
                        End If
                    End If
                End If
            Next
            appControllo = "sal"
            ' Each of the six progress-payment fields is optional, but any text entered in one
            ' must be numeric; focus goes to the first bad field, on general-data sub-tab 2.
            If Len(txtSal1.Text) > 0 Then
                If IsNumeric(txtSal1.Text) = False Then
                    MsgBox("Inserire un valore numerico dai SAL", vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 2
                        txtSal1.Focus()
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
            End If
            If Len(txtSal2.Text) > 0 Then
                If IsNumeric(txtSal2.Text) = False Then
                    MsgBox("Inserire un valore numerico dai SAL", vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 2
                        txtSal2.Focus()
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
            End If
            If Len(txtSal3.Text) > 0 Then
                If IsNumeric(txtSal3.Text) = False Then
                    MsgBox("Inserire un valore numerico dai SAL", vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 2
                        txtSal3.Focus()
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
            End If
            If Len(txtSal4.Text) > 0 Then
                If IsNumeric(txtSal4.Text) = False Then
                    MsgBox("Inserire un valore numerico dai SAL", vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 2
                        txtSal4.Focus()
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
            End If
            If Len(txtSal5.Text) > 0 Then
                If IsNumeric(txtSal5.Text) = False Then
                    MsgBox("Inserire un valore numerico dai SAL", vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 2
                        txtSal5.Focus()
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
            End If
            If Len(txtSal6.Text) > 0 Then
                If IsNumeric(txtSal6.Text) = False Then
                    MsgBox("Inserire un valore numerico dai SAL", vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 2
                        txtSal6.Focus()
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
            End If
            appControllo = "sconti"
            ' For discount rows, nulls become empty strings, column 0 (the type) is required, and
            ' columns 1 and 2 must be numeric. An empty string fails IsNumeric, so both numeric
            ' columns are effectively required too.
            For Cont = 0 To grScontiView.RowCount - 1
                Dim recDv As DataRowView = grScontiView.GetRow(Cont)
                Try
                    recDv.BeginEdit()
                    For t = 0 To grScontiView.Columns.Count - 1
                        If IsDBNull(recDv(t)) = True Then recDv(t) = ""
                    Next
                    recDv.EndEdit()
                Catch ex As Exception

                End Try
                If IsDBNull(recDv(0)) = True Then
                    MsgBox("Campo obbligatorio tipo sconto riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 1
                        grScontiView.Focus()
                        grScontiView.ClearSelection()
                        grScontiView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If Len(recDv(0)) = 0 Then
                    MsgBox("Campo obbligatorio tipo sconto riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 1
                        grScontiView.Focus()
                        grScontiView.ClearSelection()
                        grScontiView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If IsNumeric(recDv(1)) = False Then
                    MsgBox("Inserire un valore numerico riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 1
                        grScontiView.Focus()
                        grScontiView.ClearSelection()
                        grScontiView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                ' These flags record whether any discount row carries a nonzero value in column 1
                ' or column 2.
                If CDec(recDv(1)) <> 0 Then AppControllo2 = True
                If IsNumeric(recDv(2)) = False Then
                    MsgBox("Inserire un valore numerico riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 1
                        grScontiView.Focus()
                        grScontiView.ClearSelection()
                        grScontiView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If CDec(recDv(2)) <> 0 Then AppControllo3 = True
            Next
            appControllo = "altri dati"
            ' Date and time editors in the other-data section that hold no value are reset to
            ' empty strings in both EditValue and Text, so the Len tests below see a length of 0.
            If txtVEICOLODATA.EditValue = Nothing Then
                txtVEICOLODATA.EditValue = ""
                txtVEICOLODATA.Text = ""
            End If
            If txtDATARITIRO.EditValue = Nothing Then
                txtDATARITIRO.EditValue = ""
                txtDATARITIRO.Text = ""
            End If
            If txtOraRitiro.EditValue = Nothing Then
                txtOraRitiro.EditValue = ""
                txtOraRitiro.Text = ""
            End If
            If txtDATAINIZIOTRASPORTO.EditValue = Nothing Then
                txtDATAINIZIOTRASPORTO.EditValue = ""
                txtDATAINIZIOTRASPORTO.Text = ""
            End If
            If txtDATACONSEGNA.EditValue = Nothing Then
                txtDATACONSEGNA.EditValue = ""
                txtDATACONSEGNA.Text = ""
            End If
            If txtOraConsegna.EditValue = Nothing Then
                txtOraConsegna.EditValue = ""
                txtOraConsegna.Text = ""
            End If

            ' Vehicle date and kilometres travelled must be given together, and either one without
            ' the other fails. When a date is present it must also pass IsDate.
            If Len(txtVEICOLODATA.Text) > 0 And Len(txtVEICOLOTOTALEPERCORSO.Text) = 0 Then
                MsgBox("Campo obbligatorio Km persorsi", vbInformation, "Controllo:")
                Try
                    tabFattura.SelectedIndex = 1
                    UiTabDG.SelectedIndex = 2
                    txtVEICOLOTOTALEPERCORSO.Focus()
                Catch
                End Try
                ControllaDati = False
                Exit Function
            End If
            If Len(txtVEICOLOTOTALEPERCORSO.Text) > 0 And Len(txtVEICOLODATA.Text) = 0 Then
                MsgBox("Campo obbligatorio data veicolo", vbInformation, "Controllo:")
                Try
                    tabFattura.SelectedIndex = 1
                    UiTabDG.SelectedIndex = 2
                    txtVEICOLODATA.Focus()
                Catch
                End Try
                ControllaDati = False
                Exit Function
            End If
            If Len(txtVEICOLODATA.Text) > 0 Then
                If IsDate(txtVEICOLODATA.Text) = False Then
                    MsgBox("Data veicolo non valida", vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 2
                        txtVEICOLODATA.Focus()
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
            End If
            appControllo = "dati documenti correlati"
            ' Each linked-document control validates itself and shows its own messages; this
            ' method only switches to its sub-tab. The returned value is written straight into the
            ' result, so after these five calls the result is True only because the last one
            ' passed. Any check added after this point must set False explicitly, as the existing
            ' ones do.
            ControllaDati = LCOrdini.ControlloDati
            If ControllaDati = False Then
                tabFattura.SelectedIndex = 2
                UiTab1.SelectedIndex = 0
                Exit Function
            End If
            ControllaDati = LCContratto.ControlloDati
            If ControllaDati = False Then
                tabFattura.SelectedIndex = 2
                UiTab1.SelectedIndex = 1
                Exit Function
            End If
            ControllaDati = LCConvenzione.ControlloDati
            If ControllaDati = False Then
                tabFattura.SelectedIndex = 2
                UiTab1.SelectedIndex = 2
                Exit Function
            End If
            ControllaDati = LCRicezione.ControlloDati
            If ControllaDati = False Then
                tabFattura.SelectedIndex = 2
                UiTab1.SelectedIndex = 3
                Exit Function
            End If
            ControllaDati = LCFattureCollegate.ControlloDati
            If ControllaDati = False Then
                tabFattura.SelectedIndex = 2
                UiTab1.SelectedIndex = 4
                Exit Function
            End If
            ' For DDT rows, nulls become empty strings, empty cells become "0", and every column
            ' from index 2 onward must be numeric, with the message naming the column caption.
            ' Each column's work sits in its own Try, so an error in one cell is swallowed and the
            ' loop moves on to the next column.
            For Cont = 0 To grDDTView.RowCount - 1
                Dim recDv As DataRowView = grDDTView.GetRow(Cont)
                Try
                    recDv.BeginEdit()
                    For t = 0 To grDDTView.Columns.Count - 1
                        If IsDBNull(recDv(t)) = True Then recDv(t) = ""
                    Next
                    recDv.EndEdit()
                Catch ex As Exception

                End Try

                For t = 0 To grDDTView.Columns.Count - 1
                    Try
                        If Len(recDv(t)) = 0 Then
                            recDv.BeginEdit()
                            recDv(t) = "0"
                            recDv.EndEdit()
                        End If

                        ' Columns 0 and 1 take any text, including the "0" filled in just above;
                        ' only later columns are checked for being numeric.
                        If t > 1 Then
                            If IsNumeric(recDv(t)) = False Then
                                MsgBox("Inserire un valore numerico " & Cont + 1 & " lista DDT, colonna " & grDDTView.Columns(t).Caption, vbInformation, "Controllo:")
                                tabFattura.SelectedIndex = 2
                                UiTab1.SelectedIndex = 5
                                ControllaDati = False
                                Exit Function
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next
            Next
            appControllo = "fattura principale"
            ' The main invoice number and date must be given together, and the date must pass
            ' IsDate. The navigation calls here are not wrapped in a Try, so an error they raise
            ' goes to the outer handler and the function returns False.
            If Len(txtNUMEROFATTURAPRINCIPALE.Text) = 0 And Len(txtDATAFATTURAPRINCIPALE.Text) > 0 Then
                MsgBox("Campo obbligatorio numero fattura principale", vbInformation, "Controllo:")
                tabFattura.SelectedIndex = 2
                UiTab1.SelectedIndex = 6
                txtNUMEROFATTURAPRINCIPALE.Focus()
                ControllaDati = False
                Exit Function
            End If
            If Len(txtNUMEROFATTURAPRINCIPALE.Text) > 0 And Len(txtDATAFATTURAPRINCIPALE.Text) = 0 Then
                MsgBox("Campo obbligatorio data fattura principale", vbInformation, "Controllo:")
                tabFattura.SelectedIndex = 2
                UiTab1.SelectedIndex = 6
                txtDATAFATTURAPRINCIPALE.Focus()
                ControllaDati = False
                Exit Function
            End If
            If Len(txtDATAFATTURAPRINCIPALE.Text) > 0 Then
                If IsDate(txtDATAFATTURAPRINCIPALE.Text) = False Then
                    MsgBox("Data data fattura principale non valida", vbInformation, "Controllo:")
                    tabFattura.SelectedIndex = 2
                    UiTab1.SelectedIndex = 6
                    txtDATAFATTURAPRINCIPALE.Focus()
                    ControllaDati = False
                    Exit Function
                End If
            End If

            appControllo = "trasporto"
            ' The carrier's tax code and VAT number can each be forced past a failed check. The
            ' VAT check uses the carrier's nation field, not the recipient's.
            If Len(txtCodiceFiscaleVettore.Text) > 0 Then
                If CheckCodFiscale(txtCodiceFiscaleVettore.Text) = False Then
                    If MsgBox("Codice fiscale dati trasporto  errato. Forzatura?", vbCritical + vbYesNo + vbDefaultButton2 + vbQuestion, "Controllo") = vbNo Then
                        ControllaDati = False
                        Try
                            tabFattura.SelectedIndex = 3
                            txtCodiceFiscaleVettore.Focus()
                        Catch
                        End Try
                        Exit Function
                    End If
                End If
            End If
            If Len(txtpartitaIVAVettore.Text) > 0 Then
                If CheckPartitaIVA(txtpartitaIVAVettore.Text, txtNazioneVettore.Text, False) = False Then
                    If MsgBox("Partita IVA errata dati trasporto. Forzatura?", vbCritical + vbYesNo + vbDefaultButton2 + vbQuestion, "Controllo") = vbNo Then
                        ControllaDati = False
                        Try
                            tabFattura.SelectedIndex = 3
                            txtpartitaIVAVettore.Focus()
                        Catch
                        End Try
                        Exit Function
                    End If
                End If
            End If
            ' A carrier EORI code, when given, must have at least 13 characters.
            If Len(txtEoriVettore.Text) > 0 Then
                If Len(txtEoriVettore.Text) < 13 Then
                    MsgBox("Il codice EORI del vettore deve avere  minimo 13 caratteri")
                    ControllaDati = False
                    Try
                        tabFattura.SelectedIndex = 3
                        txtEoriVettore.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
            End If
            ' chkResa chooses between the carrier's personal name and company name. When it is
            ' ticked the company name is cleared; otherwise the surname and first name are
            ' cleared, so only one form of name is saved. Focus is moved in the else branch even
            ' when validation succeeds.
            If chkResa.Checked Then
                txtRagioneSocialeVettore.Text = ""
            Else
                txtCOGNOMEVettore.Text = ""
                txtNOMEVettore.Text = ""
                txtRagioneSocialeVettore.Focus()
            End If
            ' A carrier VAT number needs a state code. With neither a VAT number nor a tax code,
            ' any state code is cleared, so a lone state code is never saved.
            If Len(txtpartitaIVAVettore.Text) > 0 Then
                If Len(txtStatoVettore.Text) = 0 Then
                    MsgBox("Sigla stato obbligatiori")
                    ControllaDati = False
                    Try
                        tabFattura.SelectedIndex = 3
                        txtStatoVettore.Focus()
                    Catch
                    End Try
                    Exit Function
                End If
            Else
                If Len(txtCodiceFiscaleVettore.Text) = 0 Then
                    txtStatoVettore.Text = ""
                End If
            End If
            appControllo = "linee"
            If Semplificata = False Then
                ' A detailed invoice needs at least one selected row in the lines grid; a
                ' simplified invoice skips this, since its grid was unbound above.
                AppIndice = grLineeView.GetSelectedRows
                If AppIndice.Length = 0 Then
                    MsgBox("Dettaglio linee obbligatorio", vbExclamation, "Controllo")
                    tabFattura.SelectedIndex = 4
                    UiTabBS.SelectedIndex = 0
                    grRiepilogobsView.Focus()
                    ControllaDati = False
                    ' cmdInserisciDR_Click is called directly with Nothing as both sender and
                    ' arguments, so that handler must not rely on its parameters.
                    cmdInserisciDR_Click(Nothing, Nothing)
                    Exit Function
                End If
            End If
            appControllo = "riepilogo"
            ' Unless chkForzatura is ticked, the VAT summary and the document total are rebuilt
            ' from the lines before the summary grid is read, so the row-count test sees the
            ' rebuilt summary. With forcing on, summary rows entered by hand are kept as they are.
            If Semplificata = False Then
                'Calcola IVA
                If chkForzatura.Checked = False Then
                    CaricaCastelletto()
                    CalcolaImportoTotaleDocumento()
                End If
            End If

            ' An empty summary fails for both invoice kinds.
            If grRiepilogobsView.RowCount = 0 Then
                MsgBox("Dati riepilogo obbligatorio", vbExclamation, "Controllo")
                tabFattura.SelectedIndex = 4
                UiTabBS.SelectedIndex = 1
                grRiepilogobsView.Focus()
                ControllaDati = False
                cmdInserisciDR_Click(Nothing, Nothing)
                Exit Function
            End If

            ' Summary rows are normalized without a Try. Columns 0 and 1 get "" when null, and
            ' columns 2 and 3 (expenses and rounding, going by the messages) get "0" when null or
            ' empty. Columns from 4 to Columns.Count - 2 get "" when null and the last column is
            ' left alone; with 8 grid columns, t runs 4, 5, 6.
            For Cont = 0 To grRiepilogobsView.RowCount - 1
                Dim recDv As DataRowView = grRiepilogobsView.GetRow(Cont)
                recDv.BeginEdit()
                If IsDBNull(recDv(0)) = True Then recDv(0) = ""
                If IsDBNull(recDv(1)) = True Then recDv(1) = ""
                If IsDBNull(recDv(2)) = True Then recDv(2) = "0"
                If IsDBNull(recDv(3)) = True Then recDv(3) = "0"
                If Len(recDv(2)) = 0 Then recDv(2) = "0"
                If Len(recDv(3)) = 0 Then recDv(3) = "0"
                For t = 4 To grRiepilogobsView.Columns.Count - 2
                    If IsDBNull(recDv(t)) = True Then recDv(t) = ""
                Next
                Try
                    ' DESCRIZIONE is blanked when null or Nothing inside its own Try, so a failure
                    ' there does not stop the row. The description is then required only for a
                    ' simplified invoice.
                    If IsDBNull(recDv("DESCRIZIONE")) = True Then recDv("DESCRIZIONE") = ""
                    If IsNothing(recDv("DESCRIZIONE")) = True Then recDv("DESCRIZIONE") = ""
                    If recDv("DESCRIZIONE") = Nothing Then recDv("DESCRIZIONE") = ""
                Catch ex As Exception

                End Try
                recDv.EndEdit()
                If Semplificata = True Then
                    If Len(recDv("DESCRIZIONE")) = 0 Then
                        Try
                            MsgBox("Descrizione obbligatoria riga " & Cont + 1, vbExclamation, "Controllo")
                            tabFattura.SelectedIndex = 4
                            UiTabBS.SelectedIndex = 1
                            grRiepilogobsView.Focus()
                            grRiepilogobsView.ClearSelection()
                            grRiepilogobsView.FocusedRowHandle = Cont
                        Catch
                        End Try
                        ControllaDati = False
                        Exit Function
                    End If
                End If
                ' Column 0 (VAT rate), column 4 (taxable amount) and column 5 (tax) must be
                ' non-empty, and columns 2 to 5 must be numeric. Columns 2 and 3 were defaulted to
                ' "0", so they fail only on non-numeric text.
                If IsDBNull(recDv(0)) = True Then
                    Try
                        MsgBox("Campo IVA obbligatorio riga " & Cont + 1, vbExclamation, "Controllo")
                        tabFattura.SelectedIndex = 4
                        UiTabBS.SelectedIndex = 1
                        grRiepilogobsView.Focus()
                        grRiepilogobsView.ClearSelection()
                        grRiepilogobsView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If Len(recDv(0)) = 0 Then
                    Try
                        MsgBox("Campo IVA obbligatorio riga " & Cont + 1, vbExclamation, "Controllo")
                        tabFattura.SelectedIndex = 4
                        UiTabBS.SelectedIndex = 1
                        grRiepilogobsView.Focus()
                        grRiepilogobsView.ClearSelection()
                        grRiepilogobsView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If IsDBNull(recDv(4)) = True Then
                    Try
                        MsgBox("Campo imponibile obbligatorio riga " & Cont + 1, vbExclamation, "Controllo")
                        tabFattura.SelectedIndex = 4
                        UiTabBS.SelectedIndex = 1
                        grRiepilogobsView.Focus()
                        grRiepilogobsView.ClearSelection()
                        grRiepilogobsView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If Len(recDv(4)) = 0 Then
                    Try
                        MsgBox("Campo imponibile obbligatorio riga " & Cont + 1, vbExclamation, "Controllo")
                        tabFattura.SelectedIndex = 4
                        UiTabBS.SelectedIndex = 1
                        grRiepilogobsView.Focus()
                        grRiepilogobsView.ClearSelection()
                        grRiepilogobsView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If Len(recDv(5)) = 0 Then
                    Try
                        MsgBox("Campo imposta obbligatorio riga " & Cont + 1, vbExclamation, "Controllo")
                        tabFattura.SelectedIndex = 4
                        UiTabBS.SelectedIndex = 1
                        grRiepilogobsView.Focus()
                        grRiepilogobsView.ClearSelection()
                        grRiepilogobsView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If Len(recDv(5)) = 0 Then
                    Try
                        MsgBox("Campo imposta obbligatorio riga " & Cont + 1, vbExclamation, "Controllo")
                        tabFattura.SelectedIndex = 4
                        UiTabBS.SelectedIndex = 1
                        grRiepilogobsView.Focus()
                        grRiepilogobsView.ClearSelection()
                        grRiepilogobsView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If IsNumeric(recDv(2)) = False Then
                    Try
                        MsgBox("Inserire un valore numerico riga " & Cont + 1 & " colonna spese", vbExclamation, "Controllo")
                        tabFattura.SelectedIndex = 4
                        UiTabBS.SelectedIndex = 1
                        grRiepilogobsView.Focus()
                        grRiepilogobsView.ClearSelection()
                        grRiepilogobsView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If IsNumeric(recDv(3)) = False Then
                    Try
                        MsgBox("Inserire un valore numerico riga " & Cont + 1 & " colonna arrotondamento", vbExclamation, "Controllo")
                        tabFattura.SelectedIndex = 4
                        UiTabBS.SelectedIndex = 1
                        grRiepilogobsView.Focus()
                        grRiepilogobsView.ClearSelection()
                        grRiepilogobsView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If IsNumeric(recDv(4)) = False Then
                    Try
                        MsgBox("Inserire un valore numerico riga " & Cont + 1 & " colonna imponibile", vbExclamation, "Controllo")
                        tabFattura.SelectedIndex = 4
                        UiTabBS.SelectedIndex = 1
                        grRiepilogobsView.Focus()
                        grRiepilogobsView.ClearSelection()
                        grRiepilogobsView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If IsNumeric(recDv(5)) = False Then
                    Try
                        MsgBox("Inserire un valore numerico riga " & Cont + 1 & " colonna imposta", vbExclamation, "Controllo")
                        tabFattura.SelectedIndex = 4
                        UiTabBS.SelectedIndex = 1
                        grRiepilogobsView.Focus()
                        grRiepilogobsView.ClearSelection()
                        grRiepilogobsView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                ' For a detailed invoice the rate and nature rule applies. A nonzero rate with a
                ' nature fails unless the document type is "TD16", and a zero rate without a
                ' nature fails for every document type.
                If Semplificata = False Then
                    If CDec(recDv(0)) <> 0 Then
                        If Len(recDv(1)) > 0 Then
                            If cmbTipoDoc.EditValue <> "TD16" Then
                                MsgBox("Nel blocco Riepilogo con AliquotaIVA diversa da zero, il campo Natura NON deve essere presente per la riga " & Cont + 1, vbInformation, "Controllo:")
                                Try
                                    tabFattura.SelectedIndex = 4
                                    UiTabBS.SelectedIndex = 1
                                    grRiepilogobsView.Focus()
                                    grRiepilogobsView.ClearSelection()
                                    grRiepilogobsView.FocusedRowHandle = Cont
                                Catch
                                End Try
                                ControllaDati = False
                                Exit Function
                            End If
                        End If
                    End If
                    If CDec(recDv(0)) = 0 Then
                        If Len(recDv(1)) = 0 Then
                            MsgBox("Nel blocco Riepilogo con AliquotaIVA diversa da zero, il campo Natura  deve essere presente per la riga " & Cont + 1, vbInformation, "Controllo:")
                            Try
                                tabFattura.SelectedIndex = 4
                                UiTabBS.SelectedIndex = 1
                                grRiepilogobsView.Focus()
                                grRiepilogobsView.ClearSelection()
                                grRiepilogobsView.FocusedRowHandle = Cont
                            Catch
                            End Try
                            ControllaDati = False
                            Exit Function
                        End If
                    End If
                End If
            Next
            appControllo = "pagamento"

            ' For payment rows, nulls become empty strings first. Going by the messages, column 0
            ' holds the conditions, 4 the days, 6 the amount, 3 and 5 reference dates, 17 a
            ' discount, 18 a limit date, 20 a penalty date, and 10 the payee's tax code.
            For Cont = 0 To gridPagamentoView.RowCount - 1
                Dim recDv As DataRowView = gridPagamentoView.GetRow(Cont)
                Try
                    recDv.BeginEdit()
                    For t = 0 To gridPagamentoView.Columns.Count - 1
                        If IsDBNull(recDv(t)) = True Then recDv(t) = ""
                    Next
                    recDv.EndEdit()
                Catch ex As Exception

                End Try
                ' The conditions and the amount are mandatory, and the amount must be numeric. The
                ' days column is optional but must be numeric when filled.
                If Len(recDv(0)) = 0 Then
                    Try
                        MsgBox("Campo condizioni obbligatorio riga " & Cont + 1, vbExclamation, "Controllo")
                        tabFattura.SelectedIndex = 5
                        gridPagamentoView.Focus()
                        gridPagamentoView.ClearSelection()
                        gridPagamentoView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If Len(recDv(4)) > 0 Then
                    If IsNumeric(recDv(4)) = False Then
                        Try
                            MsgBox("Colonna giorni, inserire un valore numerico, riga " & Cont + 1, vbExclamation, "Controllo")
                            tabFattura.SelectedIndex = 5
                            gridPagamentoView.Focus()
                            gridPagamentoView.ClearSelection()
                            gridPagamentoView.FocusedRowHandle = Cont
                        Catch
                        End Try
                        ControllaDati = False
                        Exit Function
                    End If
                End If
                If Len(recDv(6)) = 0 Then
                    Try
                        MsgBox("Campo importo obbligatorio riga " & Cont + 1, vbExclamation, "Controllo")
                        tabFattura.SelectedIndex = 5
                        gridPagamentoView.Focus()
                        gridPagamentoView.ClearSelection()
                        gridPagamentoView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If IsNumeric(recDv(6)) = False Then
                    Try
                        MsgBox("Inserire un valore numerico colonna importo riga " & Cont + 1, vbExclamation, "Controllo")
                        tabFattura.SelectedIndex = 5
                        gridPagamentoView.Focus()
                        gridPagamentoView.ClearSelection()
                        gridPagamentoView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                ' Each optional date column, when non-empty, must pass IsDate, and each failure
                ' focuses the row.
                If Len(recDv(3)) > 0 Then
                    If IsDate(recDv(3)) = False Then
                        Try
                            MsgBox("Data rif. non valida riga " & Cont + 1, vbExclamation, "Controllo")
                            tabFattura.SelectedIndex = 5
                            gridPagamentoView.Focus()
                            gridPagamentoView.ClearSelection()
                            gridPagamentoView.FocusedRowHandle = Cont
                        Catch
                        End Try
                        ControllaDati = False
                        Exit Function
                    End If
                End If
                If Len(recDv(5)) > 0 Then
                    If IsDate(recDv(5)) = False Then
                        Try
                            MsgBox("Data rif. non valida riga " & Cont + 1, vbExclamation, "Controllo")
                            tabFattura.SelectedIndex = 5
                            gridPagamentoView.Focus()
                            gridPagamentoView.ClearSelection()
                            gridPagamentoView.FocusedRowHandle = Cont
                        Catch
                        End Try
                        ControllaDati = False
                        Exit Function
                    End If
                End If
                ' A non-numeric discount, including an empty one, is replaced by "0" rather than
                ' rejected.
                If IsNumeric(recDv(17)) = False Then
                    recDv.BeginEdit()
                    recDv(17) = "0"
                    recDv.EndEdit()
                End If
                If IsNumeric(recDv(17)) = False Then
                    Try
                        MsgBox("Inserire un valore numerico  colonna sconto riga " & Cont + 1, vbExclamation, "Controllo")
                        tabFattura.SelectedIndex = 5
                        gridPagamentoView.Focus()
                        gridPagamentoView.ClearSelection()
                        gridPagamentoView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If Len(recDv(18)) > 0 Then
                    If IsDate(recDv(18)) = False Then
                        Try
                            MsgBox("Data limite non valida riga " & Cont + 1, vbExclamation, "Controllo")
                            tabFattura.SelectedIndex = 5
                            gridPagamentoView.Focus()
                            gridPagamentoView.ClearSelection()
                            gridPagamentoView.FocusedRowHandle = Cont
                        Catch
                        End Try
                        ControllaDati = False
                        Exit Function
                    End If
                End If
                If Len(recDv(20)) > 0 Then
                    If IsDate(recDv(20)) = False Then
                        Try
                            MsgBox("Data penale non valida riga " & Cont + 1, vbExclamation, "Controllo")
                            tabFattura.SelectedIndex = 5
                            gridPagamentoView.Focus()
                            gridPagamentoView.ClearSelection()
                            gridPagamentoView.FocusedRowHandle = Cont
                        Catch
                        End Try
                        ControllaDati = False
                        Exit Function
                    End If
                End If
                ' A payee tax code, when given, is checked with CheckCodFiscale and can be forced
                ' through for each row separately.
                If Len(recDv(10)) > 0 Then
                    If CheckCodFiscale(recDv(10)) = False Then
                        If MsgBox("Codice fiscale dati pagamento non valido riga " & Cont + 1 & ". Forzatura?", vbCritical + vbYesNo + vbDefaultButton2 + vbQuestion, "Controllo") = vbNo Then
                            Try
                                tabFattura.SelectedIndex = 5
                                gridPagamentoView.Focus()
                                gridPagamentoView.ClearSelection()
                                gridPagamentoView.FocusedRowHandle = Cont
                            Catch
                            End Try
                            ControllaDati = False
                            Exit Function
                        End If
                    End If
                End If
                ' Column 2 holds a code followed by a space and text, and only the part before the
                ' first space is compared with "MP04". For "MP04 xyz", InStr returns 5 and Mid
                ' takes the first 4 characters. With no space, t is 0 and the payee checks are
                ' skipped.
                If Len(recDv(2)) > 0 Then
                    t = InStr(1, CStr(recDv(2)), " ")
                    If t > 0 Then
                        If Mid(CStr(recDv(2)), 1, t - 1) = "MP04" Then
                            ' For an "MP04" row the payee's surname (column 8), first name (9) and
                            ' tax code (10) are required, and the title in column 11 must have at
                            ' least 2 characters, so a 1-character title fails.
                            If Len(recDv(8)) = 0 Then
                                MsgBox("Cognome quietanzante obbligatorio riga " & Cont + 1, vbInformation, "Controllo:")
                                Try
                                    tabFattura.SelectedIndex = 5
                                    gridPagamentoView.Focus()
                                    gridPagamentoView.ClearSelection()
                                    gridPagamentoView.FocusedRowHandle = Cont
                                Catch
                                End Try
                                ControllaDati = False
                                Exit Function
                            End If
                            If Len(recDv(9)) = 0 Then
                                MsgBox("Nome quietanzante obbligatorio riga " & Cont + 1, vbInformation, "Controllo:")
                                Try
                                    tabFattura.SelectedIndex = 5
                                    gridPagamentoView.Focus()
                                    gridPagamentoView.ClearSelection()
                                    gridPagamentoView.FocusedRowHandle = Cont
                                Catch
                                End Try
                                ControllaDati = False
                                Exit Function
                            End If
                            If Len(recDv(10)) = 0 Then
                                MsgBox("Codice fiscale quietanzante obbligatorio riga " & Cont + 1, vbInformation, "Controllo:")
                                Try
                                    tabFattura.SelectedIndex = 5
                                    gridPagamentoView.Focus()
                                    gridPagamentoView.ClearSelection()
                                    gridPagamentoView.FocusedRowHandle = Cont
                                Catch
                                End Try
                                ControllaDati = False
                                Exit Function
                            End If
                            If Len(recDv(11)) < 2 Then
                                MsgBox("Titolo quietanzante obbligatorio (minimo 2 caratteri) riga " & Cont + 1, vbInformation, "Controllo:")
                                Try
                                    tabFattura.SelectedIndex = 5
                                    gridPagamentoView.Focus()
                                    gridPagamentoView.ClearSelection()
                                    gridPagamentoView.FocusedRowHandle = Cont
                                Catch
                                End Try
                                ControllaDati = False
                                Exit Function
                            End If
                        End If
                    End If
                End If

                ' Every numeric amount is added to appTot2. Rows that reach this point have
                ' already passed the numeric check, so each row's amount is counted once.
                If Len(recDv(6)) > 0 Then
                    If IsNumeric(recDv(6)) = True Then
                        appTot2 = appTot2 + CDec(recDv(6))
                    End If
                End If
            Next
            ' For withholding rows, the type (column 0), rate (1), amount (2) and payment reason
            ' (3) are all required, and the rate and amount must be numeric. Failures go to
            ' general-data sub-tab 0.
            For Cont = 0 To grRitenuteView.RowCount - 1
                Dim recDv As DataRowView = grRitenuteView.GetRow(Cont)
                Try
                    recDv.BeginEdit()
                    For t = 0 To grRitenuteView.Columns.Count - 1
                        If IsDBNull(recDv(t)) = True Then recDv(t) = ""
                    Next
                    recDv.EndEdit()
                Catch ex As Exception

                End Try
                If Len(recDv(0)) = 0 Then
                    MsgBox("Campo obbligatorio tipo ritenuta riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grRitenuteView.Focus()
                        grRitenuteView.ClearSelection()
                        grRitenuteView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If Len(recDv(1)) = 0 Then
                    MsgBox("Campo obbligatorio aliquota ritenuta riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grRitenuteView.Focus()
                        grRitenuteView.ClearSelection()
                        grRitenuteView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If IsNumeric(recDv(1)) = False Then
                    MsgBox("Campo obbligatorio aliquota ritenuta riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grRitenuteView.Focus()
                        grRitenuteView.ClearSelection()
                        grRitenuteView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If Len(recDv(2)) = 0 Then
                    MsgBox("Campo obbligatorio importo ritenuta riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grRitenuteView.Focus()
                        grRitenuteView.ClearSelection()
                        grRitenuteView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If IsNumeric(recDv(2)) = False Then
                    MsgBox("Campo obbligatorio importo ritenuta riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grRitenuteView.Focus()
                        grRitenuteView.ClearSelection()
                        grRitenuteView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
                If Len(recDv(3)) = 0 Then
                    MsgBox("Campo obbligatorio causale pagamento ritenuta riga " & Cont + 1, vbInformation, "Controllo:")
                    Try
                        tabFattura.SelectedIndex = 1
                        UiTabDG.SelectedIndex = 0
                        grRitenuteView.Focus()
                        grRitenuteView.ClearSelection()
                        grRitenuteView.FocusedRowHandle = Cont
                    Catch
                    End Try
                    ControllaDati = False
                    Exit Function
                End If
            Next
            Dim appTotalePagamento As Decimal

            ' The sum typed into the payment grid is compared with the expected total from
            ' CalcolaImportoTOTPagamento. The comparison is skipped when the grid has no rows or
            ' chkForzatura is ticked.
            appTotalePagamento = CalcolaImportoTOTPagamento()
            Dim appTotalePagamentoDifferenza As Decimal
            If appTot2 <> appTotalePagamento And gridPagamentoView.RowCount > 0 And chkForzatura.Checked = False Then
                appTotalePagamentoDifferenza = appTot2 - appTotalePagamento
                ' The difference is turned positive, so an overpayment and an underpayment of the
                ' same size are treated alike.
                If appTotalePagamentoDifferenza < 0 Then appTotalePagamentoDifferenza = appTotalePagamentoDifferenza * -1
                If appTotalePagamentoDifferenza > 0 Then
                    ' Only a difference of exactly 0.01 passes silently. Entering 100.00 against
                    ' an expected 100.01 gives 0.01 and no prompt, while 100.00 against 100.02
                    ' gives 0.02 and asks whether to continue, with No as the default; answering
                    ' Yes accepts the mismatch.
                    If Convert.ToDouble(appTotalePagamentoDifferenza) <> 0.01 Then
                        If MsgBox("Totale pagamento non corretto, totale inserito " & appTot2 & ", totale corretto " & appTotalePagamento & " Vuoi continuare?", vbDefaultButton2 + vbYesNo + vbInformation, "Controllo:") = vbNo Then
                            Try
                                tabFattura.SelectedIndex = 5
                                gridPagamentoView.Focus()
                            Catch
                            End Try
                            ControllaDati = False
                            Exit Function
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Every exception in the checks lands here and is logged with the name of the section
            ' that was running. The function then returns False, so a validation that was cut
            ' short is treated as failed.
            GestioneErroreNet(0, ex.Message, "controlladati " & appControllo, False)
            ControllaDati = False
        End Try


    End Function


End Class
