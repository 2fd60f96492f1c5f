' Loads a help text for the CSV import dialog from DescImport.rtf in the startup folder. The
' dialog disposes itself once it closes.
Imports System.IO

Partial Public Class frmImportaCSV
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub frmImportaCSV_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
        Me.Dispose()
    End Sub

    Private Sub frmImportaCSV_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim NomeFile As String = Application.StartupPath & "\DescImport.rtf"
            Dim sText As String = ""
            If File.Exists(NomeFile) = True Then
                Dim objReader As StreamReader = File.OpenText(NomeFile)
                sText = objReader.ReadToEnd()
                objReader.Close()
                objReader.Dispose()
            End If
            ' When the file is missing, sText keeps its initial value.
            txtDesc.Rtf = sText
        Catch ex As Exception

        End Try
    End Sub

End Class
