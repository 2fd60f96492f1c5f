' Progress window that the imports and the receipt import show while they work: a bar (Pbar)
' and the name of the file in hand (lblNomefile). No file of the project held it.
Public Class frmProgressoBarra
    Inherits System.Windows.Forms.Form

    Friend WithEvents Pbar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblNomefile As System.Windows.Forms.Label

    Public Sub New()
        Pbar = New System.Windows.Forms.ProgressBar With {.Location = New Point(12, 36), .Size = New Size(360, 22)}
        lblNomefile = New System.Windows.Forms.Label With {.Location = New Point(12, 10), .Size = New Size(360, 20)}
        Controls.Add(lblNomefile)
        Controls.Add(Pbar)
        Text = "Elaborazione in corso"
        ClientSize = New Size(384, 70)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterScreen
        ControlBox = False
    End Sub
End Class
