Partial Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFatturadev))
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.GrRitenuteCombo0 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.txtRitAliquota = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.txtRitImporto = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GrRitenuteCombo1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.grRitenuteElimina = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.tabFattura = New System.Windows.Forms.TabControl()
        Me.UiTabPage1 = New System.Windows.Forms.TabPage()
        Me.UiTabCess = New System.Windows.Forms.TabControl()
        Me.UiTabPage6 = New System.Windows.Forms.TabPage()
        Me.cmbSP = New DevExpress.XtraScheduler.UI.ResourcesComboBoxControl()
        Me.cmbTipoSogg = New DevExpress.XtraScheduler.UI.ResourcesComboBoxControl()
        Me.cmbTIPODOC2 = New DevExpress.XtraScheduler.UI.ResourcesComboBoxControl()
        Me.cmdIPA = New DevExpress.XtraEditors.SimpleButton()
        Me.txtCODICEFISCALE = New DevExpress.XtraEditors.ButtonEdit()
        Me.txtCodiceUffAmm = New DevExpress.XtraEditors.ButtonEdit()
        Me.txtRAGIONESOCIALE = New DevExpress.XtraEditors.ButtonEdit()
        Me.txtNAZIONE = New DevExpress.XtraEditors.ButtonEdit()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.txtCognome = New System.Windows.Forms.TextBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.txtNome = New System.Windows.Forms.TextBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.cmdQRCode = New DevExpress.XtraEditors.SimpleButton()
        Me.TXTPec = New System.Windows.Forms.TextBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.txtRIFERIMENTOAMMINISTRAZIONE = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.txtDescNazione = New System.Windows.Forms.TextBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtINDIRIZZO = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtNUMEROCIVICO = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtCOMUNE = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtCAP = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtPROVINCIA = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtCODEORI = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPARTITAIVA = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.UiTabStabileCess = New System.Windows.Forms.TabPage()
        Me.txtNAZIONESTABILE = New DevExpress.XtraEditors.ButtonEdit()
        Me.txtDescNazioneSTABILE = New System.Windows.Forms.TextBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.txtINDIRIZZOSTABILE = New System.Windows.Forms.TextBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.txtNUMEROCIVICOSTABILE = New System.Windows.Forms.TextBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.txtCOMUNESTABILE = New System.Windows.Forms.TextBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.txtCAPSTABILE = New System.Windows.Forms.TextBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.txtPROVINCIASTABILE = New System.Windows.Forms.TextBox()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.uiRFCess = New System.Windows.Forms.TabPage()
        Me.txtNAZIONERF = New DevExpress.XtraEditors.ButtonEdit()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.txtCOGNOMERF = New System.Windows.Forms.TextBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.txtRAGIONESOCIALERF = New System.Windows.Forms.TextBox()
        Me.txtNOMERF = New System.Windows.Forms.TextBox()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.txtDescNazioneRF = New System.Windows.Forms.TextBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.txtPARTITAIVARF = New System.Windows.Forms.TextBox()
        Me.UiTabPageTISE = New System.Windows.Forms.TabPage()
        Me.txtNAZIONESE = New DevExpress.XtraEditors.ButtonEdit()
        Me.txtDescNazioneSE = New System.Windows.Forms.TextBox()
        Me.GBNomeCognome = New System.Windows.Forms.GroupBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txtTITOLOSE = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.txtNOMESE = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txtCOGNOMESE = New System.Windows.Forms.TextBox()
        Me.GBDenominazioneLR = New System.Windows.Forms.GroupBox()
        Me.txtRAGIONESOCIALESE = New System.Windows.Forms.TextBox()
        Me.chkPFisicaRL = New System.Windows.Forms.CheckBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.txtCODICEFISCALESE = New System.Windows.Forms.TextBox()
        Me.txtPARTITAIVASE = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txtCODEORISE = New System.Windows.Forms.TextBox()
        Me.UiTabPage2 = New System.Windows.Forms.TabPage()
        Me.cmbDivisa = New DevExpress.XtraScheduler.UI.ResourcesComboBoxControl()
        Me.cmbTipoDoc = New DevExpress.XtraScheduler.UI.ResourcesComboBoxControl()
        Me.txtIMPORTOTOTALEDOCUMENTO = New DevExpress.XtraEditors.ButtonEdit()
        Me.chkBollo = New System.Windows.Forms.CheckBox()
        Me.chkForzaturatotdoc = New System.Windows.Forms.CheckBox()
        Me.txtIMPORTOBOLLO = New System.Windows.Forms.TextBox()
        Me.cmbDataFattura = New System.Windows.Forms.DateTimePicker()
        Me.txtARROTONDAMENTO = New System.Windows.Forms.TextBox()
        Me.UiTabDG = New System.Windows.Forms.TabControl()
        Me.UiTabDatiCassaP = New System.Windows.Forms.TabPage()
        Me.grCassapControl = New DevExpress.XtraGrid.GridControl()
        Me.grCassapView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ColumnTIPOCASSA = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grCassapCombo0 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.ColumnALIQUOTAgrcassap = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtAliquota = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ColumnIMPORTOCASSAGrCassap = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtIMPORTOCASSA = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ColumnIMPONIBILECASSA = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtIMPONIBILECASSA = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ColumnALIQUOTAIVAGrcp = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtALIQUOTAIVA = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.COlumnRITENUTAgrp = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.chkRITENUTAgrp = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.ColumnNATURAgrp = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grCassapCombo1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.ColumnRiffAmmgrp = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnEliminaGRP = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cmdEliminagrCassap = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.ToolTipControllerNuovo = New DevExpress.Utils.ToolTipController(Me.components)
        Me.UiTabPageScmagg = New System.Windows.Forms.TabPage()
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
        Me.UiTabPageAltriDati = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtNUMEROBOLLO = New System.Windows.Forms.TextBox()
        Me.txtRIFERIMENTONORMATIVO = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtVEICOLOTOTALEPERCORSO = New System.Windows.Forms.TextBox()
        Me.txtSal6 = New System.Windows.Forms.TextBox()
        Me.txtSal5 = New System.Windows.Forms.TextBox()
        Me.txtSal4 = New System.Windows.Forms.TextBox()
        Me.txtSal3 = New System.Windows.Forms.TextBox()
        Me.txtSal2 = New System.Windows.Forms.TextBox()
        Me.txtSal1 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtVEICOLODATA = New DevExpress.XtraEditors.TextEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.UiTabPageRett = New System.Windows.Forms.TabPage()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.txtElRett = New System.Windows.Forms.TextBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.txtDataFattRett = New System.Windows.Forms.TextBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.txtNfattRett = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.gbRitentua = New System.Windows.Forms.GroupBox()
        Me.grRitenuteControl = New DevExpress.XtraGrid.GridControl()
        Me.grRitenuteView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ColumnTiporitenuta = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnAliquota = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnImporto = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnCausalepagamento = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnElimina = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cmbCAUSALEPAGAMENTO = New DevExpress.XtraScheduler.UI.ResourcesComboBoxControl()
        Me.cmbTipoRitenuta = New DevExpress.XtraScheduler.UI.ResourcesComboBoxControl()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.txtIMPORTORITENUTA = New System.Windows.Forms.TextBox()
        Me.txtALIQUOTARITENUTA = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.chkART73 = New System.Windows.Forms.CheckBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.txtDescCAUSALE = New System.Windows.Forms.TextBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtNUMERO = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.UiTabPage8 = New System.Windows.Forms.TabPage()
        Me.UiTab1 = New System.Windows.Forms.TabControl()
        Me.UiTabPage14 = New System.Windows.Forms.TabPage()
        Me.LCOrdini = New FatturaPA.ListeCorpoDEV()
        Me.UiTabPage15 = New System.Windows.Forms.TabPage()
        Me.LCContratto = New FatturaPA.ListeCorpoDEV()
        Me.UiTabPage16 = New System.Windows.Forms.TabPage()
        Me.LCConvenzione = New FatturaPA.ListeCorpoDEV()
        Me.UiTabPage17 = New System.Windows.Forms.TabPage()
        Me.LCRicezione = New FatturaPA.ListeCorpoDEV()
        Me.UiTabPage18 = New System.Windows.Forms.TabPage()
        Me.LCFattureCollegate = New FatturaPA.ListeCorpoDEV()
        Me.UiTabPage20 = New System.Windows.Forms.TabPage()
        Me.grDDTControl = New DevExpress.XtraGrid.GridControl()
        Me.grDDTView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtNrDDT = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtDataDDT = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grDDTcmdElimina = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.cmdEliminaLinea = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdInserisciLinea = New DevExpress.XtraEditors.SimpleButton()
        Me.UiTabPage3 = New System.Windows.Forms.TabPage()
        Me.txtDATAFATTURAPRINCIPALE = New System.Windows.Forms.TextBox()
        Me.Label100 = New System.Windows.Forms.Label()
        Me.Label101 = New System.Windows.Forms.Label()
        Me.txtNUMEROFATTURAPRINCIPALE = New System.Windows.Forms.TextBox()
        Me.UiTabPage4 = New System.Windows.Forms.TabPage()
        Me.cmbTipoResa = New DevExpress.XtraScheduler.UI.ResourcesComboBoxControl()
        Me.txtStatoVettore = New DevExpress.XtraEditors.ButtonEdit()
        Me.txtNazioneVettore = New System.Windows.Forms.TextBox()
        Me.txtOraRitiro = New DevExpress.XtraEditors.TextEdit()
        Me.txtOraConsegna = New DevExpress.XtraEditors.TextEdit()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.UiGroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtStatoResa = New DevExpress.XtraEditors.ButtonEdit()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txtIndirizzoResa = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.txtNumeroResa = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txtComuneResa = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.txtCAPResa = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.txtProvResa = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txtPesoNetto = New System.Windows.Forms.TextBox()
        Me.txtPesoLordo = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txtDescrizione = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtNUMEROCOLLI = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtNumeroLicenzaGuida = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.gbPersona = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtCOGNOMEVettore = New System.Windows.Forms.TextBox()
        Me.txtNOMEVettore = New System.Windows.Forms.TextBox()
        Me.txtTITOLOVettore = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.gbRagSoc = New System.Windows.Forms.GroupBox()
        Me.txtRagioneSocialeVettore = New System.Windows.Forms.TextBox()
        Me.chkResa = New System.Windows.Forms.CheckBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtCodiceFiscaleVettore = New System.Windows.Forms.TextBox()
        Me.txtpartitaIVAVettore = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtEoriVettore = New System.Windows.Forms.TextBox()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.txtDATACONSEGNA = New DevExpress.XtraEditors.TextEdit()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.txtDATAINIZIOTRASPORTO = New DevExpress.XtraEditors.TextEdit()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.txtDATARITIRO = New DevExpress.XtraEditors.TextEdit()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.txtUMP = New System.Windows.Forms.TextBox()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.txtCausaleTrasporto = New System.Windows.Forms.TextBox()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.txtMezzoTrasporto = New System.Windows.Forms.TextBox()
        Me.UiTabPage11 = New System.Windows.Forms.TabPage()
        Me.UiTabBS = New System.Windows.Forms.TabControl()
        Me.UiTabPageCorpo = New System.Windows.Forms.TabPage()
        Me.grLineeControl = New DevExpress.XtraGrid.GridControl()
        Me.grLineeView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.cmdEliminaL = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdInserisciL = New DevExpress.XtraEditors.SimpleButton()
        Me.UiTabPageDatiRiepilogo = New System.Windows.Forms.TabPage()
        Me.grRiepilogobsControl = New DevExpress.XtraGrid.GridControl()
        Me.grRiepilogobsView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ColumnIva = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtIVARiepilogo = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ColumnNaturaRiep = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grbRiepilogobsCombo0 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.ColumnSpeseAcc = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtSpeseAccgRiepilogo = New DevExpress.XtraEditors.Repository.RepositoryItemTimeEdit()
        Me.ColArrotondamento = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtArrotondamentogRiepilogo = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ColImponibileimporto = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtImponImportogRiepilogo = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ColImposta = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtImpostagRiepilogo = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ColEsigibilita = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtEsigibilita = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ColNormaRif = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtNormaRifgRiepilogo = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ColDescrizione = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtDescrizionegRiepilogo = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ColCODICENATURA = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtCodNaturagRiepilogo = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.cmdEliminaDR = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdInserisciDR = New DevExpress.XtraEditors.SimpleButton()
        Me.UiTabPage19 = New System.Windows.Forms.TabPage()
        Me.GridPagamentoControl = New DevExpress.XtraGrid.GridControl()
        Me.gridPagamentoView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grPagamentoCombo0 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtBeneficiarioPagamento = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grPagamentoCombo1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtDataRifPag = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn12 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtGiorniPagamento = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn13 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtScadenzaPagS = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn14 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtImportoPag = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn15 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtUffPostalePag = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn16 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtCognomeq = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn17 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtNomeQPag = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn18 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtCFQPag = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn19 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtTITOLOQpag = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn20 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtIstitutoPag = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn21 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtIBANPag = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn22 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtABIpag = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn23 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TXTCABPag = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn24 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtBIC = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn25 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtScontoPag = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn26 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtDataLimitePag = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn27 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtPenalePag = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn28 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtDatapenale = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn29 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtCodicePag = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.EliminaColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grPagamentocmbElimina = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.UiTabPage21 = New System.Windows.Forms.TabPage()
        Me.AllegatiDoc = New FatturaPA.AllegatiDoc()
        Me.BarMenu = New DevExpress.XtraBars.BarManager(Me.components)
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.BarButtonAltriDG = New DevExpress.XtraBars.BarButtonItem()
        Me.chkForzatura = New System.Windows.Forms.CheckBox()
        Me.smallImageListStandard = New System.Windows.Forms.ImageList(Me.components)
        Me.pgbTempo = New System.Windows.Forms.ProgressBar()
        Me.UiGroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.txtOBB = New System.Windows.Forms.TextBox()
        Me.cmdSalva = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdControlla = New DevExpress.XtraEditors.SimpleButton()
        Me.MDESTRO = New DevExpress.XtraBars.PopupMenu(Me.components)
        CType(Me.GrRitenuteCombo0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRitAliquota, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRitImporto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrRitenuteCombo1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grRitenuteElimina, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabFattura.SuspendLayout()
        Me.UiTabPage1.SuspendLayout()
        Me.UiTabCess.SuspendLayout()
        Me.UiTabPage6.SuspendLayout()
        CType(Me.cmbSP.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTipoSogg.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTIPODOC2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCODICEFISCALE.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCodiceUffAmm.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRAGIONESOCIALE.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNAZIONE.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiTabStabileCess.SuspendLayout()
        CType(Me.txtNAZIONESTABILE.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uiRFCess.SuspendLayout()
        CType(Me.txtNAZIONERF.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiTabPageTISE.SuspendLayout()
        CType(Me.txtNAZIONESE.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GBNomeCognome.SuspendLayout()
        Me.GBDenominazioneLR.SuspendLayout()
        Me.UiTabPage2.SuspendLayout()
        CType(Me.cmbDivisa.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTipoDoc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIMPORTOTOTALEDOCUMENTO.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiTabDG.SuspendLayout()
        Me.UiTabDatiCassaP.SuspendLayout()
        CType(Me.grCassapControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grCassapView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grCassapCombo0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAliquota, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIMPORTOCASSA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIMPONIBILECASSA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtALIQUOTAIVA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRITENUTAgrp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grCassapCombo1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdEliminagrCassap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiTabPageScmagg.SuspendLayout()
        CType(Me.grScontiControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grScontiView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grScontiCombo0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPERCENTUALESCONTO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIMPORTOSCONTO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grSconticmbElimina, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTIPOSCONTO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiTabPageAltriDati.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.txtVEICOLODATA.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiTabPageRett.SuspendLayout()
        Me.gbRitentua.SuspendLayout()
        CType(Me.grRitenuteControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grRitenuteView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbCAUSALEPAGAMENTO.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTipoRitenuta.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiTabPage8.SuspendLayout()
        Me.UiTab1.SuspendLayout()
        Me.UiTabPage14.SuspendLayout()
        Me.UiTabPage15.SuspendLayout()
        Me.UiTabPage16.SuspendLayout()
        Me.UiTabPage17.SuspendLayout()
        Me.UiTabPage18.SuspendLayout()
        Me.UiTabPage20.SuspendLayout()
        CType(Me.grDDTControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grDDTView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNrDDT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDataDDT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grDDTcmdElimina, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiTabPage3.SuspendLayout()
        Me.UiTabPage4.SuspendLayout()
        CType(Me.cmbTipoResa.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStatoVettore.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOraRitiro.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOraConsegna.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox2.SuspendLayout()
        CType(Me.txtStatoResa.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPersona.SuspendLayout()
        Me.gbRagSoc.SuspendLayout()
        CType(Me.txtDATACONSEGNA.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDATAINIZIOTRASPORTO.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDATARITIRO.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiTabPage11.SuspendLayout()
        Me.UiTabBS.SuspendLayout()
        Me.UiTabPageCorpo.SuspendLayout()
        CType(Me.grLineeControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grLineeView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiTabPageDatiRiepilogo.SuspendLayout()
        CType(Me.grRiepilogobsControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grRiepilogobsView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIVARiepilogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grbRiepilogobsCombo0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSpeseAccgRiepilogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtArrotondamentogRiepilogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtImponImportogRiepilogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtImpostagRiepilogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtEsigibilita, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNormaRifgRiepilogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDescrizionegRiepilogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCodNaturagRiepilogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiTabPage19.SuspendLayout()
        CType(Me.GridPagamentoControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridPagamentoView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grPagamentoCombo0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBeneficiarioPagamento, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grPagamentoCombo1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDataRifPag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtGiorniPagamento, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtScadenzaPagS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtImportoPag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtUffPostalePag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCognomeq, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNomeQPag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCFQPag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTITOLOQpag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIstitutoPag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIBANPag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtABIpag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TXTCABPag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBIC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtScontoPag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDataLimitePag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPenalePag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDatapenale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCodicePag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grPagamentocmbElimina, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiTabPage21.SuspendLayout()
        CType(Me.BarMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox3.SuspendLayout()
        CType(Me.MDESTRO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GrRitenuteCombo0
        '
        Me.GrRitenuteCombo0.AutoHeight = False
        Me.GrRitenuteCombo0.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.GrRitenuteCombo0.Name = "GrRitenuteCombo0"
        Me.GrRitenuteCombo0.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'txtRitAliquota
        '
        Me.txtRitAliquota.AutoHeight = False
        Me.txtRitAliquota.Name = "txtRitAliquota"
        '
        'txtRitImporto
        '
        Me.txtRitImporto.AutoHeight = False
        Me.txtRitImporto.Name = "txtRitImporto"
        '
        'GrRitenuteCombo1
        '
        Me.GrRitenuteCombo1.AutoHeight = False
        Me.GrRitenuteCombo1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.GrRitenuteCombo1.Name = "GrRitenuteCombo1"
        Me.GrRitenuteCombo1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'grRitenuteElimina
        '
        Me.grRitenuteElimina.AutoHeight = False
        EditorButtonImageOptions1.Image = CType(resources.GetObject("EditorButtonImageOptions1.Image"), System.Drawing.Image)
        Me.grRitenuteElimina.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.grRitenuteElimina.Name = "grRitenuteElimina"
        Me.grRitenuteElimina.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'tabFattura
        '
        Me.tabFattura.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabFattura.Controls.Add(Me.UiTabPage1)
        Me.tabFattura.Controls.Add(Me.UiTabPage2)
        Me.tabFattura.Controls.Add(Me.UiTabPage8)
        Me.tabFattura.Controls.Add(Me.UiTabPage4)
        Me.tabFattura.Controls.Add(Me.UiTabPage11)
        Me.tabFattura.Controls.Add(Me.UiTabPage19)
        Me.tabFattura.Controls.Add(Me.UiTabPage21)
        Me.tabFattura.Location = New System.Drawing.Point(0, 0)
        Me.tabFattura.Name = "tabFattura"
        Me.tabFattura.SelectedIndex = 0
        Me.tabFattura.Size = New System.Drawing.Size(887, 527)
        Me.tabFattura.TabIndex = 0
        '
        'UiTabPage1
        '
        Me.UiTabPage1.Controls.Add(Me.UiTabCess)
        Me.UiTabPage1.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPage1.Name = "UiTabPage1"
        Me.UiTabPage1.Size = New System.Drawing.Size(879, 501)
        Me.UiTabPage1.TabIndex = 0
        Me.UiTabPage1.TabStop = True
        Me.UiTabPage1.Text = "Cessionario"
        '
        'UiTabCess
        '
        Me.UiTabCess.Controls.Add(Me.UiTabPage6)
        Me.UiTabCess.Controls.Add(Me.UiTabStabileCess)
        Me.UiTabCess.Controls.Add(Me.uiRFCess)
        Me.UiTabCess.Controls.Add(Me.UiTabPageTISE)
        Me.UiTabCess.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UiTabCess.Location = New System.Drawing.Point(0, 0)
        Me.UiTabCess.Name = "UiTabCess"
        Me.UiTabCess.SelectedIndex = 0
        Me.UiTabCess.Size = New System.Drawing.Size(879, 501)
        Me.UiTabCess.TabIndex = 0
        '
        'UiTabPage6
        '
        Me.UiTabPage6.Controls.Add(Me.cmbSP)
        Me.UiTabPage6.Controls.Add(Me.cmbTipoSogg)
        Me.UiTabPage6.Controls.Add(Me.cmbTIPODOC2)
        Me.UiTabPage6.Controls.Add(Me.cmdIPA)
        Me.UiTabPage6.Controls.Add(Me.txtCODICEFISCALE)
        Me.UiTabPage6.Controls.Add(Me.txtCodiceUffAmm)
        Me.UiTabPage6.Controls.Add(Me.txtRAGIONESOCIALE)
        Me.UiTabPage6.Controls.Add(Me.txtNAZIONE)
        Me.UiTabPage6.Controls.Add(Me.Label77)
        Me.UiTabPage6.Controls.Add(Me.txtCognome)
        Me.UiTabPage6.Controls.Add(Me.Label76)
        Me.UiTabPage6.Controls.Add(Me.txtNome)
        Me.UiTabPage6.Controls.Add(Me.Label75)
        Me.UiTabPage6.Controls.Add(Me.cmdQRCode)
        Me.UiTabPage6.Controls.Add(Me.TXTPec)
        Me.UiTabPage6.Controls.Add(Me.Label59)
        Me.UiTabPage6.Controls.Add(Me.txtRIFERIMENTOAMMINISTRAZIONE)
        Me.UiTabPage6.Controls.Add(Me.Label16)
        Me.UiTabPage6.Controls.Add(Me.Label58)
        Me.UiTabPage6.Controls.Add(Me.txtDescNazione)
        Me.UiTabPage6.Controls.Add(Me.Label54)
        Me.UiTabPage6.Controls.Add(Me.Label42)
        Me.UiTabPage6.Controls.Add(Me.Label9)
        Me.UiTabPage6.Controls.Add(Me.txtINDIRIZZO)
        Me.UiTabPage6.Controls.Add(Me.Label10)
        Me.UiTabPage6.Controls.Add(Me.txtNUMEROCIVICO)
        Me.UiTabPage6.Controls.Add(Me.Label11)
        Me.UiTabPage6.Controls.Add(Me.txtCOMUNE)
        Me.UiTabPage6.Controls.Add(Me.Label12)
        Me.UiTabPage6.Controls.Add(Me.txtCAP)
        Me.UiTabPage6.Controls.Add(Me.Label13)
        Me.UiTabPage6.Controls.Add(Me.txtPROVINCIA)
        Me.UiTabPage6.Controls.Add(Me.Label14)
        Me.UiTabPage6.Controls.Add(Me.txtCODEORI)
        Me.UiTabPage6.Controls.Add(Me.Label7)
        Me.UiTabPage6.Controls.Add(Me.Label5)
        Me.UiTabPage6.Controls.Add(Me.Label1)
        Me.UiTabPage6.Controls.Add(Me.txtPARTITAIVA)
        Me.UiTabPage6.Controls.Add(Me.Label6)
        Me.UiTabPage6.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPage6.Name = "UiTabPage6"
        Me.UiTabPage6.Size = New System.Drawing.Size(871, 475)
        Me.UiTabPage6.TabIndex = 0
        Me.UiTabPage6.TabStop = True
        Me.UiTabPage6.Text = "Cessionario"
        '
        'cmbSP
        '
        Me.cmbSP.Location = New System.Drawing.Point(326, 351)
        Me.cmbSP.Name = "cmbSP"
        Me.cmbSP.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbSP.Properties.NullText = "(None)"
        Me.cmbSP.Properties.ShowAllResourcesItem = False
        Me.cmbSP.Properties.ShowNoneResourcesItem = False
        Me.cmbSP.ShowAllResourcesItem = False
        Me.cmbSP.ShowNoneResourcesItem = False
        Me.cmbSP.Size = New System.Drawing.Size(149, 20)
        Me.cmbSP.TabIndex = 38
        '
        'cmbTipoSogg
        '
        Me.cmbTipoSogg.Location = New System.Drawing.Point(76, 298)
        Me.cmbTipoSogg.Name = "cmbTipoSogg"
        Me.cmbTipoSogg.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbTipoSogg.Properties.NullText = "(None)"
        Me.cmbTipoSogg.Properties.ShowAllResourcesItem = False
        Me.cmbTipoSogg.Properties.ShowNoneResourcesItem = False
        Me.cmbTipoSogg.ShowAllResourcesItem = False
        Me.cmbTipoSogg.ShowNoneResourcesItem = False
        Me.cmbTipoSogg.Size = New System.Drawing.Size(149, 20)
        Me.cmbTipoSogg.TabIndex = 34
        '
        'cmbTIPODOC2
        '
        Me.cmbTIPODOC2.Location = New System.Drawing.Point(7, 18)
        Me.cmbTIPODOC2.Name = "cmbTIPODOC2"
        Me.cmbTIPODOC2.Properties.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbTIPODOC2.Properties.Appearance.Options.UseBackColor = True
        Me.cmbTIPODOC2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbTIPODOC2.Properties.NullText = "(None)"
        Me.cmbTIPODOC2.Properties.ShowAllResourcesItem = False
        Me.cmbTIPODOC2.Properties.ShowNoneResourcesItem = False
        Me.cmbTIPODOC2.ShowAllResourcesItem = False
        Me.cmbTIPODOC2.ShowNoneResourcesItem = False
        Me.cmbTIPODOC2.Size = New System.Drawing.Size(260, 20)
        Me.cmbTIPODOC2.TabIndex = 1
        '
        'cmdIPA
        '
        Me.cmdIPA.ImageOptions.Image = CType(resources.GetObject("cmdIPA.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdIPA.Location = New System.Drawing.Point(204, 217)
        Me.cmdIPA.Name = "cmdIPA"
        Me.cmdIPA.Size = New System.Drawing.Size(21, 20)
        Me.cmdIPA.TabIndex = 29
        Me.cmdIPA.ToolTip = "Cerca nell'indice pubblica amministrazione (IPA)"
        '
        'txtCODICEFISCALE
        '
        Me.txtCODICEFISCALE.EditValue = ""
        Me.txtCODICEFISCALE.Location = New System.Drawing.Point(6, 96)
        Me.txtCODICEFISCALE.Name = "txtCODICEFISCALE"
        Me.txtCODICEFISCALE.Properties.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtCODICEFISCALE.Properties.Appearance.Options.UseBackColor = True
        Me.txtCODICEFISCALE.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtCODICEFISCALE.Properties.MaxLength = 16
        Me.txtCODICEFISCALE.Size = New System.Drawing.Size(160, 20)
        Me.txtCODICEFISCALE.TabIndex = 9
        '
        'txtCodiceUffAmm
        '
        Me.txtCodiceUffAmm.EditValue = ""
        Me.txtCodiceUffAmm.Location = New System.Drawing.Point(112, 217)
        Me.txtCodiceUffAmm.Name = "txtCodiceUffAmm"
        Me.txtCodiceUffAmm.Properties.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtCodiceUffAmm.Properties.Appearance.Options.UseBackColor = True
        Me.txtCodiceUffAmm.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtCodiceUffAmm.Properties.MaxLength = 7
        Me.txtCodiceUffAmm.Size = New System.Drawing.Size(86, 20)
        Me.txtCodiceUffAmm.TabIndex = 28
        '
        'txtRAGIONESOCIALE
        '
        Me.txtRAGIONESOCIALE.EditValue = ""
        Me.txtRAGIONESOCIALE.Location = New System.Drawing.Point(6, 57)
        Me.txtRAGIONESOCIALE.Name = "txtRAGIONESOCIALE"
        Me.txtRAGIONESOCIALE.Properties.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtRAGIONESOCIALE.Properties.Appearance.Options.UseBackColor = True
        Me.txtRAGIONESOCIALE.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtRAGIONESOCIALE.Properties.MaxLength = 80
        Me.txtRAGIONESOCIALE.Size = New System.Drawing.Size(465, 20)
        Me.txtRAGIONESOCIALE.TabIndex = 3
        '
        'txtNAZIONE
        '
        Me.txtNAZIONE.EditValue = "IT"
        Me.txtNAZIONE.Location = New System.Drawing.Point(673, 177)
        Me.txtNAZIONE.Name = "txtNAZIONE"
        Me.txtNAZIONE.Properties.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtNAZIONE.Properties.Appearance.Options.UseBackColor = True
        Me.txtNAZIONE.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtNAZIONE.Properties.MaxLength = 2
        Me.txtNAZIONE.Size = New System.Drawing.Size(43, 20)
        Me.txtNAZIONE.TabIndex = 25
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.BackColor = System.Drawing.Color.Transparent
        Me.Label77.Location = New System.Drawing.Point(4, 4)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(83, 13)
        Me.Label77.TabIndex = 0
        Me.Label77.Text = "Tipo documento"
        '
        'txtCognome
        '
        Me.txtCognome.Location = New System.Drawing.Point(676, 57)
        Me.txtCognome.MaxLength = 50
        Me.txtCognome.Name = "txtCognome"
        Me.txtCognome.Size = New System.Drawing.Size(173, 21)
        Me.txtCognome.TabIndex = 7
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.BackColor = System.Drawing.Color.Transparent
        Me.Label76.Location = New System.Drawing.Point(673, 41)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(56, 13)
        Me.Label76.TabIndex = 6
        Me.Label76.Text = "Congome:"
        '
        'txtNome
        '
        Me.txtNome.Location = New System.Drawing.Point(484, 57)
        Me.txtNome.MaxLength = 50
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Size = New System.Drawing.Size(183, 21)
        Me.txtNome.TabIndex = 5
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.BackColor = System.Drawing.Color.Transparent
        Me.Label75.Location = New System.Drawing.Point(481, 41)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(38, 13)
        Me.Label75.TabIndex = 4
        Me.Label75.Text = "Nome:"
        '
        'cmdQRCode
        '
        Me.cmdQRCode.ImageOptions.Image = CType(resources.GetObject("cmdQRCode.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdQRCode.Location = New System.Drawing.Point(231, 217)
        Me.cmdQRCode.Name = "cmdQRCode"
        Me.cmdQRCode.Size = New System.Drawing.Size(115, 32)
        Me.cmdQRCode.TabIndex = 30
        Me.cmdQRCode.Text = "QR Code"
        '
        'TXTPec
        '
        Me.TXTPec.BackColor = System.Drawing.Color.White
        Me.TXTPec.Enabled = False
        Me.TXTPec.Location = New System.Drawing.Point(41, 255)
        Me.TXTPec.MaxLength = 255
        Me.TXTPec.Name = "TXTPec"
        Me.TXTPec.Size = New System.Drawing.Size(157, 21)
        Me.TXTPec.TabIndex = 32
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.BackColor = System.Drawing.Color.Transparent
        Me.Label59.Location = New System.Drawing.Point(4, 255)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(30, 13)
        Me.Label59.TabIndex = 31
        Me.Label59.Text = "PEC:"
        '
        'txtRIFERIMENTOAMMINISTRAZIONE
        '
        Me.txtRIFERIMENTOAMMINISTRAZIONE.Location = New System.Drawing.Point(7, 351)
        Me.txtRIFERIMENTOAMMINISTRAZIONE.MaxLength = 20
        Me.txtRIFERIMENTOAMMINISTRAZIONE.Name = "txtRIFERIMENTOAMMINISTRAZIONE"
        Me.txtRIFERIMENTOAMMINISTRAZIONE.Size = New System.Drawing.Size(208, 21)
        Me.txtRIFERIMENTOAMMINISTRAZIONE.TabIndex = 36
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(4, 335)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(177, 13)
        Me.Label16.TabIndex = 35
        Me.Label16.Text = "Codice riferimento amministrazione:"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.BackColor = System.Drawing.Color.Transparent
        Me.Label58.Location = New System.Drawing.Point(252, 355)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(74, 13)
        Me.Label58.TabIndex = 37
        Me.Label58.Text = "Esigibilità IVA:"
        '
        'txtDescNazione
        '
        Me.txtDescNazione.Location = New System.Drawing.Point(722, 177)
        Me.txtDescNazione.MaxLength = 80
        Me.txtDescNazione.Name = "txtDescNazione"
        Me.txtDescNazione.ReadOnly = True
        Me.txtDescNazione.Size = New System.Drawing.Size(124, 21)
        Me.txtDescNazione.TabIndex = 26
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.BackColor = System.Drawing.Color.Transparent
        Me.Label54.Location = New System.Drawing.Point(4, 301)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(77, 13)
        Me.Label54.TabIndex = 33
        Me.Label54.Text = "Tipo soggetto:"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.BackColor = System.Drawing.Color.Transparent
        Me.Label42.Location = New System.Drawing.Point(4, 218)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(104, 13)
        Me.Label42.TabIndex = 27
        Me.Label42.Text = "Codice Destinatario:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(3, 119)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(51, 13)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "Indirizzo:"
        '
        'txtINDIRIZZO
        '
        Me.txtINDIRIZZO.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtINDIRIZZO.Location = New System.Drawing.Point(4, 135)
        Me.txtINDIRIZZO.MaxLength = 60
        Me.txtINDIRIZZO.Name = "txtINDIRIZZO"
        Me.txtINDIRIZZO.Size = New System.Drawing.Size(400, 21)
        Me.txtINDIRIZZO.TabIndex = 15
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(410, 119)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(22, 13)
        Me.Label10.TabIndex = 16
        Me.Label10.Text = "N.:"
        '
        'txtNUMEROCIVICO
        '
        Me.txtNUMEROCIVICO.Location = New System.Drawing.Point(410, 135)
        Me.txtNUMEROCIVICO.MaxLength = 8
        Me.txtNUMEROCIVICO.Name = "txtNUMEROCIVICO"
        Me.txtNUMEROCIVICO.Size = New System.Drawing.Size(80, 21)
        Me.txtNUMEROCIVICO.TabIndex = 17
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(58, 161)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(46, 13)
        Me.Label11.TabIndex = 19
        Me.Label11.Text = "Comune"
        '
        'txtCOMUNE
        '
        Me.txtCOMUNE.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtCOMUNE.Location = New System.Drawing.Point(60, 177)
        Me.txtCOMUNE.MaxLength = 60
        Me.txtCOMUNE.Name = "txtCOMUNE"
        Me.txtCOMUNE.Size = New System.Drawing.Size(568, 21)
        Me.txtCOMUNE.TabIndex = 21
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(3, 161)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(31, 13)
        Me.Label12.TabIndex = 18
        Me.Label12.Text = "CAP:"
        '
        'txtCAP
        '
        Me.txtCAP.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtCAP.Location = New System.Drawing.Point(4, 177)
        Me.txtCAP.MaxLength = 5
        Me.txtCAP.Name = "txtCAP"
        Me.txtCAP.Size = New System.Drawing.Size(50, 21)
        Me.txtCAP.TabIndex = 20
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(629, 161)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(37, 13)
        Me.Label13.TabIndex = 22
        Me.Label13.Text = "Prov.:"
        '
        'txtPROVINCIA
        '
        Me.txtPROVINCIA.Location = New System.Drawing.Point(634, 177)
        Me.txtPROVINCIA.MaxLength = 2
        Me.txtPROVINCIA.Name = "txtPROVINCIA"
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
    End Sub

End Class
