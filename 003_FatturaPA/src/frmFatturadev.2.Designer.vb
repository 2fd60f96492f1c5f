Partial Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFatturadev))
        Dim EditorButtonImageOptions18 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject41 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject42 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject43 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject44 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions19 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject45 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject46 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject47 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject48 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.txtPROVINCIA.Size = New System.Drawing.Size(30, 21)
        Me.txtPROVINCIA.TabIndex = 24
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(670, 161)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(62, 13)
        Me.Label14.TabIndex = 23
        Me.Label14.Text = "Sigla Stato:"
        Me.txtCODEORI.Location = New System.Drawing.Point(288, 96)
        Me.txtCODEORI.MaxLength = 17
        Me.txtCODEORI.Name = "txtCODEORI"
        Me.txtCODEORI.Size = New System.Drawing.Size(183, 21)
        Me.txtCODEORI.TabIndex = 13
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(285, 80)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(62, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Cod. EORI:"
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(3, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Codice fiscale:"
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(174, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Partita IVA:"
        Me.txtPARTITAIVA.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPARTITAIVA.Location = New System.Drawing.Point(172, 96)
        Me.txtPARTITAIVA.MaxLength = 28
        Me.txtPARTITAIVA.Name = "txtPARTITAIVA"
        Me.txtPARTITAIVA.Size = New System.Drawing.Size(110, 21)
        Me.txtPARTITAIVA.TabIndex = 11
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(3, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(162, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Denominazione/Ragione Sociale:"
        Me.UiTabStabileCess.Controls.Add(Me.txtNAZIONESTABILE)
        Me.UiTabStabileCess.Controls.Add(Me.txtDescNazioneSTABILE)
        Me.UiTabStabileCess.Controls.Add(Me.Label62)
        Me.UiTabStabileCess.Controls.Add(Me.txtINDIRIZZOSTABILE)
        Me.UiTabStabileCess.Controls.Add(Me.Label63)
        Me.UiTabStabileCess.Controls.Add(Me.txtNUMEROCIVICOSTABILE)
        Me.UiTabStabileCess.Controls.Add(Me.Label64)
        Me.UiTabStabileCess.Controls.Add(Me.txtCOMUNESTABILE)
        Me.UiTabStabileCess.Controls.Add(Me.Label65)
        Me.UiTabStabileCess.Controls.Add(Me.txtCAPSTABILE)
        Me.UiTabStabileCess.Controls.Add(Me.Label66)
        Me.UiTabStabileCess.Controls.Add(Me.txtPROVINCIASTABILE)
        Me.UiTabStabileCess.Controls.Add(Me.Label67)
        Me.UiTabStabileCess.Location = New System.Drawing.Point(4, 22)
        Me.UiTabStabileCess.Name = "UiTabStabileCess"
        Me.UiTabStabileCess.Size = New System.Drawing.Size(871, 475)
        Me.UiTabStabileCess.TabIndex = 1
        Me.UiTabStabileCess.TabStop = True
        Me.UiTabStabileCess.Text = "Stabile organizzazione"
        '
        'txtNAZIONESTABILE
        '
        Me.txtNAZIONESTABILE.EditValue = ""
        Me.txtNAZIONESTABILE.Location = New System.Drawing.Point(598, 66)
        Me.txtNAZIONESTABILE.Name = "txtNAZIONESTABILE"
        Me.txtNAZIONESTABILE.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtNAZIONESTABILE.Properties.MaxLength = 2
        Me.txtNAZIONESTABILE.Size = New System.Drawing.Size(58, 20)
        Me.txtNAZIONESTABILE.TabIndex = 11
        '
        'txtDescNazioneSTABILE
        '
        Me.txtDescNazioneSTABILE.Location = New System.Drawing.Point(662, 66)
        Me.txtDescNazioneSTABILE.MaxLength = 80
        Me.txtDescNazioneSTABILE.Name = "txtDescNazioneSTABILE"
        Me.txtDescNazioneSTABILE.ReadOnly = True
        Me.txtDescNazioneSTABILE.Size = New System.Drawing.Size(124, 21)
        Me.txtDescNazioneSTABILE.TabIndex = 12
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.BackColor = System.Drawing.Color.Transparent
        Me.Label62.Location = New System.Drawing.Point(11, 11)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(51, 13)
        Me.Label62.TabIndex = 0
        Me.Label62.Text = "Indirizzo:"
        '
        'txtINDIRIZZOSTABILE
        '
        Me.txtINDIRIZZOSTABILE.Location = New System.Drawing.Point(14, 27)
        Me.txtINDIRIZZOSTABILE.MaxLength = 60
        Me.txtINDIRIZZOSTABILE.Name = "txtINDIRIZZOSTABILE"
        Me.txtINDIRIZZOSTABILE.Size = New System.Drawing.Size(400, 21)
        Me.txtINDIRIZZOSTABILE.TabIndex = 1
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.BackColor = System.Drawing.Color.Transparent
        Me.Label63.Location = New System.Drawing.Point(420, 11)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(22, 13)
        Me.Label63.TabIndex = 2
        Me.Label63.Text = "N.:"
        '
        'txtNUMEROCIVICOSTABILE
        '
        Me.txtNUMEROCIVICOSTABILE.Location = New System.Drawing.Point(420, 27)
        Me.txtNUMEROCIVICOSTABILE.MaxLength = 8
        Me.txtNUMEROCIVICOSTABILE.Name = "txtNUMEROCIVICOSTABILE"
        Me.txtNUMEROCIVICOSTABILE.Size = New System.Drawing.Size(80, 21)
        Me.txtNUMEROCIVICOSTABILE.TabIndex = 3
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.BackColor = System.Drawing.Color.Transparent
        Me.Label64.Location = New System.Drawing.Point(66, 50)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(46, 13)
        Me.Label64.TabIndex = 6
        Me.Label64.Text = "Comune"
        '
        'txtCOMUNESTABILE
        '
        Me.txtCOMUNESTABILE.Location = New System.Drawing.Point(68, 66)
        Me.txtCOMUNESTABILE.MaxLength = 60
        Me.txtCOMUNESTABILE.Name = "txtCOMUNESTABILE"
        Me.txtCOMUNESTABILE.Size = New System.Drawing.Size(478, 21)
        Me.txtCOMUNESTABILE.TabIndex = 7
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.BackColor = System.Drawing.Color.Transparent
        Me.Label65.Location = New System.Drawing.Point(11, 50)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(31, 13)
        Me.Label65.TabIndex = 4
        Me.Label65.Text = "CAP:"
        '
        'txtCAPSTABILE
        '
        Me.txtCAPSTABILE.Location = New System.Drawing.Point(12, 66)
        Me.txtCAPSTABILE.MaxLength = 5
        Me.txtCAPSTABILE.Name = "txtCAPSTABILE"
        Me.txtCAPSTABILE.Size = New System.Drawing.Size(50, 21)
        Me.txtCAPSTABILE.TabIndex = 5
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.BackColor = System.Drawing.Color.Transparent
        Me.Label66.Location = New System.Drawing.Point(549, 50)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(37, 13)
        Me.Label66.TabIndex = 8
        Me.Label66.Text = "Prov.:"
        '
        'txtPROVINCIASTABILE
        '
        Me.txtPROVINCIASTABILE.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtPROVINCIASTABILE.Location = New System.Drawing.Point(552, 66)
        Me.txtPROVINCIASTABILE.MaxLength = 2
        Me.txtPROVINCIASTABILE.Name = "txtPROVINCIASTABILE"
        Me.txtPROVINCIASTABILE.Size = New System.Drawing.Size(40, 21)
        Me.txtPROVINCIASTABILE.TabIndex = 9
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.BackColor = System.Drawing.Color.Transparent
        Me.Label67.Location = New System.Drawing.Point(595, 50)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(62, 13)
        Me.Label67.TabIndex = 10
        Me.Label67.Text = "Sigla Stato:"
        '
        'uiRFCess
        '
        Me.uiRFCess.Controls.Add(Me.txtNAZIONERF)
        Me.uiRFCess.Controls.Add(Me.Label70)
        Me.uiRFCess.Controls.Add(Me.txtCOGNOMERF)
        Me.uiRFCess.Controls.Add(Me.Label69)
        Me.uiRFCess.Controls.Add(Me.txtRAGIONESOCIALERF)
        Me.uiRFCess.Controls.Add(Me.txtNOMERF)
        Me.uiRFCess.Controls.Add(Me.Label68)
        Me.uiRFCess.Controls.Add(Me.txtDescNazioneRF)
        Me.uiRFCess.Controls.Add(Me.Label71)
        Me.uiRFCess.Controls.Add(Me.Label72)
        Me.uiRFCess.Controls.Add(Me.txtPARTITAIVARF)
        Me.uiRFCess.Location = New System.Drawing.Point(4, 22)
        Me.uiRFCess.Name = "uiRFCess"
        Me.uiRFCess.Size = New System.Drawing.Size(871, 475)
        Me.uiRFCess.TabIndex = 2
        Me.uiRFCess.TabStop = True
        Me.uiRFCess.Text = "Dati rappresentante fiscale"
        '
        'txtNAZIONERF
        '
        Me.txtNAZIONERF.EditValue = ""
        Me.txtNAZIONERF.Location = New System.Drawing.Point(20, 30)
        Me.txtNAZIONERF.Name = "txtNAZIONERF"
        Me.txtNAZIONERF.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtNAZIONERF.Properties.MaxLength = 2
        Me.txtNAZIONERF.Size = New System.Drawing.Size(52, 20)
        Me.txtNAZIONERF.TabIndex = 1
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.BackColor = System.Drawing.Color.Transparent
        Me.Label70.Location = New System.Drawing.Point(17, 140)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(56, 13)
        Me.Label70.TabIndex = 9
        Me.Label70.Text = "Cognome:"
        '
        'txtCOGNOMERF
        '
        Me.txtCOGNOMERF.Location = New System.Drawing.Point(20, 156)
        Me.txtCOGNOMERF.MaxLength = 60
        Me.txtCOGNOMERF.Name = "txtCOGNOMERF"
        Me.txtCOGNOMERF.Size = New System.Drawing.Size(300, 21)
        Me.txtCOGNOMERF.TabIndex = 10
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.BackColor = System.Drawing.Color.Transparent
        Me.Label69.Location = New System.Drawing.Point(17, 101)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(38, 13)
        Me.Label69.TabIndex = 7
        Me.Label69.Text = "Nome:"
        '
        'txtRAGIONESOCIALERF
        '
        Me.txtRAGIONESOCIALERF.Location = New System.Drawing.Point(20, 72)
        Me.txtRAGIONESOCIALERF.MaxLength = 80
        Me.txtRAGIONESOCIALERF.Name = "txtRAGIONESOCIALERF"
        Me.txtRAGIONESOCIALERF.Size = New System.Drawing.Size(299, 21)
        Me.txtRAGIONESOCIALERF.TabIndex = 6
        '
        'txtNOMERF
        '
        Me.txtNOMERF.Location = New System.Drawing.Point(20, 117)
        Me.txtNOMERF.MaxLength = 60
        Me.txtNOMERF.Name = "txtNOMERF"
        Me.txtNOMERF.Size = New System.Drawing.Size(300, 21)
        Me.txtNOMERF.TabIndex = 8
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.BackColor = System.Drawing.Color.Transparent
        Me.Label68.Location = New System.Drawing.Point(17, 56)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(162, 13)
        Me.Label68.TabIndex = 5
        Me.Label68.Text = "Denominazione/Ragione Sociale:"
        '
        'txtDescNazioneRF
        '
        Me.txtDescNazioneRF.Location = New System.Drawing.Point(78, 30)
        Me.txtDescNazioneRF.MaxLength = 80
        Me.txtDescNazioneRF.Name = "txtDescNazioneRF"
        Me.txtDescNazioneRF.ReadOnly = True
        Me.txtDescNazioneRF.Size = New System.Drawing.Size(124, 21)
        Me.txtDescNazioneRF.TabIndex = 2
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.BackColor = System.Drawing.Color.Transparent
        Me.Label71.Location = New System.Drawing.Point(11, 12)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(62, 13)
        Me.Label71.TabIndex = 0
        Me.Label71.Text = "Sigla Stato:"
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.BackColor = System.Drawing.Color.Transparent
        Me.Label72.Location = New System.Drawing.Point(207, 14)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(63, 13)
        Me.Label72.TabIndex = 3
        Me.Label72.Text = "Partita IVA:"
        '
        'txtPARTITAIVARF
        '
        Me.txtPARTITAIVARF.Location = New System.Drawing.Point(210, 30)
        Me.txtPARTITAIVARF.MaxLength = 11
        Me.txtPARTITAIVARF.Name = "txtPARTITAIVARF"
        Me.txtPARTITAIVARF.Size = New System.Drawing.Size(110, 21)
        Me.txtPARTITAIVARF.TabIndex = 4
        '
        'UiTabPageTISE
        '
        Me.UiTabPageTISE.Controls.Add(Me.txtNAZIONESE)
        Me.UiTabPageTISE.Controls.Add(Me.txtDescNazioneSE)
        Me.UiTabPageTISE.Controls.Add(Me.GBNomeCognome)
        Me.UiTabPageTISE.Controls.Add(Me.GBDenominazioneLR)
        Me.UiTabPageTISE.Controls.Add(Me.chkPFisicaRL)
        Me.UiTabPageTISE.Controls.Add(Me.Label41)
        Me.UiTabPageTISE.Controls.Add(Me.Label37)
        Me.UiTabPageTISE.Controls.Add(Me.txtCODICEFISCALESE)
        Me.UiTabPageTISE.Controls.Add(Me.txtPARTITAIVASE)
        Me.UiTabPageTISE.Controls.Add(Me.Label39)
        Me.UiTabPageTISE.Controls.Add(Me.Label40)
        Me.UiTabPageTISE.Controls.Add(Me.txtCODEORISE)
        Me.UiTabPageTISE.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPageTISE.Name = "UiTabPageTISE"
        Me.UiTabPageTISE.Size = New System.Drawing.Size(871, 475)
        Me.UiTabPageTISE.TabIndex = 3
        Me.UiTabPageTISE.TabStop = True
        Me.UiTabPageTISE.Text = "Terzo intermediario soggetto emittente"
        '
        'txtNAZIONESE
        '
        Me.txtNAZIONESE.EditValue = ""
        Me.txtNAZIONESE.Location = New System.Drawing.Point(455, 64)
        Me.txtNAZIONESE.Name = "txtNAZIONESE"
        Me.txtNAZIONESE.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtNAZIONESE.Properties.MaxLength = 2
        Me.txtNAZIONESE.Size = New System.Drawing.Size(58, 20)
        Me.txtNAZIONESE.TabIndex = 8
        '
        'txtDescNazioneSE
        '
        Me.txtDescNazioneSE.Location = New System.Drawing.Point(519, 64)
        Me.txtDescNazioneSE.MaxLength = 80
        Me.txtDescNazioneSE.Name = "txtDescNazioneSE"
        Me.txtDescNazioneSE.ReadOnly = True
        Me.txtDescNazioneSE.Size = New System.Drawing.Size(124, 21)
        Me.txtDescNazioneSE.TabIndex = 9
        '
        'GBNomeCognome
        '
        Me.GBNomeCognome.BackColor = System.Drawing.Color.Transparent
        Me.GBNomeCognome.Controls.Add(Me.Label34)
        Me.GBNomeCognome.Controls.Add(Me.txtTITOLOSE)
        Me.GBNomeCognome.Controls.Add(Me.Label36)
        Me.GBNomeCognome.Controls.Add(Me.txtNOMESE)
        Me.GBNomeCognome.Controls.Add(Me.Label35)
        Me.GBNomeCognome.Controls.Add(Me.txtCOGNOMESE)
        Me.GBNomeCognome.Enabled = False
        Me.GBNomeCognome.Location = New System.Drawing.Point(6, 92)
        Me.GBNomeCognome.Name = "GBNomeCognome"
        Me.GBNomeCognome.Size = New System.Drawing.Size(832, 56)
        Me.GBNomeCognome.TabIndex = 11
        Me.GBNomeCognome.TabStop = False
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.BackColor = System.Drawing.Color.Transparent
        Me.Label34.Location = New System.Drawing.Point(6, 8)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(37, 13)
        Me.Label34.TabIndex = 0
        Me.Label34.Text = "Titolo:"
        '
        'txtTITOLOSE
        '
        Me.txtTITOLOSE.Location = New System.Drawing.Point(9, 24)
        Me.txtTITOLOSE.MaxLength = 10
        Me.txtTITOLOSE.Name = "txtTITOLOSE"
        Me.txtTITOLOSE.Size = New System.Drawing.Size(100, 21)
        Me.txtTITOLOSE.TabIndex = 1
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.BackColor = System.Drawing.Color.Transparent
        Me.Label36.Location = New System.Drawing.Point(117, 8)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(38, 13)
        Me.Label36.TabIndex = 2
        Me.Label36.Text = "Nome:"
        '
        'txtNOMESE
        '
        Me.txtNOMESE.Location = New System.Drawing.Point(120, 24)
        Me.txtNOMESE.MaxLength = 60
        Me.txtNOMESE.Name = "txtNOMESE"
        Me.txtNOMESE.Size = New System.Drawing.Size(300, 21)
        Me.txtNOMESE.TabIndex = 3
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.BackColor = System.Drawing.Color.Transparent
        Me.Label35.Location = New System.Drawing.Point(426, 8)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(56, 13)
        Me.Label35.TabIndex = 4
        Me.Label35.Text = "Cognome:"
        '
        'txtCOGNOMESE
        '
        Me.txtCOGNOMESE.Location = New System.Drawing.Point(426, 24)
        Me.txtCOGNOMESE.MaxLength = 60
        Me.txtCOGNOMESE.Name = "txtCOGNOMESE"
        Me.txtCOGNOMESE.Size = New System.Drawing.Size(384, 21)
        Me.txtCOGNOMESE.TabIndex = 5
        '
        'GBDenominazioneLR
        '
        Me.GBDenominazioneLR.BackColor = System.Drawing.Color.Transparent
        Me.GBDenominazioneLR.Controls.Add(Me.txtRAGIONESOCIALESE)
        Me.GBDenominazioneLR.Location = New System.Drawing.Point(6, 3)
        Me.GBDenominazioneLR.Name = "GBDenominazioneLR"
        Me.GBDenominazioneLR.Size = New System.Drawing.Size(440, 56)
        Me.GBDenominazioneLR.TabIndex = 0
        Me.GBDenominazioneLR.TabStop = False
        Me.GBDenominazioneLR.Text = "Denominazione/Ragione Sociale:"
        '
        'txtRAGIONESOCIALESE
        '
        Me.txtRAGIONESOCIALESE.Location = New System.Drawing.Point(6, 19)
        Me.txtRAGIONESOCIALESE.MaxLength = 80
        Me.txtRAGIONESOCIALESE.Name = "txtRAGIONESOCIALESE"
        Me.txtRAGIONESOCIALESE.Size = New System.Drawing.Size(416, 21)
        Me.txtRAGIONESOCIALESE.TabIndex = 0
        '
        'chkPFisicaRL
        '
        Me.chkPFisicaRL.BackColor = System.Drawing.Color.Transparent
        Me.chkPFisicaRL.Location = New System.Drawing.Point(12, 63)
        Me.chkPFisicaRL.Name = "chkPFisicaRL"
        Me.chkPFisicaRL.Size = New System.Drawing.Size(104, 23)
        Me.chkPFisicaRL.TabIndex = 10
        Me.chkPFisicaRL.Text = "Persona fisica"
        Me.chkPFisicaRL.UseVisualStyleBackColor = False
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.BackColor = System.Drawing.Color.Transparent
        Me.Label41.Location = New System.Drawing.Point(452, 45)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(62, 13)
        Me.Label41.TabIndex = 7
        Me.Label41.Text = "Sigla Stato:"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.BackColor = System.Drawing.Color.Transparent
        Me.Label37.Location = New System.Drawing.Point(623, 3)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(63, 13)
        Me.Label37.TabIndex = 3
        Me.Label37.Text = "Partita IVA:"
        '
        'txtCODICEFISCALESE
        '
        Me.txtCODICEFISCALESE.Location = New System.Drawing.Point(455, 22)
        Me.txtCODICEFISCALESE.MaxLength = 16
        Me.txtCODICEFISCALESE.Name = "txtCODICEFISCALESE"
        Me.txtCODICEFISCALESE.Size = New System.Drawing.Size(160, 21)
        Me.txtCODICEFISCALESE.TabIndex = 2
        '
        'txtPARTITAIVASE
        '
        Me.txtPARTITAIVASE.Location = New System.Drawing.Point(621, 22)
        Me.txtPARTITAIVASE.MaxLength = 11
        Me.txtPARTITAIVASE.Name = "txtPARTITAIVASE"
        Me.txtPARTITAIVASE.Size = New System.Drawing.Size(110, 21)
        Me.txtPARTITAIVASE.TabIndex = 4
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.BackColor = System.Drawing.Color.Transparent
        Me.Label39.Location = New System.Drawing.Point(452, 3)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(76, 13)
        Me.Label39.TabIndex = 1
        Me.Label39.Text = "Codice fiscale:"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.BackColor = System.Drawing.Color.Transparent
        Me.Label40.Location = New System.Drawing.Point(734, 3)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(62, 13)
        Me.Label40.TabIndex = 5
        Me.Label40.Text = "Cod. EORI:"
        '
        'txtCODEORISE
        '
        Me.txtCODEORISE.Location = New System.Drawing.Point(737, 22)
        Me.txtCODEORISE.MaxLength = 17
        Me.txtCODEORISE.Name = "txtCODEORISE"
        Me.txtCODEORISE.Size = New System.Drawing.Size(121, 21)
        Me.txtCODEORISE.TabIndex = 6
        '
        'UiTabPage2
        '
        Me.UiTabPage2.Controls.Add(Me.cmbDivisa)
        Me.UiTabPage2.Controls.Add(Me.cmbTipoDoc)
        Me.UiTabPage2.Controls.Add(Me.txtIMPORTOTOTALEDOCUMENTO)
        Me.UiTabPage2.Controls.Add(Me.chkBollo)
        Me.UiTabPage2.Controls.Add(Me.chkForzaturatotdoc)
        Me.UiTabPage2.Controls.Add(Me.txtIMPORTOBOLLO)
        Me.UiTabPage2.Controls.Add(Me.cmbDataFattura)
        Me.UiTabPage2.Controls.Add(Me.txtARROTONDAMENTO)
        Me.UiTabPage2.Controls.Add(Me.UiTabDG)
        Me.UiTabPage2.Controls.Add(Me.Label50)
        Me.UiTabPage2.Controls.Add(Me.gbRitentua)
        Me.UiTabPage2.Controls.Add(Me.Label57)
        Me.UiTabPage2.Controls.Add(Me.chkART73)
        Me.UiTabPage2.Controls.Add(Me.Label61)
        Me.UiTabPage2.Controls.Add(Me.txtDescCAUSALE)
        Me.UiTabPage2.Controls.Add(Me.Label60)
        Me.UiTabPage2.Controls.Add(Me.Label45)
        Me.UiTabPage2.Controls.Add(Me.Label44)
        Me.UiTabPage2.Controls.Add(Me.Label8)
        Me.UiTabPage2.Controls.Add(Me.txtNUMERO)
        Me.UiTabPage2.Controls.Add(Me.Label17)
        Me.UiTabPage2.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPage2.Name = "UiTabPage2"
        Me.UiTabPage2.Size = New System.Drawing.Size(879, 501)
        Me.UiTabPage2.TabIndex = 1
        Me.UiTabPage2.TabStop = True
        Me.UiTabPage2.Text = "Dati Generali"
        '
        'cmbDivisa
        '
        Me.cmbDivisa.Location = New System.Drawing.Point(280, 31)
        Me.cmbDivisa.Name = "cmbDivisa"
        Me.cmbDivisa.Properties.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbDivisa.Properties.Appearance.Options.UseBackColor = True
        Me.cmbDivisa.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbDivisa.Properties.NullText = "(None)"
        Me.cmbDivisa.Properties.ShowAllResourcesItem = False
        Me.cmbDivisa.Properties.ShowNoneResourcesItem = False
        Me.cmbDivisa.ShowAllResourcesItem = False
        Me.cmbDivisa.ShowNoneResourcesItem = False
        Me.cmbDivisa.Size = New System.Drawing.Size(68, 20)
        Me.cmbDivisa.TabIndex = 3
        '
        'cmbTipoDoc
        '
        Me.cmbTipoDoc.Location = New System.Drawing.Point(12, 31)
        Me.cmbTipoDoc.Name = "cmbTipoDoc"
        Me.cmbTipoDoc.Properties.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbTipoDoc.Properties.Appearance.Options.UseBackColor = True
        Me.cmbTipoDoc.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbTipoDoc.Properties.NullText = "(None)"
        Me.cmbTipoDoc.Properties.ShowAllResourcesItem = False
        Me.cmbTipoDoc.Properties.ShowNoneResourcesItem = False
        Me.cmbTipoDoc.ShowAllResourcesItem = False
        Me.cmbTipoDoc.ShowNoneResourcesItem = False
        Me.cmbTipoDoc.Size = New System.Drawing.Size(260, 20)
        Me.cmbTipoDoc.TabIndex = 1
        '
        'txtIMPORTOTOTALEDOCUMENTO
        '
        Me.txtIMPORTOTOTALEDOCUMENTO.EditValue = ""
        Me.txtIMPORTOTOTALEDOCUMENTO.Location = New System.Drawing.Point(218, 302)
        Me.txtIMPORTOTOTALEDOCUMENTO.Name = "txtIMPORTOTOTALEDOCUMENTO"
        Me.txtIMPORTOTOTALEDOCUMENTO.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtIMPORTOTOTALEDOCUMENTO.Size = New System.Drawing.Size(117, 20)
        Me.txtIMPORTOTOTALEDOCUMENTO.TabIndex = 15
        '
        'chkBollo
        '
        Me.chkBollo.AutoSize = True
        Me.chkBollo.BackColor = System.Drawing.Color.Transparent
        Me.chkBollo.Location = New System.Drawing.Point(11, 261)
        Me.chkBollo.Name = "chkBollo"
        Me.chkBollo.Size = New System.Drawing.Size(87, 17)
        Me.chkBollo.TabIndex = 9
        Me.chkBollo.Text = "Bollo virtuale"
        Me.chkBollo.UseVisualStyleBackColor = False
        '
        'chkForzaturatotdoc
        '
        Me.chkForzaturatotdoc.AutoSize = True
        Me.chkForzaturatotdoc.BackColor = System.Drawing.Color.Transparent
        Me.chkForzaturatotdoc.Location = New System.Drawing.Point(425, 302)
        Me.chkForzaturatotdoc.Name = "chkForzaturatotdoc"
        Me.chkForzaturatotdoc.Size = New System.Drawing.Size(177, 17)
        Me.chkForzaturatotdoc.TabIndex = 18
        Me.chkForzaturatotdoc.Text = "Non calcolare totale documento"
        Me.chkForzaturatotdoc.UseVisualStyleBackColor = False
        '
        'txtIMPORTOBOLLO
        '
        Me.txtIMPORTOBOLLO.Location = New System.Drawing.Point(183, 263)
        Me.txtIMPORTOBOLLO.MaxLength = 15
        Me.txtIMPORTOBOLLO.Name = "txtIMPORTOBOLLO"
        Me.txtIMPORTOBOLLO.Size = New System.Drawing.Size(105, 21)
        Me.txtIMPORTOBOLLO.TabIndex = 11
        '
        'cmbDataFattura
        '
        Me.cmbDataFattura.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbDataFattura.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.cmbDataFattura.Location = New System.Drawing.Point(354, 31)
        Me.cmbDataFattura.Name = "cmbDataFattura"
        Me.cmbDataFattura.Size = New System.Drawing.Size(93, 21)
        Me.cmbDataFattura.TabIndex = 5
        '
        'txtARROTONDAMENTO
        '
        Me.txtARROTONDAMENTO.Location = New System.Drawing.Point(344, 302)
        Me.txtARROTONDAMENTO.MaxLength = 15
        Me.txtARROTONDAMENTO.Name = "txtARROTONDAMENTO"
        Me.txtARROTONDAMENTO.Size = New System.Drawing.Size(75, 21)
        Me.txtARROTONDAMENTO.TabIndex = 17
        '
        'UiTabDG
        '
        Me.UiTabDG.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.UiTabDG.Controls.Add(Me.UiTabDatiCassaP)
        Me.UiTabDG.Controls.Add(Me.UiTabPageScmagg)
        Me.UiTabDG.Controls.Add(Me.UiTabPageAltriDati)
        Me.UiTabDG.Controls.Add(Me.UiTabPageRett)
        Me.UiTabDG.Location = New System.Drawing.Point(11, 329)
        Me.UiTabDG.Name = "UiTabDG"
        Me.UiTabDG.SelectedIndex = 0
        Me.UiTabDG.Size = New System.Drawing.Size(860, 169)
        Me.UiTabDG.TabIndex = 20
        '
        'UiTabDatiCassaP
        '
        Me.UiTabDatiCassaP.Controls.Add(Me.grCassapControl)
        Me.UiTabDatiCassaP.Location = New System.Drawing.Point(4, 22)
        Me.UiTabDatiCassaP.Name = "UiTabDatiCassaP"
        Me.UiTabDatiCassaP.Size = New System.Drawing.Size(852, 143)
        Me.UiTabDatiCassaP.TabIndex = 0
        Me.UiTabDatiCassaP.TabStop = True
        Me.UiTabDatiCassaP.Text = "Dati cassa previdenziale"
        '
        'grCassapControl
        '
        Me.grCassapControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grCassapControl.Location = New System.Drawing.Point(0, 0)
        Me.grCassapControl.MainView = Me.grCassapView
        Me.grCassapControl.Name = "grCassapControl"
        Me.grCassapControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.cmdEliminagrCassap, Me.grCassapCombo0, Me.txtAliquota, Me.txtIMPORTOCASSA, Me.txtIMPONIBILECASSA, Me.txtALIQUOTAIVA, Me.chkRITENUTAgrp, Me.grCassapCombo1})
        Me.grCassapControl.Size = New System.Drawing.Size(852, 143)
        Me.grCassapControl.TabIndex = 79
        Me.grCassapControl.ToolTipController = Me.ToolTipControllerNuovo
        Me.grCassapControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grCassapView})
        '
        'grCassapView
        '
        Me.grCassapView.ActiveFilterEnabled = False
        Me.grCassapView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ColumnTIPOCASSA, Me.ColumnALIQUOTAgrcassap, Me.ColumnIMPORTOCASSAGrCassap, Me.ColumnIMPONIBILECASSA, Me.ColumnALIQUOTAIVAGrcp, Me.COlumnRITENUTAgrp, Me.ColumnNATURAgrp, Me.ColumnRiffAmmgrp, Me.ColumnEliminaGRP})
        Me.grCassapView.GridControl = Me.grCassapControl
        Me.grCassapView.Name = "grCassapView"
        Me.grCassapView.NewItemRowText = "Clicca qui per aggiungere una nuova linea"
        Me.grCassapView.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.[Default]
        Me.grCassapView.OptionsBehavior.ImmediateUpdateRowPosition = False
        Me.grCassapView.OptionsCustomization.AllowFilter = False
        Me.grCassapView.OptionsFilter.AllowFilterEditor = False
        Me.grCassapView.OptionsNavigation.AutoFocusNewRow = True
        Me.grCassapView.OptionsView.ShowGroupPanel = False
        Me.grCassapView.OptionsView.ShowIndicator = False
        '
        'ColumnTIPOCASSA
        '
        Me.ColumnTIPOCASSA.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ColumnTIPOCASSA.AppearanceCell.Options.UseBackColor = True
        Me.ColumnTIPOCASSA.Caption = "Tipo cassa"
        Me.ColumnTIPOCASSA.ColumnEdit = Me.grCassapCombo0
        Me.ColumnTIPOCASSA.FieldName = "TIPOCASSA"
        Me.ColumnTIPOCASSA.Name = "ColumnTIPOCASSA"
        Me.ColumnTIPOCASSA.Visible = True
        Me.ColumnTIPOCASSA.VisibleIndex = 0
        Me.ColumnTIPOCASSA.Width = 166
        '
        'grCassapCombo0
        '
        Me.grCassapCombo0.AutoHeight = False
        Me.grCassapCombo0.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.grCassapCombo0.Name = "grCassapCombo0"
        Me.grCassapCombo0.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'ColumnALIQUOTAgrcassap
        '
        Me.ColumnALIQUOTAgrcassap.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ColumnALIQUOTAgrcassap.AppearanceCell.Options.UseBackColor = True
        Me.ColumnALIQUOTAgrcassap.Caption = "Aliquota"
        Me.ColumnALIQUOTAgrcassap.ColumnEdit = Me.txtAliquota
        Me.ColumnALIQUOTAgrcassap.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.ColumnALIQUOTAgrcassap.FieldName = "ALIQUOTA"
        Me.ColumnALIQUOTAgrcassap.Name = "ColumnALIQUOTAgrcassap"
        Me.ColumnALIQUOTAgrcassap.Visible = True
        Me.ColumnALIQUOTAgrcassap.VisibleIndex = 1
        Me.ColumnALIQUOTAgrcassap.Width = 84
        '
        'txtAliquota
        '
        Me.txtAliquota.AutoHeight = False
        Me.txtAliquota.Name = "txtAliquota"
        '
        'ColumnIMPORTOCASSAGrCassap
        '
        Me.ColumnIMPORTOCASSAGrCassap.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ColumnIMPORTOCASSAGrCassap.AppearanceCell.Options.UseBackColor = True
        Me.ColumnIMPORTOCASSAGrCassap.Caption = "Importo cassa"
        Me.ColumnIMPORTOCASSAGrCassap.ColumnEdit = Me.txtIMPORTOCASSA
        Me.ColumnIMPORTOCASSAGrCassap.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.ColumnIMPORTOCASSAGrCassap.FieldName = "IMPORTOCASSA"
        Me.ColumnIMPORTOCASSAGrCassap.Name = "ColumnIMPORTOCASSAGrCassap"
        Me.ColumnIMPORTOCASSAGrCassap.Visible = True
        Me.ColumnIMPORTOCASSAGrCassap.VisibleIndex = 2
        Me.ColumnIMPORTOCASSAGrCassap.Width = 84
        '
        'txtIMPORTOCASSA
        '
        Me.txtIMPORTOCASSA.AutoHeight = False
        Me.txtIMPORTOCASSA.Name = "txtIMPORTOCASSA"
        '
        'ColumnIMPONIBILECASSA
        '
        Me.ColumnIMPONIBILECASSA.Caption = "Imponibile cassa"
        Me.ColumnIMPONIBILECASSA.ColumnEdit = Me.txtIMPONIBILECASSA
        Me.ColumnIMPONIBILECASSA.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.ColumnIMPONIBILECASSA.FieldName = "IMPONIBILECASSA"
        Me.ColumnIMPONIBILECASSA.Name = "ColumnIMPONIBILECASSA"
        Me.ColumnIMPONIBILECASSA.Visible = True
        Me.ColumnIMPONIBILECASSA.VisibleIndex = 3
        Me.ColumnIMPONIBILECASSA.Width = 90
        '
        'txtIMPONIBILECASSA
        '
        Me.txtIMPONIBILECASSA.AutoHeight = False
        Me.txtIMPONIBILECASSA.Name = "txtIMPONIBILECASSA"
        '
        'ColumnALIQUOTAIVAGrcp
        '
        Me.ColumnALIQUOTAIVAGrcp.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ColumnALIQUOTAIVAGrcp.AppearanceCell.Options.UseBackColor = True
        Me.ColumnALIQUOTAIVAGrcp.Caption = "Aliquota IVA"
        Me.ColumnALIQUOTAIVAGrcp.ColumnEdit = Me.txtALIQUOTAIVA
        Me.ColumnALIQUOTAIVAGrcp.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.ColumnALIQUOTAIVAGrcp.FieldName = "ALIQUOTAIVA"
        Me.ColumnALIQUOTAIVAGrcp.Name = "ColumnALIQUOTAIVAGrcp"
        Me.ColumnALIQUOTAIVAGrcp.Visible = True
        Me.ColumnALIQUOTAIVAGrcp.VisibleIndex = 4
        Me.ColumnALIQUOTAIVAGrcp.Width = 82
        '
        'txtALIQUOTAIVA
        '
        Me.txtALIQUOTAIVA.AutoHeight = False
        Me.txtALIQUOTAIVA.Name = "txtALIQUOTAIVA"
        '
        'COlumnRITENUTAgrp
        '
        Me.COlumnRITENUTAgrp.Caption = "Ritenuta"
        Me.COlumnRITENUTAgrp.ColumnEdit = Me.chkRITENUTAgrp
        Me.COlumnRITENUTAgrp.FieldName = "RITENUTA"
        Me.COlumnRITENUTAgrp.Name = "COlumnRITENUTAgrp"
        Me.COlumnRITENUTAgrp.Visible = True
        Me.COlumnRITENUTAgrp.VisibleIndex = 5
        Me.COlumnRITENUTAgrp.Width = 82
        '
        'chkRITENUTAgrp
        '
        Me.chkRITENUTAgrp.AutoHeight = False
        Me.chkRITENUTAgrp.DisplayValueChecked = "True"
        Me.chkRITENUTAgrp.DisplayValueUnchecked = "False"
        Me.chkRITENUTAgrp.Name = "chkRITENUTAgrp"
        Me.chkRITENUTAgrp.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        Me.chkRITENUTAgrp.ValueChecked = "True"
        Me.chkRITENUTAgrp.ValueUnchecked = "False"
        '
        'ColumnNATURAgrp
        '
        Me.ColumnNATURAgrp.Caption = "Natura"
        Me.ColumnNATURAgrp.ColumnEdit = Me.grCassapCombo1
        Me.ColumnNATURAgrp.FieldName = "NATURA"
        Me.ColumnNATURAgrp.Name = "ColumnNATURAgrp"
        Me.ColumnNATURAgrp.Visible = True
        Me.ColumnNATURAgrp.VisibleIndex = 6
        Me.ColumnNATURAgrp.Width = 89
        '
        'grCassapCombo1
        '
        Me.grCassapCombo1.AutoHeight = False
        Me.grCassapCombo1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.grCassapCombo1.Name = "grCassapCombo1"
        Me.grCassapCombo1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'ColumnRiffAmmgrp
        '
        Me.ColumnRiffAmmgrp.Caption = "Rif. amministrazione"
        Me.ColumnRiffAmmgrp.FieldName = "RIFERIMENTOAMMINISTRAZIONE"
        Me.ColumnRiffAmmgrp.Name = "ColumnRiffAmmgrp"
        Me.ColumnRiffAmmgrp.Visible = True
        Me.ColumnRiffAmmgrp.VisibleIndex = 7
        Me.ColumnRiffAmmgrp.Width = 147
        '
        'ColumnEliminaGRP
        '
        Me.ColumnEliminaGRP.Caption = "   "
        Me.ColumnEliminaGRP.ColumnEdit = Me.cmdEliminagrCassap
        Me.ColumnEliminaGRP.Name = "ColumnEliminaGRP"
        Me.ColumnEliminaGRP.Visible = True
        Me.ColumnEliminaGRP.VisibleIndex = 8
        Me.ColumnEliminaGRP.Width = 29
        '
        'cmdEliminagrCassap
        '
        Me.cmdEliminagrCassap.AutoHeight = False
        EditorButtonImageOptions18.Image = CType(resources.GetObject("EditorButtonImageOptions2.Image"), System.Drawing.Image)
        Me.cmdEliminagrCassap.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, EditorButtonImageOptions18, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject41, SerializableAppearanceObject42, SerializableAppearanceObject43, SerializableAppearanceObject44, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default])})
        Me.cmdEliminagrCassap.Name = "cmdEliminagrCassap"
        Me.cmdEliminagrCassap.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'UiTabPageScmagg
        '
        Me.UiTabPageScmagg.Controls.Add(Me.grScontiControl)
        Me.UiTabPageScmagg.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPageScmagg.Name = "UiTabPageScmagg"
        Me.UiTabPageScmagg.Size = New System.Drawing.Size(852, 143)
        Me.UiTabPageScmagg.TabIndex = 1
        Me.UiTabPageScmagg.TabStop = True
        Me.UiTabPageScmagg.Text = "Sconto/Maggiorazione (sul totale documento)"
        '
        'grScontiControl
        '
        Me.grScontiControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grScontiControl.Location = New System.Drawing.Point(0, 0)
        Me.grScontiControl.MainView = Me.grScontiView
        Me.grScontiControl.Name = "grScontiControl"
        Me.grScontiControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.grSconticmbElimina, Me.grScontiCombo0, Me.txtTIPOSCONTO, Me.txtPERCENTUALESCONTO, Me.txtIMPORTOSCONTO})
        Me.grScontiControl.Size = New System.Drawing.Size(852, 143)
        Me.grScontiControl.TabIndex = 80
        Me.grScontiControl.ToolTipController = Me.ToolTipControllerNuovo
        Me.grScontiControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grScontiView})
        '
        'grScontiView
        '
        Me.grScontiView.ActiveFilterEnabled = False
        Me.grScontiView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn5, Me.GridColumn6, Me.GridColumn9})
        Me.grScontiView.GridControl = Me.grScontiControl
        Me.grScontiView.Name = "grScontiView"
        Me.grScontiView.NewItemRowText = "Clicca qui per aggiungere una nuova linea"
        Me.grScontiView.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.[Default]
        Me.grScontiView.OptionsBehavior.ImmediateUpdateRowPosition = False
        Me.grScontiView.OptionsNavigation.AutoFocusNewRow = True
        Me.grScontiView.OptionsView.ShowGroupPanel = False
        Me.grScontiView.OptionsView.ShowIndicator = False
        '
        'GridColumn1
        '
        Me.GridColumn1.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GridColumn1.AppearanceCell.Options.UseBackColor = True
        Me.GridColumn1.Caption = "Tipo"
        Me.GridColumn1.ColumnEdit = Me.grScontiCombo0
        Me.GridColumn1.FieldName = "TIPOSCONTO"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        Me.GridColumn1.Width = 394
        '
        'grScontiCombo0
        '
        Me.grScontiCombo0.AutoHeight = False
        Me.grScontiCombo0.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.grScontiCombo0.Name = "grScontiCombo0"
        Me.grScontiCombo0.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "Percentuale"
        Me.GridColumn5.ColumnEdit = Me.txtPERCENTUALESCONTO
        Me.GridColumn5.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumn5.FieldName = "PERCENTUALESCONTO"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 1
        Me.GridColumn5.Width = 194
        '
        'txtPERCENTUALESCONTO
        '
        Me.txtPERCENTUALESCONTO.AutoHeight = False
        Me.txtPERCENTUALESCONTO.Name = "txtPERCENTUALESCONTO"
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "Importo"
        Me.GridColumn6.ColumnEdit = Me.txtIMPORTOSCONTO
        Me.GridColumn6.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumn6.FieldName = "IMPORTOSCONTO"
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.OptionsColumn.AllowEdit = False
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 2
        Me.GridColumn6.Width = 239
        '
        'txtIMPORTOSCONTO
        '
        Me.txtIMPORTOSCONTO.AutoHeight = False
        Me.txtIMPORTOSCONTO.Name = "txtIMPORTOSCONTO"
        '
        'GridColumn9
        '
        Me.GridColumn9.Caption = "   "
        Me.GridColumn9.ColumnEdit = Me.grSconticmbElimina
        Me.GridColumn9.Name = "GridColumn9"
        Me.GridColumn9.Visible = True
        Me.GridColumn9.VisibleIndex = 3
        Me.GridColumn9.Width = 26
        '
        'grSconticmbElimina
        '
        Me.grSconticmbElimina.AutoHeight = False
        EditorButtonImageOptions19.Image = CType(resources.GetObject("EditorButtonImageOptions3.Image"), System.Drawing.Image)
        Me.grSconticmbElimina.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, EditorButtonImageOptions19, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject45, SerializableAppearanceObject46, SerializableAppearanceObject47, SerializableAppearanceObject48, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default])})
        Me.grSconticmbElimina.Name = "grSconticmbElimina"
        Me.grSconticmbElimina.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'txtTIPOSCONTO
        '
        Me.txtTIPOSCONTO.AutoHeight = False
        Me.txtTIPOSCONTO.Name = "txtTIPOSCONTO"
        '
        'UiTabPageAltriDati
        '
        Me.UiTabPageAltriDati.Controls.Add(Me.GroupBox1)
        Me.UiTabPageAltriDati.Controls.Add(Me.txtVEICOLOTOTALEPERCORSO)
        Me.UiTabPageAltriDati.Controls.Add(Me.txtSal6)
        Me.UiTabPageAltriDati.Controls.Add(Me.txtSal5)
        Me.UiTabPageAltriDati.Controls.Add(Me.txtSal4)
        Me.UiTabPageAltriDati.Controls.Add(Me.txtSal3)
        Me.UiTabPageAltriDati.Controls.Add(Me.txtSal2)
        Me.UiTabPageAltriDati.Controls.Add(Me.txtSal1)
        Me.UiTabPageAltriDati.Controls.Add(Me.Label15)
        Me.UiTabPageAltriDati.Controls.Add(Me.Label4)
        Me.UiTabPageAltriDati.Controls.Add(Me.Label22)
        Me.UiTabPageAltriDati.Controls.Add(Me.txtVEICOLODATA)
        Me.UiTabPageAltriDati.Controls.Add(Me.Label2)
        Me.UiTabPageAltriDati.Controls.Add(Me.Label21)
        Me.UiTabPageAltriDati.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPageAltriDati.Name = "UiTabPageAltriDati"
        Me.UiTabPageAltriDati.Size = New System.Drawing.Size(852, 143)
        Me.UiTabPageAltriDati.TabIndex = 2
        Me.UiTabPageAltriDati.TabStop = True
        Me.UiTabPageAltriDati.Text = "Altri dati"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtNUMEROBOLLO)
        Me.GroupBox1.Controls.Add(Me.txtRIFERIMENTONORMATIVO)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Location = New System.Drawing.Point(679, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(93, 32)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "V10"
        Me.GroupBox1.Visible = False
        '
        'txtNUMEROBOLLO
        '
        Me.txtNUMEROBOLLO.Location = New System.Drawing.Point(78, 66)
        Me.txtNUMEROBOLLO.MaxLength = 14
        Me.txtNUMEROBOLLO.Name = "txtNUMEROBOLLO"
        Me.txtNUMEROBOLLO.Size = New System.Drawing.Size(45, 21)
        Me.txtNUMEROBOLLO.TabIndex = 9
        Me.txtNUMEROBOLLO.Visible = False
        '
        'txtRIFERIMENTONORMATIVO
        '
        Me.txtRIFERIMENTONORMATIVO.Location = New System.Drawing.Point(9, 47)
        Me.txtRIFERIMENTONORMATIVO.MaxLength = 100
        Me.txtRIFERIMENTONORMATIVO.Name = "txtRIFERIMENTONORMATIVO"
        Me.txtRIFERIMENTONORMATIVO.Size = New System.Drawing.Size(149, 21)
        Me.txtRIFERIMENTONORMATIVO.TabIndex = 1
        Me.txtRIFERIMENTONORMATIVO.Visible = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(6, 27)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(117, 13)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = "Riferimento normativo:"
        Me.Label20.Visible = False
        '
        'txtVEICOLOTOTALEPERCORSO
        '
        Me.txtVEICOLOTOTALEPERCORSO.Location = New System.Drawing.Point(116, 116)
        Me.txtVEICOLOTOTALEPERCORSO.MaxLength = 20
        Me.txtVEICOLOTOTALEPERCORSO.Name = "txtVEICOLOTOTALEPERCORSO"
        Me.txtVEICOLOTOTALEPERCORSO.Size = New System.Drawing.Size(67, 21)
        Me.txtVEICOLOTOTALEPERCORSO.TabIndex = 14
        '
        'txtSal6
        '
        Me.txtSal6.Location = New System.Drawing.Point(338, 32)
        Me.txtSal6.MaxLength = 3
        Me.txtSal6.Name = "txtSal6"
        Me.txtSal6.Size = New System.Drawing.Size(35, 21)
        Me.txtSal6.TabIndex = 9
        '
        'txtSal5
        '
        Me.txtSal5.Location = New System.Drawing.Point(293, 32)
        Me.txtSal5.MaxLength = 3
        Me.txtSal5.Name = "txtSal5"
        Me.txtSal5.Size = New System.Drawing.Size(35, 21)
        Me.txtSal5.TabIndex = 8
        '
        'txtSal4
        '
        Me.txtSal4.Location = New System.Drawing.Point(251, 32)
        Me.txtSal4.MaxLength = 3
        Me.txtSal4.Name = "txtSal4"
        Me.txtSal4.Size = New System.Drawing.Size(35, 21)
        Me.txtSal4.TabIndex = 7
        '
        'txtSal3
        '
        Me.txtSal3.Location = New System.Drawing.Point(210, 32)
        Me.txtSal3.MaxLength = 3
        Me.txtSal3.Name = "txtSal3"
        Me.txtSal3.Size = New System.Drawing.Size(35, 21)
        Me.txtSal3.TabIndex = 6
        '
        'txtSal2
        '
        Me.txtSal2.Location = New System.Drawing.Point(169, 32)
        Me.txtSal2.MaxLength = 3
        Me.txtSal2.Name = "txtSal2"
        Me.txtSal2.Size = New System.Drawing.Size(35, 21)
        Me.txtSal2.TabIndex = 5
        '
        'txtSal1
        '
        Me.txtSal1.Location = New System.Drawing.Point(128, 32)
        Me.txtSal1.MaxLength = 3
        Me.txtSal1.Name = "txtSal1"
        Me.txtSal1.Size = New System.Drawing.Size(35, 21)
        Me.txtSal1.TabIndex = 4
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Location = New System.Drawing.Point(10, 36)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(90, 13)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Riferimento fase:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(10, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(57, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Dati SAL"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.Location = New System.Drawing.Point(10, 100)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(34, 13)
        Me.Label22.TabIndex = 11
        Me.Label22.Text = "Data:"
        '
        'txtVEICOLODATA
        '
        Me.txtVEICOLODATA.Location = New System.Drawing.Point(10, 116)
        Me.txtVEICOLODATA.Name = "txtVEICOLODATA"
        Me.txtVEICOLODATA.Properties.NullText = "gg/mm/aaaa"
        Me.txtVEICOLODATA.Size = New System.Drawing.Size(99, 20)
        Me.txtVEICOLODATA.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(111, 100)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Km percorsi:"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(10, 71)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(79, 13)
        Me.Label21.TabIndex = 10
        Me.Label21.Text = "Dati veicolo:"
        '
        'UiTabPageRett
        '
        Me.UiTabPageRett.Controls.Add(Me.Label74)
        Me.UiTabPageRett.Controls.Add(Me.txtElRett)
        Me.UiTabPageRett.Controls.Add(Me.Label73)
        Me.UiTabPageRett.Controls.Add(Me.txtDataFattRett)
        Me.UiTabPageRett.Controls.Add(Me.Label55)
        Me.UiTabPageRett.Controls.Add(Me.txtNfattRett)
        Me.UiTabPageRett.Enabled = False
        Me.UiTabPageRett.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPageRett.Name = "UiTabPageRett"
        Me.UiTabPageRett.Size = New System.Drawing.Size(852, 143)
        Me.UiTabPageRett.TabIndex = 3
        Me.UiTabPageRett.TabStop = True
        Me.UiTabPageRett.Text = "Dati fattura rettificata"
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.BackColor = System.Drawing.Color.Transparent
        Me.Label74.Location = New System.Drawing.Point(13, 62)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(97, 13)
        Me.Label74.TabIndex = 15
        Me.Label74.Text = "Elementi rettificati:"
        '
        'txtElRett
        '
        Me.txtElRett.Location = New System.Drawing.Point(13, 78)
        Me.txtElRett.MaxLength = 20
        Me.txtElRett.Name = "txtElRett"
        Me.txtElRett.Size = New System.Drawing.Size(817, 21)
        Me.txtElRett.TabIndex = 16
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.BackColor = System.Drawing.Color.Transparent
        Me.Label73.Location = New System.Drawing.Point(178, 11)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(71, 13)
        Me.Label73.TabIndex = 13
        Me.Label73.Text = "Data fattura:"
        '
        'txtDataFattRett
        '
        Me.txtDataFattRett.Location = New System.Drawing.Point(178, 27)
        Me.txtDataFattRett.MaxLength = 10
        Me.txtDataFattRett.Name = "txtDataFattRett"
        Me.txtDataFattRett.Size = New System.Drawing.Size(84, 21)
        Me.txtDataFattRett.TabIndex = 14
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.BackColor = System.Drawing.Color.Transparent
        Me.Label55.Location = New System.Drawing.Point(13, 11)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(85, 13)
        Me.Label55.TabIndex = 11
        Me.Label55.Text = "Numero fattura:"
        '
        'txtNfattRett
        '
        Me.txtNfattRett.Location = New System.Drawing.Point(13, 27)
        Me.txtNfattRett.MaxLength = 20
        Me.txtNfattRett.Name = "txtNfattRett"
        Me.txtNfattRett.Size = New System.Drawing.Size(151, 21)
        Me.txtNfattRett.TabIndex = 12
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.BackColor = System.Drawing.Color.Transparent
        Me.Label50.Location = New System.Drawing.Point(107, 264)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(74, 13)
        Me.Label50.TabIndex = 10
        Me.Label50.Text = "Importo bollo:"
        '
        'gbRitentua
        '
        Me.gbRitentua.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbRitentua.BackColor = System.Drawing.Color.Transparent
        Me.gbRitentua.Controls.Add(Me.grRitenuteControl)
        Me.gbRitentua.Controls.Add(Me.cmbCAUSALEPAGAMENTO)
        Me.gbRitentua.Controls.Add(Me.cmbTipoRitenuta)
        Me.gbRitentua.Controls.Add(Me.Label78)
    End Sub
End Class
