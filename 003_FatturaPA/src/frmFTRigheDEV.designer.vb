Partial Class frmFTRigheDEV
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFTRigheDEV))
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions2 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject5 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject6 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject8 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions3 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject9 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject10 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject11 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject12 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.cmdOK = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkRITENUTA = New System.Windows.Forms.CheckBox()
        Me.txtRIFERIMENTOAMMINISTRAZIONE = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtNumeroLinea = New System.Windows.Forms.TextBox()
        Me.txtALIQUOTAIVA = New System.Windows.Forms.TextBox()
        Me.txtUM = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtQta = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.UiGroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtOBB = New System.Windows.Forms.TextBox()
        Me.UiGroupBox2 = New System.Windows.Forms.GroupBox()
        Me.grFornitoreControl = New DevExpress.XtraGrid.GridControl()
        Me.grFornitoreView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnCODICETIPO = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCODICEVALORE = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnElimina = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grFornitoreElimina = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.UiGroupBox3 = New System.Windows.Forms.GroupBox()
        Me.grScontiControl = New DevExpress.XtraGrid.GridControl()
        Me.grScontiView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grScontiCombo0 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtPERCENTUALESCONTO = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtIMPORTOSCONTO = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grSconticmbElimina = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.txtTIPOSCONTO = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.UiGroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GrAltriControl = New DevExpress.XtraGrid.GridControl()
        Me.GrAltriView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnTIPODATO = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumnRIFERIMENTOTESTO = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumnRIFERIMENTONUMERO = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumnRIFERIMENTODATA = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.EliminaColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grAltricmbElimina = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.txtRiferimentoNormativoDR = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSpeseAccessorieDR = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDESCRIZIONE = New DevExpress.XtraEditors.ButtonEdit()
        Me.txtPREZZOUNITARIO = New System.Windows.Forms.TextBox()
        Me.cmbTIPOCESSIONEPRESTAZIONE = New DevExpress.XtraScheduler.UI.ResourcesComboBoxControl()
        Me.cmbNATURA = New DevExpress.XtraScheduler.UI.ResourcesComboBoxControl()
        Me.txtInizioPeriodo = New System.Windows.Forms.TextBox()
        Me.txtFinePeriodo = New System.Windows.Forms.TextBox()
        Me.txtPREZZOTOTALE = New System.Windows.Forms.TextBox()
        Me.UiGroupBox1.SuspendLayout()
        Me.UiGroupBox2.SuspendLayout()
        CType(Me.grFornitoreControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grFornitoreView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grFornitoreElimina, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox3.SuspendLayout()
        CType(Me.grScontiControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grScontiView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grScontiCombo0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPERCENTUALESCONTO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIMPORTOSCONTO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grSconticmbElimina, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTIPOSCONTO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox4.SuspendLayout()
        CType(Me.GrAltriControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrAltriView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grAltricmbElimina, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDESCRIZIONE.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTIPOCESSIONEPRESTAZIONE.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbNATURA.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(12, 409)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(91, 21)
        Me.cmdOK.TabIndex = 32
        Me.cmdOK.Text = "&Ok"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(109, 409)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(91, 21)
        Me.cmdCancel.TabIndex = 33
        Me.cmdCancel.Text = "&Annulla"
        '
        'Label106
        '
        Me.Label106.AutoSize = True
        Me.Label106.BackColor = System.Drawing.Color.Transparent
        Me.Label106.Location = New System.Drawing.Point(9, 9)
        Me.Label106.Name = "Label106"
        Me.Label106.Size = New System.Drawing.Size(50, 13)
        Me.Label106.TabIndex = 0
        Me.Label106.Text = "N. Linea:"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.BackColor = System.Drawing.Color.Transparent
        Me.Label55.Location = New System.Drawing.Point(65, 9)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(135, 13)
        Me.Label55.TabIndex = 2
        Me.Label55.Text = "Tipo cessione/prestazione:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(243, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Descrizione"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(9, 87)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 13)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "Prezzo unit.:"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.BackColor = System.Drawing.Color.Transparent
        Me.Label57.Location = New System.Drawing.Point(88, 87)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(71, 13)
        Me.Label57.TabIndex = 20
        Me.Label57.Text = "Prezzo totale:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(184, 87)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 13)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Aliquota IVA:"
        '
        'chkRITENUTA
        '
        Me.chkRITENUTA.AutoSize = True
        Me.chkRITENUTA.BackColor = System.Drawing.Color.Transparent
        Me.chkRITENUTA.Location = New System.Drawing.Point(273, 103)
        Me.chkRITENUTA.Name = "chkRITENUTA"
        Me.chkRITENUTA.Size = New System.Drawing.Size(116, 17)
        Me.chkRITENUTA.TabIndex = 24
        Me.chkRITENUTA.Text = "Soggetto a ritenuta"
        Me.chkRITENUTA.UseVisualStyleBackColor = False
        '
        'txtRIFERIMENTOAMMINISTRAZIONE
        '
        Me.txtRIFERIMENTOAMMINISTRAZIONE.Location = New System.Drawing.Point(450, 64)
        Me.txtRIFERIMENTOAMMINISTRAZIONE.MaxLength = 20
        Me.txtRIFERIMENTOAMMINISTRAZIONE.Name = "txtRIFERIMENTOAMMINISTRAZIONE"
        Me.txtRIFERIMENTOAMMINISTRAZIONE.Size = New System.Drawing.Size(200, 20)
        Me.txtRIFERIMENTOAMMINISTRAZIONE.TabIndex = 15
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.BackColor = System.Drawing.Color.Transparent
        Me.Label33.Location = New System.Drawing.Point(450, 48)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(140, 13)
        Me.Label33.TabIndex = 14
        Me.Label33.Text = "Riferimento amministrazione:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(387, 87)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(42, 13)
        Me.Label13.TabIndex = 25
        Me.Label13.Text = "Natura:"
        '
        'txtNumeroLinea
        '
        Me.txtNumeroLinea.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtNumeroLinea.Location = New System.Drawing.Point(8, 25)
        Me.txtNumeroLinea.MaxLength = 10
        Me.txtNumeroLinea.Name = "txtNumeroLinea"
        Me.txtNumeroLinea.Size = New System.Drawing.Size(47, 20)
        Me.txtNumeroLinea.TabIndex = 1
        '
        'txtALIQUOTAIVA
        '
        Me.txtALIQUOTAIVA.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtALIQUOTAIVA.Location = New System.Drawing.Point(187, 104)
        Me.txtALIQUOTAIVA.MaxLength = 10
        Me.txtALIQUOTAIVA.Name = "txtALIQUOTAIVA"
        Me.txtALIQUOTAIVA.Size = New System.Drawing.Size(80, 20)
        Me.txtALIQUOTAIVA.TabIndex = 23
        '
        'txtUM
        '
        Me.txtUM.Location = New System.Drawing.Point(83, 64)
        Me.txtUM.MaxLength = 10
        Me.txtUM.Name = "txtUM"
        Me.txtUM.Size = New System.Drawing.Size(79, 20)
        Me.txtUM.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(83, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(79, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Unità di misura:"
        '
        'txtQta
        '
        Me.txtQta.Location = New System.Drawing.Point(8, 64)
        Me.txtQta.MaxLength = 10
        Me.txtQta.Name = "txtQta"
        Me.txtQta.Size = New System.Drawing.Size(59, 20)
        Me.txtQta.TabIndex = 7
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(9, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(50, 13)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Quantità:"
        '
        'Label98
        '
        Me.Label98.AutoSize = True
        Me.Label98.BackColor = System.Drawing.Color.Transparent
        Me.Label98.Location = New System.Drawing.Point(227, 48)
        Me.Label98.Name = "Label98"
        Me.Label98.Size = New System.Drawing.Size(97, 13)
        Me.Label98.TabIndex = 10
        Me.Label98.Text = "Data inizio periodo:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(341, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(91, 13)
        Me.Label11.TabIndex = 12
        Me.Label11.Text = "Data fine periodo:"
        '
        'UiGroupBox1
        '
        Me.UiGroupBox1.BackColor = System.Drawing.Color.White
        Me.UiGroupBox1.Controls.Add(Me.Label22)
        Me.UiGroupBox1.Controls.Add(Me.txtOBB)
        Me.UiGroupBox1.Location = New System.Drawing.Point(577, 397)
        Me.UiGroupBox1.Name = "UiGroupBox1"
        Me.UiGroupBox1.Size = New System.Drawing.Size(362, 41)
        Me.UiGroupBox1.TabIndex = 34
        Me.UiGroupBox1.TabStop = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(42, 16)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(293, 13)
        Me.Label22.TabIndex = 1
        Me.Label22.Text = "N.B.: i campi con lo sfondo giallo sono obbligatori."
        '
        'txtOBB
        '
        Me.txtOBB.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtOBB.Location = New System.Drawing.Point(10, 12)
        Me.txtOBB.MaxLength = 80
        Me.txtOBB.Name = "txtOBB"
        Me.txtOBB.ReadOnly = True
        Me.txtOBB.Size = New System.Drawing.Size(26, 20)
        Me.txtOBB.TabIndex = 0
        '
        'UiGroupBox2
        '
        Me.UiGroupBox2.Controls.Add(Me.grFornitoreControl)
        Me.UiGroupBox2.Location = New System.Drawing.Point(8, 139)
        Me.UiGroupBox2.Name = "UiGroupBox2"
        Me.UiGroupBox2.Size = New System.Drawing.Size(259, 251)
        Me.UiGroupBox2.TabIndex = 29
        Me.UiGroupBox2.TabStop = False
        Me.UiGroupBox2.Text = "Articolo fornitore"
        '
        'grFornitoreControl
        '
        Me.grFornitoreControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grFornitoreControl.Location = New System.Drawing.Point(3, 16)
        Me.grFornitoreControl.MainView = Me.grFornitoreView
        Me.grFornitoreControl.Name = "grFornitoreControl"
        Me.grFornitoreControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.grFornitoreElimina})
        Me.grFornitoreControl.Size = New System.Drawing.Size(253, 232)
        Me.grFornitoreControl.TabIndex = 0
        Me.grFornitoreControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grFornitoreView})
        '
        'grFornitoreView
        '
        Me.grFornitoreView.ActiveFilterEnabled = False
        Me.grFornitoreView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnCODICETIPO, Me.GridColumnCODICEVALORE, Me.ColumnElimina})
        Me.grFornitoreView.GridControl = Me.grFornitoreControl
        Me.grFornitoreView.Name = "grFornitoreView"
        Me.grFornitoreView.NewItemRowText = "Clicca qui per aggiungere una nuova linea"
        Me.grFornitoreView.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.MouseDownFocused
        Me.grFornitoreView.OptionsBehavior.ImmediateUpdateRowPosition = False
        Me.grFornitoreView.OptionsCustomization.AllowFilter = False
        Me.grFornitoreView.OptionsFilter.AllowFilterEditor = False
        Me.grFornitoreView.OptionsNavigation.AutoFocusNewRow = True
        Me.grFornitoreView.OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.Top
        Me.grFornitoreView.OptionsView.ShowGroupPanel = False
        Me.grFornitoreView.OptionsView.ShowIndicator = False
        '
        'GridColumnCODICETIPO
        '
        Me.GridColumnCODICETIPO.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GridColumnCODICETIPO.AppearanceCell.Options.UseBackColor = True
        Me.GridColumnCODICETIPO.Caption = "Tipo codice articolo"
        Me.GridColumnCODICETIPO.FieldName = "CODICETIPO"
        Me.GridColumnCODICETIPO.Name = "GridColumnCODICETIPO"
        Me.GridColumnCODICETIPO.Visible = True
        Me.GridColumnCODICETIPO.VisibleIndex = 0
        Me.GridColumnCODICETIPO.Width = 109
        '
        'GridColumnCODICEVALORE
        '
        Me.GridColumnCODICEVALORE.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GridColumnCODICEVALORE.AppearanceCell.Options.UseBackColor = True
        Me.GridColumnCODICEVALORE.Caption = "Codice articolo"
        Me.GridColumnCODICEVALORE.FieldName = "CODICEVALORE"
        Me.GridColumnCODICEVALORE.Name = "GridColumnCODICEVALORE"
        Me.GridColumnCODICEVALORE.Visible = True
        Me.GridColumnCODICEVALORE.VisibleIndex = 1
        Me.GridColumnCODICEVALORE.Width = 112
        '
        'ColumnElimina
        '
        Me.ColumnElimina.Caption = "   "
        Me.ColumnElimina.ColumnEdit = Me.grFornitoreElimina
        Me.ColumnElimina.Name = "ColumnElimina"
        Me.ColumnElimina.Visible = True
        Me.ColumnElimina.VisibleIndex = 2
        Me.ColumnElimina.Width = 30
        '
        'grFornitoreElimina
        '
        Me.grFornitoreElimina.AutoHeight = False
        EditorButtonImageOptions1.Image = CType(resources.GetObject("EditorButtonImageOptions1.Image"), System.Drawing.Image)
        Me.grFornitoreElimina.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.grFornitoreElimina.Name = "grFornitoreElimina"
        Me.grFornitoreElimina.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'UiGroupBox3
        '
        Me.UiGroupBox3.Controls.Add(Me.grScontiControl)
        Me.UiGroupBox3.Location = New System.Drawing.Point(284, 140)
        Me.UiGroupBox3.Name = "UiGroupBox3"
        Me.UiGroupBox3.Size = New System.Drawing.Size(286, 251)
        Me.UiGroupBox3.TabIndex = 30
        Me.UiGroupBox3.TabStop = False
        Me.UiGroupBox3.Text = "Sconto/maggiorazione su prezzo unitario"
        '
        'grScontiControl
        '
        Me.grScontiControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grScontiControl.Location = New System.Drawing.Point(3, 16)
        Me.grScontiControl.MainView = Me.grScontiView
        Me.grScontiControl.Name = "grScontiControl"
        Me.grScontiControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.grSconticmbElimina, Me.grScontiCombo0, Me.txtTIPOSCONTO, Me.txtPERCENTUALESCONTO, Me.txtIMPORTOSCONTO})
        Me.grScontiControl.Size = New System.Drawing.Size(280, 232)
        Me.grScontiControl.TabIndex = 0
        Me.grScontiControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grScontiView})
        '
        'grScontiView
        '
        Me.grScontiView.ActiveFilterEnabled = False
        Me.grScontiView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn5, Me.GridColumn6, Me.GridColumn9})
        Me.grScontiView.GridControl = Me.grScontiControl
        Me.grScontiView.Name = "grScontiView"
        Me.grScontiView.NewItemRowText = "Clicca qui per aggiungere una nuova linea"
        Me.grScontiView.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.MouseDownFocused
        Me.grScontiView.OptionsBehavior.ImmediateUpdateRowPosition = False
        Me.grScontiView.OptionsNavigation.AutoFocusNewRow = True
        Me.grScontiView.OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.Top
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
        Me.GridColumn1.Width = 117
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
        Me.GridColumn5.Width = 67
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
        Me.GridColumn6.Width = 77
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
        Me.GridColumn9.Width = 20
        '
        'grSconticmbElimina
        '
        Me.grSconticmbElimina.AutoHeight = False
        EditorButtonImageOptions2.Image = CType(resources.GetObject("EditorButtonImageOptions2.Image"), System.Drawing.Image)
        Me.grSconticmbElimina.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, EditorButtonImageOptions2, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject5, SerializableAppearanceObject6, SerializableAppearanceObject7, SerializableAppearanceObject8, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.grSconticmbElimina.Name = "grSconticmbElimina"
        Me.grSconticmbElimina.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'txtTIPOSCONTO
        '
        Me.txtTIPOSCONTO.AutoHeight = False
        Me.txtTIPOSCONTO.Name = "txtTIPOSCONTO"
        '
        'UiGroupBox4
        '
        Me.UiGroupBox4.Controls.Add(Me.GrAltriControl)
        Me.UiGroupBox4.Location = New System.Drawing.Point(587, 140)
        Me.UiGroupBox4.Name = "UiGroupBox4"
        Me.UiGroupBox4.Size = New System.Drawing.Size(352, 251)
        Me.UiGroupBox4.TabIndex = 31
        Me.UiGroupBox4.TabStop = False
        Me.UiGroupBox4.Text = "Altri dati gestionali"
        '
        'GrAltriControl
        '
        Me.GrAltriControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrAltriControl.Location = New System.Drawing.Point(3, 16)
        Me.GrAltriControl.MainView = Me.GrAltriView
        Me.GrAltriControl.Name = "GrAltriControl"
        Me.GrAltriControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.grAltricmbElimina, Me.RepositoryItemTextEdit1, Me.RepositoryItemTextEdit2, Me.RepositoryItemTextEdit3, Me.RepositoryItemTextEdit4})
        Me.GrAltriControl.Size = New System.Drawing.Size(346, 232)
        Me.GrAltriControl.TabIndex = 0
        Me.GrAltriControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GrAltriView})
        '
        'GrAltriView
        '
        Me.GrAltriView.ActiveFilterEnabled = False
        Me.GrAltriView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnTIPODATO, Me.GridColumnRIFERIMENTOTESTO, Me.GridColumnRIFERIMENTONUMERO, Me.GridColumnRIFERIMENTODATA, Me.EliminaColumn})
        Me.GrAltriView.GridControl = Me.GrAltriControl
        Me.GrAltriView.Name = "GrAltriView"
        Me.GrAltriView.NewItemRowText = "Clicca qui per aggiungere una nuova linea"
        Me.GrAltriView.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.Click
        Me.GrAltriView.OptionsBehavior.ImmediateUpdateRowPosition = False
        Me.GrAltriView.OptionsCustomization.AllowFilter = False
        Me.GrAltriView.OptionsFilter.AllowFilterEditor = False
        Me.GrAltriView.OptionsNavigation.AutoFocusNewRow = True
        Me.GrAltriView.OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.Top
        Me.GrAltriView.OptionsView.ShowGroupPanel = False
        Me.GrAltriView.OptionsView.ShowIndicator = False
        '
        'GridColumnTIPODATO
        '
        Me.GridColumnTIPODATO.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GridColumnTIPODATO.AppearanceCell.Options.UseBackColor = True
        Me.GridColumnTIPODATO.Caption = "Tipo dato"
        Me.GridColumnTIPODATO.ColumnEdit = Me.RepositoryItemTextEdit1
        Me.GridColumnTIPODATO.FieldName = "TIPODATO"
        Me.GridColumnTIPODATO.Name = "GridColumnTIPODATO"
        Me.GridColumnTIPODATO.Visible = True
        Me.GridColumnTIPODATO.VisibleIndex = 0
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.MaxLength = 35
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'GridColumnRIFERIMENTOTESTO
        '
        Me.GridColumnRIFERIMENTOTESTO.Caption = "Testo"
        Me.GridColumnRIFERIMENTOTESTO.ColumnEdit = Me.RepositoryItemTextEdit2
        Me.GridColumnRIFERIMENTOTESTO.FieldName = "RIFERIMENTOTESTO"
        Me.GridColumnRIFERIMENTOTESTO.Name = "GridColumnRIFERIMENTOTESTO"
        Me.GridColumnRIFERIMENTOTESTO.Visible = True
        Me.GridColumnRIFERIMENTOTESTO.VisibleIndex = 1
        '
        'RepositoryItemTextEdit2
        '
        Me.RepositoryItemTextEdit2.AutoHeight = False
        Me.RepositoryItemTextEdit2.MaxLength = 255
        Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
        '
        'GridColumnRIFERIMENTONUMERO
        '
        Me.GridColumnRIFERIMENTONUMERO.Caption = "Numero"
        Me.GridColumnRIFERIMENTONUMERO.ColumnEdit = Me.RepositoryItemTextEdit3
        Me.GridColumnRIFERIMENTONUMERO.FieldName = "RIFERIMENTONUMERO"
        Me.GridColumnRIFERIMENTONUMERO.Name = "GridColumnRIFERIMENTONUMERO"
        Me.GridColumnRIFERIMENTONUMERO.Visible = True
        Me.GridColumnRIFERIMENTONUMERO.VisibleIndex = 2
        '
        'RepositoryItemTextEdit3
        '
        Me.RepositoryItemTextEdit3.AutoHeight = False
        Me.RepositoryItemTextEdit3.MaxLength = 10
        Me.RepositoryItemTextEdit3.Name = "RepositoryItemTextEdit3"
        '
        'GridColumnRIFERIMENTODATA
        '
        Me.GridColumnRIFERIMENTODATA.Caption = "Data"
        Me.GridColumnRIFERIMENTODATA.ColumnEdit = Me.RepositoryItemTextEdit4
        Me.GridColumnRIFERIMENTODATA.FieldName = "RIFERIMENTODATA"
        Me.GridColumnRIFERIMENTODATA.Name = "GridColumnRIFERIMENTODATA"
        Me.GridColumnRIFERIMENTODATA.Visible = True
        Me.GridColumnRIFERIMENTODATA.VisibleIndex = 3
        '
        'RepositoryItemTextEdit4
        '
        Me.RepositoryItemTextEdit4.AutoHeight = False
        Me.RepositoryItemTextEdit4.MaxLength = 10
        Me.RepositoryItemTextEdit4.Name = "RepositoryItemTextEdit4"
        '
        'EliminaColumn
        '
        Me.EliminaColumn.AppearanceCell.Options.UseTextOptions = True
        Me.EliminaColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.EliminaColumn.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.EliminaColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.EliminaColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.EliminaColumn.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.EliminaColumn.Caption = "   "
        Me.EliminaColumn.ColumnEdit = Me.grAltricmbElimina
        Me.EliminaColumn.FieldName = "Elimina"
        Me.EliminaColumn.Name = "EliminaColumn"
        Me.EliminaColumn.OptionsColumn.AllowMove = False
        Me.EliminaColumn.Visible = True
        Me.EliminaColumn.VisibleIndex = 4
        Me.EliminaColumn.Width = 23
        '
        'grAltricmbElimina
        '
        Me.grAltricmbElimina.AutoHeight = False
        EditorButtonImageOptions3.Image = CType(resources.GetObject("EditorButtonImageOptions3.Image"), System.Drawing.Image)
        Me.grAltricmbElimina.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, EditorButtonImageOptions3, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject9, SerializableAppearanceObject10, SerializableAppearanceObject11, SerializableAppearanceObject12, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.grAltricmbElimina.Name = "grAltricmbElimina"
        Me.grAltricmbElimina.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'txtRiferimentoNormativoDR
        '
        Me.txtRiferimentoNormativoDR.Location = New System.Drawing.Point(654, 64)
        Me.txtRiferimentoNormativoDR.MaxLength = 100
        Me.txtRiferimentoNormativoDR.Name = "txtRiferimentoNormativoDR"
        Me.txtRiferimentoNormativoDR.Size = New System.Drawing.Size(200, 20)
        Me.txtRiferimentoNormativoDR.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(654, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Riferimento normativo:"
        '
        'txtSpeseAccessorieDR
        '
        Me.txtSpeseAccessorieDR.Location = New System.Drawing.Point(540, 104)
        Me.txtSpeseAccessorieDR.MaxLength = 10
        Me.txtSpeseAccessorieDR.Name = "txtSpeseAccessorieDR"
        Me.txtSpeseAccessorieDR.Size = New System.Drawing.Size(91, 20)
        Me.txtSpeseAccessorieDR.TabIndex = 28
        Me.txtSpeseAccessorieDR.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(537, 87)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 13)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "Spese accessorie:"
        Me.Label3.Visible = False
        '
        'txtDESCRIZIONE
        '
        Me.txtDESCRIZIONE.Location = New System.Drawing.Point(246, 25)
        Me.txtDESCRIZIONE.Name = "txtDESCRIZIONE"
        Me.txtDESCRIZIONE.Properties.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDESCRIZIONE.Properties.Appearance.Options.UseBackColor = True
        Me.txtDESCRIZIONE.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtDESCRIZIONE.Properties.MaxLength = 255
        Me.txtDESCRIZIONE.Size = New System.Drawing.Size(471, 20)
        Me.txtDESCRIZIONE.TabIndex = 5
        '
        'txtPREZZOUNITARIO
        '
        Me.txtPREZZOUNITARIO.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPREZZOUNITARIO.Location = New System.Drawing.Point(8, 104)
        Me.txtPREZZOUNITARIO.MaxLength = 10
        Me.txtPREZZOUNITARIO.Name = "txtPREZZOUNITARIO"
        Me.txtPREZZOUNITARIO.Size = New System.Drawing.Size(66, 20)
        Me.txtPREZZOUNITARIO.TabIndex = 19
        '
        'cmbTIPOCESSIONEPRESTAZIONE
        '
        Me.cmbTIPOCESSIONEPRESTAZIONE.Location = New System.Drawing.Point(68, 25)
        Me.cmbTIPOCESSIONEPRESTAZIONE.Name = "cmbTIPOCESSIONEPRESTAZIONE"
        Me.cmbTIPOCESSIONEPRESTAZIONE.Properties.Appearance.BackColor = System.Drawing.SystemColors.Window
        Me.cmbTIPOCESSIONEPRESTAZIONE.Properties.Appearance.Options.UseBackColor = True
        Me.cmbTIPOCESSIONEPRESTAZIONE.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbTIPOCESSIONEPRESTAZIONE.Properties.NullText = "(None)"
        Me.cmbTIPOCESSIONEPRESTAZIONE.Properties.ShowAllResourcesItem = False
        Me.cmbTIPOCESSIONEPRESTAZIONE.Properties.ShowNoneResourcesItem = False
        Me.cmbTIPOCESSIONEPRESTAZIONE.ShowAllResourcesItem = False
        Me.cmbTIPOCESSIONEPRESTAZIONE.ShowNoneResourcesItem = False
        Me.cmbTIPOCESSIONEPRESTAZIONE.Size = New System.Drawing.Size(172, 20)
        Me.cmbTIPOCESSIONEPRESTAZIONE.TabIndex = 3
        '
        'cmbNATURA
        '
        Me.cmbNATURA.Location = New System.Drawing.Point(390, 104)
        Me.cmbNATURA.Name = "cmbNATURA"
        Me.cmbNATURA.Properties.Appearance.BackColor = System.Drawing.SystemColors.Window
        Me.cmbNATURA.Properties.Appearance.Options.UseBackColor = True
        Me.cmbNATURA.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbNATURA.Properties.NullText = "(None)"
        Me.cmbNATURA.Properties.ShowAllResourcesItem = False
        Me.cmbNATURA.Properties.ShowNoneResourcesItem = False
        Me.cmbNATURA.ShowAllResourcesItem = False
        Me.cmbNATURA.ShowNoneResourcesItem = False
        Me.cmbNATURA.Size = New System.Drawing.Size(144, 20)
        Me.cmbNATURA.TabIndex = 26
        '
        'txtInizioPeriodo
        '
        Me.txtInizioPeriodo.Location = New System.Drawing.Point(230, 64)
        Me.txtInizioPeriodo.MaxLength = 10
        Me.txtInizioPeriodo.Name = "txtInizioPeriodo"
        Me.txtInizioPeriodo.Size = New System.Drawing.Size(91, 20)
        Me.txtInizioPeriodo.TabIndex = 11
        '
        'txtFinePeriodo
        '
        Me.txtFinePeriodo.Location = New System.Drawing.Point(344, 64)
        Me.txtFinePeriodo.MaxLength = 10
        Me.txtFinePeriodo.Name = "txtFinePeriodo"
        Me.txtFinePeriodo.Size = New System.Drawing.Size(91, 20)
        Me.txtFinePeriodo.TabIndex = 13
        '
        'txtPREZZOTOTALE
        '
        Me.txtPREZZOTOTALE.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPREZZOTOTALE.Enabled = False
        Me.txtPREZZOTOTALE.Location = New System.Drawing.Point(83, 104)
        Me.txtPREZZOTOTALE.MaxLength = 10
        Me.txtPREZZOTOTALE.Name = "txtPREZZOTOTALE"
        Me.txtPREZZOTOTALE.Size = New System.Drawing.Size(93, 20)
        Me.txtPREZZOTOTALE.TabIndex = 21
        '
        'frmFTRigheDEV
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(946, 442)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtPREZZOTOTALE)
        Me.Controls.Add(Me.txtFinePeriodo)
        Me.Controls.Add(Me.txtInizioPeriodo)
        Me.Controls.Add(Me.cmbNATURA)
        Me.Controls.Add(Me.cmbTIPOCESSIONEPRESTAZIONE)
        Me.Controls.Add(Me.txtPREZZOUNITARIO)
        Me.Controls.Add(Me.txtDESCRIZIONE)
        Me.Controls.Add(Me.txtSpeseAccessorieDR)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtRiferimentoNormativoDR)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.UiGroupBox4)
        Me.Controls.Add(Me.UiGroupBox3)
        Me.Controls.Add(Me.UiGroupBox2)
        Me.Controls.Add(Me.UiGroupBox1)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label98)
        Me.Controls.Add(Me.txtQta)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtUM)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtALIQUOTAIVA)
        Me.Controls.Add(Me.txtNumeroLinea)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtRIFERIMENTOAMMINISTRAZIONE)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.chkRITENUTA)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label57)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label55)
        Me.Controls.Add(Me.Label106)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmFTRigheDEV"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Righe"
        Me.UiGroupBox1.ResumeLayout(False)
        Me.UiGroupBox1.PerformLayout()
        Me.UiGroupBox2.ResumeLayout(False)
        CType(Me.grFornitoreControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grFornitoreView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grFornitoreElimina, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox3.ResumeLayout(False)
        CType(Me.grScontiControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grScontiView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grScontiCombo0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPERCENTUALESCONTO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIMPORTOSCONTO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grSconticmbElimina, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTIPOSCONTO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox4.ResumeLayout(False)
        CType(Me.GrAltriControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrAltriView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grAltricmbElimina, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDESCRIZIONE.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTIPOCESSIONEPRESTAZIONE.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbNATURA.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
