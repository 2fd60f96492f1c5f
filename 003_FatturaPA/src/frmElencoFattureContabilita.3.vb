' Wires two events of this user control: the print button opens the print dialog of the
' wbAnteprima preview, and command-bar clicks hand the clicked command's key to ComandiMenu.
Imports System.Data.SqlClient
Imports clsSettings.Settings
Imports Microsoft
Imports Microsoft.Reporting
Imports Microsoft.Reporting.WinForms
Imports System.Xml.Serialization
Imports Janus.Windows.UI.Dock
Partial Public Class frmElencoFattureContabilita
    Inherits System.Windows.Forms.UserControl

#Region " Codice generato da Progettazione Windows Form "

    Private Sub cmdStampa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStampa.Click
        wbAnteprima.ShowPrintDialog()
    End Sub

#End Region

    Private Sub UiCommandManager1_CommandClick(sender As Object, e As Janus.Windows.UI.CommandBars.CommandEventArgs) Handles UiCommandManager1.CommandClick
        ' Only the command's Key string is passed, so ComandiMenu must choose its action from that
        ' key alone.
        ComandiMenu(e.Command.Key)
    End Sub
End Class
