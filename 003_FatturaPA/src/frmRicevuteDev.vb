''' <summary>
''' On closing, stores the module choice with SaveSetting and saves FrmElencoFattureContabilita's
''' profiles. When PROGRAMMADIORIGINE is empty, it shows the owning frmInputAzienda again and
''' ignores any error.
''' </summary>
Public Class frmRicevuteDev

    Private Sub frmRicevuteDev_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        SaveSetting("FatturaPAUI", "Costanti", "Modulo", FrmElencoFattureContabilita.BarEditItemModulo.EditValue)

        FrmElencoFattureContabilita.SalvaProfili()

        Try
        If PROGRAMMADIORIGINE = "" Then
            With CType(Me.Owner, frmInputAzienda)
                .Show()
                .Refresh()
            End With
        End If
        Catch ex As Exception

        End Try

    End Sub


End Class
