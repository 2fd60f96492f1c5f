''' <summary>
''' Checks at start-up whether a newer release of the program recorded in the "ElvaRo" settings is
''' available, and offers it for download. Load reads the program name, installed release and
''' auto-check flag, and gives the program a random priority the first time. It then asks a
''' live-update web service for the newest release that has already started and whose priority is at
''' least the stored one. If that release is higher, the form keeps running with a message and a
''' tray balloon, and stores the URL that the download button later opens. In every other case,
''' including any error, the application ends.
''' </summary>
Public Class frmStartClient
    Private NomeProgramma As String
    Private AutoVerAggiornamento As String
    Private RelProgramma As String
    Private Priorita As String
    Private URLAggiornamento As String
    Private CMacchina As String
    ''' <summary>
    ''' Hiding the tray icon on close keeps it from lingering in the notification area after exit.
    ''' </summary>
    Private Sub frmStartClient_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.NotifyIcon.Visible = False
    End Sub

    Private Sub frmStartClient_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim Nome As String
        Me.TopMost = True

        NomeProgramma = GetSetting("ElvaRo", "InfoProgramma", "NomeProgramma", "")
        RelProgramma = GetSetting("ElvaRo", "InfoProgramma", "RelProgramma", "")
        AutoVerAggiornamento = GetSetting("ElvaRo", "InfoProgramma", "AutoVerAggiornamento", "Si")

        ' Unknown program names are shown as stored; the known ones are mapped to display names.
        Nome = NomeProgramma
        Select Case NomeProgramma
            Case "FatturazioneNet"
                Nome = "ZallaFen Gestionale"
            Case "GMO"
                Nome = "Genera Movimenti per Jaldarel"
            Case "ImportBilanci"
                Nome = "Gestione Import Bilanci per B.Fendetia"
            Case "ParcellazioneNET"
                Nome = "Parcellazione"
            Case "RiclassificazioneBilancio"
                Nome = "Riclassificazione Bilancio"
            Case "Jalvevio4"
                Nome = "Jalvevio Enterprise"
            Case "JalvevioUI"
                Nome = "Jalvevio Enterprise"
        End Select

        If NomeProgramma <> "" Then
            Priorita = GetSetting("ElvaRo", NomeProgramma, "Priorità", "")
            If Priorita = "" Then
                Randomize()
                Dim Num As Integer
                ' Rnd is in [0,1), so 9*Rnd is in [0,9), Int gives 0 to 8, and adding 2 gives a
                ' priority from 2 to 10. It is saved so later runs reuse the same priority.
                Num = Int((10 - 2 + 1) * Rnd()) + 2
                Priorita = Num
                SaveSetting("ElvaRo", NomeProgramma, "Priorità", Priorita)
            End If
        End If
        If NomeProgramma <> "" Then
            If RelProgramma <> "" Then
                Dim WbS As New WebServiceLiveUpdate.ServizioLiveUpdate
                ' From here on, any runtime error jumps to the label at the end, which quits the
                ' application.
                On Error GoTo ERR_cmdA_Click
                Dim LoGdS As New DataSet
                Dim LoRow As DataRow
                Dim AggiornamentoDisponibile As Boolean
                AggiornamentoDisponibile = False
                ' Single quotes in the name are doubled, the date is written as a #-delimited
                ' MM/dd/yyyy literal, and descending order puts the highest available release in
                ' row 0.
                LoGdS = WbS.RestituisciDataset("SELECT * FROM Release WHERE NomeProgramma='" & Replace(NomeProgramma, "'", "''") & "' AND DataInizioValitida<=#" & Format(Now, "MM/dd/yyyy") & "# AND Priorita>=" & Val(Priorita) & " ORDER BY RelDisponibile DESC;", "Release")
                If LoGdS.Tables("Release").Rows.Count > 0 Then
                    LoRow = LoGdS.Tables("Release").Rows(0)
                    If CLng(RelProgramma) < LoRow("RelDisponibile") Then
                        AggiornamentoDisponibile = True
                        ' The last six digits are two three-digit groups. For example, 1002003
                        ' splits into "1", "002" and "003", and CInt turns this into "1.2.3".
                        lblMessaggio.Text = Nome & " Versione " & Mid(LoRow("RelDisponibile"), 1, Len(CStr(LoRow("RelDisponibile"))) - 6) & "." & CInt(Mid(LoRow("RelDisponibile"), 1 + Len(CStr(LoRow("RelDisponibile"))) - 6, 3)) & "." & CInt(Mid(LoRow("RelDisponibile"), 4 + Len(CStr(LoRow("RelDisponibile"))) - 6, 3))
                        ' The URL is kept in a field because the download button's handler reads
                        ' it.
                        URLAggiornamento = LoRow("URLAggiornamento")
                    End If
                End If

                LoGdS.Clear()
                LoGdS.Dispose()

                If AggiornamentoDisponibile = True Then
                    NotifyIcon.BalloonTipTitle = Nome
                    NotifyIcon.Text = "Aggiornamento " & Nome & " disponibile"
                    NotifyIcon.Visible = True
                    NotifyIcon.ShowBalloonTip(1)
                Else
                    ' "No" appears to mean a manual check, so the user is told explicitly.
                    ' Otherwise the program exits silently.
                    If AutoVerAggiornamento = "No" Then
                        NotifyIcon.BalloonTipTitle = Nome
                        NotifyIcon.Text = "Nessun aggiornamento " & Nome & " disponibile"
                        NotifyIcon.Visible = True
                        NotifyIcon.BalloonTipText = "Nessun aggiornamento " & Nome & " disponibile"
                        NotifyIcon.ShowBalloonTip(1)
                        MsgBox("Nessun aggiornamento " & Nome & " disponibile", MsgBoxStyle.Information, Nome)
                    End If
                    End
                End If
            Else
                End
            End If
        Else
            End
        End If
        Exit Sub
ERR_cmdA_Click:
        End
    End Sub

    Private Sub NotifyIcon_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon.MouseClick
        ' Clicking the tray icon brings the form back into view in its normal state.
        Me.Visible = True
        Me.WindowState = FormWindowState.Normal

    End Sub

    Private Sub cmbScaricaN_Click(sender As System.Object, e As System.EventArgs) Handles cmbScaricaN.Click

        ' This relies on URLAggiornamento having been set during Load. The application then ends.
        ApriLink(URLAggiornamento)

        NotifyIcon.Visible = False
        End
    End Sub

    Private Sub ApriLink(ByVal ILink As String)
        Dim myProcess As New System.Diagnostics.Process
        Dim sParam As String
        sParam = System.Environment.GetFolderPath(Environment.SpecialFolder.System)
        Try
            myProcess.StartInfo.FileName = ILink
            myProcess.StartInfo.Arguments = ""
            ' Shell execution lets the system open the address with its default handler instead of
            ' treating it as an executable.
            myProcess.StartInfo.UseShellExecute = True
            myProcess.Start()
        Catch ex As Exception
            ' (on Linux, where Mono does not open web addresses, the desktop's opener xdg-open)
            myProcess.StartInfo.FileName = If(IO.Path.DirectorySeparatorChar = "/"c, "xdg-open", "rundll32.exe")
            ' On Unix-like systems, the address is quoted with backslashes turned into slashes. On
            ' Windows, the shell's "Open with" dialog is shown for it.
            myProcess.StartInfo.Arguments = If(IO.Path.DirectorySeparatorChar = "/"c, """" & ILink.Trim().Replace("\", "/") & """", "shell32.dll,OpenAs_RunDLL " & ILink)
            myProcess.Start()
        End Try
    End Sub

    Private Function CodiceMacchinaRilevato() As String
        ' ------------------------- CREAZIONE DEL CODICE UNIVOCO DEL COMPUTER ---------------
        Dim mosSearch As System.Management.ManagementObjectSearcher
        Dim moCollection As System.Management.ManagementObjectCollection
        Dim moMacchina As System.Management.ManagementObject
        Dim CodFound As String
        mosSearch = New System.Management.ManagementObjectSearcher("Select * From Win32_Processor")
        moCollection = mosSearch.Get
        CodFound = ""
        For Each moMacchina In moCollection
            ' Each processor overwrites the value, so the result is the ProcessorID of the last
            ' processor returned. If there are none, it is an empty string.
            CodFound = moMacchina("ProcessorID")
        Next
        mosSearch = Nothing
        moMacchina = Nothing
        CodiceMacchinaRilevato = CodFound
    End Function

    Private Sub NotifyIcon_MouseDoubleClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon.MouseDoubleClick
    End Sub
End Class
