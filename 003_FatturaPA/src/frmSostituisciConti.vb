''' <summary>
''' The account to give the selected invoices ("Aggiorna conti"): Conto, and Sovrascrivi to replace
''' the accounts already there. OK only with an account typed.
''' </summary>
Public Class frmSostituisciConti
    Inherits System.Windows.Forms.Form

    ''' <summary>The calling program (PROGRAMMADIORIGINE) whose accounts are meant.</summary>
    Public Programma As String
    Public Conto As String = ""
    Public Sovrascrivi As Boolean

    Private ReadOnly txtConto As New TextBox With {.Location = New Point(80, 12), .Width = 200}
    Private ReadOnly chkSovrascrivi As New CheckBox With {.Text = "Sostituisci anche i conti già presenti", .Location = New Point(12, 44), .Width = 280}

    Public Sub New()
        Text = "Aggiorna conti"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ClientSize = New Size(300, 112)
        Dim Ok As New Button With {.Text = "OK", .Location = New Point(116, 78)}
        Dim Annulla As New Button With {.Text = "Annulla", .DialogResult = DialogResult.Cancel, .Location = New Point(204, 78)}
        AddHandler Ok.Click, AddressOf Ok_Click
        Controls.AddRange({New Label With {.Text = "Conto:", .Location = New Point(12, 15), .Width = 60}, txtConto, chkSovrascrivi, Ok, Annulla})
        AcceptButton = Ok
        CancelButton = Annulla
    End Sub

    Private Sub Ok_Click(sender As Object, e As EventArgs)
        If Len(Trim(txtConto.Text)) = 0 Then
            MsgBox("Indicare il conto", MsgBoxStyle.Information, "Controllo:")
            Exit Sub
        End If
        Conto = Trim(txtConto.Text)
        Sovrascrivi = chkSovrascrivi.Checked
        DialogResult = DialogResult.OK
    End Sub
End Class
