''' <summary>
''' Offer of the free digital preservation of the electronic invoices, opened by the calling
''' programs (ApriFormConservazione) for the current company.
''' </summary>
Public Class frmConservazioneGratuita
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Me.Text = "Conservazione digitale gratuita"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(440, 140)
        ' The message embeds CodAnaAzienda as it is when the form is built, so a form already open
        ' keeps the earlier company code.
        Dim lblMessaggio As New Label With {.Location = New Point(12, 12), .Size = New Size(416, 80),
            .Text = "Le fatture elettroniche inviate e ricevute tramite il Sistema di Interscambio possono essere conservate digitalmente." & Environment.NewLine &
                    "Dall'elenco delle fatture elettroniche usare il comando ""Invia in conservazione"" per la società " & CodAnaAzienda & "."}
        Dim cmdChiudi As New Button With {.Text = "Chiudi", .Location = New Point(353, 105), .DialogResult = DialogResult.Cancel}
        ' Closing is also reached through Esc, since the button is the CancelButton.
        AddHandler cmdChiudi.Click, Sub() Me.Close()
        Me.Controls.Add(lblMessaggio)
        Me.Controls.Add(cmdChiudi)
        Me.CancelButton = cmdChiudi
    End Sub
End Class
