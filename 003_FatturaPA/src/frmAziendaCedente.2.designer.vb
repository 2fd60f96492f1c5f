Partial Class frmAziendaCedente
	Inherits DevExpress.XtraEditors.XtraForm

	'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
	'Può essere modificata in Progettazione Windows Form.  
	'Non modificarla mediante l'editor del codice.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAziendaCedente))
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.cmdCambioAzienda = New System.Windows.Forms.Button()
		Me.txtTITOLO = New System.Windows.Forms.TextBox()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.txtRAGIONESOCIALE = New System.Windows.Forms.TextBox()
		Me.txtNOME = New System.Windows.Forms.TextBox()
		Me.txtCOGNOME = New System.Windows.Forms.TextBox()
		Me.txtCODICEFISCALE = New System.Windows.Forms.TextBox()
		Me.txtPARTITAIVA = New System.Windows.Forms.TextBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.txtCODEORI = New System.Windows.Forms.TextBox()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.txtFrazione = New System.Windows.Forms.TextBox()
		Me.txtINDIRIZZO = New System.Windows.Forms.TextBox()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.txtNUMEROCIVICO = New System.Windows.Forms.TextBox()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.txtCOMUNE = New System.Windows.Forms.TextBox()
		Me.Label11 = New System.Windows.Forms.Label()
		Me.txtCAP = New System.Windows.Forms.TextBox()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.txtPROVINCIA = New System.Windows.Forms.TextBox()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.txtEMAIL = New System.Windows.Forms.TextBox()
		Me.Label15 = New System.Windows.Forms.Label()
		Me.txtTELEFONO = New System.Windows.Forms.TextBox()
		Me.Label16 = New System.Windows.Forms.Label()
		Me.txtFAX = New System.Windows.Forms.TextBox()
		Me.Label17 = New System.Windows.Forms.Label()
		Me.txtALBOPROFESSIONALE = New System.Windows.Forms.TextBox()
		Me.Label18 = New System.Windows.Forms.Label()
		Me.txtPROVINCIAALBO = New System.Windows.Forms.TextBox()
		Me.Label19 = New System.Windows.Forms.Label()
		Me.UiTab1 = New System.Windows.Forms.TabControl()
		Me.UiTabPage1 = New System.Windows.Forms.TabPage()
		Me.cmbRegimeFiscale = New DevExpress.XtraScheduler.UI.ResourcesComboBoxControl()
		Me.txtCodiceAz = New System.Windows.Forms.TextBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.gbPersona = New System.Windows.Forms.GroupBox()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.txtDATAISCRIZIONEALBO = New System.Windows.Forms.TextBox()
		Me.Label20 = New System.Windows.Forms.Label()
		Me.txtNUMEROISCRIZIONEALBO = New System.Windows.Forms.TextBox()
		Me.gbRagSoc = New System.Windows.Forms.GroupBox()
		Me.chkPF = New System.Windows.Forms.CheckBox()
		Me.UiTabPage6 = New System.Windows.Forms.TabPage()
		Me.txtNAZIONE = New DevExpress.XtraEditors.ButtonEdit()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.txtScaricaRicevute = New DevExpress.XtraEditors.TextEdit()
		Me.Label33 = New System.Windows.Forms.Label()
		Me.Label46 = New System.Windows.Forms.Label()
		Me.txtDescrizionebollo = New System.Windows.Forms.TextBox()
		Me.Label45 = New System.Windows.Forms.Label()
		Me.UiGroupBox5 = New System.Windows.Forms.GroupBox()
		Me.optStampaDev = New System.Windows.Forms.RadioButton()
		Me.optStampaEdge = New System.Windows.Forms.RadioButton()
		Me.optStampaChrome = New System.Windows.Forms.RadioButton()
		Me.cmbStampa = New DevExpress.XtraScheduler.UI.ResourcesComboBoxControl()
		Me.Label49 = New System.Windows.Forms.Label()
		Me.UiGroupBox4 = New System.Windows.Forms.GroupBox()
		Me.cmdHelpDF = New System.Windows.Forms.Button()
		Me.UiGroupBox3 = New System.Windows.Forms.GroupBox()
		Me.chkScaricaAzMT = New System.Windows.Forms.CheckBox()
		Me.chkWBDiretto = New System.Windows.Forms.CheckBox()
		Me.chkWB2 = New System.Windows.Forms.CheckBox()
		Me.chkNuoveFattRicevute = New System.Windows.Forms.CheckBox()
		Me.txtProgressivoInvio = New System.Windows.Forms.TextBox()
		Me.lblPInvio = New System.Windows.Forms.Label()
		Me.UiGroupBox2 = New System.Windows.Forms.GroupBox()
		Me.cmbHelpM = New System.Windows.Forms.Button()
		Me.optNumerazione0 = New System.Windows.Forms.RadioButton()
		Me.optNumerazione2 = New System.Windows.Forms.RadioButton()
		Me.optNumerazione1 = New System.Windows.Forms.RadioButton()
		Me.txtTelefonoT = New System.Windows.Forms.TextBox()
		Me.Label43 = New System.Windows.Forms.Label()
		Me.txtEmailT = New System.Windows.Forms.TextBox()
		Me.Label44 = New System.Windows.Forms.Label()
		Me.txtIDCodice = New System.Windows.Forms.TextBox()
		Me.Label38 = New System.Windows.Forms.Label()
		Me.txtDescNazione = New System.Windows.Forms.TextBox()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.UiTabPage2 = New System.Windows.Forms.TabPage()
		Me.UiTabPage3 = New System.Windows.Forms.TabPage()
		Me.txtNazioneStabile = New DevExpress.XtraEditors.ButtonEdit()
		Me.txtDescNazioneSTABILE = New System.Windows.Forms.TextBox()
		Me.Label23 = New System.Windows.Forms.Label()
		Me.txtINDIRIZZOSTABILE = New System.Windows.Forms.TextBox()
		Me.Label24 = New System.Windows.Forms.Label()
		Me.txtNUMEROCIVICOSTABILE = New System.Windows.Forms.TextBox()
		Me.Label25 = New System.Windows.Forms.Label()
		Me.txtCOMUNESTABILE = New System.Windows.Forms.TextBox()
		Me.Label26 = New System.Windows.Forms.Label()
		Me.txtCAPSTABILE = New System.Windows.Forms.TextBox()
		Me.Label27 = New System.Windows.Forms.Label()
		Me.txtPROVINCIASTABILE = New System.Windows.Forms.TextBox()
		Me.Label28 = New System.Windows.Forms.Label()
		Me.UiTabPage4 = New System.Windows.Forms.TabPage()
		Me.cmbStatoLiquodazione = New DevExpress.XtraScheduler.UI.ResourcesComboBoxControl()
		Me.cmbSocioUnico = New DevExpress.XtraScheduler.UI.ResourcesComboBoxControl()
		Me.txtCAPITALESOCIALE = New System.Windows.Forms.TextBox()
		Me.Label42 = New System.Windows.Forms.Label()
		Me.Label32 = New System.Windows.Forms.Label()
		Me.Label31 = New System.Windows.Forms.Label()
		Me.txtNUMEROREA = New System.Windows.Forms.TextBox()
		Me.Label30 = New System.Windows.Forms.Label()
		Me.txtUFFICIOREA = New System.Windows.Forms.TextBox()
		Me.Label29 = New System.Windows.Forms.Label()
		Me.UiTabPage5 = New System.Windows.Forms.TabPage()
		Me.txtNazioneRF = New DevExpress.XtraEditors.ButtonEdit()
		Me.txtDescNazioneRF = New System.Windows.Forms.TextBox()
		Me.GBNomeCognome = New System.Windows.Forms.GroupBox()
		Me.txtTITOLORF = New System.Windows.Forms.TextBox()
		Me.Label34 = New System.Windows.Forms.Label()
		Me.Label36 = New System.Windows.Forms.Label()
		Me.txtNOMERF = New System.Windows.Forms.TextBox()
		Me.Label35 = New System.Windows.Forms.Label()
		Me.txtCOGNOMERF = New System.Windows.Forms.TextBox()
		Me.GBDenominazioneLR = New System.Windows.Forms.GroupBox()
		Me.txtRAGIONESOCIALERF = New System.Windows.Forms.TextBox()
		Me.chkPFisicaRL = New System.Windows.Forms.CheckBox()
		Me.Label41 = New System.Windows.Forms.Label()
		Me.Label37 = New System.Windows.Forms.Label()
		Me.txtCODICEFISCALERF = New System.Windows.Forms.TextBox()
		Me.txtPARTITAIVARF = New System.Windows.Forms.TextBox()
		Me.Label39 = New System.Windows.Forms.Label()
		Me.Label40 = New System.Windows.Forms.Label()
		Me.txtCODEORIRF = New System.Windows.Forms.TextBox()
		Me.Label22 = New System.Windows.Forms.Label()
		Me.txtOBB = New System.Windows.Forms.TextBox()
		Me.UiTab1.SuspendLayout()
		Me.UiTabPage1.SuspendLayout()
		CType(Me.cmbRegimeFiscale.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.gbPersona.SuspendLayout()
		Me.gbRagSoc.SuspendLayout()
		Me.UiTabPage6.SuspendLayout()
		CType(Me.txtNAZIONE.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupBox1.SuspendLayout()
		CType(Me.txtScaricaRicevute.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.UiGroupBox5.SuspendLayout()
		CType(Me.cmbStampa.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.UiGroupBox4.SuspendLayout()
		Me.UiGroupBox3.SuspendLayout()
		Me.UiGroupBox2.SuspendLayout()
		Me.UiTabPage2.SuspendLayout()
		Me.UiTabPage3.SuspendLayout()
		CType(Me.txtNazioneStabile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.UiTabPage4.SuspendLayout()
		CType(Me.cmbStatoLiquodazione.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmbSocioUnico.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.UiTabPage5.SuspendLayout()
		CType(Me.txtNazioneRF.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GBNomeCognome.SuspendLayout()
		Me.GBDenominazioneLR.SuspendLayout()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.Color.Transparent
		Me.Label1.Location = New System.Drawing.Point(340, 26)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(63, 13)
		Me.Label1.TabIndex = 1
		Me.Label1.Text = "Partita IVA:"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.Color.Transparent
		Me.Label3.Location = New System.Drawing.Point(112, 8)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(38, 13)
		Me.Label3.TabIndex = 2
		Me.Label3.Text = "Nome:"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.Location = New System.Drawing.Point(430, 8)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(56, 13)
		Me.Label2.TabIndex = 4
		Me.Label2.Text = "Cognome:"
		'
		'cmdCambioAzienda
		'
		Me.cmdCambioAzienda.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmdCambioAzienda.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCambioAzienda.Image = CType(resources.GetObject("cmdCambioAzienda.Image"), System.Drawing.Image)
		Me.cmdCambioAzienda.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.cmdCambioAzienda.Location = New System.Drawing.Point(19, 300)
		Me.cmdCambioAzienda.Name = "cmdCambioAzienda"
		Me.cmdCambioAzienda.Size = New System.Drawing.Size(185, 36)
		Me.cmdCambioAzienda.TabIndex = 2
		Me.cmdCambioAzienda.Text = "&Salva ed esci"
		'
		'txtTITOLO
		'
		Me.txtTITOLO.Location = New System.Drawing.Point(9, 32)
		Me.txtTITOLO.MaxLength = 10
		Me.txtTITOLO.Name = "txtTITOLO"
		Me.txtTITOLO.Size = New System.Drawing.Size(100, 21)
		Me.txtTITOLO.TabIndex = 1
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.Color.Transparent
		Me.Label4.Location = New System.Drawing.Point(6, 8)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(37, 13)
		Me.Label4.TabIndex = 0
		Me.Label4.Text = "Titolo:"
		'
		'txtRAGIONESOCIALE
		'
		Me.txtRAGIONESOCIALE.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.txtRAGIONESOCIALE.Location = New System.Drawing.Point(6, 27)
		Me.txtRAGIONESOCIALE.MaxLength = 80
		Me.txtRAGIONESOCIALE.Name = "txtRAGIONESOCIALE"
		Me.txtRAGIONESOCIALE.Size = New System.Drawing.Size(306, 21)
		Me.txtRAGIONESOCIALE.TabIndex = 0
		'
		'txtNOME
		'
		Me.txtNOME.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.txtNOME.Location = New System.Drawing.Point(115, 32)
		Me.txtNOME.MaxLength = 60
		Me.txtNOME.Name = "txtNOME"
		Me.txtNOME.Size = New System.Drawing.Size(312, 21)
		Me.txtNOME.TabIndex = 3
		'
		'txtCOGNOME
		'
		Me.txtCOGNOME.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.txtCOGNOME.Location = New System.Drawing.Point(433, 32)
		Me.txtCOGNOME.MaxLength = 60
		Me.txtCOGNOME.Name = "txtCOGNOME"
		Me.txtCOGNOME.Size = New System.Drawing.Size(349, 21)
		Me.txtCOGNOME.TabIndex = 5
		'
		'txtCODICEFISCALE
		'
		Me.txtCODICEFISCALE.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.txtCODICEFISCALE.Location = New System.Drawing.Point(454, 42)
		Me.txtCODICEFISCALE.MaxLength = 16
		Me.txtCODICEFISCALE.Name = "txtCODICEFISCALE"
		Me.txtCODICEFISCALE.Size = New System.Drawing.Size(160, 21)
		Me.txtCODICEFISCALE.TabIndex = 4
		'
		'txtPARTITAIVA
		'
		Me.txtPARTITAIVA.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.txtPARTITAIVA.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.txtPARTITAIVA.Location = New System.Drawing.Point(338, 42)
		Me.txtPARTITAIVA.MaxLength = 11
		Me.txtPARTITAIVA.Name = "txtPARTITAIVA"
		Me.txtPARTITAIVA.Size = New System.Drawing.Size(110, 21)
		Me.txtPARTITAIVA.TabIndex = 2
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.Color.Transparent
		Me.Label5.Location = New System.Drawing.Point(451, 26)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(76, 13)
		Me.Label5.TabIndex = 3
		Me.Label5.Text = "Codice fiscale:"
		'
		'txtCODEORI
		'
		Me.txtCODEORI.Location = New System.Drawing.Point(619, 42)
		Me.txtCODEORI.MaxLength = 17
		Me.txtCODEORI.Name = "txtCODEORI"
		Me.txtCODEORI.Size = New System.Drawing.Size(170, 21)
		Me.txtCODEORI.TabIndex = 6
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.BackColor = System.Drawing.Color.Transparent
		Me.Label7.Location = New System.Drawing.Point(616, 26)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(62, 13)
		Me.Label7.TabIndex = 5
		Me.Label7.Text = "Cod. EORI:"
		'
		'txtFrazione
		'
		Me.txtFrazione.BackColor = System.Drawing.SystemColors.WindowFrame
		Me.txtFrazione.Location = New System.Drawing.Point(24, 195)
		Me.txtFrazione.MaxLength = 35
		Me.txtFrazione.Name = "txtFrazione"
		Me.txtFrazione.Size = New System.Drawing.Size(10, 21)
		Me.txtFrazione.TabIndex = 11
		Me.txtFrazione.Visible = False
		'
		'txtINDIRIZZO
		'
		Me.txtINDIRIZZO.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.txtINDIRIZZO.Location = New System.Drawing.Point(4, 27)
		Me.txtINDIRIZZO.MaxLength = 60
		Me.txtINDIRIZZO.Name = "txtINDIRIZZO"
		Me.txtINDIRIZZO.Size = New System.Drawing.Size(400, 21)
		Me.txtINDIRIZZO.TabIndex = 1
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.BackColor = System.Drawing.Color.Transparent
		Me.Label9.Location = New System.Drawing.Point(3, 11)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(51, 13)
		Me.Label9.TabIndex = 0
		Me.Label9.Text = "Indirizzo:"
		'
		'txtNUMEROCIVICO
		'
		Me.txtNUMEROCIVICO.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.txtNUMEROCIVICO.Location = New System.Drawing.Point(410, 27)
		Me.txtNUMEROCIVICO.MaxLength = 8
		Me.txtNUMEROCIVICO.Name = "txtNUMEROCIVICO"
		Me.txtNUMEROCIVICO.Size = New System.Drawing.Size(80, 21)
		Me.txtNUMEROCIVICO.TabIndex = 3
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.BackColor = System.Drawing.Color.Transparent
		Me.Label10.Location = New System.Drawing.Point(410, 11)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(22, 13)
		Me.Label10.TabIndex = 2
		Me.Label10.Text = "N.:"
		'
		'txtCOMUNE
		'
		Me.txtCOMUNE.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.txtCOMUNE.Location = New System.Drawing.Point(60, 69)
		Me.txtCOMUNE.MaxLength = 60
		Me.txtCOMUNE.Name = "txtCOMUNE"
		Me.txtCOMUNE.Size = New System.Drawing.Size(600, 21)
		Me.txtCOMUNE.TabIndex = 7
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.BackColor = System.Drawing.Color.Transparent
		Me.Label11.Location = New System.Drawing.Point(58, 53)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(46, 13)
		Me.Label11.TabIndex = 6
		Me.Label11.Text = "Comune"
		'
		'txtCAP
		'
		Me.txtCAP.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.txtCAP.Location = New System.Drawing.Point(4, 69)
		Me.txtCAP.MaxLength = 5
		Me.txtCAP.Name = "txtCAP"
		Me.txtCAP.Size = New System.Drawing.Size(50, 21)
		Me.txtCAP.TabIndex = 5
		'
		'Label12
		'
		Me.Label12.AutoSize = True
		Me.Label12.BackColor = System.Drawing.Color.Transparent
		Me.Label12.Location = New System.Drawing.Point(3, 53)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(31, 13)
		Me.Label12.TabIndex = 4
		Me.Label12.Text = "CAP:"
		'
		'txtPROVINCIA
		'
		Me.txtPROVINCIA.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.txtPROVINCIA.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.txtPROVINCIA.Location = New System.Drawing.Point(666, 69)
		Me.txtPROVINCIA.MaxLength = 2
		Me.txtPROVINCIA.Name = "txtPROVINCIA"
		Me.txtPROVINCIA.Size = New System.Drawing.Size(30, 21)
		Me.txtPROVINCIA.TabIndex = 9
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.BackColor = System.Drawing.Color.Transparent
		Me.Label13.Location = New System.Drawing.Point(661, 53)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(37, 13)
		Me.Label13.TabIndex = 8
		Me.Label13.Text = "Prov.:"
		'
		'txtEMAIL
		'
		Me.txtEMAIL.Location = New System.Drawing.Point(4, 157)
		Me.txtEMAIL.MaxLength = 255
		Me.txtEMAIL.Name = "txtEMAIL"
		Me.txtEMAIL.Size = New System.Drawing.Size(600, 21)
		Me.txtEMAIL.TabIndex = 19
		'
		'Label15
		'
		Me.Label15.AutoSize = True
		Me.Label15.BackColor = System.Drawing.Color.Transparent
		Me.Label15.Location = New System.Drawing.Point(5, 141)
		Me.Label15.Name = "Label15"
		Me.Label15.Size = New System.Drawing.Size(35, 13)
		Me.Label15.TabIndex = 18
		Me.Label15.Text = "Email:"
		'
		'txtTELEFONO
		'
		Me.txtTELEFONO.Location = New System.Drawing.Point(4, 118)
		Me.txtTELEFONO.MaxLength = 50
		Me.txtTELEFONO.Name = "txtTELEFONO"
		Me.txtTELEFONO.Size = New System.Drawing.Size(500, 21)
		Me.txtTELEFONO.TabIndex = 15
		'
		'Label16
		'
		Me.Label16.AutoSize = True
		Me.Label16.BackColor = System.Drawing.Color.Transparent
		Me.Label16.Location = New System.Drawing.Point(5, 102)
		Me.Label16.Name = "Label16"
		Me.Label16.Size = New System.Drawing.Size(49, 13)
		Me.Label16.TabIndex = 14
		Me.Label16.Text = "Telefono"
		'
		'txtFAX
		'
		Me.txtFAX.Location = New System.Drawing.Point(510, 118)
		Me.txtFAX.MaxLength = 20
		Me.txtFAX.Name = "txtFAX"
		Me.txtFAX.Size = New System.Drawing.Size(200, 21)
		Me.txtFAX.TabIndex = 17
		'
		'Label17
		'
		Me.Label17.AutoSize = True
		Me.Label17.BackColor = System.Drawing.Color.Transparent
		Me.Label17.Location = New System.Drawing.Point(507, 102)
		Me.Label17.Name = "Label17"
		Me.Label17.Size = New System.Drawing.Size(29, 13)
		Me.Label17.TabIndex = 16
		Me.Label17.Text = "Fax:"
		'
		'txtALBOPROFESSIONALE
		'
		Me.txtALBOPROFESSIONALE.Location = New System.Drawing.Point(8, 188)
		Me.txtALBOPROFESSIONALE.MaxLength = 60
		Me.txtALBOPROFESSIONALE.Name = "txtALBOPROFESSIONALE"
		Me.txtALBOPROFESSIONALE.Size = New System.Drawing.Size(309, 21)
		Me.txtALBOPROFESSIONALE.TabIndex = 10
		'
		'Label18
		'
		Me.Label18.AutoSize = True
		Me.Label18.BackColor = System.Drawing.Color.Transparent
		Me.Label18.Location = New System.Drawing.Point(8, 172)
		Me.Label18.Name = "Label18"
		Me.Label18.Size = New System.Drawing.Size(99, 13)
		Me.Label18.TabIndex = 9
		Me.Label18.Text = "Albo Professionale:"
		'
		'txtPROVINCIAALBO
		'
		Me.txtPROVINCIAALBO.Location = New System.Drawing.Point(330, 188)
		Me.txtPROVINCIAALBO.MaxLength = 2
		Me.txtPROVINCIAALBO.Name = "txtPROVINCIAALBO"
		Me.txtPROVINCIAALBO.Size = New System.Drawing.Size(27, 21)
		Me.txtPROVINCIAALBO.TabIndex = 12
		'
		'Label19
		'
		Me.Label19.AutoSize = True
		Me.Label19.BackColor = System.Drawing.Color.Transparent
		Me.Label19.Location = New System.Drawing.Point(305, 172)
		Me.Label19.Name = "Label19"
		Me.Label19.Size = New System.Drawing.Size(78, 13)
		Me.Label19.TabIndex = 11
		Me.Label19.Text = "Provincia Albo:"
		'
		'UiTab1
		'
		Me.UiTab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.UiTab1.Controls.Add(Me.UiTabPage1)
		Me.UiTab1.Controls.Add(Me.UiTabPage6)
		Me.UiTab1.Controls.Add(Me.UiTabPage2)
		Me.UiTab1.Controls.Add(Me.UiTabPage3)
		Me.UiTab1.Controls.Add(Me.UiTabPage4)
		Me.UiTab1.Controls.Add(Me.UiTabPage5)
		Me.UiTab1.Location = New System.Drawing.Point(0, 0)
		Me.UiTab1.Name = "UiTab1"
		Me.UiTab1.SelectedIndex = 0
		Me.UiTab1.Size = New System.Drawing.Size(910, 289)
		Me.UiTab1.TabIndex = 0
		'
		'UiTabPage1
		'
		Me.UiTabPage1.BackColor = System.Drawing.SystemColors.Control
		Me.UiTabPage1.Controls.Add(Me.cmbRegimeFiscale)
		Me.UiTabPage1.Controls.Add(Me.txtCodiceAz)
		Me.UiTabPage1.Controls.Add(Me.Label6)
		Me.UiTabPage1.Controls.Add(Me.gbPersona)
		Me.UiTabPage1.Controls.Add(Me.Label21)
		Me.UiTabPage1.Controls.Add(Me.txtDATAISCRIZIONEALBO)
		Me.UiTabPage1.Controls.Add(Me.Label20)
		Me.UiTabPage1.Controls.Add(Me.txtNUMEROISCRIZIONEALBO)
		Me.UiTabPage1.Controls.Add(Me.txtPROVINCIAALBO)
		Me.UiTabPage1.Controls.Add(Me.Label18)
		Me.UiTabPage1.Controls.Add(Me.Label19)
		Me.UiTabPage1.Controls.Add(Me.gbRagSoc)
		Me.UiTabPage1.Controls.Add(Me.txtALBOPROFESSIONALE)
		Me.UiTabPage1.Controls.Add(Me.chkPF)
		Me.UiTabPage1.Controls.Add(Me.Label1)
		Me.UiTabPage1.Controls.Add(Me.txtCODICEFISCALE)
		Me.UiTabPage1.Controls.Add(Me.txtPARTITAIVA)
		Me.UiTabPage1.Controls.Add(Me.Label5)
		Me.UiTabPage1.Controls.Add(Me.Label7)
		Me.UiTabPage1.Controls.Add(Me.txtCODEORI)
		Me.UiTabPage1.Location = New System.Drawing.Point(4, 22)
		Me.UiTabPage1.Name = "UiTabPage1"
		Me.UiTabPage1.Size = New System.Drawing.Size(902, 263)
		Me.UiTabPage1.TabIndex = 0
		Me.UiTabPage1.TabStop = True
		Me.UiTabPage1.Text = "Dati Anagrafici"
		'
		'cmbRegimeFiscale
		'
		Me.cmbRegimeFiscale.Location = New System.Drawing.Point(92, 220)
		Me.cmbRegimeFiscale.Name = "cmbRegimeFiscale"
		Me.cmbRegimeFiscale.Properties.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.cmbRegimeFiscale.Properties.Appearance.Options.UseBackColor = True
		Me.cmbRegimeFiscale.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
		Me.cmbRegimeFiscale.Properties.NullText = "(None)"
		Me.cmbRegimeFiscale.Properties.ShowAllResourcesItem = False
		Me.cmbRegimeFiscale.Properties.ShowNoneResourcesItem = False
		Me.cmbRegimeFiscale.ShowAllResourcesItem = False
		Me.cmbRegimeFiscale.ShowNoneResourcesItem = False
		Me.cmbRegimeFiscale.Size = New System.Drawing.Size(344, 20)
		Me.cmbRegimeFiscale.TabIndex = 70
		'
		'txtCodiceAz
		'
		Me.txtCodiceAz.BackColor = System.Drawing.Color.Black
		Me.txtCodiceAz.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCodiceAz.Location = New System.Drawing.Point(253, 283)
		Me.txtCodiceAz.MaxLength = 0
		Me.txtCodiceAz.Name = "txtCodiceAz"
		Me.txtCodiceAz.Size = New System.Drawing.Size(10, 20)
		Me.txtCodiceAz.TabIndex = 21
		Me.txtCodiceAz.Visible = False
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.BackColor = System.Drawing.Color.Transparent
		Me.Label6.Location = New System.Drawing.Point(7, 223)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(79, 13)
		Me.Label6.TabIndex = 17
		Me.Label6.Text = "Regime fiscale:"
		'
		'gbPersona
		'
		Me.gbPersona.BackColor = System.Drawing.Color.Transparent
		Me.gbPersona.Controls.Add(Me.Label4)
		Me.gbPersona.Controls.Add(Me.txtCOGNOME)
		Me.gbPersona.Controls.Add(Me.txtNOME)
		Me.gbPersona.Controls.Add(Me.txtTITOLO)
		Me.gbPersona.Controls.Add(Me.Label3)
		Me.gbPersona.Controls.Add(Me.Label2)
		Me.gbPersona.Enabled = False
		Me.gbPersona.Location = New System.Drawing.Point(9, 94)
		Me.gbPersona.Name = "gbPersona"
		Me.gbPersona.Size = New System.Drawing.Size(788, 64)
		Me.gbPersona.TabIndex = 8
		Me.gbPersona.TabStop = False
		'
		'Label21
		'
		Me.Label21.AutoSize = True
		Me.Label21.BackColor = System.Drawing.Color.Transparent
		Me.Label21.Location = New System.Drawing.Point(540, 172)
		Me.Label21.Name = "Label21"
		Me.Label21.Size = New System.Drawing.Size(104, 13)
		Me.Label21.TabIndex = 15
		Me.Label21.Text = "Data iscrizione Albo:"
		'
		'txtDATAISCRIZIONEALBO
		'
		Me.txtDATAISCRIZIONEALBO.Location = New System.Drawing.Point(540, 188)
		Me.txtDATAISCRIZIONEALBO.MaxLength = 10
		Me.txtDATAISCRIZIONEALBO.Name = "txtDATAISCRIZIONEALBO"
		Me.txtDATAISCRIZIONEALBO.Size = New System.Drawing.Size(100, 21)
		Me.txtDATAISCRIZIONEALBO.TabIndex = 16
		'
		'Label20
		'
		Me.Label20.AutoSize = True
		Me.Label20.BackColor = System.Drawing.Color.Transparent
		Me.Label20.Location = New System.Drawing.Point(389, 172)
		Me.Label20.Name = "Label20"
		Me.Label20.Size = New System.Drawing.Size(118, 13)
		Me.Label20.TabIndex = 13
		Me.Label20.Text = "Numero iscrizione Albo:"
		'
		'txtNUMEROISCRIZIONEALBO
		'
		Me.txtNUMEROISCRIZIONEALBO.Location = New System.Drawing.Point(389, 188)
		Me.txtNUMEROISCRIZIONEALBO.MaxLength = 60
		Me.txtNUMEROISCRIZIONEALBO.Name = "txtNUMEROISCRIZIONEALBO"
		Me.txtNUMEROISCRIZIONEALBO.Size = New System.Drawing.Size(138, 21)
		Me.txtNUMEROISCRIZIONEALBO.TabIndex = 14
		'
		'gbRagSoc
		'
		Me.gbRagSoc.BackColor = System.Drawing.Color.Transparent
		Me.gbRagSoc.Controls.Add(Me.txtRAGIONESOCIALE)
		Me.gbRagSoc.Location = New System.Drawing.Point(5, 15)
		Me.gbRagSoc.Name = "gbRagSoc"
		Me.gbRagSoc.Size = New System.Drawing.Size(329, 56)
		Me.gbRagSoc.TabIndex = 0
		Me.gbRagSoc.TabStop = False
		Me.gbRagSoc.Text = "Denominazione/Ragione Sociale:"
		'
		'chkPF
		'
		Me.chkPF.BackColor = System.Drawing.Color.Transparent
		Me.chkPF.Location = New System.Drawing.Point(9, 76)
		Me.chkPF.Name = "chkPF"
		Me.chkPF.Size = New System.Drawing.Size(104, 23)
		Me.chkPF.TabIndex = 7
		Me.chkPF.Text = "Persona fisica"
		Me.chkPF.UseVisualStyleBackColor = False
		'
		'UiTabPage6
		'
		Me.UiTabPage6.BackColor = System.Drawing.SystemColors.Control
		Me.UiTabPage6.Controls.Add(Me.txtNAZIONE)
		Me.UiTabPage6.Controls.Add(Me.GroupBox1)
		Me.UiTabPage6.Controls.Add(Me.txtDescrizionebollo)
		Me.UiTabPage6.Controls.Add(Me.Label45)
		Me.UiTabPage6.Controls.Add(Me.UiGroupBox5)
		Me.UiTabPage6.Controls.Add(Me.UiGroupBox4)
		Me.UiTabPage6.Controls.Add(Me.UiGroupBox3)
		Me.UiTabPage6.Controls.Add(Me.UiGroupBox2)
		Me.UiTabPage6.Controls.Add(Me.txtTelefonoT)
		Me.UiTabPage6.Controls.Add(Me.Label43)
		Me.UiTabPage6.Controls.Add(Me.txtEmailT)
		Me.UiTabPage6.Controls.Add(Me.Label44)
		Me.UiTabPage6.Controls.Add(Me.txtIDCodice)
		Me.UiTabPage6.Controls.Add(Me.Label38)
		Me.UiTabPage6.Controls.Add(Me.txtDescNazione)
		Me.UiTabPage6.Controls.Add(Me.Label14)
		Me.UiTabPage6.Location = New System.Drawing.Point(4, 22)
		Me.UiTabPage6.Name = "UiTabPage6"
		Me.UiTabPage6.Size = New System.Drawing.Size(902, 263)
		Me.UiTabPage6.TabIndex = 1
		Me.UiTabPage6.TabStop = True
		Me.UiTabPage6.Text = "Dati trasmissione"
		'
		'txtNAZIONE
		'
		Me.txtNAZIONE.EditValue = "IT"
		Me.txtNAZIONE.Location = New System.Drawing.Point(13, 22)
		Me.txtNAZIONE.Name = "txtNAZIONE"
		Me.txtNAZIONE.Properties.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.txtNAZIONE.Properties.Appearance.Options.UseBackColor = True
		Me.txtNAZIONE.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
		Me.txtNAZIONE.Size = New System.Drawing.Size(43, 20)
		Me.txtNAZIONE.TabIndex = 24
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.txtScaricaRicevute)
		Me.GroupBox1.Controls.Add(Me.Label33)
		Me.GroupBox1.Controls.Add(Me.Label46)
		Me.GroupBox1.Location = New System.Drawing.Point(13, 234)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(151, 33)
		Me.GroupBox1.TabIndex = 40
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "NASCOSTO:"
		Me.GroupBox1.Visible = False
		'
		'txtScaricaRicevute
		'
		Me.txtScaricaRicevute.EditValue = "0"
		Me.txtScaricaRicevute.Location = New System.Drawing.Point(73, 9)
		Me.txtScaricaRicevute.Name = "txtScaricaRicevute"
		Me.txtScaricaRicevute.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
		Me.txtScaricaRicevute.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
		Me.txtScaricaRicevute.Properties.MaskSettings.Set("MaskManagerType", GetType(DevExpress.Data.Mask.NumericMaskManager))
		Me.txtScaricaRicevute.Properties.MaskSettings.Set("mask", "d")
		Me.txtScaricaRicevute.Size = New System.Drawing.Size(32, 20)
		Me.txtScaricaRicevute.TabIndex = 52
		'
		'Label33
		'
		Me.Label33.AutoSize = True
		Me.Label33.BackColor = System.Drawing.Color.Transparent
		Me.Label33.Location = New System.Drawing.Point(73, 16)
		Me.Label33.Name = "Label33"
		Me.Label33.Size = New System.Drawing.Size(121, 13)
		Me.Label33.TabIndex = 37
		Me.Label33.Text = "Scarica le ricevute ogni:"
		Me.Label33.Visible = False
		'
		'Label46
		'
		Me.Label46.AutoSize = True
		Me.Label46.BackColor = System.Drawing.Color.Transparent
		Me.Label46.Location = New System.Drawing.Point(30, 10)
		Me.Label46.Name = "Label46"
		Me.Label46.Size = New System.Drawing.Size(39, 13)
		Me.Label46.TabIndex = 38
		Me.Label46.Text = "minuti."
		Me.Label46.Visible = False
		'
		'txtDescrizionebollo
		'
		Me.txtDescrizionebollo.Location = New System.Drawing.Point(9, 211)
		Me.txtDescrizionebollo.MaxLength = 255
		Me.txtDescrizionebollo.Name = "txtDescrizionebollo"
		Me.txtDescrizionebollo.Size = New System.Drawing.Size(266, 21)
		Me.txtDescrizionebollo.TabIndex = 37
		Me.txtDescrizionebollo.Text = "Imposta di bollo di euro 2,00 assolta in modo virtuale"
		'
		'Label45
		'
		Me.Label45.AutoSize = True
		Me.Label45.BackColor = System.Drawing.Color.Transparent
		Me.Label45.Location = New System.Drawing.Point(10, 195)
		Me.Label45.Name = "Label45"
		Me.Label45.Size = New System.Drawing.Size(111, 13)
		Me.Label45.TabIndex = 36
		Me.Label45.Text = "Dicitura bollo virtuale:"
		'
		'UiGroupBox5
		'
		Me.UiGroupBox5.BackColor = System.Drawing.Color.Transparent
		Me.UiGroupBox5.Controls.Add(Me.optStampaDev)
		Me.UiGroupBox5.Controls.Add(Me.optStampaEdge)
		Me.UiGroupBox5.Controls.Add(Me.optStampaChrome)
		Me.UiGroupBox5.Controls.Add(Me.cmbStampa)
		Me.UiGroupBox5.Controls.Add(Me.Label49)
		Me.UiGroupBox5.Location = New System.Drawing.Point(314, 123)
		Me.UiGroupBox5.Name = "UiGroupBox5"
		Me.UiGroupBox5.Size = New System.Drawing.Size(249, 134)
		Me.UiGroupBox5.TabIndex = 35
		Me.UiGroupBox5.TabStop = False
		Me.UiGroupBox5.Text = "Opzioni di stampa:"
		'
		'optStampaDev
		'
		Me.optStampaDev.BackColor = System.Drawing.Color.Transparent
		Me.optStampaDev.Location = New System.Drawing.Point(7, 102)
		Me.optStampaDev.Name = "optStampaDev"
		Me.optStampaDev.Size = New System.Drawing.Size(233, 23)
		Me.optStampaDev.TabIndex = 73
		Me.optStampaDev.Text = "Esporta in pdf tramite DevExpress"
		Me.optStampaDev.UseVisualStyleBackColor = False
		'
		'optStampaEdge
		'
		Me.optStampaEdge.BackColor = System.Drawing.Color.Transparent
		Me.optStampaEdge.Location = New System.Drawing.Point(7, 73)
		Me.optStampaEdge.Name = "optStampaEdge"
		Me.optStampaEdge.Size = New System.Drawing.Size(233, 23)
		Me.optStampaEdge.TabIndex = 72
		Me.optStampaEdge.Text = "Esporta in pdf tramite Edge"
		Me.optStampaEdge.UseVisualStyleBackColor = False
		'
		'optStampaChrome
		'
		Me.optStampaChrome.BackColor = System.Drawing.Color.Transparent
		Me.optStampaChrome.Checked = True
		Me.optStampaChrome.Location = New System.Drawing.Point(7, 44)
		Me.optStampaChrome.Name = "optStampaChrome"
		Me.optStampaChrome.Size = New System.Drawing.Size(233, 23)
		Me.optStampaChrome.TabIndex = 71
		Me.optStampaChrome.TabStop = True
		Me.optStampaChrome.Text = "Esporta in pdf tramite Chrome"
		Me.optStampaChrome.UseVisualStyleBackColor = False
		'
		'cmbStampa
		'
		Me.cmbStampa.Location = New System.Drawing.Point(109, 16)
		Me.cmbStampa.Name = "cmbStampa"
		Me.cmbStampa.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
		Me.cmbStampa.Properties.NullText = "(None)"
		Me.cmbStampa.Properties.ShowAllResourcesItem = False
		Me.cmbStampa.Properties.ShowNoneResourcesItem = False
		Me.cmbStampa.ShowAllResourcesItem = False
		Me.cmbStampa.ShowNoneResourcesItem = False
		Me.cmbStampa.Size = New System.Drawing.Size(131, 20)
		Me.cmbStampa.TabIndex = 70
		'
		'Label49
		'
		Me.Label49.AutoSize = True
		Me.Label49.BackColor = System.Drawing.Color.Transparent
		Me.Label49.Location = New System.Drawing.Point(10, 19)
		Me.Label49.Name = "Label49"
		Me.Label49.Size = New System.Drawing.Size(94, 13)
		Me.Label49.TabIndex = 34
		Me.Label49.Text = "Modulo di stampa:"
		'
		'UiGroupBox4
		'
		Me.UiGroupBox4.BackColor = System.Drawing.Color.Transparent
		Me.UiGroupBox4.Controls.Add(Me.cmdHelpDF)
		Me.UiGroupBox4.Location = New System.Drawing.Point(572, 211)
		Me.UiGroupBox4.Name = "UiGroupBox4"
		Me.UiGroupBox4.Size = New System.Drawing.Size(320, 46)
		Me.UiGroupBox4.TabIndex = 34
		Me.UiGroupBox4.TabStop = False
		Me.UiGroupBox4.Text = "Conservazione sostitutiva"
		'
		'cmdHelpDF
		'
		Me.cmdHelpDF.Image = CType(resources.GetObject("cmdHelpDF.Image"), System.Drawing.Image)
		Me.cmdHelpDF.Location = New System.Drawing.Point(17, 18)
		Me.cmdHelpDF.Name = "cmdHelpDF"
		Me.cmdHelpDF.Size = New System.Drawing.Size(31, 23)
		Me.cmdHelpDF.TabIndex = 38
		'
		'UiGroupBox3
		'
		Me.UiGroupBox3.BackColor = System.Drawing.Color.Transparent
		Me.UiGroupBox3.Controls.Add(Me.chkScaricaAzMT)
		Me.UiGroupBox3.Controls.Add(Me.chkWBDiretto)
		Me.UiGroupBox3.Controls.Add(Me.chkWB2)
		Me.UiGroupBox3.Controls.Add(Me.chkNuoveFattRicevute)
		Me.UiGroupBox3.Controls.Add(Me.txtProgressivoInvio)
		Me.UiGroupBox3.Controls.Add(Me.lblPInvio)
		Me.UiGroupBox3.Location = New System.Drawing.Point(572, 6)
		Me.UiGroupBox3.Name = "UiGroupBox3"
		Me.UiGroupBox3.Size = New System.Drawing.Size(320, 199)
		Me.UiGroupBox3.TabIndex = 33
		Me.UiGroupBox3.TabStop = False
		Me.UiGroupBox3.Text = "Opzioni di invio:"
		'
		'chkScaricaAzMT
		'
		Me.chkScaricaAzMT.Checked = True
		Me.chkScaricaAzMT.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkScaricaAzMT.Location = New System.Drawing.Point(12, 77)
		Me.chkScaricaAzMT.Name = "chkScaricaAzMT"
		Me.chkScaricaAzMT.Size = New System.Drawing.Size(285, 23)
		Me.chkScaricaAzMT.TabIndex = 42
		Me.chkScaricaAzMT.Text = "Scarica metadati delle fatture ricevute"
		'
		'chkWBDiretto
		'
		Me.chkWBDiretto.Checked = True
		Me.chkWBDiretto.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkWBDiretto.Location = New System.Drawing.Point(12, 48)
		Me.chkWBDiretto.Name = "chkWBDiretto"
		Me.chkWBDiretto.Size = New System.Drawing.Size(285, 23)
		Me.chkWBDiretto.TabIndex = 41
		Me.chkWBDiretto.Text = "Utilizza  web service ZallaFen per l'invio"
		'
		'chkWB2
		'
		Me.chkWB2.Checked = True
		Me.chkWB2.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkWB2.Location = New System.Drawing.Point(12, 144)
		Me.chkWB2.Name = "chkWB2"
		Me.chkWB2.Size = New System.Drawing.Size(302, 23)
		Me.chkWB2.TabIndex = 36
		Me.chkWB2.Text = "Utilizza Web Service alternativo (per connessioni lente)"
		Me.chkWB2.Visible = False
		'
		'chkNuoveFattRicevute
		'
		Me.chkNuoveFattRicevute.Checked = True
		Me.chkNuoveFattRicevute.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkNuoveFattRicevute.Location = New System.Drawing.Point(12, 21)
		Me.chkNuoveFattRicevute.Name = "chkNuoveFattRicevute"
		Me.chkNuoveFattRicevute.Size = New System.Drawing.Size(272, 23)
		Me.chkNuoveFattRicevute.TabIndex = 39
		Me.chkNuoveFattRicevute.Text = "Verifica automaticamente nuove fatture ricevute"
		'
		'txtProgressivoInvio
		'
		Me.txtProgressivoInvio.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.txtProgressivoInvio.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.txtProgressivoInvio.Location = New System.Drawing.Point(175, 173)
		Me.txtProgressivoInvio.MaxLength = 25
		Me.txtProgressivoInvio.Name = "txtProgressivoInvio"
		Me.txtProgressivoInvio.Size = New System.Drawing.Size(91, 21)
		Me.txtProgressivoInvio.TabIndex = 28
		Me.txtProgressivoInvio.Text = "0"
		Me.txtProgressivoInvio.Visible = False
		'
		'lblPInvio
		'
		Me.lblPInvio.AutoSize = True
		Me.lblPInvio.BackColor = System.Drawing.Color.Transparent
		Me.lblPInvio.Location = New System.Drawing.Point(9, 177)
		Me.lblPInvio.Name = "lblPInvio"
		Me.lblPInvio.Size = New System.Drawing.Size(167, 13)
		Me.lblPInvio.TabIndex = 27
		Me.lblPInvio.Text = "Ultimo progessivo inviato (1.1.2):"
		Me.lblPInvio.Visible = False
		'
		'UiGroupBox2
		'
		Me.UiGroupBox2.BackColor = System.Drawing.Color.Transparent
		Me.UiGroupBox2.Controls.Add(Me.cmbHelpM)
		Me.UiGroupBox2.Controls.Add(Me.optNumerazione0)
		Me.UiGroupBox2.Controls.Add(Me.optNumerazione2)
		Me.UiGroupBox2.Controls.Add(Me.optNumerazione1)
		Me.UiGroupBox2.Location = New System.Drawing.Point(314, 6)
		Me.UiGroupBox2.Name = "UiGroupBox2"
		Me.UiGroupBox2.Size = New System.Drawing.Size(249, 111)
		Me.UiGroupBox2.TabIndex = 32
		Me.UiGroupBox2.TabStop = False
		Me.UiGroupBox2.Text = "Numerazione documenti:"
		'
		'cmbHelpM
		'
		Me.cmbHelpM.Image = CType(resources.GetObject("cmbHelpM.Image"), System.Drawing.Image)
		Me.cmbHelpM.Location = New System.Drawing.Point(79, 77)
		Me.cmbHelpM.Name = "cmbHelpM"
		Me.cmbHelpM.Size = New System.Drawing.Size(31, 23)
		Me.cmbHelpM.TabIndex = 32
		'
		'optNumerazione0
		'
		Me.optNumerazione0.BackColor = System.Drawing.Color.Transparent
		Me.optNumerazione0.Checked = True
		Me.optNumerazione0.Location = New System.Drawing.Point(6, 19)
		Me.optNumerazione0.Name = "optNumerazione0"
		Me.optNumerazione0.Size = New System.Drawing.Size(246, 23)
		Me.optNumerazione0.TabIndex = 29
		Me.optNumerazione0.TabStop = True
		Me.optNumerazione0.Text = "Numero univoco per anno"
		Me.optNumerazione0.UseVisualStyleBackColor = False
		'
		'optNumerazione2
		'
		Me.optNumerazione2.BackColor = System.Drawing.Color.Transparent
		Me.optNumerazione2.Location = New System.Drawing.Point(6, 77)
		Me.optNumerazione2.Name = "optNumerazione2"
		Me.optNumerazione2.Size = New System.Drawing.Size(246, 23)
		Me.optNumerazione2.TabIndex = 31
		Me.optNumerazione2.Text = "Manuale"
		Me.optNumerazione2.UseVisualStyleBackColor = False
		'
		'optNumerazione1
		'
		Me.optNumerazione1.BackColor = System.Drawing.Color.Transparent
		Me.optNumerazione1.Location = New System.Drawing.Point(6, 48)
		Me.optNumerazione1.Name = "optNumerazione1"
		Me.optNumerazione1.Size = New System.Drawing.Size(246, 23)
		Me.optNumerazione1.TabIndex = 30
		Me.optNumerazione1.Text = "Numero univoco (perpetuo)"
		Me.optNumerazione1.UseVisualStyleBackColor = False
		'
		'txtTelefonoT
		'
		Me.txtTelefonoT.Location = New System.Drawing.Point(9, 120)
		Me.txtTelefonoT.MaxLength = 50
		Me.txtTelefonoT.Name = "txtTelefonoT"
		Me.txtTelefonoT.Size = New System.Drawing.Size(266, 21)
		Me.txtTelefonoT.TabIndex = 24
		'
		'Label43
		'
		Me.Label43.AutoSize = True
		Me.Label43.BackColor = System.Drawing.Color.Transparent
		Me.Label43.Location = New System.Drawing.Point(10, 104)
		Me.Label43.Name = "Label43"
		Me.Label43.Size = New System.Drawing.Size(115, 13)
		Me.Label43.TabIndex = 23
		Me.Label43.Text = "Telefono trasmittente:"
		'
		'txtEmailT
		'
		Me.txtEmailT.Location = New System.Drawing.Point(9, 159)
		Me.txtEmailT.MaxLength = 255
		Me.txtEmailT.Name = "txtEmailT"
		Me.txtEmailT.Size = New System.Drawing.Size(266, 21)
		Me.txtEmailT.TabIndex = 26
		'
		'Label44
		'
		Me.Label44.AutoSize = True
		Me.Label44.BackColor = System.Drawing.Color.Transparent
		Me.Label44.Location = New System.Drawing.Point(10, 143)
		Me.Label44.Name = "Label44"
		Me.Label44.Size = New System.Drawing.Size(97, 13)
		Me.Label44.TabIndex = 25
		Me.Label44.Text = "Email trasmittente:"
		'
		'txtIDCodice
		'
		Me.txtIDCodice.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.txtIDCodice.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.txtIDCodice.Location = New System.Drawing.Point(13, 71)
		Me.txtIDCodice.MaxLength = 25
		Me.txtIDCodice.Name = "txtIDCodice"
		Me.txtIDCodice.Size = New System.Drawing.Size(173, 21)
		Me.txtIDCodice.TabIndex = 22
		'
		'Label38
		'
		Me.Label38.AutoSize = True
		Me.Label38.BackColor = System.Drawing.Color.Transparent
		Me.Label38.Location = New System.Drawing.Point(10, 55)
		Me.Label38.Name = "Label38"
		Me.Label38.Size = New System.Drawing.Size(135, 13)
		Me.Label38.TabIndex = 21
		Me.Label38.Text = "ID Codice (Codice Fiscale):"
		'
		'txtDescNazione
		'
		Me.txtDescNazione.Location = New System.Drawing.Point(62, 22)
		Me.txtDescNazione.MaxLength = 80
		Me.txtDescNazione.Name = "txtDescNazione"
		Me.txtDescNazione.ReadOnly = True
		Me.txtDescNazione.Size = New System.Drawing.Size(124, 21)
		Me.txtDescNazione.TabIndex = 20
		'
		'Label14
		'
		Me.Label14.AutoSize = True
		Me.Label14.BackColor = System.Drawing.Color.Transparent
		Me.Label14.Location = New System.Drawing.Point(10, 6)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(62, 13)
		Me.Label14.TabIndex = 12
		Me.Label14.Text = "Sigla Stato:"
		'
		'UiTabPage2
		'
		Me.UiTabPage2.BackColor = System.Drawing.SystemColors.Control
		Me.UiTabPage2.Controls.Add(Me.Label9)
		Me.UiTabPage2.Controls.Add(Me.txtFrazione)
		Me.UiTabPage2.Controls.Add(Me.txtINDIRIZZO)
		Me.UiTabPage2.Controls.Add(Me.Label10)
		Me.UiTabPage2.Controls.Add(Me.txtFAX)
		Me.UiTabPage2.Controls.Add(Me.txtNUMEROCIVICO)
		Me.UiTabPage2.Controls.Add(Me.Label17)
		Me.UiTabPage2.Controls.Add(Me.Label11)
		Me.UiTabPage2.Controls.Add(Me.txtTELEFONO)
		Me.UiTabPage2.Controls.Add(Me.txtCOMUNE)
		Me.UiTabPage2.Controls.Add(Me.Label16)
		Me.UiTabPage2.Controls.Add(Me.Label12)
		Me.UiTabPage2.Controls.Add(Me.txtEMAIL)
		Me.UiTabPage2.Controls.Add(Me.txtCAP)
		Me.UiTabPage2.Controls.Add(Me.Label15)
		Me.UiTabPage2.Controls.Add(Me.Label13)
		Me.UiTabPage2.Controls.Add(Me.txtPROVINCIA)
		Me.UiTabPage2.Location = New System.Drawing.Point(4, 22)
		Me.UiTabPage2.Name = "UiTabPage2"
		Me.UiTabPage2.Size = New System.Drawing.Size(902, 263)
		Me.UiTabPage2.TabIndex = 2
		Me.UiTabPage2.TabStop = True
		Me.UiTabPage2.Text = "Sede"
		'
		'UiTabPage3
		'
		Me.UiTabPage3.BackColor = System.Drawing.SystemColors.Control
		Me.UiTabPage3.Controls.Add(Me.txtNazioneStabile)
		Me.UiTabPage3.Controls.Add(Me.txtDescNazioneSTABILE)
		Me.UiTabPage3.Controls.Add(Me.Label23)
		Me.UiTabPage3.Controls.Add(Me.txtINDIRIZZOSTABILE)
		Me.UiTabPage3.Controls.Add(Me.Label24)
		Me.UiTabPage3.Controls.Add(Me.txtNUMEROCIVICOSTABILE)
		Me.UiTabPage3.Controls.Add(Me.Label25)
		Me.UiTabPage3.Controls.Add(Me.txtCOMUNESTABILE)
		Me.UiTabPage3.Controls.Add(Me.Label26)
		Me.UiTabPage3.Controls.Add(Me.txtCAPSTABILE)
		Me.UiTabPage3.Controls.Add(Me.Label27)
		Me.UiTabPage3.Controls.Add(Me.txtPROVINCIASTABILE)
		Me.UiTabPage3.Controls.Add(Me.Label28)
		Me.UiTabPage3.Location = New System.Drawing.Point(4, 22)
		Me.UiTabPage3.Name = "UiTabPage3"
		Me.UiTabPage3.Size = New System.Drawing.Size(902, 263)
		Me.UiTabPage3.TabIndex = 3
		Me.UiTabPage3.TabStop = True
		Me.UiTabPage3.Text = "Stabile organizzazione"
		'
		'txtNazioneStabile
		'
		Me.txtNazioneStabile.EditValue = ""
		Me.txtNazioneStabile.Location = New System.Drawing.Point(590, 66)
		Me.txtNazioneStabile.Name = "txtNazioneStabile"
		Me.txtNazioneStabile.Properties.Appearance.BackColor = System.Drawing.SystemColors.Window
		Me.txtNazioneStabile.Properties.Appearance.Options.UseBackColor = True
		Me.txtNazioneStabile.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
		Me.txtNazioneStabile.Size = New System.Drawing.Size(58, 20)
		Me.txtNazioneStabile.TabIndex = 25
		'
		'txtDescNazioneSTABILE
		'
		Me.txtDescNazioneSTABILE.Location = New System.Drawing.Point(654, 66)
		Me.txtDescNazioneSTABILE.MaxLength = 80
		Me.txtDescNazioneSTABILE.Name = "txtDescNazioneSTABILE"
		Me.txtDescNazioneSTABILE.ReadOnly = True
		Me.txtDescNazioneSTABILE.Size = New System.Drawing.Size(124, 21)
		Me.txtDescNazioneSTABILE.TabIndex = 21
		'
		'Label23
		'
		Me.Label23.AutoSize = True
		Me.Label23.BackColor = System.Drawing.Color.Transparent
		Me.Label23.Location = New System.Drawing.Point(3, 11)
		Me.Label23.Name = "Label23"
		Me.Label23.Size = New System.Drawing.Size(51, 13)
		Me.Label23.TabIndex = 0
		Me.Label23.Text = "Indirizzo:"
		'
		'txtINDIRIZZOSTABILE
		'
		Me.txtINDIRIZZOSTABILE.Location = New System.Drawing.Point(6, 27)
		Me.txtINDIRIZZOSTABILE.MaxLength = 60
		Me.txtINDIRIZZOSTABILE.Name = "txtINDIRIZZOSTABILE"
		Me.txtINDIRIZZOSTABILE.Size = New System.Drawing.Size(400, 21)
		Me.txtINDIRIZZOSTABILE.TabIndex = 1
		'
		'Label24
		'
		Me.Label24.AutoSize = True
		Me.Label24.BackColor = System.Drawing.Color.Transparent
		Me.Label24.Location = New System.Drawing.Point(412, 11)
		Me.Label24.Name = "Label24"
		Me.Label24.Size = New System.Drawing.Size(22, 13)
		Me.Label24.TabIndex = 2
		Me.Label24.Text = "N.:"
		'
		'txtNUMEROCIVICOSTABILE
		'
		Me.txtNUMEROCIVICOSTABILE.Location = New System.Drawing.Point(412, 27)
		Me.txtNUMEROCIVICOSTABILE.MaxLength = 8
		Me.txtNUMEROCIVICOSTABILE.Name = "txtNUMEROCIVICOSTABILE"
		Me.txtNUMEROCIVICOSTABILE.Size = New System.Drawing.Size(80, 21)
		Me.txtNUMEROCIVICOSTABILE.TabIndex = 3
		'
		'Label25
		'
		Me.Label25.AutoSize = True
		Me.Label25.BackColor = System.Drawing.Color.Transparent
		Me.Label25.Location = New System.Drawing.Point(58, 50)
		Me.Label25.Name = "Label25"
		Me.Label25.Size = New System.Drawing.Size(46, 13)
		Me.Label25.TabIndex = 6
		Me.Label25.Text = "Comune"
		'
		'txtCOMUNESTABILE
		'
		Me.txtCOMUNESTABILE.Location = New System.Drawing.Point(60, 66)
		Me.txtCOMUNESTABILE.MaxLength = 60
		Me.txtCOMUNESTABILE.Name = "txtCOMUNESTABILE"
		Me.txtCOMUNESTABILE.Size = New System.Drawing.Size(478, 21)
		Me.txtCOMUNESTABILE.TabIndex = 7
		'
		'Label26
		'
		Me.Label26.AutoSize = True
		Me.Label26.BackColor = System.Drawing.Color.Transparent
		Me.Label26.Location = New System.Drawing.Point(3, 50)
		Me.Label26.Name = "Label26"
		Me.Label26.Size = New System.Drawing.Size(31, 13)
		Me.Label26.TabIndex = 4
		Me.Label26.Text = "CAP:"
		'
		'txtCAPSTABILE
		'
		Me.txtCAPSTABILE.Location = New System.Drawing.Point(4, 66)
		Me.txtCAPSTABILE.MaxLength = 5
		Me.txtCAPSTABILE.Name = "txtCAPSTABILE"
		Me.txtCAPSTABILE.Size = New System.Drawing.Size(50, 21)
		Me.txtCAPSTABILE.TabIndex = 5
		'
		'Label27
		'
		Me.Label27.AutoSize = True
		Me.Label27.BackColor = System.Drawing.Color.Transparent
		Me.Label27.Location = New System.Drawing.Point(541, 50)
		Me.Label27.Name = "Label27"
		Me.Label27.Size = New System.Drawing.Size(37, 13)
		Me.Label27.TabIndex = 8
		Me.Label27.Text = "Prov.:"
		'
		'txtPROVINCIASTABILE
		'
		Me.txtPROVINCIASTABILE.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.txtPROVINCIASTABILE.Location = New System.Drawing.Point(544, 66)
		Me.txtPROVINCIASTABILE.MaxLength = 2
		Me.txtPROVINCIASTABILE.Name = "txtPROVINCIASTABILE"
		Me.txtPROVINCIASTABILE.Size = New System.Drawing.Size(40, 21)
		Me.txtPROVINCIASTABILE.TabIndex = 9
		'
		'Label28
		'
		Me.Label28.AutoSize = True
		Me.Label28.BackColor = System.Drawing.Color.Transparent
		Me.Label28.Location = New System.Drawing.Point(587, 50)
		Me.Label28.Name = "Label28"
		Me.Label28.Size = New System.Drawing.Size(62, 13)
		Me.Label28.TabIndex = 10
		Me.Label28.Text = "Sigla Stato:"
		'
		'UiTabPage4
		'
		Me.UiTabPage4.BackColor = System.Drawing.SystemColors.Control
		Me.UiTabPage4.Controls.Add(Me.cmbStatoLiquodazione)
		Me.UiTabPage4.Controls.Add(Me.cmbSocioUnico)
		Me.UiTabPage4.Controls.Add(Me.txtCAPITALESOCIALE)
		Me.UiTabPage4.Controls.Add(Me.Label42)
		Me.UiTabPage4.Controls.Add(Me.Label32)
		Me.UiTabPage4.Controls.Add(Me.Label31)
		Me.UiTabPage4.Controls.Add(Me.txtNUMEROREA)
		Me.UiTabPage4.Controls.Add(Me.Label30)
		Me.UiTabPage4.Controls.Add(Me.txtUFFICIOREA)
		Me.UiTabPage4.Controls.Add(Me.Label29)
		Me.UiTabPage4.Location = New System.Drawing.Point(4, 22)
		Me.UiTabPage4.Name = "UiTabPage4"
		Me.UiTabPage4.Size = New System.Drawing.Size(902, 263)
		Me.UiTabPage4.TabIndex = 4
		Me.UiTabPage4.TabStop = True
		Me.UiTabPage4.Text = "Iscrizione REA"
		'
		'cmbStatoLiquodazione
		'
		Me.cmbStatoLiquodazione.Location = New System.Drawing.Point(6, 120)
		Me.cmbStatoLiquodazione.Name = "cmbStatoLiquodazione"
		Me.cmbStatoLiquodazione.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
		Me.cmbStatoLiquodazione.Properties.NullText = "(None)"
		Me.cmbStatoLiquodazione.Properties.ShowAllResourcesItem = False
		Me.cmbStatoLiquodazione.Properties.ShowNoneResourcesItem = False
		Me.cmbStatoLiquodazione.ShowAllResourcesItem = False
		Me.cmbStatoLiquodazione.ShowNoneResourcesItem = False
		Me.cmbStatoLiquodazione.Size = New System.Drawing.Size(242, 20)
		Me.cmbStatoLiquodazione.TabIndex = 72
		'
		'cmbSocioUnico
		'
		Me.cmbSocioUnico.Location = New System.Drawing.Point(6, 70)
		Me.cmbSocioUnico.Name = "cmbSocioUnico"
		Me.cmbSocioUnico.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
		Me.cmbSocioUnico.Properties.NullText = "(None)"
		Me.cmbSocioUnico.Properties.ShowAllResourcesItem = False
		Me.cmbSocioUnico.Properties.ShowNoneResourcesItem = False
		Me.cmbSocioUnico.ShowAllResourcesItem = False
		Me.cmbSocioUnico.ShowNoneResourcesItem = False
		Me.cmbSocioUnico.Size = New System.Drawing.Size(242, 20)
		Me.cmbSocioUnico.TabIndex = 71
		'
		'txtCAPITALESOCIALE
		'
		Me.txtCAPITALESOCIALE.Location = New System.Drawing.Point(397, 22)
		Me.txtCAPITALESOCIALE.MaxLength = 15
		Me.txtCAPITALESOCIALE.Name = "txtCAPITALESOCIALE"
		Me.txtCAPITALESOCIALE.Size = New System.Drawing.Size(159, 21)
		Me.txtCAPITALESOCIALE.TabIndex = 5
		'
		'Label42
		'
		Me.Label42.AutoSize = True
		Me.Label42.BackColor = System.Drawing.Color.Transparent
		Me.Label42.Location = New System.Drawing.Point(3, 104)
		Me.Label42.Name = "Label42"
		Me.Label42.Size = New System.Drawing.Size(98, 13)
		Me.Label42.TabIndex = 8
		Me.Label42.Text = "Stato Liquidazione:"
		'
		'Label32
		'
		Me.Label32.AutoSize = True
		Me.Label32.BackColor = System.Drawing.Color.Transparent
		Me.Label32.Location = New System.Drawing.Point(3, 54)
		Me.Label32.Name = "Label32"
		Me.Label32.Size = New System.Drawing.Size(65, 13)
		Me.Label32.TabIndex = 6
		Me.Label32.Text = "Socio Unico:"
		'
		'Label31
		'
		Me.Label31.AutoSize = True
		Me.Label31.BackColor = System.Drawing.Color.Transparent
		Me.Label31.Location = New System.Drawing.Point(305, 22)
		Me.Label31.Name = "Label31"
		Me.Label31.Size = New System.Drawing.Size(86, 13)
		Me.Label31.TabIndex = 4
		Me.Label31.Text = "Capitale Sociale:"
		'
		'txtNUMEROREA
		'
		Me.txtNUMEROREA.Location = New System.Drawing.Point(233, 22)
		Me.txtNUMEROREA.MaxLength = 20
		Me.txtNUMEROREA.Name = "txtNUMEROREA"
		Me.txtNUMEROREA.Size = New System.Drawing.Size(66, 21)
		Me.txtNUMEROREA.TabIndex = 3
		'
		'Label30
		'
		Me.Label30.AutoSize = True
		Me.Label30.BackColor = System.Drawing.Color.Transparent
		Me.Label30.Location = New System.Drawing.Point(155, 22)
		Me.Label30.Name = "Label30"
		Me.Label30.Size = New System.Drawing.Size(71, 13)
		Me.Label30.TabIndex = 2
		Me.Label30.Text = "Numero REA:"
		'
		'txtUFFICIOREA
		'
		Me.txtUFFICIOREA.Location = New System.Drawing.Point(119, 22)
		Me.txtUFFICIOREA.MaxLength = 2
		Me.txtUFFICIOREA.Name = "txtUFFICIOREA"
		Me.txtUFFICIOREA.Size = New System.Drawing.Size(30, 21)
		Me.txtUFFICIOREA.TabIndex = 1
		'
		'Label29
		'
		Me.Label29.AutoSize = True
		Me.Label29.BackColor = System.Drawing.Color.Transparent
		Me.Label29.Location = New System.Drawing.Point(3, 22)
		Me.Label29.Name = "Label29"
		Me.Label29.Size = New System.Drawing.Size(111, 13)
		Me.Label29.TabIndex = 0
		Me.Label29.Text = "Sigla provincia ufficio:"
		'
		'UiTabPage5
		'
		Me.UiTabPage5.BackColor = System.Drawing.SystemColors.Control
		Me.UiTabPage5.Controls.Add(Me.txtNazioneRF)
		Me.UiTabPage5.Controls.Add(Me.txtDescNazioneRF)
		Me.UiTabPage5.Controls.Add(Me.GBNomeCognome)
		Me.UiTabPage5.Controls.Add(Me.GBDenominazioneLR)
		Me.UiTabPage5.Controls.Add(Me.chkPFisicaRL)
		Me.UiTabPage5.Controls.Add(Me.Label41)
		Me.UiTabPage5.Controls.Add(Me.Label37)
		Me.UiTabPage5.Controls.Add(Me.txtCODICEFISCALERF)
		Me.UiTabPage5.Controls.Add(Me.txtPARTITAIVARF)
		Me.UiTabPage5.Controls.Add(Me.Label39)
		Me.UiTabPage5.Controls.Add(Me.Label40)
		Me.UiTabPage5.Controls.Add(Me.txtCODEORIRF)
		Me.UiTabPage5.Location = New System.Drawing.Point(4, 22)
		Me.UiTabPage5.Name = "UiTabPage5"
		Me.UiTabPage5.Size = New System.Drawing.Size(902, 263)
		Me.UiTabPage5.TabIndex = 5
		Me.UiTabPage5.TabStop = True
		Me.UiTabPage5.Text = "Dati Rappresentante Fiscale"
		'
		'txtNazioneRF
		'
		Me.txtNazioneRF.EditValue = ""
		Me.txtNazioneRF.Location = New System.Drawing.Point(466, 178)
		Me.txtNazioneRF.Name = "txtNazioneRF"
		Me.txtNazioneRF.Properties.Appearance.BackColor = System.Drawing.SystemColors.Window
		Me.txtNazioneRF.Properties.Appearance.Options.UseBackColor = True
		Me.txtNazioneRF.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
		Me.txtNazioneRF.Size = New System.Drawing.Size(58, 20)
		Me.txtNazioneRF.TabIndex = 26
		'
		'txtDescNazioneRF
		'
		Me.txtDescNazioneRF.Location = New System.Drawing.Point(530, 178)
		Me.txtDescNazioneRF.MaxLength = 80
		Me.txtDescNazioneRF.Name = "txtDescNazioneRF"
		Me.txtDescNazioneRF.ReadOnly = True
		Me.txtDescNazioneRF.Size = New System.Drawing.Size(124, 21)
		Me.txtDescNazioneRF.TabIndex = 22
		'
		'GBNomeCognome
		'
		Me.GBNomeCognome.BackColor = System.Drawing.Color.Transparent
		Me.GBNomeCognome.Controls.Add(Me.txtTITOLORF)
		Me.GBNomeCognome.Controls.Add(Me.Label34)
		Me.GBNomeCognome.Controls.Add(Me.Label36)
		Me.GBNomeCognome.Controls.Add(Me.txtNOMERF)
		Me.GBNomeCognome.Controls.Add(Me.Label35)
		Me.GBNomeCognome.Controls.Add(Me.txtCOGNOMERF)
		Me.GBNomeCognome.Enabled = False
		Me.GBNomeCognome.Location = New System.Drawing.Point(3, 103)
		Me.GBNomeCognome.Name = "GBNomeCognome"
		Me.GBNomeCognome.Size = New System.Drawing.Size(788, 56)
		Me.GBNomeCognome.TabIndex = 2
		Me.GBNomeCognome.TabStop = False
		'
		'txtTITOLORF
		'
		Me.txtTITOLORF.Location = New System.Drawing.Point(6, 30)
		Me.txtTITOLORF.MaxLength = 10
		Me.txtTITOLORF.Name = "txtTITOLORF"
		Me.txtTITOLORF.Size = New System.Drawing.Size(100, 21)
		Me.txtTITOLORF.TabIndex = 1
		'
		'Label34
		'
		Me.Label34.AutoSize = True
		Me.Label34.BackColor = System.Drawing.Color.Transparent
		Me.Label34.Location = New System.Drawing.Point(3, 14)
		Me.Label34.Name = "Label34"
		Me.Label34.Size = New System.Drawing.Size(37, 13)
		Me.Label34.TabIndex = 0
		Me.Label34.Text = "Titolo:"
		'
		'Label36
		'
		Me.Label36.AutoSize = True
		Me.Label36.BackColor = System.Drawing.Color.Transparent
		Me.Label36.Location = New System.Drawing.Point(109, 14)
		Me.Label36.Name = "Label36"
		Me.Label36.Size = New System.Drawing.Size(38, 13)
		Me.Label36.TabIndex = 2
		Me.Label36.Text = "Nome:"
		'
		'txtNOMERF
		'
		Me.txtNOMERF.Location = New System.Drawing.Point(112, 30)
		Me.txtNOMERF.MaxLength = 60
		Me.txtNOMERF.Name = "txtNOMERF"
		Me.txtNOMERF.Size = New System.Drawing.Size(300, 21)
		Me.txtNOMERF.TabIndex = 3
		'
		'Label35
		'
		Me.Label35.AutoSize = True
		Me.Label35.BackColor = System.Drawing.Color.Transparent
		Me.Label35.Location = New System.Drawing.Point(423, 14)
		Me.Label35.Name = "Label35"
		Me.Label35.Size = New System.Drawing.Size(56, 13)
		Me.Label35.TabIndex = 4
		Me.Label35.Text = "Cognome:"
		'
		'txtCOGNOMERF
		'
		Me.txtCOGNOMERF.Location = New System.Drawing.Point(423, 30)
		Me.txtCOGNOMERF.MaxLength = 60
		Me.txtCOGNOMERF.Name = "txtCOGNOMERF"
		Me.txtCOGNOMERF.Size = New System.Drawing.Size(359, 21)
		Me.txtCOGNOMERF.TabIndex = 5
		'
		'GBDenominazioneLR
		'
		Me.GBDenominazioneLR.BackColor = System.Drawing.Color.Transparent
		Me.GBDenominazioneLR.Controls.Add(Me.txtRAGIONESOCIALERF)
		Me.GBDenominazioneLR.Location = New System.Drawing.Point(3, 15)
		Me.GBDenominazioneLR.Name = "GBDenominazioneLR"
		Me.GBDenominazioneLR.Size = New System.Drawing.Size(329, 56)
		Me.GBDenominazioneLR.TabIndex = 0
		Me.GBDenominazioneLR.TabStop = False
		Me.GBDenominazioneLR.Text = "Denominazione/Ragione Sociale:"
		'
		'txtRAGIONESOCIALERF
		'
		Me.txtRAGIONESOCIALERF.Location = New System.Drawing.Point(6, 19)
		Me.txtRAGIONESOCIALERF.MaxLength = 80
		Me.txtRAGIONESOCIALERF.Name = "txtRAGIONESOCIALERF"
		Me.txtRAGIONESOCIALERF.Size = New System.Drawing.Size(299, 21)
		Me.txtRAGIONESOCIALERF.TabIndex = 0
		'
		'chkPFisicaRL
		'
		Me.chkPFisicaRL.BackColor = System.Drawing.Color.Transparent
		Me.chkPFisicaRL.Location = New System.Drawing.Point(9, 77)
		Me.chkPFisicaRL.Name = "chkPFisicaRL"
		Me.chkPFisicaRL.Size = New System.Drawing.Size(104, 23)
		Me.chkPFisicaRL.TabIndex = 1
		Me.chkPFisicaRL.Text = "Persona fisica"
		Me.chkPFisicaRL.UseVisualStyleBackColor = False
		'
		'Label41
		'
		Me.Label41.AutoSize = True
		Me.Label41.BackColor = System.Drawing.Color.Transparent
		Me.Label41.Location = New System.Drawing.Point(457, 162)
		Me.Label41.Name = "Label41"
		Me.Label41.Size = New System.Drawing.Size(62, 13)
		Me.Label41.TabIndex = 9
		Me.Label41.Text = "Sigla Stato:"
		'
		'Label37
		'
		Me.Label37.AutoSize = True
		Me.Label37.BackColor = System.Drawing.Color.Transparent
		Me.Label37.Location = New System.Drawing.Point(177, 162)
		Me.Label37.Name = "Label37"
		Me.Label37.Size = New System.Drawing.Size(63, 13)
		Me.Label37.TabIndex = 5
		Me.Label37.Text = "Partita IVA:"
		'
		'txtCODICEFISCALERF
		'
		Me.txtCODICEFISCALERF.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.txtCODICEFISCALERF.Location = New System.Drawing.Point(9, 178)
		Me.txtCODICEFISCALERF.MaxLength = 16
		Me.txtCODICEFISCALERF.Name = "txtCODICEFISCALERF"
		Me.txtCODICEFISCALERF.Size = New System.Drawing.Size(160, 21)
		Me.txtCODICEFISCALERF.TabIndex = 4
		'
		'txtPARTITAIVARF
		'
		Me.txtPARTITAIVARF.Location = New System.Drawing.Point(175, 178)
		Me.txtPARTITAIVARF.MaxLength = 11
		Me.txtPARTITAIVARF.Name = "txtPARTITAIVARF"
		Me.txtPARTITAIVARF.Size = New System.Drawing.Size(110, 21)
		Me.txtPARTITAIVARF.TabIndex = 6
		'
		'Label39
		'
		Me.Label39.AutoSize = True
		Me.Label39.BackColor = System.Drawing.Color.Transparent
		Me.Label39.Location = New System.Drawing.Point(6, 162)
		Me.Label39.Name = "Label39"
		Me.Label39.Size = New System.Drawing.Size(76, 13)
		Me.Label39.TabIndex = 3
		Me.Label39.Text = "Codice fiscale:"
		'
		'Label40
		'
		Me.Label40.AutoSize = True
		Me.Label40.BackColor = System.Drawing.Color.Transparent
		Me.Label40.Location = New System.Drawing.Point(288, 162)
		Me.Label40.Name = "Label40"
		Me.Label40.Size = New System.Drawing.Size(62, 13)
		Me.Label40.TabIndex = 7
		Me.Label40.Text = "Cod. EORI:"
		'
		'txtCODEORIRF
		'
		Me.txtCODEORIRF.Location = New System.Drawing.Point(291, 178)
		Me.txtCODEORIRF.MaxLength = 17
		Me.txtCODEORIRF.Name = "txtCODEORIRF"
		Me.txtCODEORIRF.Size = New System.Drawing.Size(169, 21)
		Me.txtCODEORIRF.TabIndex = 8
		'
		'Label22
		'
		Me.Label22.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.Label22.AutoSize = True
		Me.Label22.BackColor = System.Drawing.Color.Transparent
		Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label22.Location = New System.Drawing.Point(331, 308)
		Me.Label22.Name = "Label22"
		Me.Label22.Size = New System.Drawing.Size(293, 13)
		Me.Label22.TabIndex = 24
		Me.Label22.Text = "N.B.: i campi con lo sfondo giallo sono obbligatori."
		'
		'txtOBB
		'
		Me.txtOBB.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.txtOBB.Location = New System.Drawing.Point(299, 304)
		Me.txtOBB.MaxLength = 80
		Me.txtOBB.Name = "txtOBB"
		Me.txtOBB.ReadOnly = True
		Me.txtOBB.Size = New System.Drawing.Size(26, 21)
		Me.txtOBB.TabIndex = 23
		'
		'frmAziendaCedente
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.ClientSize = New System.Drawing.Size(905, 348)
		Me.Controls.Add(Me.Label22)
		Me.Controls.Add(Me.txtOBB)
		Me.Controls.Add(Me.UiTab1)
		Me.Controls.Add(Me.cmdCambioAzienda)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
		Me.IconOptions.Icon = CType(resources.GetObject("frmAziendaCedente.IconOptions.Icon"), System.Drawing.Icon)
		Me.IconOptions.Image = CType(resources.GetObject("frmAziendaCedente.IconOptions.Image"), System.Drawing.Image)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmAziendaCedente"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Anagrafica azienda cedente"
		Me.UiTab1.ResumeLayout(False)
		Me.UiTabPage1.ResumeLayout(False)
		Me.UiTabPage1.PerformLayout()
		CType(Me.cmbRegimeFiscale.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		Me.gbPersona.ResumeLayout(False)
		Me.gbPersona.PerformLayout()
		Me.gbRagSoc.ResumeLayout(False)
		Me.gbRagSoc.PerformLayout()
		Me.UiTabPage6.ResumeLayout(False)
		Me.UiTabPage6.PerformLayout()
		CType(Me.txtNAZIONE.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		CType(Me.txtScaricaRicevute.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		Me.UiGroupBox5.ResumeLayout(False)
		Me.UiGroupBox5.PerformLayout()
		CType(Me.cmbStampa.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		Me.UiGroupBox4.ResumeLayout(False)
		Me.UiGroupBox3.ResumeLayout(False)
		Me.UiGroupBox3.PerformLayout()
		Me.UiGroupBox2.ResumeLayout(False)
		Me.UiTabPage2.ResumeLayout(False)
		Me.UiTabPage2.PerformLayout()
		Me.UiTabPage3.ResumeLayout(False)
		Me.UiTabPage3.PerformLayout()
		CType(Me.txtNazioneStabile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		Me.UiTabPage4.ResumeLayout(False)
		Me.UiTabPage4.PerformLayout()
		CType(Me.cmbStatoLiquodazione.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmbSocioUnico.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		Me.UiTabPage5.ResumeLayout(False)
		Me.UiTabPage5.PerformLayout()
		CType(Me.txtNazioneRF.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GBNomeCognome.ResumeLayout(False)
		Me.GBNomeCognome.PerformLayout()
		Me.GBDenominazioneLR.ResumeLayout(False)
		Me.GBDenominazioneLR.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
