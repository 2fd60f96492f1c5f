''' <summary>
''' Notice shown by VerificaCreazioneFatture of the calling programs when an invoice of theirs has no
''' electronic invoice, no XML file, or a file whose date or number differ from the invoice.
''' </summary>
Public Class frmMessaggiofattsenzaml
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Me.Text = "Controllo fatture elettroniche"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(420, 130)
        Dim lblMessaggio As New Label With {.Location = New Point(12, 12), .Size = New Size(396, 70),
            .Text = "Sono presenti fatture per le quali il file xml della fattura elettronica non è stato generato o non è corretto." & Environment.NewLine &
                    "Aprire l'elenco delle fatture elettroniche per crearlo e inviarlo."}
        Dim cmdOK As New Button With {.Text = "OK", .Location = New Point(333, 95), .DialogResult = DialogResult.OK}
        AddHandler cmdOK.Click, Sub() Me.Close()
        Me.Controls.Add(lblMessaggio)
        Me.Controls.Add(cmdOK)
        Me.AcceptButton = cmdOK
    End Sub
End Class
