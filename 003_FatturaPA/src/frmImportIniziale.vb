''' <summary>
''' Gives the user three ways to start the initial data import. The XML button calls ImportDaXmlForm
''' with this form as owner, while the CSV and XLSX buttons open frmImportaCSV or frmImportaXLS as
''' modal dialogs. Errors from the CSV and XML paths are passed to GestioneErroreNet.
''' </summary>
Public Class frmImportIniziale
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub ImportDaCSV()
        Try
            Dim FrmImp As New frmImportaCSV
            ' ShowDialog blocks here until the CSV import dialog is closed.
            FrmImp.ShowDialog(Me)

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ImportaCSV", False)

        End Try
    End Sub

    Private Sub cmbImportXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbImportXML.Click
        Try
            ImportDaXmlForm(Me, "", True)
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "UiContextMenu1_CommandClick imprt xml iniziale", False)
            ' Re-enables the form so it stays usable after a failed XML import.
            Me.Enabled = True
        End Try
    End Sub

    Private Sub cmdImportCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImportCSV.Click
        ImportDaCSV()
    End Sub

    Private Sub cmdImportXLSX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImportXLSX.Click
        Dim FrmImp As New frmImportaXLS
        FrmImp.ShowDialog(Me)
    End Sub

End Class
