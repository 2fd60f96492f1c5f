' Members of the import area (issue 15: frmImportaCSV, frmImportIniziale, clsImportEsterno*, XML and
' ZIP import) that no file of the project holds. They stand here with the signatures their callers
' use, so that 003 compiles, and throw until issue 15 writes them.

Partial Module basModulo
    ''' <summary>Lists opened by the calling programs (clsImportEsterno*).</summary>
    Public frmFattInviodev As frmEmesseDEV
    Public frmFattRicezione As frmRicevuteDev
    ''' <summary>Name of the CSV file being imported.</summary>
    Public NomeFileCSVMem As String = ""

    ''' <summary>Checks or fixes the database location for the calling program.</summary>
    Public Sub VerifcaPosizioneDTB()
        Throw New NotImplementedException("Imports (issue 15)")
    End Sub

    Public Function CostruisciConnessioneZallaFenGestionale() As String
        Throw New NotImplementedException("Imports (issue 15)")
    End Function

    Public Function CostruisciConnessioneZallaFenParcellazione() As String
        Throw New NotImplementedException("Imports (issue 15)")
    End Function

    ''' <summary>Checks the company of the Parcellazione program against AZIENDE.</summary>
    Public Sub VerificaAziendaMAParcellazione(ByVal CodiceAzienda As Object, ByVal Aggiorna As Boolean)
        Throw New NotImplementedException("Imports (issue 15)")
    End Sub
End Module

Partial Public Class clsImportEsternoJalvevioEnterprise
    Private Function TrovaTestataPerJalvevio(ByVal NtestataJalvevio As Object, ByVal AnnoJalvevio As Object, ByVal TipoAV As Object) As Long
        Throw New NotImplementedException("Imports (issue 15)")
    End Function
End Class

Partial Public Class clsImportEsternoParcellazione
    Private Function TipoCassaPacellazione(ByVal CodiceAzienda As Object, ByVal Connessione As ADODB.Connection) As String
        Throw New NotImplementedException("Imports (issue 15)")
    End Function
End Class

Partial Public Class frmImportaCSV
    Private Sub ImportVero()
        Throw New NotImplementedException("Imports (issue 15)")
    End Sub
End Class

''' <summary>Import of invoices from an Excel file.</summary>
Public Class frmImportaXLS
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException("Imports (issue 15)")
    End Sub
End Class

''' <summary>Notice of invoices of the calling program without an XML file.</summary>
Public Class frmMessaggiofattsenzaml
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException("Imports (issue 15)")
    End Sub
End Class

''' <summary>Offer of the free digital preservation, shown to the calling programs.</summary>
Public Class frmConservazioneGratuita
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException("Imports (issue 15)")
    End Sub
End Class
