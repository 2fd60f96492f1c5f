''' <summary>
''' PDF export of invoices when Chrome is missing: a hidden form whose EsportaInPDF prints the HTML
''' of an invoice to a PDF file through Edge headless (basEdge).
''' </summary>
Public Class frmExportPDF
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Text = "Esportazione in pdf"
        ShowInTaskbar = False
    End Sub

    Public Sub EsportaInPDF(ByVal NomeFileStampa As String, ByVal NomeFilePdf As String)
        StampaInPDFEdge(NomeFileStampa, NomeFilePdf)
    End Sub
End Class
