''' <summary>
''' Asks to confirm a new download from the exchange system ("Verifica/Reimporta fatture ricevute"):
''' OK downloads every received invoice the relay still holds for the company.
''' </summary>
Public Class frmVerificaSdi
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Text = "Verifica fatture ricevute"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ClientSize = New Size(380, 110)
        Controls.Add(New Label With {.Text = "Verranno scaricate dal sistema di interscambio le fatture ricevute non ancora presenti in archivio.", .Location = New Point(12, 12), .Size = New Size(356, 44)})
        Dim Ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(196, 70)}
        Dim Annulla As New Button With {.Text = "Annulla", .DialogResult = DialogResult.Cancel, .Location = New Point(284, 70)}
        Controls.AddRange({Ok, Annulla})
        AcceptButton = Ok
        CancelButton = Annulla
    End Sub
End Class
