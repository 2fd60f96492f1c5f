<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInputAzienda
    Inherits DevExpress.XtraEditors.XtraForm

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInputAzienda))
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Me.cmdRegistra = New DevExpress.XtraEditors.SimpleButton()
        Me.lblRipristino = New System.Windows.Forms.LinkLabel()
        Me.lblSalvataggio = New System.Windows.Forms.LinkLabel()
        Me.cmbSpecifiche = New DevExpress.XtraEditors.SimpleButton()
        Me.cmbImporta = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdNuovaF = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdModifica = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdFaq = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdEliminaAzienda = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdHelp = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdNoteOnLine = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdGestioneFattureElettroniche = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCreaNuova = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdAssistente = New DevExpress.XtraEditors.SimpleButton()
        Me.ToolTipDoppioClick = New System.Windows.Forms.ToolTip(Me.components)
        Me.GridListaControl = New DevExpress.XtraGrid.GridControl()
        Me.GridListaView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ColumnPIVA = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnAzienda = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.lblComando = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        CType(Me.GridListaControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridListaView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblComando, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdRegistra
        '
        Me.cmdRegistra.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdRegistra.ImageOptions.Image = CType(resources.GetObject("cmdRegistra.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdRegistra.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.TopCenter
        Me.cmdRegistra.Location = New System.Drawing.Point(284, 315)
        Me.cmdRegistra.Name = "cmdRegistra"
        Me.cmdRegistra.Size = New System.Drawing.Size(125, 84)
        Me.cmdRegistra.TabIndex = 15
        Me.cmdRegistra.Text = "&Gestisci fatture ricevute " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " (...ed emesse)"
        '
        'lblRipristino
        '
        Me.lblRipristino.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRipristino.AutoSize = True
        Me.lblRipristino.Location = New System.Drawing.Point(487, 381)
        Me.lblRipristino.Name = "lblRipristino"
        Me.lblRipristino.Size = New System.Drawing.Size(51, 13)
        Me.lblRipristino.TabIndex = 14
        Me.lblRipristino.TabStop = True
        Me.lblRipristino.Text = "Ripristino"
        '
        'lblSalvataggio
        '
        Me.lblSalvataggio.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSalvataggio.AutoSize = True
        Me.lblSalvataggio.Location = New System.Drawing.Point(413, 381)
        Me.lblSalvataggio.Name = "lblSalvataggio"
        Me.lblSalvataggio.Size = New System.Drawing.Size(63, 13)
        Me.lblSalvataggio.TabIndex = 13
        Me.lblSalvataggio.TabStop = True
        Me.lblSalvataggio.Text = "Salvataggio"
        '
        'cmbSpecifiche
        '
        Me.cmbSpecifiche.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSpecifiche.ImageOptions.Image = CType(resources.GetObject("cmbSpecifiche.ImageOptions.Image"), System.Drawing.Image)
        Me.cmbSpecifiche.Location = New System.Drawing.Point(415, 345)
        Me.cmbSpecifiche.Name = "cmbSpecifiche"
        Me.cmbSpecifiche.Size = New System.Drawing.Size(121, 24)
        Me.cmbSpecifiche.TabIndex = 12
        Me.cmbSpecifiche.Text = "&Specifiche tecniche"
        '
        'cmbImporta
        '
        Me.cmbImporta.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbImporta.ImageOptions.Image = CType(resources.GetObject("cmbImporta.ImageOptions.Image"), System.Drawing.Image)
        Me.cmbImporta.Location = New System.Drawing.Point(156, 345)
        Me.cmbImporta.Name = "cmbImporta"
        Me.cmbImporta.Size = New System.Drawing.Size(120, 24)
        Me.cmbImporta.TabIndex = 11
        Me.cmbImporta.Text = "&Importa fatture"
        '
        'cmdNuovaF
        '
        Me.cmdNuovaF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdNuovaF.ImageOptions.Image = CType(resources.GetObject("cmdNuovaF.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdNuovaF.Location = New System.Drawing.Point(156, 315)
        Me.cmdNuovaF.Name = "cmdNuovaF"
        Me.cmdNuovaF.Size = New System.Drawing.Size(120, 24)
        Me.cmdNuovaF.TabIndex = 10
        Me.cmdNuovaF.Text = "&Nuova fattura"
        '
        'cmdModifica
        '
        Me.cmdModifica.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdModifica.ImageOptions.Image = CType(resources.GetObject("cmdModifica.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdModifica.Location = New System.Drawing.Point(8, 345)
        Me.cmdModifica.Name = "cmdModifica"
        Me.cmdModifica.Size = New System.Drawing.Size(140, 24)
        Me.cmdModifica.TabIndex = 9
        Me.cmdModifica.Text = "&Modifica Azienda"
        '
        'cmdFaq
        '
        Me.cmdFaq.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFaq.ImageOptions.Image = CType(resources.GetObject("cmdFaq.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdFaq.Location = New System.Drawing.Point(542, 315)
        Me.cmdFaq.Name = "cmdFaq"
        Me.cmdFaq.Size = New System.Drawing.Size(116, 24)
        Me.cmdFaq.TabIndex = 8
        Me.cmdFaq.Text = "&Faq"
        '
        'cmdEliminaAzienda
        '
        Me.cmdEliminaAzienda.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEliminaAzienda.ImageOptions.Image = CType(resources.GetObject("cmdEliminaAzienda.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdEliminaAzienda.Location = New System.Drawing.Point(8, 375)
        Me.cmdEliminaAzienda.Name = "cmdEliminaAzienda"
        Me.cmdEliminaAzienda.Size = New System.Drawing.Size(140, 24)
        Me.cmdEliminaAzienda.TabIndex = 4
        Me.cmdEliminaAzienda.Text = "&Elimina Azienda"
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.ImageOptions.Image = CType(resources.GetObject("cmdHelp.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdHelp.Location = New System.Drawing.Point(542, 345)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(116, 24)
        Me.cmdHelp.TabIndex = 6
        Me.cmdHelp.Text = "Manual&e"
        '
        'cmdNoteOnLine
        '
        Me.cmdNoteOnLine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNoteOnLine.ImageOptions.Image = CType(resources.GetObject("cmdNoteOnLine.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdNoteOnLine.Location = New System.Drawing.Point(415, 315)
        Me.cmdNoteOnLine.Name = "cmdNoteOnLine"
        Me.cmdNoteOnLine.Size = New System.Drawing.Size(121, 24)
        Me.cmdNoteOnLine.TabIndex = 7
        Me.cmdNoteOnLine.Text = "Note di rilasci&o"
        '
        'cmdGestioneFattureElettroniche
        '
        Me.cmdGestioneFattureElettroniche.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdGestioneFattureElettroniche.ImageOptions.Image = CType(resources.GetObject("cmdGestioneFattureElettroniche.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdGestioneFattureElettroniche.Location = New System.Drawing.Point(156, 375)
        Me.cmdGestioneFattureElettroniche.Name = "cmdGestioneFattureElettroniche"
        Me.cmdGestioneFattureElettroniche.Size = New System.Drawing.Size(120, 24)
        Me.cmdGestioneFattureElettroniche.TabIndex = 0
        Me.cmdGestioneFattureElettroniche.Text = "E&lenco fatture"
        '
        'cmdCreaNuova
        '
        Me.cmdCreaNuova.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCreaNuova.ImageOptions.Image = CType(resources.GetObject("cmdCreaNuova.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdCreaNuova.Location = New System.Drawing.Point(8, 315)
        Me.cmdCreaNuova.Name = "cmdCreaNuova"
        Me.cmdCreaNuova.Size = New System.Drawing.Size(140, 24)
        Me.cmdCreaNuova.TabIndex = 1
        Me.cmdCreaNuova.Text = "&Crea Nuova Azienda"
        '
        'cmdAssistente
        '
        Me.cmdAssistente.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAssistente.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAssistente.ImageOptions.Image = CType(resources.GetObject("cmdAssistente.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdAssistente.Location = New System.Drawing.Point(542, 375)
        Me.cmdAssistente.Name = "cmdAssistente"
        Me.cmdAssistente.Size = New System.Drawing.Size(116, 24)
        Me.cmdAssistente.TabIndex = 5
        Me.cmdAssistente.Text = "Assistente virtuale"
        Me.cmdAssistente.ToolTip = "Ciao, sono il tuo assistente AI, posso aiutarti a trovare le informazioni di cui h" & _
    "ai bisogno"
        '
        'GridListaControl
        '
        Me.GridListaControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridListaControl.EmbeddedNavigator.Buttons.Append.Visible = False
        Me.GridListaControl.EmbeddedNavigator.Buttons.CancelEdit.Visible = False
        Me.GridListaControl.EmbeddedNavigator.Buttons.Edit.Visible = False
        Me.GridListaControl.EmbeddedNavigator.Buttons.EndEdit.Visible = False
        Me.GridListaControl.EmbeddedNavigator.Buttons.Remove.Visible = False
        GridLevelNode1.RelationName = "Level1"
        Me.GridListaControl.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GridListaControl.Location = New System.Drawing.Point(8, 8)
        Me.GridListaControl.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.GridListaControl.MainView = Me.GridListaView
        Me.GridListaControl.Name = "GridListaControl"
        Me.GridListaControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.lblComando})
        Me.GridListaControl.Size = New System.Drawing.Size(650, 301)
        Me.GridListaControl.TabIndex = 19
        Me.GridListaControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridListaView})
        '
        'GridListaView
        '
        Me.GridListaView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ColumnPIVA, Me.ColumnAzienda, Me.ColumnID})
        Me.GridListaView.GridControl = Me.GridListaControl
        Me.GridListaView.GroupPanelText = "Trascina qui il titolo di una colonna per raggruppare"
        Me.GridListaView.Name = "GridListaView"
        Me.GridListaView.OptionsBehavior.Editable = False
        Me.GridListaView.OptionsSelection.MultiSelect = True
        Me.GridListaView.OptionsView.ShowGroupPanel = False
        Me.GridListaView.OptionsView.ShowIndicator = False
        '
        'ColumnPIVA
        '
        Me.ColumnPIVA.Caption = "Partita IVA"
        Me.ColumnPIVA.FieldName = "Partita IVA"
        Me.ColumnPIVA.Name = "ColumnPIVA"
        Me.ColumnPIVA.Visible = True
        Me.ColumnPIVA.VisibleIndex = 0
        Me.ColumnPIVA.Width = 106
        '
        'ColumnAzienda
        '
        Me.ColumnAzienda.Caption = "Azienda"
        Me.ColumnAzienda.FieldName = "Azienda"
        Me.ColumnAzienda.Name = "ColumnAzienda"
        Me.ColumnAzienda.Visible = True
        Me.ColumnAzienda.VisibleIndex = 1
        Me.ColumnAzienda.Width = 536
        '
        'ColumnID
        '
        Me.ColumnID.Caption = "ID"
        Me.ColumnID.FieldName = "ID"
        Me.ColumnID.Name = "ColumnID"
        '
        'lblComando
        '
        Me.lblComando.AutoHeight = False
        Me.lblComando.Name = "lblComando"
        '
        'frmInputAzienda
        '
        Me.AcceptButton = Me.cmdGestioneFattureElettroniche
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.cmdAssistente
        Me.ClientSize = New System.Drawing.Size(662, 411)
        Me.Controls.Add(Me.cmdRegistra)
        Me.Controls.Add(Me.lblRipristino)
        Me.Controls.Add(Me.GridListaControl)
        Me.Controls.Add(Me.lblSalvataggio)
        Me.Controls.Add(Me.cmbSpecifiche)
        Me.Controls.Add(Me.cmdAssistente)
        Me.Controls.Add(Me.cmbImporta)
        Me.Controls.Add(Me.cmdCreaNuova)
        Me.Controls.Add(Me.cmdNuovaF)
        Me.Controls.Add(Me.cmdGestioneFattureElettroniche)
        Me.Controls.Add(Me.cmdModifica)
        Me.Controls.Add(Me.cmdNoteOnLine)
        Me.Controls.Add(Me.cmdFaq)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdEliminaAzienda)
        Me.IconOptions.Icon = CType(resources.GetObject("frmInputAzienda.IconOptions.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(630, 438)
        Me.Name = "frmInputAzienda"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Fatturazione Elettronica"
        CType(Me.GridListaControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridListaView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblComando, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdCreaNuova As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdAssistente As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ToolTipDoppioClick As System.Windows.Forms.ToolTip
    Friend WithEvents cmdGestioneFattureElettroniche As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdHelp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdNoteOnLine As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdEliminaAzienda As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdFaq As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdNuovaF As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdModifica As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmbImporta As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmbSpecifiche As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblSalvataggio As System.Windows.Forms.LinkLabel
    Friend WithEvents lblRipristino As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdRegistra As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridListaControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridListaView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ColumnPIVA As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColumnAzienda As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColumnID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents lblComando As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
End Class
