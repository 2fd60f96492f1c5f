' Members of the invoice-editing area (issue 12: frmFatturadev, frmFTRigheDEV, frmRicerca,
' AllegatiDoc, the invoice XML) that no file of the project holds. They stand here with the
' signatures their callers use, so that 003 compiles, and throw until issue 12 writes them.

Partial Module basModulo
    ''' <summary>Values picked in frmRicerca, read by the invoice form.</summary>
    Public RisultatoRicerca1 As String = ""
    Public RisultatoRicerca2 As String = ""
    Public RisultatoRicerca3 As String = ""

    ''' <summary>VAT summary of the invoice being edited.</summary>
    Public ReadOnly Property DTriepilogo As DataTable
        Get
            Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
        End Get
    End Property

    ''' <summary>Writes the FatturaPA XML file of invoice Ntestata.</summary>
    Public Sub CreaFileXML(ByVal Ntestata As Long, ByVal ProgressivoInvio As Long, ByVal Stampa As Boolean, ByVal Opzione1 As Boolean, ByVal Opzione2 As Boolean)
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub

    ''' <summary>True when a process with this name is running.</summary>
    Public Function TrovaProcesso(ByVal NomeProcesso As String) As Boolean
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Function
End Module

''' <summary>Panel of the invoice body lists (orders, contracts, agreements, receipts, linked invoices).</summary>
Public Class ListeCorpoDEV
    Inherits System.Windows.Forms.UserControl

    Public Function ControlloDati() As Boolean
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Function

    Public Sub PrendiDatiDoc(ByVal DataDoc As Object, ByVal TipoDoc As String)
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub
End Class

Partial Public Class frmFatturadev
    Private Sub CalcolaScontiScalare(ByVal Imponibile As Decimal)
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub

    Private Sub CarcaLinee()
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub

    Private Sub EliminaRigoPag()
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub

    Private Sub ModificaLinea()
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub

    Private Sub Salva()
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub

    Private Sub TrovaUltimoNrLibero()
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub

    Private Sub cmdInserisciDR_Click(ByVal sender As Object, ByVal e As EventArgs)
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub
End Class

Partial Public Class frmFTRigheDEV
    Public Sub CalcolaPrezzoTotale()
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub

    Public Sub Salva()
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub

    Private Function ControllaDati() As Boolean
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Function

    Private Sub RiempiCombo()
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub

    Private Sub CaricaR_Articolifornitore()
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub

    Private Sub CaricaR_ScontiMaggiorazione()
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub

    Private Sub EliminaRigoFornitore()
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub

    Private Sub EliminaRigoSconti()
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub
End Class

Partial Public Class frmRicerca
    ''' <summary>Set when the search asks to insert a new item.</summary>
    Private InserisciNuovo As Boolean
End Class

''' <summary>Other management data of the invoice header.</summary>
Public Class frmAltriDatiGestionali
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub

    Public Sub ImpostaTestata(ByVal NTestata As Long)
        Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
    End Sub
End Class

Namespace clsWBIPA
    ''' <summary>Client of the public administration index (IPA) search.</summary>
    Public Class ServiziIPA
        Public Sub CercaPerCodiceFiscale(ByVal CodiceFiscale As String, ByVal CodiceAzienda As String, ByVal Opzione As Boolean, ByVal Filtro As String)
            Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
        End Sub

        Public Sub CercaPerCodiceAmm(ByVal CodiceAmm As String, ByVal Opzione As Boolean, ByVal CodiceAzienda As String, ByVal Opzione2 As Boolean)
            Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
        End Sub

        Public Function RestituisciDataset() As DataSet
            Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
        End Function
    End Class
End Namespace

Namespace clsQRCode
    ''' <summary>Reader of the buyer's QR code (fiscal code card).</summary>
    Public Class leggiQRCode
        Public Sub LeggiQRCode()
            Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
        End Sub

        Public Function RestiutisciQRCode() As RootObject
            Throw New NotImplementedException("Invoice editing and the invoice XML (issue 12)")
        End Function
    End Class

    Public Class RootObject
        Public anag As Anagrafica
        Public SDI As DatiSDI
    End Class

    Public Class Anagrafica
        Public piva As String
        Public cf As String
        Public denom As String
        Public naz As String
        Public domFisc As Domicilio
    End Class

    Public Class Domicilio
        Public cap As String
        Public com As String
        Public ind As String
        Public prov As String
    End Class

    Public Class DatiSDI
        Public cod As String
        Public pec As String
    End Class
End Namespace
