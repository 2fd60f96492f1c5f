''' <summary>
''' On closing, stores the module choice and the panel and list layouts of
''' FrmElencoFattureContabilita, then redisplays the owning frmInputAzienda form when
''' PROGRAMMADIORIGINE is empty.
''' </summary>
Public Class frmRicevute


    Private Sub frmRicevute_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Saved through the VB registry settings, under application "FatturaPA", section
        ' "Costanti", key "Modulo".
        SaveSetting("FatturaPA", "Costanti", "Modulo", FrmElencoFattureContabilita.cmbModulo.Text)
        Try
            Try
                ' Layout files go under CartellaDtb; errors are swallowed so closing goes on.
                SalvaProfiloPannelli(FrmElencoFattureContabilita.UiPanelManager1, CartellaDtb & "\StampaFattureElettroniche")
                SalvaProfiloListe(FrmElencoFattureContabilita.rptcLista, CartellaDtb & "\StampaFattureElettronicheLista")

            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        Try

            ' An empty PROGRAMMADIORIGINE selects redisplaying the owner; any error there is
            ' ignored.
            If PROGRAMMADIORIGINE = "" Then
                Dim Form1 As FatturaPA.frmInputAzienda = Me.Owner
                Form1.Show()
                Form1.Refresh()
            End If

        Catch ex As Exception

        End Try

    End Sub
End Class
