''' <summary>
''' Form offering two exits, both stopping the whole application at once through the End statement.
''' </summary>
Public Class frmAggiornamentoClient

    Private Sub UiButton1_Click(sender As Object, e As EventArgs) Handles UiButton1.Click
        End
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' ApriSito must come before End, because End halts execution and any later call would
        ' never run.
        ApriSito("https://www.fornitore-software.example/prodotti/fatturapa/download.aspx")
        End
    End Sub

End Class
