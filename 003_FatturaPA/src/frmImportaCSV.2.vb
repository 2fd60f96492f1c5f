Partial Public Class frmImportaCSV
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Clicking cmdImporta hands control straight to ImportaDaCSV, passing an empty-string
    ''' argument.
    ''' </summary>
    Private Sub cmdImporta_Click(sender As Object, e As EventArgs) Handles cmdImporta.Click
        ImportaDaCSV("")
    End Sub
End Class
