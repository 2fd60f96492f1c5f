' Licence notice of the desktop program, missing from the project: told when the licence has expired
' (at start, PrimoControlloLicenza) or does not allow another company (the hub's "Crea nuova
' azienda"). It leads to the activation and renewal screens of 012_Registrazione.
Public Class frmLicenzaDesktop
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblMessaggio As System.Windows.Forms.Label
    Friend WithEvents cmdAttiva As System.Windows.Forms.Button
    Friend WithEvents cmdRinnova As System.Windows.Forms.Button
    Friend WithEvents cmdChiudi As System.Windows.Forms.Button

    Public Sub New()
        lblMessaggio = New System.Windows.Forms.Label With {.Location = New Point(12, 12), .Size = New Size(420, 70)}
        cmdAttiva = New System.Windows.Forms.Button With {.Text = "Attiva licenza", .Location = New Point(12, 92), .Size = New Size(130, 26)}
        cmdRinnova = New System.Windows.Forms.Button With {.Text = "Rinnova licenza", .Location = New Point(152, 92), .Size = New Size(130, 26)}
        cmdChiudi = New System.Windows.Forms.Button With {.Text = "Chiudi", .Location = New Point(332, 92), .Size = New Size(100, 26), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {lblMessaggio, cmdAttiva, cmdRinnova, cmdChiudi})
        CancelButton = cmdChiudi
        Text = "Licenza"
        ClientSize = New Size(444, 130)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
    End Sub

    ''' <summary>
    ''' Picks the message: Scaduta for an expired licence, MultiAzienda for a licence that does not
    ''' allow more than one company.
    ''' </summary>
    Public Sub TipoMessaggio(ByVal Scaduta As Boolean, ByVal MultiAzienda As Boolean)
        If Scaduta Then
            lblMessaggio.Text = "La licenza del programma è scaduta: il programma funziona in versione dimostrativa. Rinnovare la licenza per continuare ad utilizzare tutte le funzioni."
        ElseIf MultiAzienda Then
            lblMessaggio.Text = "La licenza in uso non consente la gestione di più aziende. Per creare un'altra azienda è necessaria la licenza multiaziendale."
        Else
            lblMessaggio.Text = "Licenza non attiva: il programma funziona in versione dimostrativa."
        End If
        cmdRinnova.Visible = Scaduta
    End Sub

    Private Sub cmdAttiva_Click(sender As Object, e As EventArgs) Handles cmdAttiva.Click
        Dim frm As New Registrazione.frmAttivazioneLicenza
        frm.ShowDialog(Me)
        LeggiLicenza()
        Close()
    End Sub

    Private Sub cmdRinnova_Click(sender As Object, e As EventArgs) Handles cmdRinnova.Click
        Dim frm As New Registrazione.frmRinnovoLicenza
        frm.ShowDialog(Me)
        LeggiLicenza()
        Close()
    End Sub
End Class
