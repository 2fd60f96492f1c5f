' Progress window shown while a ZIP of invoices is extracted or imported (written from its callers in
' clsFIleFattureXml: Pbar, Show, TopMost, Refresh, Close).
Public Class frmImportZip
    Inherits Form

    Public Pbar As New ProgressBar

    Public Sub New()
        Text = "Estrazione file zip"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(360, 50)
        Pbar.SetBounds(12, 14, 336, 22)
        Controls.Add(Pbar)
    End Sub
End Class
