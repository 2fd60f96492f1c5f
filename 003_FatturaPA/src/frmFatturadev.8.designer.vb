Partial Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents txtElRett As System.Windows.Forms.TextBox
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents txtDataFattRett As System.Windows.Forms.TextBox
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents txtNfattRett As System.Windows.Forms.TextBox
    Friend WithEvents cmdQRCode As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtCognome As System.Windows.Forms.TextBox
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents txtNome As System.Windows.Forms.TextBox
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents chkForzaturatotdoc As System.Windows.Forms.CheckBox
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents txtNAZIONE As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents txtNAZIONESTABILE As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents txtNAZIONERF As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents txtNAZIONESE As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents txtStatoVettore As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents txtStatoResa As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents txtIMPORTOTOTALEDOCUMENTO As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents txtRAGIONESOCIALE As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents txtCODICEFISCALE As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents txtCodiceUffAmm As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents cmdIPA As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmbTipoSogg As DevExpress.XtraScheduler.UI.ResourcesComboBoxControl
    Friend WithEvents cmbTIPODOC2 As DevExpress.XtraScheduler.UI.ResourcesComboBoxControl
    Friend WithEvents cmbSP As DevExpress.XtraScheduler.UI.ResourcesComboBoxControl
    Friend WithEvents cmbDivisa As DevExpress.XtraScheduler.UI.ResourcesComboBoxControl
    Friend WithEvents cmbTipoDoc As DevExpress.XtraScheduler.UI.ResourcesComboBoxControl
    Friend WithEvents cmbCAUSALEPAGAMENTO As DevExpress.XtraScheduler.UI.ResourcesComboBoxControl
    Friend WithEvents cmbTipoRitenuta As DevExpress.XtraScheduler.UI.ResourcesComboBoxControl
    Friend WithEvents cmbTipoResa As DevExpress.XtraScheduler.UI.ResourcesComboBoxControl
    Friend WithEvents grRitenuteControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents grRitenuteView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ColumnTiporitenuta As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColumnAliquota As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColumnImporto As DevExpress.XtraGrid.Columns.GridColumn
End Class
