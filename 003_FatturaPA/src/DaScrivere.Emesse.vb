' Members of the issued-invoice and exchange-system area (issue 13: frmEmesseDEV,
' frmInvioMassivoXMLDEV, clsInvioSDI, receipts) that no file of the project holds. They stand here
' with the signatures their callers use, so that 003 compiles, and throw until issue 13 writes them.

Partial Module basModulo
    ''' <summary>True while receipts are being downloaded from the exchange system.</summary>
    Public FaseScaricamentoSDI As Boolean

    ''' <summary>Asks the relay service whether GuidWB may send (fills GuidAutorizzato).</summary>
    Public Function VerificaGiudAutorizzato() As Boolean
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Function

    ''' <summary>Asks the relay service whether GuidWB may work for the company's VAT number (fills GuidAutorizzatoPIVA).</summary>
    Public Function VerificaGiudPartitaIVAAutorizzato() As Boolean
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Function
End Module

Partial Public Class frmInvioMassivoXMLDEV
    ''' <summary>Initialises the issued-invoice list for a mode (0 = the company's invoices).</summary>
    Public Sub AttivaGestione(ByVal Modalita As Integer)
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub

    Public Sub AggiornaLista()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub

    ''' <summary>True when invoices were imported from the relay service.</summary>
    Public Function ImportateFatturedaWB() As Boolean
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Function

    Public Sub VerificaRicevute()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub

    Private Sub Conservazione()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub

    Private Function ControlloImportRicevuta(ByVal NomefileRicevuta As String, ByVal Pinvionome As String) As Boolean
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Function

    Private Sub EsportaFile()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub

    Private Sub ImportDaCSV()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub

    Private Sub Modifica(ByVal Riga As Integer)
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub

    ''' <summary>Shows the page of all invoices, of those to sign and send, of those sent.</summary>
    Public Sub ElencaFatture()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub

    Public Sub ElencaFattureFirmaInviare()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub

    Public Sub ElencaFattureInviate()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub
End Class

''' <summary>New invoice copied from an existing one.</summary>
Public Class frmCopiaDa
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub
End Class

''' <summary>Maintenance of the document numbering.</summary>
Public Class frmNumeratori
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub
End Class

''' <summary>Invoices whose XML file was not generated.</summary>
Public Class frmElencoFatturesenzaxml
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub

    Public Sub CaricaListaGestionale()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub

    Public Sub CaricaListaParcellazione()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub

    Public Sub CaricaListaEnterprise()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub
End Class

''' <summary>Options of the signing programs (OPZIONI).</summary>
Public Class frmOpzioni
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub
End Class

''' <summary>E-mail alert subscription for new received invoices.</summary>
Public Class frmAlert
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException("Issued invoices and the exchange system (issue 13)")
    End Sub
End Class
