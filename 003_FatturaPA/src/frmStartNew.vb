' Startup form that applies the saved skin, then either shows a wait form or runs the
' initialization form depending on whether a marker file exists, and finally closes itself.
Imports DevExpress.XtraEditors
Imports DevExpress.LookAndFeel
Imports DevExpress.Skins
Imports DevExpress.UserSkins
Public Class frmStartNew
    Inherits XtraForm
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        BonusSkins.Register()
        ' The default skin is set first, so it stays in effect if the saved settings are empty or
        ' the Catch swallows a failure.
        UserLookAndFeel.Default.SetSkinStyle(SkinStyle.Office2019Colorful)
        Try
            If Len(My.Settings.ApplicationSkinName) > 0 Then
                UserLookAndFeel.Default.SetSkinStyle(My.Settings.ApplicationSkinName, My.Settings.ActiveSvgPaletteName)
                If My.Settings.CompactUIModeForced Then
                    UserLookAndFeel.ForceCompactUIMode(True, False)
                End If
            End If
        Catch
        End Try
    End Sub
    Private Sub frmStartNew_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Hide()
        Dim filename As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\WelvaNor\JalvevioAziendale\TsPlus.xml"
        ' Only the file's existence matters here; its contents are never read.
        TsPlus = System.IO.File.Exists(filename)

        If TsPlus Then
            Dim frmWait As WaitFormL

            frmWait = New WaitFormL
            frmWait.Show()
        Else
            VerificaConnessioneDTBPrecedente()

            Dim frmInizializza As frmStart
            frmInizializza = New frmStart
            frmInizializza.Show()
            frmInizializza.Refresh()
            frmInizializza.Visible = True
            Application.DoEvents()
            frmInizializza.InizializzaMaschera()
            ' Enabling the timer after InizializzaMaschera makes EseguiProgramma run on the first
            ' tick, once setup has finished, because the tick handler disables the timer before
            ' calling it.
            frmInizializza.Timer1.Enabled = True
        End If

        Me.Close()

    End Sub

End Class
