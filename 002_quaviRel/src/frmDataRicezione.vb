' Asks the registration (receipt) date for imported invoices (written from its callers in
' clsFIleFattureXml: ShowDialog returning OK, DataRegistrazione).
Public Class frmDataRicezione
    Inherits Form

    Private dtpData As New DateTimePicker
    Private WithEvents cmdOK As New Button
    Private cmdAnnulla As New Button

    ''' <summary>
    ''' The value of the picker, which starts at Now and therefore includes the time of day unless
    ''' the user's choice replaces it.
    ''' </summary>
    Public ReadOnly Property DataRegistrazione As Date
        Get
            Return dtpData.Value
        End Get
    End Property

    Public Sub New()
        Text = "Data di registrazione"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(280, 90)
        dtpData.SetBounds(12, 14, 256, 22)
        ' Starts on the current date and time.
        dtpData.Value = Now
        cmdOK.Text = "OK"
        ' DialogResult OK makes ShowDialog close the form and return OK, so no click handler is
        ' needed.
        cmdOK.DialogResult = DialogResult.OK
        cmdOK.SetBounds(112, 52, 75, 25)
        cmdAnnulla.Text = "Annulla"
        cmdAnnulla.DialogResult = DialogResult.Cancel
        cmdAnnulla.SetBounds(193, 52, 75, 25)
        Controls.AddRange({dtpData, cmdOK, cmdAnnulla})
        ' Enter presses OK and Escape presses Annulla.
        AcceptButton = cmdOK
        CancelButton = cmdAnnulla
    End Sub
End Class
