' Asks what to do with an invoice that is already stored (written from its callers in clsFIleFattureXml:
' Label1, TopMost, ShowDialog, RestituisciRisposta). Answers: 0 overwrite, 1 import another copy, 2 skip;
' "Sovrascrivi tutti" answers 0 and sets SovraScriviTutti so the rest of the run overwrites without asking.
Public Class FrmMessImport
    Inherits Form

    Public Label1 As New Label
    Private Risposta As Short = 2

    Public Sub New()
        Text = "Importazione"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ControlBox = False
        ClientSize = New Size(460, 110)
        Label1.SetBounds(12, 12, 436, 48)
        Controls.Add(Label1)
        Dim x As Integer = 12
        For Each t In {"Sovrascrivi", "Sovrascrivi tutti", "Importa comunque", "Salta"}
            Dim b As New Button With {.Text = t}
            b.SetBounds(x, 72, 104, 25)
            AddHandler b.Click, AddressOf Scelta_Click
            Controls.Add(b)
            x += 110
        Next
    End Sub

    Private Sub Scelta_Click(sender As Object, e As EventArgs)
        Select Case CType(sender, Button).Text
            Case "Sovrascrivi"
                Risposta = 0
            Case "Sovrascrivi tutti"
                Risposta = 0
                SovraScriviTutti = True
            Case "Importa comunque"
                Risposta = 1
            Case Else
                Risposta = 2
        End Select
        Close()
    End Sub

    Public Function RestituisciRisposta() As Short
        Return Risposta
    End Function
End Class
