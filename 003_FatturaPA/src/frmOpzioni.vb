Imports ADODB

''' <summary>
''' "Opzioni di firma": the signing program that "Firma file xml" starts (one path per program kind,
''' the first given is used) and the NOPIN and MARCA options, kept in the one row of OPZIONI.
''' </summary>
Public Class frmOpzioni
    Inherits System.Windows.Forms.Form

    ''' <summary>The OPZIONI columns of the programs, with their labels.</summary>
    Private Shared ReadOnly Programmi As String()() = {New String() {"DIKE", "Dike"}, New String() {"ARUBA", "ArubaSign"}, New String() {"FIRMACERTA", "FirmaCerta"}, New String() {"FILEPROTECTOR", "FileProtector"}, New String() {"ALTRO", "Altro programma"}}
    ''' <summary>
    ''' Textboxes keyed by OPZIONI column name, filled in the constructor; load and save both go
    ''' through it, so each entry of Programmi needs a matching column.
    ''' </summary>
    Private ReadOnly Percorsi As New Dictionary(Of String, TextBox)
    Friend WithEvents chkNoPin As New CheckBox With {.Name = "chkNoPin", .Text = "Firma senza PIN", .AutoSize = True}
    Friend WithEvents chkMarca As New CheckBox With {.Name = "chkMarca", .Text = "Marca temporale", .AutoSize = True}
    Friend WithEvents cmdSalva As New Button With {.Name = "cmdSalva", .Text = "Salva"}
    Friend WithEvents cmdAnnulla As New Button With {.Name = "cmdAnnulla", .Text = "Annulla", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Opzioni di firma"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ' The height grows by 30 per program: with 5 programs it is 40 + 150 + 70 = 260.
        ClientSize = New Size(520, 40 + Programmi.Length * 30 + 70)
        Dim Y As Integer = 15
        For Each P In Programmi
            Controls.Add(New Label With {.Text = P(1), .Location = New Point(12, Y + 3), .AutoSize = True})
            Dim T As New TextBox With {.Name = "txt" & P(0), .Location = New Point(130, Y), .Width = 330}
            Dim B As New Button With {.Text = "...", .Location = New Point(466, Y - 1), .Width = 40}
            ' T is declared inside the loop, so each button's lambda browses its own textbox.
            AddHandler B.Click, Sub() Sfoglia(T)
            Controls.Add(T)
            Controls.Add(B)
            Percorsi(P(0)) = T
            Y += 30
        Next
        ' Y is now just below the last program row.
        chkNoPin.Location = New Point(130, Y + 5)
        chkMarca.Location = New Point(300, Y + 5)
        cmdSalva.Location = New Point(330, Y + 40)
        cmdAnnulla.Location = New Point(420, Y + 40)
        Controls.AddRange(New Control() {chkNoPin, chkMarca, cmdSalva, cmdAnnulla})
        ' Enter saves and Esc cancels.
        AcceptButton = cmdSalva
        CancelButton = cmdAnnulla
    End Sub

    Private Sub Sfoglia(ByVal T As TextBox)
        ' The dialog opens at the path already typed.
        Dim Dlg As New OpenFileDialog With {.FileName = T.Text}
        If Dlg.ShowDialog(Me) = DialogResult.OK Then T.Text = Dlg.FileName
    End Sub

    Private Sub frmOpzioni_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim Rs As New ADODB.Recordset
            ' Read-only; only the first row of OPZIONI is read, and with no row the fields stay
            ' empty.
            Rs.Open("SELECT * FROM OPZIONI", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                For Each P In Programmi
                    ' A NULL column leaves its textbox empty.
                    If Not IsDBNull(Rs.Fields(P(0)).Value) Then Percorsi(P(0)).Text = Rs.Fields(P(0)).Value
                Next
                ' A NULL flag reads as unchecked.
                chkNoPin.Checked = Not IsDBNull(Rs.Fields("NOPIN").Value) AndAlso CBool(Rs.Fields("NOPIN").Value)
                chkMarca.Checked = Not IsDBNull(Rs.Fields("MARCA").Value) AndAlso CBool(Rs.Fields("MARCA").Value)
            End If
            Rs.Close()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "frmOpzioni_Load", False)
        End Try
    End Sub

    ''' <summary>
    ''' Every program path and both flags are written back, whether changed or not.
    ''' </summary>
    Private Sub cmdSalva_Click(sender As Object, e As EventArgs) Handles cmdSalva.Click
        Try
            Dim Rs As New ADODB.Recordset
            ' Updates the first row, or adds one when the table is empty.
            Rs.Open("SELECT * FROM OPZIONI", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If Rs.EOF Then Rs.AddNew()
            For Each P In Programmi
                ' Trimmed; an empty box is stored as an empty string, not NULL.
                Rs.Fields(P(0)).Value = Trim(Percorsi(P(0)).Text)
            Next
            Rs.Fields("NOPIN").Value = chkNoPin.Checked
            Rs.Fields("MARCA").Value = chkMarca.Checked
            Rs.Update()
            Rs.Close()
            ' OK only after a save; cmdAnnulla gives Cancel, and an error leaves the form open
            ' with its result unset.
            DialogResult = DialogResult.OK
            Close()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "frmOpzioni_Salva", False)
        End Try
    End Sub
End Class
