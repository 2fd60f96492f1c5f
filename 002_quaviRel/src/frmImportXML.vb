' Progress window shown while a folder of invoice files is imported (written from its caller,
' clsFIleFattureXml.ImportazioneFatture: Pbar, Show, TopMost, Close).
Public Class frmImportXML
    Inherits Form

    Public Pbar As New ProgressBar

    Public Sub New()
        Text = "Importazione fatture xml"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(360, 50)
        Pbar.SetBounds(12, 14, 336, 22)
        Controls.Add(Pbar)
    End Sub
End Class
