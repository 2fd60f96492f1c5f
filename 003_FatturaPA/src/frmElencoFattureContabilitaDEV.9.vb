Partial Public Class frmElencoFattureContabilitaDEV
    Inherits DevExpress.XtraEditors.XtraUserControl

    ''' <summary>
    ''' Asks the relay whether the program's GUID may use the exchange system, then whether it may
    ''' for the company's VAT number. A failed question leaves the permission off, so the download
    ''' commands tell the user instead of running.
    ''' </summary>
    Private Sub ControlloAturizzazioniSdi()
        Try
            GuidAutorizzato = VerificaGiudAutorizzato()
            GuidAutorizzatoPIVA = GuidAutorizzato AndAlso VerificaGiudPartitaIVAAutorizzato()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "ControlloAturizzazioniSdi", True)
        End Try
    End Sub

    ''' <summary>Writes the list as shown to a CSV file the user chooses (the client share under TsPlus).</summary>
    Private Sub EsportaCSVDevExpress(ByVal Vista As DevExpress.XtraGrid.Views.Grid.GridView)
        Dim NomeFile As String
        If TsPlus Then
            NomeFile = "\\tsclient\webfile\ElencoFatture.csv"
        Else
            Dim Dlg As New SaveFileDialog With {.Filter = "File csv|*.csv", .FileName = "ElencoFatture.csv"}
            If Dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            NomeFile = Dlg.FileName
        End If
        Vista.ExportToCsv(NomeFile)
        MsgBox("Esportazione terminata in " & NomeFile, MsgBoxStyle.Information, "Controllo:")
    End Sub
End Class
