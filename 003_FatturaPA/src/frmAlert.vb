''' <summary>
''' "Alert email": the relay service's e-mail alert for new received invoices of the company. Once
''' activated (or declined), COSTANTI holds ALERT&lt;company&gt; and the program stops proposing it.
''' </summary>
Public Class frmAlert
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' txtEmail is filled on load with the company's EMAIL from AZIENDE, and cmdAttiva only checks
    ''' it for an "@" before passing it, trimmed, to the relay service.
    ''' </summary>
    Friend WithEvents txtEmail As New TextBox With {.Name = "txtEmail", .Location = New Point(12, 60), .Width = 376}
    Friend WithEvents cmdAttiva As New Button With {.Name = "cmdAttiva", .Text = "Attiva", .Location = New Point(222, 95)}
    ''' <summary>
    ''' With DialogResult Cancel and CancelButton set, pressing Esc also runs cmdNonOra_Click, so
    ''' declining with the keyboard is recorded by Segna too.
    ''' </summary>
    Friend WithEvents cmdNonOra As New Button With {.Name = "cmdNonOra", .Text = "Non ora", .Location = New Point(312, 95), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Alert email"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(400, 130)
        Controls.Add(New Label With {.Text = "Indirizzo email a cui inviare un avviso quando arrivano nuove fatture dal sistema di interscambio:", .Location = New Point(12, 12), .Size = New Size(376, 40)})
        Controls.AddRange(New Control() {txtEmail, cmdAttiva, cmdNonOra})
        CancelButton = cmdNonOra
    End Sub

    Private Sub frmAlert_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' If several AZIENDE rows match, the last non-null EMAIL wins; any database error is
            ' swallowed and the box stays empty.
            For Each R As DataRow In TabellaParametri("SELECT EMAIL FROM AZIENDE WHERE CODICEAZ=?", CodAnaAzienda).Rows
                If Not IsDBNull(R(0)) Then txtEmail.Text = R(0)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdAttiva_Click(sender As Object, e As EventArgs) Handles cmdAttiva.Click
        Try
            ' Only the presence of "@" is checked: "a@" passes, while "abc" stops here with a
            ' message and nothing is sent.
            If InStr(txtEmail.Text, "@") = 0 Then
                MsgBox("Indirizzo email non valido", MsgBoxStyle.Information, "Controllo:")
                Exit Sub
            End If
            Dim IdCodice As String = ""
            ' The company's IDCODICE goes with the alert request; it stays "" when the row is
            ' missing or the field is null.
            For Each R As DataRow In TabellaParametri("SELECT IDCODICE FROM AZIENDE WHERE CODICEAZ=?", CodAnaAzienda).Rows
                If Not IsDBNull(R(0)) Then IdCodice = R(0)
            Next
            ImpostaUrlWebService()
            Dim Esito As String
            ' The second relay (NumeroWB 1) has no alerts: the first one takes them.
            Select Case NumeroWB
                Case 2
                    Esito = New FatturaPA.TESTScaricaRicevutaMAJ.ScaricaRicevutaMA().AttivaAlert(GuidWB, "<CHIAVE_SERVIZIO>", Trim(txtEmail.Text), IdCodice)
                Case Else
                    Esito = New FatturaPA.ScaricaRicevutaMAJ.ScaricaRicevutaMA().AttivaAlert(GuidWB, "<CHIAVE_SERVIZIO>", Trim(txtEmail.Text), IdCodice)
            End Select
            ' Segna runs only after AttivaAlert returns without an exception; on failure the error
            ' is reported, nothing is marked and the form stays open, so the offer comes back.
            Segna()
            ' A non-empty reply from the service is shown after a colon, e.g. "Servizio di avviso
            ' attivato: OK".
            MsgBox("Servizio di avviso attivato" & If(Len(Esito) > 0, ": " & Esito, ""), MsgBoxStyle.Information, "Controllo:")
            Close()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "frmAlert_Attiva", False)
        End Try
    End Sub

    Private Sub cmdNonOra_Click(sender As Object, e As EventArgs) Handles cmdNonOra.Click
        Segna()
        Close()
    End Sub

    ''' <summary>COSTANTI ALERT&lt;company&gt;: the alert was answered for this company.</summary>
    Private Sub Segna()
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = Base
        Cmd.CommandText = "SELECT * FROM COSTANTI WHERE CODICE=?"
        ' The size 6 + Len(CodAnaAzienda) covers the five characters of "ALERT" plus the code,
        ' with one to spare: code "000001" gives "ALERT000001", 11 characters, in a size of 12.
        Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 6 + Len(CodAnaAzienda), "ALERT" & CodAnaAzienda))
        Dim Rs As New ADODB.Recordset
        Rs.Open(Cmd, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        ' The marker is added only when it is missing, so answering twice still leaves a single
        ' row; only CODICE is written.
        If Rs.EOF Then
            Rs.AddNew()
            Rs.Fields("CODICE").Value = "ALERT" & CodAnaAzienda
            Rs.Update()
        End If
        Rs.Close()
    End Sub
End Class
