''' <summary>
''' The preservation server's credentials of the company CodAnaAzienda (CREDENZIALIDF: HOSTDF,
''' UTENTEDF, PASSWORDDF, CARTELLA), opened by ConservazioneDF.ApriCredenziali.
''' </summary>
Friend Class frmCredenzialiDF
    Inherits Form

    ''' <summary>
    ''' Column names of CREDENZIALIDF in the same order as the text boxes in Caselle: index 0 host,
    ''' 1 user, 2 password, 3 folder. Both the constructor and cmdSalva_Click pair them by index, so
    ''' the two must keep the same order and length.
    ''' </summary>
    Private ReadOnly Campi As String() = {"HOSTDF", "UTENTEDF", "PASSWORDDF", "CARTELLA"}
    ''' <summary>
    ''' Filled by the constructor with one TextBox per entry of Campi, in the same order.
    ''' </summary>
    Private ReadOnly Caselle As New List(Of TextBox)
    Private WithEvents cmdSalva As New Button With {.Text = "Salva", .Location = New Point(110, 130)}
    ''' <summary>
    ''' With DialogResult Cancel, this button closes the modal dialog without touching
    ''' CREDENZIALIDF.
    ''' </summary>
    Private WithEvents cmdAnnulla As New Button With {.Text = "Annulla", .Location = New Point(200, 130), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Credenziali conservazione"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(300, 165)
        Dim etichette As String() = {"Host", "Utente", "Password", "Cartella"}
        For i As Integer = 0 To 3
            Controls.Add(New Label With {.Text = etichette(i), .Location = New Point(10, 13 + i * 28), .AutoSize = True})
            ' Rows sit 28 pixels apart (y = 10, 38, 66, 94). Only the third box (i = 2, the
            ' password) masks its text.
            Dim t As New TextBox With {.Location = New Point(90, 10 + i * 28), .Width = 200, .UseSystemPasswordChar = (i = 2)}
            Caselle.Add(t)
            Controls.Add(t)
        Next
        Controls.Add(cmdSalva)
        Controls.Add(cmdAnnulla)
        CancelButton = cmdAnnulla

        Dim Cn As New ADODB.Connection
        Dim Rst As ADODB.Recordset = ApriCredenzialiAzienda(Cn, ADODB.LockTypeEnum.adLockReadOnly)
        ' With no row for the company the boxes stay empty, and a later save inserts a new row.
        If Rst.EOF = False Then
            For i As Integer = 0 To 3
                ' Null columns are skipped, so their box stays empty instead of failing on the
                ' assignment.
                If Not IsDBNull(Rst(Campi(i)).Value) Then Caselle(i).Text = Rst(Campi(i)).Value
            Next
        End If
        Rst.Close()
        Cn.Close()
    End Sub

    Private Sub cmdSalva_Click(sender As Object, e As EventArgs) Handles cmdSalva.Click
        Try
            Dim Cn As New ADODB.Connection
            ' The recordset is opened with an optimistic lock here because it is written to. The
            ' constructor opens it read-only.
            Dim Rst As ADODB.Recordset = ApriCredenzialiAzienda(Cn, ADODB.LockTypeEnum.adLockOptimistic)
            ' CODICEAZ is set only when a new row is added. An existing row keeps its key and only
            ' the four fields below change.
            If Rst.EOF Then
                Rst.AddNew()
                Rst("CODICEAZ").Value = CodAnaAzienda
            End If
            For i As Integer = 0 To 3
                ' A box left empty writes an empty string, not Null, into its column.
                Rst(Campi(i)).Value = Caselle(i).Text
            Next
            Rst.Update()
            Rst.Close()
            Cn.Close()
            ' Setting DialogResult closes the dialog opened with ShowDialog. If any step throws,
            ' this line is never reached and the dialog stays open.
            DialogResult = DialogResult.OK
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "frmCredenzialiDF")
        End Try
    End Sub

    ''' <summary>
    ''' Opens Cn with StrConnessione and returns the company's row of CREDENZIALIDF, or an empty
    ''' recordset if there is none. The caller closes both the recordset and the connection.
    ''' </summary>
    Private Function ApriCredenzialiAzienda(Cn As ADODB.Connection, Blocco As ADODB.LockTypeEnum) As ADODB.Recordset
        Cn.Open(StrConnessione)
        Dim Rst As New ADODB.Recordset
        ApriConParametro(Rst, "SELECT * From CREDENZIALIDF WHERE CODICEAZ=?", Cn, Blocco, CodAnaAzienda)
        Return Rst
    End Function

End Class
