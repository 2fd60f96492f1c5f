''' <summary>
''' Import of invoices from Excel (the hidden cmdImportXLSX of frmImportIniziale): the sheets saved
''' as the CSV files of frmImportaCSV ("Importa da file csv (Excel)"), imported by that form.
''' </summary>
Public Class frmImportaXLS
    Inherits frmImportaCSV
End Class
