' Splash of the remote-desktop (TsPlus) start, missing from the project. frmStartNew shows it when
' TsPlus.xml is present instead of frmStart: it runs the same start (settings, temporary database,
' database, licence, conversions), takes the company of the session (CODICEAZ in TsPlus.xml, else
' the first company) and opens the remote-desktop hub frmInputAziendaV4, which it owns. Like
' frmStart it ends the process through TimerChiudi once the hub sets Costanti\Chiudi.
Public Class WaitFormL
    Inherits System.Windows.Forms.Form

    Friend WithEvents TimerChiudi As System.Windows.Forms.Timer
    Friend WithEvents TimerAvvio As System.Windows.Forms.Timer
    Friend WithEvents lblAttendere As System.Windows.Forms.Label

    Public Sub New()
        TimerChiudi = New System.Windows.Forms.Timer With {.Interval = 500}
        TimerAvvio = New System.Windows.Forms.Timer With {.Interval = 500}
        lblAttendere = New System.Windows.Forms.Label With {.Text = "Avvio in corso, attendere...", .Location = New Point(12, 20), .Size = New Size(300, 20)}
        Controls.Add(lblAttendere)
        Text = My.Application.Info.Title
        ClientSize = New Size(324, 60)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ControlBox = False
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    Private Sub WaitFormL_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        TimerAvvio.Enabled = True
    End Sub

    Private Sub TimerAvvio_Tick(sender As Object, e As EventArgs) Handles TimerAvvio.Tick
        TimerAvvio.Enabled = False
        Cursor.Current = Cursors.WaitCursor
        Dim Avvio As New frmStart
        Avvio.InizializzaMaschera()
        Avvio.Dispose()
        AggiornaTMP(False)
        RiapriDTB()
        PrimoControlloLicenza()
        If Not Conversioni(False) Then Exit Sub

        CodAnaAzienda = RestituisciValoreXML("CODICEAZ")
        If Len(CodAnaAzienda) = 0 Then
            Dim Rs As New ADODB.Recordset
            Rs.Open("SELECT CODICEAZ FROM AZIENDE WHERE ELIMINATA=0 ORDER BY CODICEAZ", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then CodAnaAzienda = Rs.Fields("CODICEAZ").Value
            Rs.Close()
        End If
        CompilaVariabiliAz()
        Cursor.Current = Cursors.Default

        Dim Hub As New frmInputAziendaV4
        Try
            Hub.AttivaProgramma()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "WaitFormL.AttivaProgramma", False)
        End Try
        Hub.Show(Me)
        Hide()
    End Sub

    Private Sub TimerChiudi_Tick(sender As Object, e As EventArgs) Handles TimerChiudi.Tick
        If Len(GetSetting("FatturaPAUI", "Costanti", "Chiudi", "")) > 0 Then End
    End Sub
End Class
