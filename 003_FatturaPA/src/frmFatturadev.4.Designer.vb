Partial Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFatturadev))
        Dim EditorButtonImageOptions5 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject21 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject22 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject23 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject24 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.grRiepilogobsControl.Location = New System.Drawing.Point(0, 40)
        Me.grRiepilogobsControl.MainView = Me.grRiepilogobsView
        Me.grRiepilogobsControl.Name = "grRiepilogobsControl"
        Me.grRiepilogobsControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.grbRiepilogobsCombo0, Me.txtIVARiepilogo, Me.txtSpeseAccgRiepilogo, Me.txtArrotondamentogRiepilogo, Me.txtImponImportogRiepilogo, Me.txtImpostagRiepilogo, Me.txtNormaRifgRiepilogo, Me.txtDescrizionegRiepilogo, Me.txtCodNaturagRiepilogo, Me.txtEsigibilita})
        Me.grRiepilogobsControl.Size = New System.Drawing.Size(871, 447)
        Me.grRiepilogobsControl.TabIndex = 62
        Me.grRiepilogobsControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grRiepilogobsView})
        '
        'grRiepilogobsView
        '
        Me.grRiepilogobsView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ColumnIva, Me.ColumnNaturaRiep, Me.ColumnSpeseAcc, Me.ColArrotondamento, Me.ColImponibileimporto, Me.ColImposta, Me.ColEsigibilita, Me.ColNormaRif, Me.ColDescrizione, Me.ColCODICENATURA})
        Me.grRiepilogobsView.GridControl = Me.grRiepilogobsControl
        Me.grRiepilogobsView.GroupPanelText = "Cerca"
        Me.grRiepilogobsView.Name = "grRiepilogobsView"
        Me.grRiepilogobsView.OptionsBehavior.Editable = False
        Me.grRiepilogobsView.OptionsCustomization.AllowFilter = False
        Me.grRiepilogobsView.OptionsView.ShowGroupPanel = False
        Me.grRiepilogobsView.OptionsView.ShowIndicator = False
        '
        'ColumnIva
        '
        Me.ColumnIva.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ColumnIva.AppearanceCell.Options.UseBackColor = True
        Me.ColumnIva.Caption = "% Iva"
        Me.ColumnIva.ColumnEdit = Me.txtIVARiepilogo
        Me.ColumnIva.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.ColumnIva.FieldName = "ALIQUOTAIVA"
        Me.ColumnIva.Name = "ColumnIva"
        Me.ColumnIva.Visible = True
        Me.ColumnIva.VisibleIndex = 0
        '
        'txtIVARiepilogo
        '
        Me.txtIVARiepilogo.AutoHeight = False
        Me.txtIVARiepilogo.Name = "txtIVARiepilogo"
        '
        'ColumnNaturaRiep
        '
        Me.ColumnNaturaRiep.Caption = "Natura"
        Me.ColumnNaturaRiep.ColumnEdit = Me.grbRiepilogobsCombo0
        Me.ColumnNaturaRiep.FieldName = "NATURA"
        Me.ColumnNaturaRiep.Name = "ColumnNaturaRiep"
        Me.ColumnNaturaRiep.Visible = True
        Me.ColumnNaturaRiep.VisibleIndex = 1
        '
        'grbRiepilogobsCombo0
        '
        Me.grbRiepilogobsCombo0.AutoHeight = False
        Me.grbRiepilogobsCombo0.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.grbRiepilogobsCombo0.Name = "grbRiepilogobsCombo0"
        '
        'ColumnSpeseAcc
        '
        Me.ColumnSpeseAcc.Caption = "Spese accessorie"
        Me.ColumnSpeseAcc.ColumnEdit = Me.txtSpeseAccgRiepilogo
        Me.ColumnSpeseAcc.FieldName = "SPESEACCESSORIE"
        Me.ColumnSpeseAcc.Name = "ColumnSpeseAcc"
        '
        'txtSpeseAccgRiepilogo
        '
        Me.txtSpeseAccgRiepilogo.AutoHeight = False
        Me.txtSpeseAccgRiepilogo.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.txtSpeseAccgRiepilogo.Name = "txtSpeseAccgRiepilogo"
        '
        'ColArrotondamento
        '
        Me.ColArrotondamento.Caption = "Arrotondamento"
        Me.ColArrotondamento.ColumnEdit = Me.txtArrotondamentogRiepilogo
        Me.ColArrotondamento.FieldName = "ARROTONDAMENTO"
        Me.ColArrotondamento.Name = "ColArrotondamento"
        Me.ColArrotondamento.Visible = True
        Me.ColArrotondamento.VisibleIndex = 2
        '
        'txtArrotondamentogRiepilogo
        '
        Me.txtArrotondamentogRiepilogo.AutoHeight = False
        Me.txtArrotondamentogRiepilogo.Name = "txtArrotondamentogRiepilogo"
        '
        'ColImponibileimporto
        '
        Me.ColImponibileimporto.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ColImponibileimporto.AppearanceCell.Options.UseBackColor = True
        Me.ColImponibileimporto.Caption = "Imponibile/importo"
        Me.ColImponibileimporto.ColumnEdit = Me.txtImponImportogRiepilogo
        Me.ColImponibileimporto.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.ColImponibileimporto.FieldName = "IMPONIBILEIMPORTO"
        Me.ColImponibileimporto.Name = "ColImponibileimporto"
        Me.ColImponibileimporto.Visible = True
        Me.ColImponibileimporto.VisibleIndex = 3
        '
        'txtImponImportogRiepilogo
        '
        Me.txtImponImportogRiepilogo.AutoHeight = False
        Me.txtImponImportogRiepilogo.Name = "txtImponImportogRiepilogo"
        '
        'ColImposta
        '
        Me.ColImposta.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ColImposta.AppearanceCell.Options.UseBackColor = True
        Me.ColImposta.Caption = "Imposta"
        Me.ColImposta.ColumnEdit = Me.txtImpostagRiepilogo
        Me.ColImposta.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.ColImposta.FieldName = "IMPOSTA"
        Me.ColImposta.Name = "ColImposta"
        Me.ColImposta.Visible = True
        Me.ColImposta.VisibleIndex = 4
        '
        'txtImpostagRiepilogo
        '
        Me.txtImpostagRiepilogo.AutoHeight = False
        Me.txtImpostagRiepilogo.Name = "txtImpostagRiepilogo"
        '
        'ColEsigibilita
        '
        Me.ColEsigibilita.Caption = "Esigibilità"
        Me.ColEsigibilita.ColumnEdit = Me.txtEsigibilita
        Me.ColEsigibilita.FieldName = "ESIGIBILITAIVA"
        Me.ColEsigibilita.Name = "ColEsigibilita"
        '
        'txtEsigibilita
        '
        Me.txtEsigibilita.AutoHeight = False
        Me.txtEsigibilita.Name = "txtEsigibilita"
        '
        'ColNormaRif
        '
        Me.ColNormaRif.Caption = "Norma Rif."
        Me.ColNormaRif.ColumnEdit = Me.txtNormaRifgRiepilogo
        Me.ColNormaRif.FieldName = "RIFERIMENTONORMATIVO"
        Me.ColNormaRif.Name = "ColNormaRif"
        Me.ColNormaRif.Visible = True
        Me.ColNormaRif.VisibleIndex = 5
        '
        'txtNormaRifgRiepilogo
        '
        Me.txtNormaRifgRiepilogo.AutoHeight = False
        Me.txtNormaRifgRiepilogo.Name = "txtNormaRifgRiepilogo"
        '
        'ColDescrizione
        '
        Me.ColDescrizione.Caption = "Descrizione"
        Me.ColDescrizione.ColumnEdit = Me.txtDescrizionegRiepilogo
        Me.ColDescrizione.FieldName = "descrizione"
        Me.ColDescrizione.Name = "ColDescrizione"
        '
        'txtDescrizionegRiepilogo
        '
        Me.txtDescrizionegRiepilogo.AutoHeight = False
        Me.txtDescrizionegRiepilogo.Name = "txtDescrizionegRiepilogo"
        '
        'ColCODICENATURA
        '
        Me.ColCODICENATURA.Caption = "Natura"
        Me.ColCODICENATURA.ColumnEdit = Me.txtCodNaturagRiepilogo
        Me.ColCODICENATURA.Name = "ColCODICENATURA"
        '
        'txtCodNaturagRiepilogo
        '
        Me.txtCodNaturagRiepilogo.AutoHeight = False
        Me.txtCodNaturagRiepilogo.Name = "txtCodNaturagRiepilogo"
        '
        'cmdEliminaDR
        '
        Me.cmdEliminaDR.Enabled = False
        Me.cmdEliminaDR.Location = New System.Drawing.Point(143, 12)
        Me.cmdEliminaDR.Name = "cmdEliminaDR"
        Me.cmdEliminaDR.Size = New System.Drawing.Size(115, 22)
        Me.cmdEliminaDR.TabIndex = 6
        Me.cmdEliminaDR.Text = "Elimina rigo"
        '
        'cmdInserisciDR
        '
        Me.cmdInserisciDR.Enabled = False
        Me.cmdInserisciDR.Location = New System.Drawing.Point(7, 12)
        Me.cmdInserisciDR.Name = "cmdInserisciDR"
        Me.cmdInserisciDR.Size = New System.Drawing.Size(115, 22)
        Me.cmdInserisciDR.TabIndex = 5
        Me.cmdInserisciDR.Text = "Aggiungi rigo"
        '
        'UiTabPage19
        '
        Me.UiTabPage19.Controls.Add(Me.GridPagamentoControl)
        Me.UiTabPage19.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPage19.Name = "UiTabPage19"
        Me.UiTabPage19.Size = New System.Drawing.Size(879, 501)
        Me.UiTabPage19.TabIndex = 5
        Me.UiTabPage19.TabStop = True
        Me.UiTabPage19.Text = "Dati pagamento"
        '
        'GridPagamentoControl
        '
        Me.GridPagamentoControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridPagamentoControl.Location = New System.Drawing.Point(0, 0)
        Me.GridPagamentoControl.MainView = Me.gridPagamentoView
        Me.GridPagamentoControl.Name = "GridPagamentoControl"
        Me.GridPagamentoControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.grPagamentocmbElimina, Me.grPagamentoCombo0, Me.grPagamentoCombo1, Me.txtBeneficiarioPagamento, Me.txtDataRifPag, Me.txtGiorniPagamento, Me.txtImportoPag, Me.txtUffPostalePag, Me.txtCognomeq, Me.txtNomeQPag, Me.txtCFQPag, Me.txtTITOLOQpag, Me.txtIstitutoPag, Me.txtIBANPag, Me.txtABIpag, Me.TXTCABPag, Me.txtBIC, Me.txtScontoPag, Me.txtDataLimitePag, Me.txtPenalePag, Me.txtDatapenale, Me.txtCodicePag, Me.txtScadenzaPagS})
        Me.GridPagamentoControl.Size = New System.Drawing.Size(879, 501)
        Me.GridPagamentoControl.TabIndex = 66
        Me.GridPagamentoControl.ToolTipController = Me.ToolTipControllerNuovo
        Me.GridPagamentoControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gridPagamentoView})
        '
        'gridPagamentoView
        '
        Me.gridPagamentoView.ActiveFilterEnabled = False
        Me.gridPagamentoView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn4, Me.GridColumn7, Me.GridColumn10, Me.GridColumn11, Me.GridColumn12, Me.GridColumn13, Me.GridColumn14, Me.GridColumn15, Me.GridColumn16, Me.GridColumn17, Me.GridColumn18, Me.GridColumn19, Me.GridColumn20, Me.GridColumn21, Me.GridColumn22, Me.GridColumn23, Me.GridColumn24, Me.GridColumn25, Me.GridColumn26, Me.GridColumn27, Me.GridColumn28, Me.GridColumn29, Me.EliminaColumn})
        Me.gridPagamentoView.GridControl = Me.GridPagamentoControl
        Me.gridPagamentoView.Name = "gridPagamentoView"
        Me.gridPagamentoView.NewItemRowText = "Clicca qui per aggiungere una nuova linea"
        Me.gridPagamentoView.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.MouseDownFocused
        Me.gridPagamentoView.OptionsBehavior.ImmediateUpdateRowPosition = False
        Me.gridPagamentoView.OptionsCustomization.AllowFilter = False
        Me.gridPagamentoView.OptionsFilter.AllowFilterEditor = False
        Me.gridPagamentoView.OptionsNavigation.AutoFocusNewRow = True
        Me.gridPagamentoView.OptionsView.ColumnAutoWidth = False
        Me.gridPagamentoView.OptionsView.ShowGroupPanel = False
        Me.gridPagamentoView.OptionsView.ShowIndicator = False
        '
        'GridColumn4
        '
        Me.GridColumn4.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GridColumn4.AppearanceCell.Options.UseBackColor = True
        Me.GridColumn4.Caption = "Condizioni"
        Me.GridColumn4.ColumnEdit = Me.grPagamentoCombo0
        Me.GridColumn4.FieldName = "CONDIZIONIPAGAMENTO"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 1
        Me.GridColumn4.Width = 100
        '
        'grPagamentoCombo0
        '
        Me.grPagamentoCombo0.AutoHeight = False
        Me.grPagamentoCombo0.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.grPagamentoCombo0.Name = "grPagamentoCombo0"
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "Beneficiario"
        Me.GridColumn7.ColumnEdit = Me.txtBeneficiarioPagamento
        Me.GridColumn7.FieldName = "BENEFICIARIO"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 2
        Me.GridColumn7.Width = 100
        '
        'txtBeneficiarioPagamento
        '
        Me.txtBeneficiarioPagamento.AutoHeight = False
        Me.txtBeneficiarioPagamento.MaxLength = 200
        Me.txtBeneficiarioPagamento.Name = "txtBeneficiarioPagamento"
        '
        'GridColumn10
        '
        Me.GridColumn10.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GridColumn10.AppearanceCell.Options.UseBackColor = True
        Me.GridColumn10.Caption = "Modalità"
        Me.GridColumn10.ColumnEdit = Me.grPagamentoCombo1
        Me.GridColumn10.FieldName = "MODALITAPAGAMENTO"
        Me.GridColumn10.Name = "GridColumn10"
        Me.GridColumn10.Visible = True
        Me.GridColumn10.VisibleIndex = 3
        Me.GridColumn10.Width = 100
        '
        'grPagamentoCombo1
        '
        Me.grPagamentoCombo1.AutoHeight = False
        Me.grPagamentoCombo1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.grPagamentoCombo1.Name = "grPagamentoCombo1"
        '
        'GridColumn11
        '
        Me.GridColumn11.Caption = "Data rif."
        Me.GridColumn11.ColumnEdit = Me.txtDataRifPag
        Me.GridColumn11.FieldName = "DATARIFPAGAMENTO"
        Me.GridColumn11.Name = "GridColumn11"
        Me.GridColumn11.Visible = True
        Me.GridColumn11.VisibleIndex = 4
        Me.GridColumn11.Width = 100
        '
        'txtDataRifPag
        '
        Me.txtDataRifPag.AutoHeight = False
        Me.txtDataRifPag.MaxLength = 10
        Me.txtDataRifPag.Name = "txtDataRifPag"
        '
        'GridColumn12
        '
        Me.GridColumn12.Caption = "Giorni"
        Me.GridColumn12.ColumnEdit = Me.txtGiorniPagamento
        Me.GridColumn12.FieldName = "GGTERMINIPAG"
        Me.GridColumn12.Name = "GridColumn12"
        Me.GridColumn12.Visible = True
        Me.GridColumn12.VisibleIndex = 5
        Me.GridColumn12.Width = 100
        '
        'txtGiorniPagamento
        '
        Me.txtGiorniPagamento.AutoHeight = False
        Me.txtGiorniPagamento.MaxLength = 10
        Me.txtGiorniPagamento.Name = "txtGiorniPagamento"
        '
        'GridColumn13
        '
        Me.GridColumn13.Caption = "Scadenza"
        Me.GridColumn13.ColumnEdit = Me.txtScadenzaPagS
        Me.GridColumn13.FieldName = "DATASCADPAGAMENTO"
        Me.GridColumn13.Name = "GridColumn13"
        Me.GridColumn13.Visible = True
        Me.GridColumn13.VisibleIndex = 6
        Me.GridColumn13.Width = 100
        '
        'txtScadenzaPagS
        '
        Me.txtScadenzaPagS.AutoHeight = False
        Me.txtScadenzaPagS.MaxLength = 10
        Me.txtScadenzaPagS.Name = "txtScadenzaPagS"
        '
        'GridColumn14
        '
        Me.GridColumn14.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GridColumn14.AppearanceCell.Options.UseBackColor = True
        Me.GridColumn14.Caption = "Importo"
        Me.GridColumn14.ColumnEdit = Me.txtImportoPag
        Me.GridColumn14.FieldName = "IMPORTOPAG"
        Me.GridColumn14.Name = "GridColumn14"
        Me.GridColumn14.Visible = True
        Me.GridColumn14.VisibleIndex = 7
        Me.GridColumn14.Width = 100
        '
        'txtImportoPag
        '
        Me.txtImportoPag.AutoHeight = False
        Me.txtImportoPag.MaxLength = 10
        Me.txtImportoPag.Name = "txtImportoPag"
        '
        'GridColumn15
        '
        Me.GridColumn15.Caption = "Uff. postale"
        Me.GridColumn15.ColumnEdit = Me.txtUffPostalePag
        Me.GridColumn15.FieldName = "CODUFFPOSTALE"
        Me.GridColumn15.Name = "GridColumn15"
        Me.GridColumn15.Visible = True
        Me.GridColumn15.VisibleIndex = 8
        Me.GridColumn15.Width = 100
        '
        'txtUffPostalePag
        '
        Me.txtUffPostalePag.AutoHeight = False
        Me.txtUffPostalePag.MaxLength = 20
        Me.txtUffPostalePag.Name = "txtUffPostalePag"
        '
        'GridColumn16
        '
        Me.GridColumn16.Caption = "Cognome"
        Me.GridColumn16.ColumnEdit = Me.txtCognomeq
        Me.GridColumn16.FieldName = "COGNOMEQ"
        Me.GridColumn16.Name = "GridColumn16"
        Me.GridColumn16.Visible = True
        Me.GridColumn16.VisibleIndex = 9
        Me.GridColumn16.Width = 100
        '
        'txtCognomeq
        '
        Me.txtCognomeq.AutoHeight = False
        Me.txtCognomeq.MaxLength = 60
        Me.txtCognomeq.Name = "txtCognomeq"
        '
        'GridColumn17
        '
        Me.GridColumn17.Caption = "Nome"
        Me.GridColumn17.ColumnEdit = Me.txtNomeQPag
        Me.GridColumn17.FieldName = "NOMEQ"
        Me.GridColumn17.Name = "GridColumn17"
        Me.GridColumn17.Visible = True
        Me.GridColumn17.VisibleIndex = 10
        Me.GridColumn17.Width = 100
        '
        'txtNomeQPag
        '
        Me.txtNomeQPag.AutoHeight = False
        Me.txtNomeQPag.MaxLength = 60
        Me.txtNomeQPag.Name = "txtNomeQPag"
        '
        'GridColumn18
        '
        Me.GridColumn18.Caption = "Codice fiscale"
        Me.GridColumn18.ColumnEdit = Me.txtCFQPag
        Me.GridColumn18.FieldName = "CFQ"
        Me.GridColumn18.Name = "GridColumn18"
        Me.GridColumn18.Visible = True
        Me.GridColumn18.VisibleIndex = 11
        Me.GridColumn18.Width = 100
        '
        'txtCFQPag
        '
        Me.txtCFQPag.AutoHeight = False
        Me.txtCFQPag.MaxLength = 20
        Me.txtCFQPag.Name = "txtCFQPag"
        '
        'GridColumn19
        '
        Me.GridColumn19.Caption = "Titolo"
        Me.GridColumn19.ColumnEdit = Me.txtTITOLOQpag
        Me.GridColumn19.FieldName = "TITOLOQ"
        Me.GridColumn19.Name = "GridColumn19"
        Me.GridColumn19.Visible = True
        Me.GridColumn19.VisibleIndex = 12
        Me.GridColumn19.Width = 100
        '
        'txtTITOLOQpag
        '
        Me.txtTITOLOQpag.AutoHeight = False
        Me.txtTITOLOQpag.MaxLength = 10
        Me.txtTITOLOQpag.Name = "txtTITOLOQpag"
        '
        'GridColumn20
        '
        Me.GridColumn20.Caption = "Istituto"
        Me.GridColumn20.ColumnEdit = Me.txtIstitutoPag
        Me.GridColumn20.FieldName = "ISTITUTOFINANZIARIO"
        Me.GridColumn20.Name = "GridColumn20"
        Me.GridColumn20.Visible = True
        Me.GridColumn20.VisibleIndex = 13
        Me.GridColumn20.Width = 100
        '
        'txtIstitutoPag
        '
        Me.txtIstitutoPag.AutoHeight = False
        Me.txtIstitutoPag.MaxLength = 80
        Me.txtIstitutoPag.Name = "txtIstitutoPag"
        '
        'GridColumn21
        '
        Me.GridColumn21.Caption = "IBAN"
        Me.GridColumn21.ColumnEdit = Me.txtIBANPag
        Me.GridColumn21.FieldName = "IBAN"
        Me.GridColumn21.Name = "GridColumn21"
        Me.GridColumn21.Visible = True
        Me.GridColumn21.VisibleIndex = 14
        Me.GridColumn21.Width = 100
        '
        'txtIBANPag
        '
        Me.txtIBANPag.AutoHeight = False
        Me.txtIBANPag.Name = "txtIBANPag"
        '
        'GridColumn22
        '
        Me.GridColumn22.Caption = "ABI"
        Me.GridColumn22.ColumnEdit = Me.txtABIpag
        Me.GridColumn22.FieldName = "ABI"
        Me.GridColumn22.Name = "GridColumn22"
        Me.GridColumn22.Visible = True
        Me.GridColumn22.VisibleIndex = 15
        Me.GridColumn22.Width = 100
        '
        'txtABIpag
        '
        Me.txtABIpag.AutoHeight = False
        Me.txtABIpag.MaxLength = 5
        Me.txtABIpag.Name = "txtABIpag"
        '
        'GridColumn23
        '
        Me.GridColumn23.Caption = "CAB"
        Me.GridColumn23.ColumnEdit = Me.TXTCABPag
        Me.GridColumn23.FieldName = "CAB"
        Me.GridColumn23.Name = "GridColumn23"
        Me.GridColumn23.Visible = True
        Me.GridColumn23.VisibleIndex = 16
        Me.GridColumn23.Width = 100
        '
        'TXTCABPag
        '
        Me.TXTCABPag.AutoHeight = False
        Me.TXTCABPag.MaxLength = 5
        Me.TXTCABPag.Name = "TXTCABPag"
        '
        'GridColumn24
        '
        Me.GridColumn24.Caption = "BIC"
        Me.GridColumn24.ColumnEdit = Me.txtBIC
        Me.GridColumn24.FieldName = "BIC"
        Me.GridColumn24.Name = "GridColumn24"
        Me.GridColumn24.Visible = True
        Me.GridColumn24.VisibleIndex = 17
        Me.GridColumn24.Width = 100
        '
        'txtBIC
        '
        Me.txtBIC.AutoHeight = False
        Me.txtBIC.MaxLength = 11
        Me.txtBIC.Name = "txtBIC"
        '
        'GridColumn25
        '
        Me.GridColumn25.Caption = "Sconto"
        Me.GridColumn25.ColumnEdit = Me.txtScontoPag
        Me.GridColumn25.FieldName = "SCONTOPAGAMENTOANTICIPATO"
        Me.GridColumn25.Name = "GridColumn25"
        Me.GridColumn25.Visible = True
        Me.GridColumn25.VisibleIndex = 18
        Me.GridColumn25.Width = 100
        '
        'txtScontoPag
        '
        Me.txtScontoPag.AutoHeight = False
        Me.txtScontoPag.MaxLength = 10
        Me.txtScontoPag.Name = "txtScontoPag"
        '
        'GridColumn26
        '
        Me.GridColumn26.Caption = "Data limite"
        Me.GridColumn26.ColumnEdit = Me.txtDataLimitePag
        Me.GridColumn26.FieldName = "DATALIMITEPAGAMENTOANTICIPATO"
        Me.GridColumn26.Name = "GridColumn26"
        Me.GridColumn26.Visible = True
        Me.GridColumn26.VisibleIndex = 19
        Me.GridColumn26.Width = 100
        '
        'txtDataLimitePag
        '
        Me.txtDataLimitePag.AutoHeight = False
        Me.txtDataLimitePag.MaxLength = 10
        Me.txtDataLimitePag.Name = "txtDataLimitePag"
        '
        'GridColumn27
        '
        Me.GridColumn27.Caption = "Penale"
        Me.GridColumn27.ColumnEdit = Me.txtPenalePag
        Me.GridColumn27.FieldName = "PENALITA"
        Me.GridColumn27.Name = "GridColumn27"
        Me.GridColumn27.Visible = True
        Me.GridColumn27.VisibleIndex = 20
        Me.GridColumn27.Width = 100
        '
        'txtPenalePag
        '
        Me.txtPenalePag.AutoHeight = False
        Me.txtPenalePag.MaxLength = 10
        Me.txtPenalePag.Name = "txtPenalePag"
        '
        'GridColumn28
        '
        Me.GridColumn28.Caption = "Data penale"
        Me.GridColumn28.ColumnEdit = Me.txtDatapenale
        Me.GridColumn28.FieldName = "DATADECORRENZAPENALE"
        Me.GridColumn28.Name = "GridColumn28"
        Me.GridColumn28.Visible = True
        Me.GridColumn28.VisibleIndex = 21
        Me.GridColumn28.Width = 100
        '
        'txtDatapenale
        '
        Me.txtDatapenale.AutoHeight = False
        Me.txtDatapenale.MaxLength = 10
        Me.txtDatapenale.Name = "txtDatapenale"
        '
        'GridColumn29
        '
        Me.GridColumn29.Caption = "Codice pagamento"
        Me.GridColumn29.ColumnEdit = Me.txtCodicePag
        Me.GridColumn29.FieldName = "CODICEPAGAMENTO"
        Me.GridColumn29.Name = "GridColumn29"
        Me.GridColumn29.Visible = True
        Me.GridColumn29.VisibleIndex = 22
        Me.GridColumn29.Width = 100
        '
        'txtCodicePag
        '
        Me.txtCodicePag.AutoHeight = False
        Me.txtCodicePag.MaxLength = 60
        Me.txtCodicePag.Name = "txtCodicePag"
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
        Me.EliminaColumn.ColumnEdit = Me.grPagamentocmbElimina
        Me.EliminaColumn.FieldName = "Elimina"
        Me.EliminaColumn.Name = "EliminaColumn"
        Me.EliminaColumn.OptionsColumn.AllowMove = False
        Me.EliminaColumn.Visible = True
        Me.EliminaColumn.VisibleIndex = 0
        Me.EliminaColumn.Width = 23
        '
        'grPagamentocmbElimina
        '
        Me.grPagamentocmbElimina.AutoHeight = False
        EditorButtonImageOptions5.Image = CType(resources.GetObject("EditorButtonImageOptions5.Image"), System.Drawing.Image)
        Me.grPagamentocmbElimina.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, EditorButtonImageOptions5, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject21, SerializableAppearanceObject22, SerializableAppearanceObject23, SerializableAppearanceObject24, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.grPagamentocmbElimina.Name = "grPagamentocmbElimina"
        Me.grPagamentocmbElimina.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'UiTabPage21
        '
        Me.UiTabPage21.Controls.Add(Me.AllegatiDoc)
        Me.UiTabPage21.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPage21.Name = "UiTabPage21"
        Me.UiTabPage21.Size = New System.Drawing.Size(879, 501)
        Me.UiTabPage21.TabIndex = 6
        Me.UiTabPage21.TabStop = True
        Me.UiTabPage21.Text = "Allegati"
        '
        'AllegatiDoc
        '
        Me.AllegatiDoc.BackColor = System.Drawing.Color.Transparent
        Me.AllegatiDoc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AllegatiDoc.Location = New System.Drawing.Point(0, 0)
        Me.AllegatiDoc.Name = "AllegatiDoc"
        Me.AllegatiDoc.Size = New System.Drawing.Size(879, 501)
        Me.AllegatiDoc.TabIndex = 0
        '
        'BarMenu
        '
        Me.BarMenu.DockControls.Add(Me.barDockControlTop)
        Me.BarMenu.DockControls.Add(Me.barDockControlBottom)
        Me.BarMenu.DockControls.Add(Me.barDockControlLeft)
        Me.BarMenu.DockControls.Add(Me.barDockControlRight)
        Me.BarMenu.Form = Me
        Me.BarMenu.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonAltriDG})
        Me.BarMenu.MaxItemId = 1
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarMenu
        Me.barDockControlTop.Size = New System.Drawing.Size(887, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 586)
        Me.barDockControlBottom.Manager = Me.BarMenu
        Me.barDockControlBottom.Size = New System.Drawing.Size(887, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Manager = Me.BarMenu
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 586)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(887, 0)
        Me.barDockControlRight.Manager = Me.BarMenu
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 586)
        '
        'BarButtonAltriDG
        '
        Me.BarButtonAltriDG.Caption = "Aggiungi altri dati gestionali"
        Me.BarButtonAltriDG.Id = 0
        Me.BarButtonAltriDG.Name = "BarButtonAltriDG"
        '
        'chkForzatura
        '
        Me.chkForzatura.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkForzatura.BackColor = System.Drawing.Color.Transparent
        Me.chkForzatura.Location = New System.Drawing.Point(413, 553)
        Me.chkForzatura.Name = "chkForzatura"
        Me.chkForzatura.Size = New System.Drawing.Size(75, 19)
        Me.chkForzatura.TabIndex = 8
        Me.chkForzatura.Text = "Forzatura"
        Me.chkForzatura.UseVisualStyleBackColor = False
        Me.chkForzatura.Visible = False
        '
        'smallImageListStandard
        '
        Me.smallImageListStandard.ImageStream = CType(resources.GetObject("smallImageListStandard.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.smallImageListStandard.TransparentColor = System.Drawing.Color.Transparent
        Me.smallImageListStandard.Images.SetKeyName(0, "save.ico")
        Me.smallImageListStandard.Images.SetKeyName(1, "undo.ico")
        Me.smallImageListStandard.Images.SetKeyName(2, "delete.ico")
        Me.smallImageListStandard.Images.SetKeyName(3, "print.ico")
        Me.smallImageListStandard.Images.SetKeyName(4, "exit.ico")
        Me.smallImageListStandard.Images.SetKeyName(5, "filter.ico")
        Me.smallImageListStandard.Images.SetKeyName(6, "grid row insert.ico")
        Me.smallImageListStandard.Images.SetKeyName(7, "edit.ico")
        Me.smallImageListStandard.Images.SetKeyName(8, "eu1.jpg")
        Me.smallImageListStandard.Images.SetKeyName(9, "cambia_Modello.jpg")
        Me.smallImageListStandard.Images.SetKeyName(10, "grid row delete-2.ico")
        Me.smallImageListStandard.Images.SetKeyName(11, "db previous.ico")
        Me.smallImageListStandard.Images.SetKeyName(12, "invio.jpg")
        Me.smallImageListStandard.Images.SetKeyName(13, "zoom-2.ico")
        Me.smallImageListStandard.Images.SetKeyName(14, "clear.ico")
        Me.smallImageListStandard.Images.SetKeyName(15, "checkmrk.ico")
        Me.smallImageListStandard.Images.SetKeyName(16, "help.ico")
        '
        'pgbTempo
        '
        Me.pgbTempo.Location = New System.Drawing.Point(24, 5)
        Me.pgbTempo.Name = "pgbTempo"
        Me.pgbTempo.Size = New System.Drawing.Size(100, 14)
        Me.pgbTempo.TabIndex = 46
        Me.pgbTempo.Visible = False
        '
        'UiGroupBox3
        '
        Me.UiGroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UiGroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox3.Controls.Add(Me.Label56)
        Me.UiGroupBox3.Controls.Add(Me.txtOBB)
        Me.UiGroupBox3.Location = New System.Drawing.Point(6, 533)
        Me.UiGroupBox3.Name = "UiGroupBox3"
        Me.UiGroupBox3.Size = New System.Drawing.Size(367, 41)
        Me.UiGroupBox3.TabIndex = 48
        Me.UiGroupBox3.TabStop = False
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.BackColor = System.Drawing.Color.Transparent
        Me.Label56.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.Location = New System.Drawing.Point(42, 16)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(293, 13)
        Me.Label56.TabIndex = 24
        Me.Label56.Text = "N.B.: i campi con lo sfondo giallo sono obbligatori."
        '
        'txtOBB
        '
        Me.txtOBB.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtOBB.Location = New System.Drawing.Point(10, 12)
        Me.txtOBB.MaxLength = 80
        Me.txtOBB.Name = "txtOBB"
        Me.txtOBB.ReadOnly = True
        Me.txtOBB.Size = New System.Drawing.Size(26, 21)
        Me.txtOBB.TabIndex = 23
        '
        'cmdSalva
        '
        Me.cmdSalva.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSalva.Appearance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSalva.Appearance.Options.UseFont = True
        Me.cmdSalva.ImageOptions.Image = CType(resources.GetObject("cmdSalva.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdSalva.ImageOptions.ImageList = Me.smallImageListStandard
        Me.cmdSalva.Location = New System.Drawing.Point(767, 538)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(108, 36)
        Me.cmdSalva.TabIndex = 49
        Me.cmdSalva.Text = "&Salva ed esci"
        '
        'cmdControlla
        '
        Me.cmdControlla.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdControlla.Appearance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdControlla.Appearance.Options.UseFont = True
        Me.cmdControlla.ImageOptions.Image = CType(resources.GetObject("cmdControlla.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdControlla.ImageOptions.ImageList = Me.smallImageListStandard
        Me.cmdControlla.Location = New System.Drawing.Point(610, 538)
        Me.cmdControlla.Name = "cmdControlla"
        Me.cmdControlla.Size = New System.Drawing.Size(151, 36)
        Me.cmdControlla.TabIndex = 50
        Me.cmdControlla.Text = "&Esegui controllo formale"
        '
        'MDESTRO
        '
        Me.MDESTRO.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonAltriDG)})
        Me.MDESTRO.Manager = Me.BarMenu
        Me.MDESTRO.Name = "MDESTRO"
        '
        'frmFatturadev
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(887, 586)
        Me.Controls.Add(Me.chkForzatura)
        Me.Controls.Add(Me.cmdControlla)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.UiGroupBox3)
        Me.Controls.Add(Me.tabFattura)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.IconOptions.Icon = CType(resources.GetObject("frmFatturadev.IconOptions.Icon"), System.Drawing.Icon)
        Me.IconOptions.Image = CType(resources.GetObject("frmFatturadev.IconOptions.Image"), System.Drawing.Image)
        Me.MinimumSize = New System.Drawing.Size(880, 600)
        Me.Name = "frmFatturadev"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestione documento"
        CType(Me.GrRitenuteCombo0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRitAliquota, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRitImporto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrRitenuteCombo1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grRitenuteElimina, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabFattura.ResumeLayout(False)
        Me.UiTabPage1.ResumeLayout(False)
        Me.UiTabCess.ResumeLayout(False)
        Me.UiTabPage6.ResumeLayout(False)
        Me.UiTabPage6.PerformLayout()
        CType(Me.cmbSP.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTipoSogg.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTIPODOC2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCODICEFISCALE.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCodiceUffAmm.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRAGIONESOCIALE.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNAZIONE.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiTabStabileCess.ResumeLayout(False)
        Me.UiTabStabileCess.PerformLayout()
        CType(Me.txtNAZIONESTABILE.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uiRFCess.ResumeLayout(False)
        Me.uiRFCess.PerformLayout()
        CType(Me.txtNAZIONERF.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiTabPageTISE.ResumeLayout(False)
        Me.UiTabPageTISE.PerformLayout()
        CType(Me.txtNAZIONESE.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GBNomeCognome.ResumeLayout(False)
        Me.GBNomeCognome.PerformLayout()
        Me.GBDenominazioneLR.ResumeLayout(False)
        Me.GBDenominazioneLR.PerformLayout()
        Me.UiTabPage2.ResumeLayout(False)
        Me.UiTabPage2.PerformLayout()
        CType(Me.cmbDivisa.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTipoDoc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIMPORTOTOTALEDOCUMENTO.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiTabDG.ResumeLayout(False)
        Me.UiTabDatiCassaP.ResumeLayout(False)
        CType(Me.grCassapControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grCassapView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grCassapCombo0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAliquota, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIMPORTOCASSA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIMPONIBILECASSA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtALIQUOTAIVA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRITENUTAgrp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grCassapCombo1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdEliminagrCassap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiTabPageScmagg.ResumeLayout(False)
        CType(Me.grScontiControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grScontiView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grScontiCombo0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPERCENTUALESCONTO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIMPORTOSCONTO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grSconticmbElimina, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTIPOSCONTO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiTabPageAltriDati.ResumeLayout(False)
        Me.UiTabPageAltriDati.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.txtVEICOLODATA.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiTabPageRett.ResumeLayout(False)
        Me.UiTabPageRett.PerformLayout()
        Me.gbRitentua.ResumeLayout(False)
        Me.gbRitentua.PerformLayout()
        CType(Me.grRitenuteControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grRitenuteView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbCAUSALEPAGAMENTO.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTipoRitenuta.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiTabPage8.ResumeLayout(False)
        Me.UiTab1.ResumeLayout(False)
        Me.UiTabPage14.ResumeLayout(False)
        Me.UiTabPage15.ResumeLayout(False)
        Me.UiTabPage16.ResumeLayout(False)
        Me.UiTabPage17.ResumeLayout(False)
        Me.UiTabPage18.ResumeLayout(False)
        Me.UiTabPage20.ResumeLayout(False)
        CType(Me.grDDTControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grDDTView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNrDDT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDataDDT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grDDTcmdElimina, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiTabPage3.ResumeLayout(False)
        Me.UiTabPage3.PerformLayout()
        Me.UiTabPage4.ResumeLayout(False)
        Me.UiTabPage4.PerformLayout()
        CType(Me.cmbTipoResa.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStatoVettore.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOraRitiro.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOraConsegna.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox2.ResumeLayout(False)
        Me.UiGroupBox2.PerformLayout()
        CType(Me.txtStatoResa.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPersona.ResumeLayout(False)
        Me.gbPersona.PerformLayout()
        Me.gbRagSoc.ResumeLayout(False)
        Me.gbRagSoc.PerformLayout()
        CType(Me.txtDATACONSEGNA.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDATAINIZIOTRASPORTO.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDATARITIRO.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiTabPage11.ResumeLayout(False)
        Me.UiTabBS.ResumeLayout(False)
        Me.UiTabPageCorpo.ResumeLayout(False)
        CType(Me.grLineeControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grLineeView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiTabPageDatiRiepilogo.ResumeLayout(False)
        CType(Me.grRiepilogobsControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grRiepilogobsView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIVARiepilogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grbRiepilogobsCombo0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSpeseAccgRiepilogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtArrotondamentogRiepilogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtImponImportogRiepilogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtImpostagRiepilogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtEsigibilita, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNormaRifgRiepilogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDescrizionegRiepilogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCodNaturagRiepilogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiTabPage19.ResumeLayout(False)
        CType(Me.GridPagamentoControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridPagamentoView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grPagamentoCombo0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBeneficiarioPagamento, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grPagamentoCombo1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDataRifPag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtGiorniPagamento, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtScadenzaPagS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtImportoPag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtUffPostalePag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCognomeq, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNomeQPag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCFQPag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTITOLOQpag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIstitutoPag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIBANPag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtABIpag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TXTCABPag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBIC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtScontoPag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDataLimitePag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPenalePag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDatapenale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCodicePag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grPagamentocmbElimina, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiTabPage21.ResumeLayout(False)
        CType(Me.BarMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox3.ResumeLayout(False)
        Me.UiGroupBox3.PerformLayout()
        CType(Me.MDESTRO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
