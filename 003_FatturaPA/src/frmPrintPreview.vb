''' <summary>Print preview of a document of the older received list (its "Stampa elenco").</summary>
Public Class frmPrintPreview
    Inherits System.Windows.Forms.Form

    Private ReadOnly Anteprima As New PrintPreviewControl With {.Dock = DockStyle.Fill}

    Public Sub New()
        Size = New Size(900, 700)
        StartPosition = FormStartPosition.CenterParent
        Dim Stampa As New Button With {.Text = "Stampa", .Dock = DockStyle.Top}
        AddHandler Stampa.Click, Sub()
                                     Dim Dlg As New PrintDialog With {.Document = Anteprima.Document}
                                     If Dlg.ShowDialog(Me) = DialogResult.OK Then Anteprima.Document.Print()
                                 End Sub
        Controls.Add(Anteprima)
        Controls.Add(Stampa)
    End Sub

    ''' <summary>Shows Documento with the title Titolo, over FormPadre.</summary>
    Public Sub AttivaStampa(ByVal Documento As Drawing.Printing.PrintDocument, ByVal FormPadre As Form, ByVal Titolo As String)
        Text = Titolo
        Anteprima.Document = Documento
        ShowDialog(FormPadre)
    End Sub
End Class
