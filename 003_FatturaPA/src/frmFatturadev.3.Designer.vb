Imports DevExpress.XtraEditors.Repository
Imports System.ComponentModel
Partial Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFatturadev))
        Dim EditorButtonImageOptions4 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject29 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject30 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject31 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject32 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.gbRitentua.Controls.Add(Me.txtIMPORTORITENUTA)
        Me.gbRitentua.Controls.Add(Me.txtALIQUOTARITENUTA)
        Me.gbRitentua.Controls.Add(Me.Label3)
        Me.gbRitentua.Controls.Add(Me.Label49)
        Me.gbRitentua.Controls.Add(Me.Label48)
        Me.gbRitentua.Controls.Add(Me.Label47)
        Me.gbRitentua.Location = New System.Drawing.Point(14, 57)
        Me.gbRitentua.Name = "gbRitentua"
        Me.gbRitentua.Size = New System.Drawing.Size(857, 198)
        Me.gbRitentua.TabIndex = 8
        Me.gbRitentua.TabStop = False
        Me.gbRitentua.Text = "Ritenuta"
        '
        'grRitenuteControl
        '
        Me.grRitenuteControl.Location = New System.Drawing.Point(11, 78)
        Me.grRitenuteControl.MainView = Me.grRitenuteView
        Me.grRitenuteControl.Name = "grRitenuteControl"
        Me.grRitenuteControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.GrRitenuteCombo0, Me.txtRitAliquota, Me.txtRitImporto, Me.GrRitenuteCombo1, Me.grRitenuteElimina})
        Me.grRitenuteControl.Size = New System.Drawing.Size(842, 114)
        Me.grRitenuteControl.TabIndex = 9
        Me.grRitenuteControl.ToolTipController = Me.ToolTipControllerNuovo
        Me.grRitenuteControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grRitenuteView})
        '
        'grRitenuteView
        '
        Me.grRitenuteView.ActiveFilterEnabled = False
        Me.grRitenuteView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ColumnTiporitenuta, Me.ColumnAliquota, Me.ColumnImporto, Me.ColumnCausalepagamento, Me.ColumnElimina})
        Me.grRitenuteView.GridControl = Me.grRitenuteControl
        Me.grRitenuteView.Name = "grRitenuteView"
        Me.grRitenuteView.NewItemRowText = "Clicca qui per aggiungere una nuova linea"
        Me.grRitenuteView.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.Click
        Me.grRitenuteView.OptionsBehavior.ImmediateUpdateRowPosition = False
        Me.grRitenuteView.OptionsCustomization.AllowFilter = False
        Me.grRitenuteView.OptionsFilter.AllowFilterEditor = False
        Me.grRitenuteView.OptionsNavigation.AutoFocusNewRow = True
        Me.grRitenuteView.OptionsView.ShowGroupPanel = False
        Me.grRitenuteView.OptionsView.ShowIndicator = False
        '
        'ColumnTiporitenuta
        '
        Me.ColumnTiporitenuta.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ColumnTiporitenuta.AppearanceCell.Options.UseBackColor = True
        Me.ColumnTiporitenuta.Caption = "Tipo ritenuta"
        Me.ColumnTiporitenuta.ColumnEdit = Me.GrRitenuteCombo0
        Me.ColumnTiporitenuta.FieldName = "TIPORITENUTA"
        Me.ColumnTiporitenuta.Name = "ColumnTiporitenuta"
        Me.ColumnTiporitenuta.Visible = True
        Me.ColumnTiporitenuta.VisibleIndex = 0
        Me.ColumnTiporitenuta.Width = 164
        '
        'ColumnAliquota
        '
        Me.ColumnAliquota.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ColumnAliquota.AppearanceCell.Options.UseBackColor = True
        Me.ColumnAliquota.Caption = "Aliquota"
        Me.ColumnAliquota.ColumnEdit = Me.txtRitAliquota
        Me.ColumnAliquota.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.ColumnAliquota.FieldName = "ALIQUOTARITENUTA"
        Me.ColumnAliquota.Name = "ColumnAliquota"
        Me.ColumnAliquota.Visible = True
        Me.ColumnAliquota.VisibleIndex = 1
        Me.ColumnAliquota.Width = 164
        '
        'ColumnImporto
        '
        Me.ColumnImporto.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ColumnImporto.AppearanceCell.Options.UseBackColor = True
        Me.ColumnImporto.Caption = "Importo"
        Me.ColumnImporto.ColumnEdit = Me.txtRitImporto
        Me.ColumnImporto.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.ColumnImporto.FieldName = "IMPORTORITENUTA"
        Me.ColumnImporto.Name = "ColumnImporto"
        Me.ColumnImporto.OptionsColumn.AllowEdit = False
        Me.ColumnImporto.Visible = True
        Me.ColumnImporto.VisibleIndex = 2
        Me.ColumnImporto.Width = 164
        '
        'ColumnCausalepagamento
        '
        Me.ColumnCausalepagamento.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ColumnCausalepagamento.AppearanceCell.Options.UseBackColor = True
        Me.ColumnCausalepagamento.Caption = "Causale pagamento"
        Me.ColumnCausalepagamento.ColumnEdit = Me.GrRitenuteCombo1
        Me.ColumnCausalepagamento.CustomizationCaption = "Causalepagamento"
        Me.ColumnCausalepagamento.FieldName = "CAUSALEPAGAMENTO"
        Me.ColumnCausalepagamento.Name = "ColumnCausalepagamento"
        Me.ColumnCausalepagamento.Visible = True
        Me.ColumnCausalepagamento.VisibleIndex = 3
        Me.ColumnCausalepagamento.Width = 309
        '
        'ColumnElimina
        '
        Me.ColumnElimina.Caption = "   "
        Me.ColumnElimina.ColumnEdit = Me.grRitenuteElimina
        Me.ColumnElimina.Name = "ColumnElimina"
        Me.ColumnElimina.Visible = True
        Me.ColumnElimina.VisibleIndex = 4
        Me.ColumnElimina.Width = 22
        '
        'cmbCAUSALEPAGAMENTO
        '
        Me.cmbCAUSALEPAGAMENTO.Location = New System.Drawing.Point(388, 32)
        Me.cmbCAUSALEPAGAMENTO.Name = "cmbCAUSALEPAGAMENTO"
        Me.cmbCAUSALEPAGAMENTO.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbCAUSALEPAGAMENTO.Properties.NullText = "(None)"
        Me.cmbCAUSALEPAGAMENTO.Properties.ShowAllResourcesItem = False
        Me.cmbCAUSALEPAGAMENTO.Properties.ShowNoneResourcesItem = False
        Me.cmbCAUSALEPAGAMENTO.ShowAllResourcesItem = False
        Me.cmbCAUSALEPAGAMENTO.ShowNoneResourcesItem = False
        Me.cmbCAUSALEPAGAMENTO.Size = New System.Drawing.Size(353, 20)
        Me.cmbCAUSALEPAGAMENTO.TabIndex = 7
        '
        'cmbTipoRitenuta
        '
        Me.cmbTipoRitenuta.Location = New System.Drawing.Point(11, 32)
        Me.cmbTipoRitenuta.Name = "cmbTipoRitenuta"
        Me.cmbTipoRitenuta.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbTipoRitenuta.Properties.NullText = "(None)"
        Me.cmbTipoRitenuta.Properties.ShowAllResourcesItem = False
        Me.cmbTipoRitenuta.Properties.ShowNoneResourcesItem = False
        Me.cmbTipoRitenuta.ShowAllResourcesItem = False
        Me.cmbTipoRitenuta.ShowNoneResourcesItem = False
        Me.cmbTipoRitenuta.Size = New System.Drawing.Size(170, 20)
        Me.cmbTipoRitenuta.TabIndex = 1
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.BackColor = System.Drawing.Color.Transparent
        Me.Label78.Location = New System.Drawing.Point(12, 62)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(75, 13)
        Me.Label78.TabIndex = 8
        Me.Label78.Text = "Altre ritenute:"
        '
        'txtIMPORTORITENUTA
        '
        Me.txtIMPORTORITENUTA.Enabled = False
        Me.txtIMPORTORITENUTA.Location = New System.Drawing.Point(297, 32)
        Me.txtIMPORTORITENUTA.MaxLength = 15
        Me.txtIMPORTORITENUTA.Name = "txtIMPORTORITENUTA"
        Me.txtIMPORTORITENUTA.Size = New System.Drawing.Size(83, 21)
        Me.txtIMPORTORITENUTA.TabIndex = 5
        '
        'txtALIQUOTARITENUTA
        '
        Me.txtALIQUOTARITENUTA.Location = New System.Drawing.Point(204, 32)
        Me.txtALIQUOTARITENUTA.MaxLength = 15
        Me.txtALIQUOTARITENUTA.Name = "txtALIQUOTARITENUTA"
        Me.txtALIQUOTARITENUTA.Size = New System.Drawing.Size(83, 21)
        Me.txtALIQUOTARITENUTA.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Tipo ritenuta:"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.BackColor = System.Drawing.Color.Transparent
        Me.Label49.Location = New System.Drawing.Point(385, 16)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(102, 13)
        Me.Label49.TabIndex = 6
        Me.Label49.Text = "Causale pagamento"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.BackColor = System.Drawing.Color.Transparent
        Me.Label48.Location = New System.Drawing.Point(201, 16)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(91, 13)
        Me.Label48.TabIndex = 2
        Me.Label48.Text = "Aliquota ritenuta:"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.BackColor = System.Drawing.Color.Transparent
        Me.Label47.Location = New System.Drawing.Point(294, 16)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(90, 13)
        Me.Label47.TabIndex = 4
        Me.Label47.Text = "Importo ritenuta:"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.BackColor = System.Drawing.Color.Transparent
        Me.Label57.Location = New System.Drawing.Point(341, 286)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(90, 13)
        Me.Label57.TabIndex = 16
        Me.Label57.Text = "Arrotondamento:"
        '
        'chkART73
        '
        Me.chkART73.AutoSize = True
        Me.chkART73.BackColor = System.Drawing.Color.Transparent
        Me.chkART73.Location = New System.Drawing.Point(628, 302)
        Me.chkART73.Name = "chkART73"
        Me.chkART73.Size = New System.Drawing.Size(134, 17)
        Me.chkART73.TabIndex = 19
        Me.chkART73.Text = "Art.73 del DPR 633/72"
        Me.chkART73.UseVisualStyleBackColor = False
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.BackColor = System.Drawing.Color.Transparent
        Me.Label61.Location = New System.Drawing.Point(12, 286)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(177, 13)
        Me.Label61.TabIndex = 12
        Me.Label61.Text = "Descrizione causale del documento:"
        '
        'txtDescCAUSALE
        '
        Me.txtDescCAUSALE.Location = New System.Drawing.Point(12, 302)
        Me.txtDescCAUSALE.MaxLength = 200
        Me.txtDescCAUSALE.Name = "txtDescCAUSALE"
        Me.txtDescCAUSALE.Size = New System.Drawing.Size(200, 21)
        Me.txtDescCAUSALE.TabIndex = 13
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.BackColor = System.Drawing.Color.Transparent
        Me.Label60.Location = New System.Drawing.Point(216, 286)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(126, 13)
        Me.Label60.TabIndex = 14
        Me.Label60.Text = "Importo tot. documento:"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.BackColor = System.Drawing.Color.Transparent
        Me.Label45.Location = New System.Drawing.Point(354, 15)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(34, 13)
        Me.Label45.TabIndex = 4
        Me.Label45.Text = "Data:"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.BackColor = System.Drawing.Color.Transparent
        Me.Label44.Location = New System.Drawing.Point(11, 15)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(83, 13)
        Me.Label44.TabIndex = 0
        Me.Label44.Text = "Tipo documento"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(459, 15)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 13)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Numero:"
        '
        'txtNUMERO
        '
        Me.txtNUMERO.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtNUMERO.Location = New System.Drawing.Point(459, 31)
        Me.txtNUMERO.MaxLength = 20
        Me.txtNUMERO.Name = "txtNUMERO"
        Me.txtNUMERO.ReadOnly = True
        Me.txtNUMERO.Size = New System.Drawing.Size(200, 21)
        Me.txtNUMERO.TabIndex = 7
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Location = New System.Drawing.Point(277, 15)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(39, 13)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "Divisa:"
        '
        'UiTabPage8
        '
        Me.UiTabPage8.Controls.Add(Me.UiTab1)
        Me.UiTabPage8.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPage8.Name = "UiTabPage8"
        Me.UiTabPage8.Size = New System.Drawing.Size(879, 501)
        Me.UiTabPage8.TabIndex = 2
        Me.UiTabPage8.TabStop = True
        Me.UiTabPage8.Text = "Dati documento Correlati"
        '
        'UiTab1
        '
        Me.UiTab1.Controls.Add(Me.UiTabPage14)
        Me.UiTab1.Controls.Add(Me.UiTabPage15)
        Me.UiTab1.Controls.Add(Me.UiTabPage16)
        Me.UiTab1.Controls.Add(Me.UiTabPage17)
        Me.UiTab1.Controls.Add(Me.UiTabPage18)
        Me.UiTab1.Controls.Add(Me.UiTabPage20)
        Me.UiTab1.Controls.Add(Me.UiTabPage3)
        Me.UiTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UiTab1.Location = New System.Drawing.Point(0, 0)
        Me.UiTab1.Name = "UiTab1"
        Me.UiTab1.SelectedIndex = 0
        Me.UiTab1.Size = New System.Drawing.Size(879, 501)
        Me.UiTab1.TabIndex = 0
        '
        'UiTabPage14
        '
        Me.UiTabPage14.Controls.Add(Me.LCOrdini)
        Me.UiTabPage14.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPage14.Name = "UiTabPage14"
        Me.UiTabPage14.Size = New System.Drawing.Size(871, 475)
        Me.UiTabPage14.TabIndex = 0
        Me.UiTabPage14.TabStop = True
        Me.UiTabPage14.Text = "Ordine acquisto"
        '
        'LCOrdini
        '
        Me.LCOrdini.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LCOrdini.Location = New System.Drawing.Point(0, 0)
        Me.LCOrdini.Name = "LCOrdini"
        Me.LCOrdini.Size = New System.Drawing.Size(871, 475)
        Me.LCOrdini.TabIndex = 0
        '
        'UiTabPage15
        '
        Me.UiTabPage15.Controls.Add(Me.LCContratto)
        Me.UiTabPage15.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPage15.Name = "UiTabPage15"
        Me.UiTabPage15.Size = New System.Drawing.Size(871, 475)
        Me.UiTabPage15.TabIndex = 1
        Me.UiTabPage15.TabStop = True
        Me.UiTabPage15.Text = "Contratto"
        '
        'LCContratto
        '
        Me.LCContratto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LCContratto.Location = New System.Drawing.Point(0, 0)
        Me.LCContratto.Name = "LCContratto"
        Me.LCContratto.Size = New System.Drawing.Size(871, 475)
        Me.LCContratto.TabIndex = 0
        '
        'UiTabPage16
        '
        Me.UiTabPage16.Controls.Add(Me.LCConvenzione)
        Me.UiTabPage16.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPage16.Name = "UiTabPage16"
        Me.UiTabPage16.Size = New System.Drawing.Size(871, 475)
        Me.UiTabPage16.TabIndex = 2
        Me.UiTabPage16.TabStop = True
        Me.UiTabPage16.Text = "Convenzione"
        '
        'LCConvenzione
        '
        Me.LCConvenzione.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LCConvenzione.Location = New System.Drawing.Point(0, 0)
        Me.LCConvenzione.Name = "LCConvenzione"
        Me.LCConvenzione.Size = New System.Drawing.Size(871, 475)
        Me.LCConvenzione.TabIndex = 0
        '
        'UiTabPage17
        '
        Me.UiTabPage17.Controls.Add(Me.LCRicezione)
        Me.UiTabPage17.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPage17.Name = "UiTabPage17"
        Me.UiTabPage17.Size = New System.Drawing.Size(871, 475)
        Me.UiTabPage17.TabIndex = 3
        Me.UiTabPage17.TabStop = True
        Me.UiTabPage17.Text = "Ricezione"
        '
        'LCRicezione
        '
        Me.LCRicezione.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LCRicezione.Location = New System.Drawing.Point(0, 0)
        Me.LCRicezione.Name = "LCRicezione"
        Me.LCRicezione.Size = New System.Drawing.Size(871, 475)
        Me.LCRicezione.TabIndex = 0
        '
        'UiTabPage18
        '
        Me.UiTabPage18.Controls.Add(Me.LCFattureCollegate)
        Me.UiTabPage18.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPage18.Name = "UiTabPage18"
        Me.UiTabPage18.Size = New System.Drawing.Size(871, 475)
        Me.UiTabPage18.TabIndex = 4
        Me.UiTabPage18.TabStop = True
        Me.UiTabPage18.Text = "Fatture collegate"
        '
        'LCFattureCollegate
        '
        Me.LCFattureCollegate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LCFattureCollegate.Location = New System.Drawing.Point(0, 0)
        Me.LCFattureCollegate.Name = "LCFattureCollegate"
        Me.LCFattureCollegate.Size = New System.Drawing.Size(871, 475)
        Me.LCFattureCollegate.TabIndex = 0
        '
        'UiTabPage20
        '
        Me.UiTabPage20.Controls.Add(Me.grDDTControl)
        Me.UiTabPage20.Controls.Add(Me.cmdEliminaLinea)
        Me.UiTabPage20.Controls.Add(Me.cmdInserisciLinea)
        Me.UiTabPage20.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPage20.Name = "UiTabPage20"
        Me.UiTabPage20.Size = New System.Drawing.Size(871, 475)
        Me.UiTabPage20.TabIndex = 5
        Me.UiTabPage20.TabStop = True
        Me.UiTabPage20.Text = "DDT"
        '
        'grDDTControl
        '
        Me.grDDTControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grDDTControl.Location = New System.Drawing.Point(0, 0)
        Me.grDDTControl.MainView = Me.grDDTView
        Me.grDDTControl.Name = "grDDTControl"
        Me.grDDTControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.txtNrDDT, Me.txtDataDDT, Me.grDDTcmdElimina})
        Me.grDDTControl.Size = New System.Drawing.Size(871, 475)
        Me.grDDTControl.TabIndex = 79
        Me.grDDTControl.ToolTipController = Me.ToolTipControllerNuovo
        Me.grDDTControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grDDTView})
        '
        'grDDTView
        '
        Me.grDDTView.ActiveFilterEnabled = False
        Me.grDDTView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn2, Me.GridColumn3, Me.GridColumn8})
        Me.grDDTView.GridControl = Me.grDDTControl
        Me.grDDTView.Name = "grDDTView"
        Me.grDDTView.NewItemRowText = "Clicca qui per aggiungere una nuova riga"
        Me.grDDTView.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.MouseDownFocused
        Me.grDDTView.OptionsBehavior.ImmediateUpdateRowPosition = False
        Me.grDDTView.OptionsCustomization.AllowFilter = False
        Me.grDDTView.OptionsFilter.AllowFilterEditor = False
        Me.grDDTView.OptionsNavigation.AutoFocusNewRow = True
        Me.grDDTView.OptionsView.ShowGroupPanel = False
        Me.grDDTView.OptionsView.ShowIndicator = False
        '
        'GridColumn2
        '
        Me.GridColumn2.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GridColumn2.AppearanceCell.Options.UseBackColor = True
        Me.GridColumn2.Caption = "Nr.DDT"
        Me.GridColumn2.ColumnEdit = Me.txtNrDDT
        Me.GridColumn2.FieldName = "NUMERODDT"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.AllowMove = False
        Me.GridColumn2.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn2.UnboundDataType = GetType(String)
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        Me.GridColumn2.Width = 164
        '
        'txtNrDDT
        '
        Me.txtNrDDT.AutoHeight = False
        Me.txtNrDDT.Name = "txtNrDDT"
        '
        'GridColumn3
        '
        Me.GridColumn3.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GridColumn3.AppearanceCell.Options.UseBackColor = True
        Me.GridColumn3.Caption = "Data DDT"
        Me.GridColumn3.ColumnEdit = Me.txtDataDDT
        Me.GridColumn3.DisplayFormat.FormatString = "d"
        Me.GridColumn3.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumn3.FieldName = "DATADDT"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowMove = False
        Me.GridColumn3.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn3.UnboundDataType = GetType(String)
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 2
        Me.GridColumn3.Width = 164
        '
        'txtDataDDT
        '
        Me.txtDataDDT.AutoHeight = False
        Me.txtDataDDT.Name = "txtDataDDT"
        '
        'GridColumn8
        '
        Me.GridColumn8.Caption = "   "
        Me.GridColumn8.ColumnEdit = Me.grDDTcmdElimina
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.OptionsColumn.AllowMove = False
        Me.GridColumn8.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 0
        Me.GridColumn8.Width = 22
        '
        'grDDTcmdElimina
        '
        Me.grDDTcmdElimina.AutoHeight = False
        EditorButtonImageOptions4.Image = CType(resources.GetObject("EditorButtonImageOptions4.Image"), System.Drawing.Image)
        Me.grDDTcmdElimina.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, EditorButtonImageOptions4, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject29, SerializableAppearanceObject30, SerializableAppearanceObject31, SerializableAppearanceObject32, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.grDDTcmdElimina.Name = "grDDTcmdElimina"
        Me.grDDTcmdElimina.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'cmdEliminaLinea
        '
        Me.cmdEliminaLinea.Location = New System.Drawing.Point(143, 7)
        Me.cmdEliminaLinea.Name = "cmdEliminaLinea"
        Me.cmdEliminaLinea.Size = New System.Drawing.Size(115, 22)
        Me.cmdEliminaLinea.TabIndex = 9
        Me.cmdEliminaLinea.Text = "Elimina linea"
        '
        'cmdInserisciLinea
        '
        Me.cmdInserisciLinea.Location = New System.Drawing.Point(7, 7)
        Me.cmdInserisciLinea.Name = "cmdInserisciLinea"
        Me.cmdInserisciLinea.Size = New System.Drawing.Size(115, 22)
        Me.cmdInserisciLinea.TabIndex = 8
        Me.cmdInserisciLinea.Text = "Aggiungi linea"
        '
        'UiTabPage3
        '
        Me.UiTabPage3.Controls.Add(Me.txtDATAFATTURAPRINCIPALE)
        Me.UiTabPage3.Controls.Add(Me.Label100)
        Me.UiTabPage3.Controls.Add(Me.Label101)
        Me.UiTabPage3.Controls.Add(Me.txtNUMEROFATTURAPRINCIPALE)
        Me.UiTabPage3.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPage3.Name = "UiTabPage3"
        Me.UiTabPage3.Size = New System.Drawing.Size(871, 475)
        Me.UiTabPage3.TabIndex = 6
        Me.UiTabPage3.TabStop = True
        Me.UiTabPage3.Text = "Fattura principale"
        '
        'txtDATAFATTURAPRINCIPALE
        '
        Me.txtDATAFATTURAPRINCIPALE.Location = New System.Drawing.Point(219, 27)
        Me.txtDATAFATTURAPRINCIPALE.MaxLength = 14
        Me.txtDATAFATTURAPRINCIPALE.Name = "txtDATAFATTURAPRINCIPALE"
        Me.txtDATAFATTURAPRINCIPALE.Size = New System.Drawing.Size(111, 21)
        Me.txtDATAFATTURAPRINCIPALE.TabIndex = 125
        '
        'Label100
        '
        Me.Label100.AutoSize = True
        Me.Label100.BackColor = System.Drawing.Color.Transparent
        Me.Label100.Location = New System.Drawing.Point(216, 11)
        Me.Label100.Name = "Label100"
        Me.Label100.Size = New System.Drawing.Size(119, 13)
        Me.Label100.TabIndex = 124
        Me.Label100.Text = "Data fattura principale:"
        '
        'Label101
        '
        Me.Label101.AutoSize = True
        Me.Label101.BackColor = System.Drawing.Color.Transparent
        Me.Label101.Location = New System.Drawing.Point(10, 11)
        Me.Label101.Name = "Label101"
        Me.Label101.Size = New System.Drawing.Size(133, 13)
        Me.Label101.TabIndex = 121
        Me.Label101.Text = "Numero fattura principale:"
        '
        'txtNUMEROFATTURAPRINCIPALE
        '
        Me.txtNUMEROFATTURAPRINCIPALE.Location = New System.Drawing.Point(10, 27)
        Me.txtNUMEROFATTURAPRINCIPALE.MaxLength = 20
        Me.txtNUMEROFATTURAPRINCIPALE.Name = "txtNUMEROFATTURAPRINCIPALE"
        Me.txtNUMEROFATTURAPRINCIPALE.Size = New System.Drawing.Size(200, 21)
        Me.txtNUMEROFATTURAPRINCIPALE.TabIndex = 122
        '
        'UiTabPage4
        '
        Me.UiTabPage4.Controls.Add(Me.cmbTipoResa)
        Me.UiTabPage4.Controls.Add(Me.txtStatoVettore)
        Me.UiTabPage4.Controls.Add(Me.txtNazioneVettore)
        Me.UiTabPage4.Controls.Add(Me.txtOraRitiro)
        Me.UiTabPage4.Controls.Add(Me.txtOraConsegna)
        Me.UiTabPage4.Controls.Add(Me.Label53)
        Me.UiTabPage4.Controls.Add(Me.UiGroupBox2)
        Me.UiTabPage4.Controls.Add(Me.Label32)
        Me.UiTabPage4.Controls.Add(Me.Label31)
        Me.UiTabPage4.Controls.Add(Me.txtPesoNetto)
        Me.UiTabPage4.Controls.Add(Me.txtPesoLordo)
        Me.UiTabPage4.Controls.Add(Me.Label30)
        Me.UiTabPage4.Controls.Add(Me.txtDescrizione)
        Me.UiTabPage4.Controls.Add(Me.Label29)
        Me.UiTabPage4.Controls.Add(Me.txtNUMEROCOLLI)
        Me.UiTabPage4.Controls.Add(Me.Label28)
        Me.UiTabPage4.Controls.Add(Me.txtNumeroLicenzaGuida)
        Me.UiTabPage4.Controls.Add(Me.Label27)
        Me.UiTabPage4.Controls.Add(Me.gbPersona)
        Me.UiTabPage4.Controls.Add(Me.gbRagSoc)
        Me.UiTabPage4.Controls.Add(Me.chkResa)
        Me.UiTabPage4.Controls.Add(Me.Label24)
        Me.UiTabPage4.Controls.Add(Me.txtCodiceFiscaleVettore)
        Me.UiTabPage4.Controls.Add(Me.txtpartitaIVAVettore)
        Me.UiTabPage4.Controls.Add(Me.Label25)
        Me.UiTabPage4.Controls.Add(Me.Label26)
        Me.UiTabPage4.Controls.Add(Me.txtEoriVettore)
        Me.UiTabPage4.Controls.Add(Me.Label98)
        Me.UiTabPage4.Controls.Add(Me.txtDATACONSEGNA)
        Me.UiTabPage4.Controls.Add(Me.Label90)
        Me.UiTabPage4.Controls.Add(Me.txtDATAINIZIOTRASPORTO)
        Me.UiTabPage4.Controls.Add(Me.Label89)
        Me.UiTabPage4.Controls.Add(Me.txtDATARITIRO)
        Me.UiTabPage4.Controls.Add(Me.Label88)
        Me.UiTabPage4.Controls.Add(Me.Label87)
        Me.UiTabPage4.Controls.Add(Me.Label86)
        Me.UiTabPage4.Controls.Add(Me.txtUMP)
        Me.UiTabPage4.Controls.Add(Me.Label85)
        Me.UiTabPage4.Controls.Add(Me.txtCausaleTrasporto)
        Me.UiTabPage4.Controls.Add(Me.Label83)
        Me.UiTabPage4.Controls.Add(Me.txtMezzoTrasporto)
        Me.UiTabPage4.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPage4.MinimumSize = New System.Drawing.Size(870, 489)
        Me.UiTabPage4.Name = "UiTabPage4"
        Me.UiTabPage4.Size = New System.Drawing.Size(879, 501)
        Me.UiTabPage4.TabIndex = 3
        Me.UiTabPage4.TabStop = True
        Me.UiTabPage4.Text = "Dati del trasporto"
        '
        'cmbTipoResa
        '
        Me.cmbTipoResa.Location = New System.Drawing.Point(130, 291)
        Me.cmbTipoResa.Name = "cmbTipoResa"
        Me.cmbTipoResa.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbTipoResa.Properties.NullText = "(None)"
        Me.cmbTipoResa.Properties.ShowAllResourcesItem = False
        Me.cmbTipoResa.Properties.ShowNoneResourcesItem = False
        Me.cmbTipoResa.ShowAllResourcesItem = False
        Me.cmbTipoResa.ShowNoneResourcesItem = False
        Me.cmbTipoResa.Size = New System.Drawing.Size(353, 20)
        Me.cmbTipoResa.TabIndex = 35
        '
        'txtStatoVettore
        '
        Me.txtStatoVettore.EditValue = ""
        Me.txtStatoVettore.Location = New System.Drawing.Point(699, 30)
        Me.txtStatoVettore.Name = "txtStatoVettore"
        Me.txtStatoVettore.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtStatoVettore.Properties.MaxLength = 2
        Me.txtStatoVettore.Size = New System.Drawing.Size(58, 20)
        Me.txtStatoVettore.TabIndex = 8
        '
        'txtNazioneVettore
        '
        Me.txtNazioneVettore.Location = New System.Drawing.Point(763, 30)
        Me.txtNazioneVettore.MaxLength = 80
        Me.txtNazioneVettore.Name = "txtNazioneVettore"
        Me.txtNazioneVettore.ReadOnly = True
        Me.txtNazioneVettore.Size = New System.Drawing.Size(96, 21)
        Me.txtNazioneVettore.TabIndex = 9
        '
        'txtOraRitiro
        '
        Me.txtOraRitiro.Location = New System.Drawing.Point(558, 265)
        Me.txtOraRitiro.Name = "txtOraRitiro"
        Me.txtOraRitiro.Properties.MaxLength = 10
        Me.txtOraRitiro.Properties.NullText = "oo:mm"
        Me.txtOraRitiro.Size = New System.Drawing.Size(76, 20)
        Me.txtOraRitiro.TabIndex = 31
        '
        'txtOraConsegna
        '
        Me.txtOraConsegna.Location = New System.Drawing.Point(290, 446)
        Me.txtOraConsegna.Name = "txtOraConsegna"
        Me.txtOraConsegna.Properties.MaxLength = 10
        Me.txtOraConsegna.Properties.NullText = "oo:mm"
        Me.txtOraConsegna.Size = New System.Drawing.Size(96, 20)
        Me.txtOraConsegna.TabIndex = 40
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.BackColor = System.Drawing.Color.Transparent
        Me.Label53.Location = New System.Drawing.Point(207, 446)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(78, 13)
        Me.Label53.TabIndex = 39
        Me.Label53.Text = "Ora consegna:"
        '
        'UiGroupBox2
        '
        Me.UiGroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox2.Controls.Add(Me.txtStatoResa)
        Me.UiGroupBox2.Controls.Add(Me.Label33)
        Me.UiGroupBox2.Controls.Add(Me.Label38)
        Me.UiGroupBox2.Controls.Add(Me.txtIndirizzoResa)
        Me.UiGroupBox2.Controls.Add(Me.Label43)
        Me.UiGroupBox2.Controls.Add(Me.txtNumeroResa)
        Me.UiGroupBox2.Controls.Add(Me.Label46)
        Me.UiGroupBox2.Controls.Add(Me.txtComuneResa)
        Me.UiGroupBox2.Controls.Add(Me.Label51)
        Me.UiGroupBox2.Controls.Add(Me.txtCAPResa)
        Me.UiGroupBox2.Controls.Add(Me.Label52)
        Me.UiGroupBox2.Controls.Add(Me.txtProvResa)
        Me.UiGroupBox2.Location = New System.Drawing.Point(18, 317)
        Me.UiGroupBox2.Name = "UiGroupBox2"
        Me.UiGroupBox2.Size = New System.Drawing.Size(837, 114)
        Me.UiGroupBox2.TabIndex = 36
        Me.UiGroupBox2.TabStop = False
        Me.UiGroupBox2.Text = "RESA:"
        '
        'txtStatoResa
        '
        Me.txtStatoResa.EditValue = ""
        Me.txtStatoResa.Location = New System.Drawing.Point(720, 74)
        Me.txtStatoResa.Name = "txtStatoResa"
        Me.txtStatoResa.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtStatoResa.Properties.MaxLength = 2
        Me.txtStatoResa.Size = New System.Drawing.Size(58, 20)
        Me.txtStatoResa.TabIndex = 11
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.BackColor = System.Drawing.Color.Transparent
        Me.Label33.Location = New System.Drawing.Point(722, 58)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(62, 13)
        Me.Label33.TabIndex = 10
        Me.Label33.Text = "Sigla Stato:"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.BackColor = System.Drawing.Color.Transparent
        Me.Label38.Location = New System.Drawing.Point(8, 16)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(51, 13)
        Me.Label38.TabIndex = 0
        Me.Label38.Text = "Indirizzo:"
        '
        'txtIndirizzoResa
        '
        Me.txtIndirizzoResa.Location = New System.Drawing.Point(9, 32)
        Me.txtIndirizzoResa.MaxLength = 60
        Me.txtIndirizzoResa.Name = "txtIndirizzoResa"
        Me.txtIndirizzoResa.Size = New System.Drawing.Size(400, 21)
        Me.txtIndirizzoResa.TabIndex = 1
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.BackColor = System.Drawing.Color.Transparent
        Me.Label43.Location = New System.Drawing.Point(415, 16)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(22, 13)
        Me.Label43.TabIndex = 2
        Me.Label43.Text = "N.:"
        '
        'txtNumeroResa
        '
        Me.txtNumeroResa.Location = New System.Drawing.Point(415, 32)
        Me.txtNumeroResa.MaxLength = 8
        Me.txtNumeroResa.Name = "txtNumeroResa"
        Me.txtNumeroResa.Size = New System.Drawing.Size(80, 21)
        Me.txtNumeroResa.TabIndex = 3
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.BackColor = System.Drawing.Color.Transparent
        Me.Label46.Location = New System.Drawing.Point(63, 58)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(46, 13)
        Me.Label46.TabIndex = 6
        Me.Label46.Text = "Comune"
        '
        'txtComuneResa
        '
        Me.txtComuneResa.Location = New System.Drawing.Point(65, 74)
        Me.txtComuneResa.MaxLength = 60
        Me.txtComuneResa.Name = "txtComuneResa"
        Me.txtComuneResa.Size = New System.Drawing.Size(600, 21)
        Me.txtComuneResa.TabIndex = 7
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.BackColor = System.Drawing.Color.Transparent
        Me.Label51.Location = New System.Drawing.Point(8, 58)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(31, 13)
        Me.Label51.TabIndex = 4
        Me.Label51.Text = "CAP:"
        '
        'txtCAPResa
        '
        Me.txtCAPResa.Location = New System.Drawing.Point(9, 74)
        Me.txtCAPResa.MaxLength = 5
        Me.txtCAPResa.Name = "txtCAPResa"
        Me.txtCAPResa.Size = New System.Drawing.Size(50, 21)
        Me.txtCAPResa.TabIndex = 5
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.BackColor = System.Drawing.Color.Transparent
        Me.Label52.Location = New System.Drawing.Point(666, 58)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(37, 13)
        Me.Label52.TabIndex = 8
        Me.Label52.Text = "Prov.:"
        '
        'txtProvResa
        '
        Me.txtProvResa.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtProvResa.Location = New System.Drawing.Point(671, 74)
        Me.txtProvResa.MaxLength = 2
        Me.txtProvResa.Name = "txtProvResa"
        Me.txtProvResa.Size = New System.Drawing.Size(43, 21)
        Me.txtProvResa.TabIndex = 9
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.BackColor = System.Drawing.Color.Transparent
        Me.Label32.Location = New System.Drawing.Point(14, 291)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(55, 13)
        Me.Label32.TabIndex = 34
        Me.Label32.Text = "Tipo resa:"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.BackColor = System.Drawing.Color.Transparent
        Me.Label31.Location = New System.Drawing.Point(492, 265)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(66, 13)
        Me.Label31.TabIndex = 30
        Me.Label31.Text = "Orario ritiro:"
        '
        'txtPesoNetto
        '
        Me.txtPesoNetto.Location = New System.Drawing.Point(276, 265)
        Me.txtPesoNetto.MaxLength = 10
        Me.txtPesoNetto.Name = "txtPesoNetto"
        Me.txtPesoNetto.Size = New System.Drawing.Size(53, 21)
        Me.txtPesoNetto.TabIndex = 27
        '
        'txtPesoLordo
        '
        Me.txtPesoLordo.Location = New System.Drawing.Point(130, 261)
        Me.txtPesoLordo.MaxLength = 10
        Me.txtPesoLordo.Name = "txtPesoLordo"
        Me.txtPesoLordo.Size = New System.Drawing.Size(69, 21)
        Me.txtPesoLordo.TabIndex = 25
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.BackColor = System.Drawing.Color.Transparent
        Me.Label30.Location = New System.Drawing.Point(239, 234)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(65, 13)
        Me.Label30.TabIndex = 20
        Me.Label30.Text = "Descrizione:"
        '
        'txtDescrizione
        '
        Me.txtDescrizione.Location = New System.Drawing.Point(310, 234)
        Me.txtDescrizione.MaxLength = 100
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.txtDescrizione.Size = New System.Drawing.Size(339, 21)
        Me.txtDescrizione.TabIndex = 21
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.BackColor = System.Drawing.Color.Transparent
        Me.Label29.Location = New System.Drawing.Point(14, 234)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(68, 13)
        Me.Label29.TabIndex = 18
        Me.Label29.Text = "Numero colli:"
        '
        'txtNUMEROCOLLI
        '
        Me.txtNUMEROCOLLI.Location = New System.Drawing.Point(130, 234)
        Me.txtNUMEROCOLLI.MaxLength = 10
        Me.txtNUMEROCOLLI.Name = "txtNUMEROCOLLI"
        Me.txtNUMEROCOLLI.Size = New System.Drawing.Size(100, 21)
        Me.txtNUMEROCOLLI.TabIndex = 19
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Location = New System.Drawing.Point(14, 152)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(112, 13)
        Me.Label28.TabIndex = 12
        Me.Label28.Text = "Numero licenza guida:"
        '
        'txtNumeroLicenzaGuida
        '
        Me.txtNumeroLicenzaGuida.Location = New System.Drawing.Point(132, 152)
        Me.txtNumeroLicenzaGuida.MaxLength = 20
        Me.txtNumeroLicenzaGuida.Name = "txtNumeroLicenzaGuida"
        Me.txtNumeroLicenzaGuida.Size = New System.Drawing.Size(100, 21)
        Me.txtNumeroLicenzaGuida.TabIndex = 13
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Location = New System.Drawing.Point(696, 14)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(62, 13)
        Me.Label27.TabIndex = 7
        Me.Label27.Text = "Sigla Stato:"
        '
        'gbPersona
        '
        Me.gbPersona.BackColor = System.Drawing.Color.Transparent
        Me.gbPersona.Controls.Add(Me.Label18)
        Me.gbPersona.Controls.Add(Me.txtCOGNOMEVettore)
        Me.gbPersona.Controls.Add(Me.txtNOMEVettore)
        Me.gbPersona.Controls.Add(Me.txtTITOLOVettore)
        Me.gbPersona.Controls.Add(Me.Label19)
        Me.gbPersona.Controls.Add(Me.Label23)
        Me.gbPersona.Enabled = False
        Me.gbPersona.Location = New System.Drawing.Point(15, 82)
        Me.gbPersona.Name = "gbPersona"
        Me.gbPersona.Size = New System.Drawing.Size(788, 64)
        Me.gbPersona.TabIndex = 11
        Me.gbPersona.TabStop = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Location = New System.Drawing.Point(6, 16)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(37, 13)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Titolo:"
        '
        'txtCOGNOMEVettore
        '
        Me.txtCOGNOMEVettore.Location = New System.Drawing.Point(433, 32)
        Me.txtCOGNOMEVettore.MaxLength = 60
        Me.txtCOGNOMEVettore.Name = "txtCOGNOMEVettore"
        Me.txtCOGNOMEVettore.Size = New System.Drawing.Size(349, 21)
        Me.txtCOGNOMEVettore.TabIndex = 5
        '
        'txtNOMEVettore
        '
        Me.txtNOMEVettore.Location = New System.Drawing.Point(115, 32)
        Me.txtNOMEVettore.MaxLength = 60
        Me.txtNOMEVettore.Name = "txtNOMEVettore"
        Me.txtNOMEVettore.Size = New System.Drawing.Size(312, 21)
        Me.txtNOMEVettore.TabIndex = 3
        '
        'txtTITOLOVettore
        '
        Me.txtTITOLOVettore.Location = New System.Drawing.Point(9, 32)
        Me.txtTITOLOVettore.MaxLength = 10
        Me.txtTITOLOVettore.Name = "txtTITOLOVettore"
        Me.txtTITOLOVettore.Size = New System.Drawing.Size(100, 21)
        Me.txtTITOLOVettore.TabIndex = 1
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Location = New System.Drawing.Point(112, 16)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(38, 13)
        Me.Label19.TabIndex = 2
        Me.Label19.Text = "Nome:"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Location = New System.Drawing.Point(430, 16)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(56, 13)
        Me.Label23.TabIndex = 4
        Me.Label23.Text = "Cognome:"
        '
        'gbRagSoc
        '
        Me.gbRagSoc.BackColor = System.Drawing.Color.Transparent
        Me.gbRagSoc.Controls.Add(Me.txtRagioneSocialeVettore)
        Me.gbRagSoc.Location = New System.Drawing.Point(11, 3)
        Me.gbRagSoc.Name = "gbRagSoc"
        Me.gbRagSoc.Size = New System.Drawing.Size(221, 56)
        Me.gbRagSoc.TabIndex = 0
        Me.gbRagSoc.TabStop = False
        Me.gbRagSoc.Text = "Denominazione/Ragione Sociale:"
        '
        'txtRagioneSocialeVettore
        '
        Me.txtRagioneSocialeVettore.Location = New System.Drawing.Point(6, 27)
        Me.txtRagioneSocialeVettore.MaxLength = 80
        Me.txtRagioneSocialeVettore.Name = "txtRagioneSocialeVettore"
        Me.txtRagioneSocialeVettore.Size = New System.Drawing.Size(201, 21)
        Me.txtRagioneSocialeVettore.TabIndex = 0
        '
        'chkResa
        '
        Me.chkResa.BackColor = System.Drawing.Color.Transparent
        Me.chkResa.Location = New System.Drawing.Point(15, 64)
        Me.chkResa.Name = "chkResa"
        Me.chkResa.Size = New System.Drawing.Size(104, 23)
        Me.chkResa.TabIndex = 10
        Me.chkResa.Text = "Persona fisica"
        Me.chkResa.UseVisualStyleBackColor = False
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Location = New System.Drawing.Point(238, 14)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(63, 13)
        Me.Label24.TabIndex = 1
        Me.Label24.Text = "Partita IVA:"
        '
        'txtCodiceFiscaleVettore
        '
        Me.txtCodiceFiscaleVettore.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCodiceFiscaleVettore.Location = New System.Drawing.Point(358, 30)
        Me.txtCodiceFiscaleVettore.MaxLength = 16
        Me.txtCodiceFiscaleVettore.Name = "txtCodiceFiscaleVettore"
        Me.txtCodiceFiscaleVettore.Size = New System.Drawing.Size(160, 21)
        Me.txtCodiceFiscaleVettore.TabIndex = 4
        '
        'txtpartitaIVAVettore
        '
        Me.txtpartitaIVAVettore.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtpartitaIVAVettore.Location = New System.Drawing.Point(242, 30)
        Me.txtpartitaIVAVettore.MaxLength = 11
        Me.txtpartitaIVAVettore.Name = "txtpartitaIVAVettore"
        Me.txtpartitaIVAVettore.Size = New System.Drawing.Size(110, 21)
        Me.txtpartitaIVAVettore.TabIndex = 2
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Location = New System.Drawing.Point(355, 14)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(76, 13)
        Me.Label25.TabIndex = 3
        Me.Label25.Text = "Codice fiscale:"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Location = New System.Drawing.Point(520, 14)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(62, 13)
        Me.Label26.TabIndex = 5
        Me.Label26.Text = "Cod. EORI:"
        '
        'txtEoriVettore
        '
        Me.txtEoriVettore.Location = New System.Drawing.Point(523, 30)
        Me.txtEoriVettore.MaxLength = 17
        Me.txtEoriVettore.Name = "txtEoriVettore"
        Me.txtEoriVettore.Size = New System.Drawing.Size(170, 21)
        Me.txtEoriVettore.TabIndex = 6
        '
        'Label98
        '
        Me.Label98.AutoSize = True
        Me.Label98.BackColor = System.Drawing.Color.Transparent
        Me.Label98.Location = New System.Drawing.Point(19, 446)
        Me.Label98.Name = "Label98"
        Me.Label98.Size = New System.Drawing.Size(83, 13)
        Me.Label98.TabIndex = 37
        Me.Label98.Text = "Data consegna:"
        '
        'txtDATACONSEGNA
        '
        Me.txtDATACONSEGNA.Location = New System.Drawing.Point(105, 446)
        Me.txtDATACONSEGNA.Name = "txtDATACONSEGNA"
        Me.txtDATACONSEGNA.Properties.MaxLength = 10
        Me.txtDATACONSEGNA.Properties.NullText = "gg/mm/aaaa"
        Me.txtDATACONSEGNA.Size = New System.Drawing.Size(96, 20)
        Me.txtDATACONSEGNA.TabIndex = 38
        '
        'Label90
        '
        Me.Label90.AutoSize = True
        Me.Label90.BackColor = System.Drawing.Color.Transparent
        Me.Label90.Location = New System.Drawing.Point(646, 265)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(108, 13)
        Me.Label90.TabIndex = 32
        Me.Label90.Text = "Data inizio trasporto:"
        '
        'txtDATAINIZIOTRASPORTO
        '
        Me.txtDATAINIZIOTRASPORTO.Location = New System.Drawing.Point(756, 265)
        Me.txtDATAINIZIOTRASPORTO.Name = "txtDATAINIZIOTRASPORTO"
        Me.txtDATAINIZIOTRASPORTO.Properties.MaxLength = 10
        Me.txtDATAINIZIOTRASPORTO.Properties.NullText = "gg/mm/aaaa"
        Me.txtDATAINIZIOTRASPORTO.Size = New System.Drawing.Size(99, 20)
        Me.txtDATAINIZIOTRASPORTO.TabIndex = 33
        '
        'Label89
        '
        Me.Label89.AutoSize = True
        Me.Label89.BackColor = System.Drawing.Color.Transparent
        Me.Label89.Location = New System.Drawing.Point(331, 265)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(59, 13)
        Me.Label89.TabIndex = 28
        Me.Label89.Text = "Data ritiro:"
        '
        'txtDATARITIRO
        '
        Me.txtDATARITIRO.Location = New System.Drawing.Point(392, 265)
        Me.txtDATARITIRO.Name = "txtDATARITIRO"
        Me.txtDATARITIRO.Properties.MaxLength = 10
        Me.txtDATARITIRO.Properties.NullText = "gg/mm/aaaa"
        Me.txtDATARITIRO.Size = New System.Drawing.Size(99, 20)
        Me.txtDATARITIRO.TabIndex = 29
        '
        'Label88
        '
        Me.Label88.AutoSize = True
        Me.Label88.BackColor = System.Drawing.Color.Transparent
        Me.Label88.Location = New System.Drawing.Point(205, 265)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(63, 13)
        Me.Label88.TabIndex = 26
        Me.Label88.Text = "Peso netto:"
        '
        'Label87
        '
        Me.Label87.AutoSize = True
        Me.Label87.BackColor = System.Drawing.Color.Transparent
        Me.Label87.Location = New System.Drawing.Point(14, 265)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(61, 13)
        Me.Label87.TabIndex = 24
        Me.Label87.Text = "Peso lordo:"
        '
        'Label86
        '
        Me.Label86.AutoSize = True
        Me.Label86.BackColor = System.Drawing.Color.Transparent
        Me.Label86.Location = New System.Drawing.Point(655, 234)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(96, 13)
        Me.Label86.TabIndex = 22
        Me.Label86.Text = "Unità misura peso:"
        '
        'txtUMP
        '
        Me.txtUMP.Location = New System.Drawing.Point(755, 234)
        Me.txtUMP.MaxLength = 10
        Me.txtUMP.Name = "txtUMP"
        Me.txtUMP.Size = New System.Drawing.Size(100, 21)
        Me.txtUMP.TabIndex = 23
        '
        'Label85
        '
        Me.Label85.AutoSize = True
        Me.Label85.BackColor = System.Drawing.Color.Transparent
        Me.Label85.Location = New System.Drawing.Point(14, 208)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(97, 13)
        Me.Label85.TabIndex = 16
        Me.Label85.Text = "Causale trasporto:"
        '
        'txtCausaleTrasporto
        '
        Me.txtCausaleTrasporto.Location = New System.Drawing.Point(130, 208)
        Me.txtCausaleTrasporto.MaxLength = 20
        Me.txtCausaleTrasporto.Name = "txtCausaleTrasporto"
        Me.txtCausaleTrasporto.Size = New System.Drawing.Size(609, 21)
        Me.txtCausaleTrasporto.TabIndex = 17
        '
        'Label83
        '
        Me.Label83.AutoSize = True
        Me.Label83.BackColor = System.Drawing.Color.Transparent
        Me.Label83.Location = New System.Drawing.Point(14, 182)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(100, 13)
        Me.Label83.TabIndex = 14
        Me.Label83.Text = "Mezzo di trasporto:"
        '
        'txtMezzoTrasporto
        '
        Me.txtMezzoTrasporto.Location = New System.Drawing.Point(130, 182)
        Me.txtMezzoTrasporto.MaxLength = 80
        Me.txtMezzoTrasporto.Name = "txtMezzoTrasporto"
        Me.txtMezzoTrasporto.Size = New System.Drawing.Size(609, 21)
        Me.txtMezzoTrasporto.TabIndex = 15
        '
        'UiTabPage11
        '
        Me.UiTabPage11.Controls.Add(Me.UiTabBS)
        Me.UiTabPage11.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPage11.Name = "UiTabPage11"
        Me.UiTabPage11.Size = New System.Drawing.Size(879, 501)
        Me.UiTabPage11.TabIndex = 4
        Me.UiTabPage11.TabStop = True
        Me.UiTabPage11.Text = "Dati beni e servizi"
        '
        'UiTabBS
        '
        Me.UiTabBS.Controls.Add(Me.UiTabPageCorpo)
        Me.UiTabBS.Controls.Add(Me.UiTabPageDatiRiepilogo)
        Me.UiTabBS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UiTabBS.Location = New System.Drawing.Point(0, 0)
        Me.UiTabBS.Name = "UiTabBS"
        Me.UiTabBS.SelectedIndex = 0
        Me.UiTabBS.Size = New System.Drawing.Size(879, 501)
        Me.UiTabBS.TabIndex = 1
        '
        'UiTabPageCorpo
        '
        Me.UiTabPageCorpo.Controls.Add(Me.grLineeControl)
        Me.UiTabPageCorpo.Controls.Add(Me.cmdEliminaL)
        Me.UiTabPageCorpo.Controls.Add(Me.cmdInserisciL)
        Me.UiTabPageCorpo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiTabPageCorpo.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPageCorpo.Name = "UiTabPageCorpo"
        Me.UiTabPageCorpo.Size = New System.Drawing.Size(871, 475)
        Me.UiTabPageCorpo.TabIndex = 0
        Me.UiTabPageCorpo.TabStop = True
        Me.UiTabPageCorpo.Text = "Dettaglio linee"
        '
        'grLineeControl
        '
        Me.grLineeControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grLineeControl.Location = New System.Drawing.Point(3, 40)
        Me.grLineeControl.MainView = Me.grLineeView
        Me.grLineeControl.Name = "grLineeControl"
        Me.grLineeControl.Size = New System.Drawing.Size(861, 432)
        Me.grLineeControl.TabIndex = 61
        Me.grLineeControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grLineeView})
        '
        'grLineeView
        '
        Me.grLineeView.GridControl = Me.grLineeControl
        Me.grLineeView.GroupPanelText = "Cerca"
        Me.grLineeView.Name = "grLineeView"
        Me.grLineeView.OptionsBehavior.Editable = False
        Me.grLineeView.OptionsCustomization.AllowFilter = False
        Me.grLineeView.OptionsFilter.AllowFilterEditor = False
        Me.grLineeView.OptionsView.ShowGroupPanel = False
        Me.grLineeView.OptionsView.ShowIndicator = False
        '
        'cmdEliminaL
        '
        Me.cmdEliminaL.Location = New System.Drawing.Point(143, 12)
        Me.cmdEliminaL.Name = "cmdEliminaL"
        Me.cmdEliminaL.Size = New System.Drawing.Size(115, 22)
        Me.cmdEliminaL.TabIndex = 11
        Me.cmdEliminaL.Text = "Elimina rigo"
        '
        'cmdInserisciL
        '
        Me.cmdInserisciL.Location = New System.Drawing.Point(7, 12)
        Me.cmdInserisciL.Name = "cmdInserisciL"
        Me.cmdInserisciL.Size = New System.Drawing.Size(115, 22)
        Me.cmdInserisciL.TabIndex = 10
        Me.cmdInserisciL.Text = "Aggiungi rigo"
        '
        'UiTabPageDatiRiepilogo
        '
        Me.UiTabPageDatiRiepilogo.Controls.Add(Me.grRiepilogobsControl)
        Me.UiTabPageDatiRiepilogo.Controls.Add(Me.cmdEliminaDR)
        Me.UiTabPageDatiRiepilogo.Controls.Add(Me.cmdInserisciDR)
        Me.UiTabPageDatiRiepilogo.Location = New System.Drawing.Point(4, 22)
        Me.UiTabPageDatiRiepilogo.Name = "UiTabPageDatiRiepilogo"
        Me.UiTabPageDatiRiepilogo.Size = New System.Drawing.Size(871, 475)
        Me.UiTabPageDatiRiepilogo.TabIndex = 1
        Me.UiTabPageDatiRiepilogo.TabStop = True
        Me.UiTabPageDatiRiepilogo.Text = "Dati riepilogo"
        '
    End Sub

End Class
