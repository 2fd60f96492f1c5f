' Progress window of the database conversions (basConversioni): what is being converted (lblDesc)
' and the count of rows done (lblID). No file of the project held it.
Public Class frmConversioni
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents lblID As System.Windows.Forms.Label

    Public Sub New()
        lblDesc = New System.Windows.Forms.Label With {.Location = New Point(12, 12), .Size = New Size(380, 20)}
        lblID = New System.Windows.Forms.Label With {.Location = New Point(12, 40), .Size = New Size(380, 20)}
        Controls.Add(lblDesc)
        Controls.Add(lblID)
        Text = "Conversioni"
        ClientSize = New Size(404, 72)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterScreen
        ControlBox = False
    End Sub
End Class
