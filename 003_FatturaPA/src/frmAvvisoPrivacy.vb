' Service contract notice, missing from the project: shown from the hub, the about box and when the
' company's VAT number is not yet authorised for the relay service (ApriMascheraPrivacy). Accepting
' it registers the licence GUID with the company's VAT number at the relay service (SalvaGUIDPIVA).
Public Class frmAvvisoPrivacy
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtContratto As System.Windows.Forms.TextBox
    Friend WithEvents chkAccetto As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSottoscrivi As System.Windows.Forms.Button
    Friend WithEvents cmdChiudi As System.Windows.Forms.Button

    Public Sub New()
        txtContratto = New System.Windows.Forms.TextBox With {.Location = New Point(12, 12), .Size = New Size(460, 180), .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}
        txtContratto.Text = "Contratto di servizio per la trasmissione e la ricezione delle fatture elettroniche." & vbCrLf & vbCrLf &
            "Il servizio trasmette al Sistema di Interscambio (SdI) le fatture dell'azienda e ne riceve le ricevute e le fatture passive. " &
            "I dati dell'azienda (partita IVA) e delle fatture sono trattati al solo fine di erogare il servizio, come previsto dalla normativa sulla protezione dei dati personali."
        chkAccetto = New System.Windows.Forms.CheckBox With {.Text = "Ho letto e accetto il contratto di servizio", .Location = New Point(12, 200), .Size = New Size(460, 22)}
        ' Sottoscrivi starts disabled and follows chkAccetto, so the contract can only be signed
        ' after ticking acceptance.
        cmdSottoscrivi = New System.Windows.Forms.Button With {.Text = "Sottoscrivi", .Location = New Point(262, 230), .Size = New Size(100, 26), .Enabled = False}
        cmdChiudi = New System.Windows.Forms.Button With {.Text = "Chiudi", .Location = New Point(372, 230), .Size = New Size(100, 26), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {txtContratto, chkAccetto, cmdSottoscrivi, cmdChiudi})
        CancelButton = cmdChiudi
        Text = "Contratto di servizio"
        ClientSize = New Size(484, 268)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Private Sub chkAccetto_CheckedChanged(sender As Object, e As EventArgs) Handles chkAccetto.CheckedChanged
        cmdSottoscrivi.Enabled = chkAccetto.Checked
    End Sub

    Private Sub cmdSottoscrivi_Click(sender As Object, e As EventArgs) Handles cmdSottoscrivi.Click
        ' In the demo version nothing is registered and the form stays open.
        If VersioneDemo(False) Then Exit Sub
        ' The company variables are loaded when the VAT number is still empty, since PartitaIVAAz
        ' is what the service receives.
        If Len(PartitaIVAAz) = 0 Then CompilaVariabiliAz()
        Try
            Cursor = Cursors.WaitCursor
            ImpostaUrlWebService()
            ' NumeroWB chooses the relay: 1 and 2 have their own proxies, and any other value uses
            ' the default one; the arguments are the same in each case.
            Select Case NumeroWB
                Case 1
                    Dim ws As New FatturaPA.ScaricaRIcevutaMAJ2.ScaricaRicevutaMA
                    ws.SalvaGUIDPIVA(GuidWB, "PASSWORD_SERVIZIO", PartitaIVAAz, False)
                Case 2
                    Dim ws As New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA
                    ws.SalvaGUIDPIVA(GuidWB, "PASSWORD_SERVIZIO", PartitaIVAAz, False)
                Case Else
                    Dim ws As New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA
                    ws.SalvaGUIDPIVA(GuidWB, "PASSWORD_SERVIZIO", PartitaIVAAz, False)
            End Select
            ' The flag is set only after the call returns without an exception; on failure it, and
            ' DialogResult, are left unchanged and the form stays open.
            GuidAutorizzatoPIVA = True
            Cursor = Cursors.Default
            MsgBox("Contratto di servizio sottoscritto.", MsgBoxStyle.Information, "Contratto di servizio")
            ' Setting DialogResult to OK closes the dialog and tells the caller that the contract
            ' was signed.
            DialogResult = DialogResult.OK
        Catch ex As Exception
            Cursor = Cursors.Default
            GestioneErroreNet(0, ex.Message, "frmAvvisoPrivacy.Sottoscrivi", False)
        End Try
    End Sub
End Class
