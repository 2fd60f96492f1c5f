' Dialog for an frmInputAzienda owner: OK closes it and then runs the owner's Salvataggio, while
' postponing only closes and disposes it.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars

Public Class frmAvvisoBackup

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        Try
            ' The owner must be an frmInputAzienda; otherwise the cast or call throws, is
            ' swallowed, and Salvataggio never runs.
            Dim res As frmInputAzienda = Me.Owner
            Me.Close()
            res.Salvataggio()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmAvvisoBuchi_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            cmdOk.Focus()
        Catch
        End Try
    End Sub

    Private Sub cmdPosponi_Click(sender As Object, e As EventArgs) Handles cmdPosponi.Click
        Try
            Me.Close()
            Me.Dispose()
        Catch
        End Try
    End Sub

End Class
