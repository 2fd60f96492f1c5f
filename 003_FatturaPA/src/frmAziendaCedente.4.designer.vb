Partial Class frmAziendaCedente
    Inherits DevExpress.XtraEditors.XtraForm

End Class
