' Wait form that the issued and received lists give their splash screen manager (a DevExpress wait
' form in the original project); no file of the project held it.
Public Class WaitForm1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Controls.Add(New System.Windows.Forms.Label With {.Text = "Attendere...", .Location = New Point(12, 12), .AutoSize = True})
        ClientSize = New Size(200, 40)
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterParent
    End Sub
End Class
