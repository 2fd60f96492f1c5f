' Runs the alert check on activation when basModulo.PROGRAMMADIORIGINE is set; when it is empty,
' closing re-shows the owning frmInputAzienda. Closing then saves the current DevExpress skin,
' palette and compact mode to user settings.
Imports DevExpress.LookAndFeel

Public Class frmEmesseDEV
    Private Sub frmEmesseDEV_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If Len(basModulo.PROGRAMMADIORIGINE) > 0 Then
            Call basModulo.VerificaServizioAlert()
        End If
    End Sub

    Private Sub frmEmesseDEV_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Try
            If basModulo.PROGRAMMADIORIGINE = "" Then
                Dim frm As frmInputAzienda
                ' If Owner is not a frmInputAzienda, CType throws and the settings save below is
                ' skipped.
                frm = CType(Me.Owner, frmInputAzienda)
                frm.Show()
                frm.Refresh()
            End If

            With My.Settings
                .ApplicationSkinName = UserLookAndFeel.Default.SkinName
                .ActiveSvgPaletteName = UserLookAndFeel.Default.ActiveSvgPaletteName
                ' Stored as text, for example "True".
                .CompactUIModeForced = UserLookAndFeel.Default.CompactUIModeForced.ToString
                .Save()
            End With

        Catch ex As Exception

        End Try
    End Sub
End Class
