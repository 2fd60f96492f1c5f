' Asks whether a self-billing document is a sale or a purchase (written from its caller, basCostanti.VerificaTipoAV:
' lblRif, ShowDialog, Selezione: 0 sale, 1 purchase, -1 closed without a choice).
Public Class frmAutofattura
    Inherits Form

    Public lblRif As New Label
    Public Selezione As Short = -1

    Public Sub New()
        Text = "Autofattura"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(340, 100)
        lblRif.SetBounds(12, 12, 316, 40)
        Controls.Add(lblRif)
        Dim x As Integer = 12
        For Each t In {"Vendita", "Acquisto"}
            Dim b As New Button With {.Text = t}
            b.SetBounds(x, 62, 150, 25)
            AddHandler b.Click, AddressOf Scelta_Click
            Controls.Add(b)
            x += 166
        Next
    End Sub

    Private Sub Scelta_Click(sender As Object, e As EventArgs)
        Selezione = If(CType(sender, Button).Text = "Vendita", 0, 1)
        Close()
    End Sub
End Class
