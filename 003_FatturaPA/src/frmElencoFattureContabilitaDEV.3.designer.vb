Partial Class frmElencoFattureContabilitaDEV
    Inherits DevExpress.XtraEditors.XtraUserControl

    Friend WithEvents lblAllegatoLista As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents colNTESTATA4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemRibbonSearchEdit1 As DevExpress.XtraBars.Ribbon.Internal.RepositoryItemRibbonSearchEdit
    Friend WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager
    Friend WithEvents BarButtonItem16 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem26 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RepositoryItemRibbonSearchEdit2 As DevExpress.XtraBars.Ribbon.Internal.RepositoryItemRibbonSearchEdit
    Friend WithEvents RepositoryItemRibbonSearchEdit3 As DevExpress.XtraBars.Ribbon.Internal.RepositoryItemRibbonSearchEdit
    Friend WithEvents RepositoryItemRibbonSearchEdit4 As DevExpress.XtraBars.Ribbon.Internal.RepositoryItemRibbonSearchEdit
    Friend WithEvents RepositoryItemRibbonSearchEdit5 As DevExpress.XtraBars.Ribbon.Internal.RepositoryItemRibbonSearchEdit
End Class
