' Members of the received-invoice area (issue 14: frmRicevuteDev, frmElencoFattureContabilitaDEV
' and the older frmRicevute, frmElencoFattureContabilita) that no file of the project holds. They
' stand here with the signatures their callers use, so that 003 compiles, and throw until issue 14
' writes them. The extension methods at the end are members that the callers use on the stand-in
' clsRaccordoGestionali.RaccordoGestionali (002_quaviRel) and that it lacks.

Partial Module basModulo
    ''' <summary>Date range of the received-invoice list.</summary>
    Public DataInizioListaAcq As Date
    Public DataFineListaAcq As Date
    ''' <summary>True while received invoices are being downloaded.</summary>
    Public FaseScaricamentoFatt As Boolean

    ''' <summary>Downloads the received invoices from the relay service.</summary>
    Public Function VerificaFattureSDI(Optional ByVal Silente As Boolean = False) As Boolean
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Function

    Public Sub VerificaFattureSDI()
        VerificaFattureSDI(False)
    End Sub

    ''' <summary>Page settings of a list preview.</summary>
    Public Sub ImpostaAnteprimaListe(ByVal Stampa As Object, ByVal Orizzontale As Boolean, Optional ByVal Margine As Long = 0)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Public Sub RichiamaProfileListeDEV(ByVal Vista As Object, ByVal NomeFile As String)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Public Sub RichiamaProfiloPannelliDev(ByVal Pannelli As Object, ByVal NomeFile As String)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Public Sub SalvaProfiloListeDEV(ByVal Vista As Object, ByVal NomeFile As String)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Public Sub SalvaProfiloPannelliDEV(ByVal Pannelli As Object, ByVal NomeFile As String)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Public Sub SalvaProfiloListe(ByVal Lista As Object, ByVal NomeFile As String)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Public Sub SalvaProfiloPannelli(ByVal Pannelli As Object, ByVal NomeFile As String)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Public Function VerificaChrome() As Boolean
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Function

    Public Sub VerificaChromeAperto()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    ''' <summary>Prints the HTML of an invoice to a PDF file through the browser.</summary>
    Public Sub StampainPDFChrome(ByVal NomeFilePdf As String, ByVal NomeFileStampa As String)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    ''' <summary>Creates the TD16 self-invoice (reverse charge) from a received invoice.</summary>
    Public Sub CreaTD16DaformAcq(ByVal NTestata As Object, ByVal DataRicezione As Object, ByVal IdSdi As Object, ByVal Numero As Object, ByVal Data As Object, ByVal Tipo As String, ByVal FormPadre As Object)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub
End Module

Partial Public Class frmElencoFattureContabilitaDEV
    Private Sub ControlloAturizzazioniSdi()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub EsportaCSVDevExpress(ByVal Vista As Object)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub
End Class

Partial Public Class frmElencoFattureContabilita
    Private Function CompletaCondizioniPagamaneto(ByVal CodPag As String) As String
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Function

    Private Function CompletaModalitaPagamaneto(ByVal CodPag As String) As String
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Function

    Private Function ControloTipiDocOmogenei() As Boolean
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Function

    Private Function ConvertiTipo(ByVal TipoD As String) As String
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Function

    Private Sub EliminaFatt()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub EportaFileXmlAcquisti()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub EseguiLetturaFattureSDI()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub EsportaCSVJanus(ByVal Lista As Object)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub FIltraCedenti()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub FIltraCessionari()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub Letto(ByVal Operazione As String)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub RegistraInJalvevioEnterprise()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub RegistraInZallaFenGestionale()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub RegistraInZallaFenParcellazione()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub SalvaConto(ByVal Riga As Object, ByVal Conto As String, ByVal NrLinea As Object, ByVal RigaLinea As Object)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub SalvaContoTestata(ByVal Riga As Object, ByVal Conto As String)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub SistemaFiltri()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub StampaFacq()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub StampaRiga(ByVal Riga As Object)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub VerificaContoTestataDiversi(ByVal Riga As Object)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Private Sub VerificaDetraibileTestataDiversi(ByVal Riga As Object)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub
End Class

''' <summary>Replaces the accounts of the selected invoices.</summary>
Public Class frmSostituisciConti
    Inherits System.Windows.Forms.Form
    Public Programma As String
    Public Conto As String
    Public Sovrascrivi As Boolean
    Public Sub New()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub
End Class

''' <summary>Buyer's outcome notice (accept/refuse) of a received invoice.</summary>
Public Class frmNotificaEsitoCommittente
    Inherits System.Windows.Forms.Form
    Friend txtIDentificativoSdi As New System.Windows.Forms.TextBox
    Friend txtData As New System.Windows.Forms.TextBox
    Friend txtnumero As New System.Windows.Forms.TextBox
    Friend txtNtestata As New System.Windows.Forms.TextBox
    Public Sub New()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub
End Class

''' <summary>Progress of the export of invoices to PDF.</summary>
Public Class frmExportPDF
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Public Sub EsportaInPDF(ByVal NomeFileStampa As String, ByVal NomeFilePdf As String)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub
End Class

''' <summary>Choice of the download from the exchange system.</summary>
Public Class frmVerificaSdi
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub
End Class

''' <summary>Print preview of the older received list.</summary>
Public Class frmPrintPreview
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    Public Sub AttivaStampa(ByVal Documento As Object, ByVal FormPadre As Object, ByVal Titolo As String)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub
End Class

Public Module RaccordoGestionaliDaScrivere
    <System.Runtime.CompilerServices.Extension>
    Public Sub InizializzaDll(ByVal Raccordo As clsRaccordoGestionali.RaccordoGestionali, ByVal Connessione As String, ByVal ConnessioneTMP As String, ByVal CodiceAzienda As String)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function ApriPDC(ByVal Raccordo As clsRaccordoGestionali.RaccordoGestionali) As String
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ApriCodiciIVA(ByVal Raccordo As clsRaccordoGestionali.RaccordoGestionali, Optional ByVal Programma As String = "") As String
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ApriConti(ByVal Raccordo As clsRaccordoGestionali.RaccordoGestionali, ByVal Programma As String) As String
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub ApriRegistrazioneInZallaFenEnterprise(ByVal Raccordo As clsRaccordoGestionali.RaccordoGestionali, ByVal DBAzienda As Object, ByVal Anno As Object, ByVal NTestata As Object, Optional ByVal Modifica As Boolean = True)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub ApriRegistrazioneInZallaFenGestionale(ByVal Raccordo As clsRaccordoGestionali.RaccordoGestionali, ByVal NTestata As Object)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub ApriRegistrazioneInZallaFenParcellazione(ByVal Raccordo As clsRaccordoGestionali.RaccordoGestionali, ByVal NTestata As Object)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function DettagliContabiliFornitoreEnterprise(ByVal Raccordo As clsRaccordoGestionali.RaccordoGestionali, ByVal PartitaIVA As Object, ByVal CodiceFiscale As Object) As Object
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function RegistraInZallaFenEnterprise(ByVal Raccordo As clsRaccordoGestionali.RaccordoGestionali, ByVal NumeriTestate As Object, ByVal DBAzienda As Object, ByVal Opzione As Boolean, ByVal ControlloAutoparcella As Object, ByVal FormPadre As Object) As Boolean
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub RegistraInZallaFenGestionale(ByVal Raccordo As clsRaccordoGestionali.RaccordoGestionali, ByVal Raggruppamento As Object, ByVal FormPadre As Object)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub RegistraInZallaFenParcellazione(ByVal Raccordo As clsRaccordoGestionali.RaccordoGestionali, ByVal Raggruppamento As Object, ByVal FormPadre As Object)
        Throw New NotImplementedException("Received invoices (issue 14)")
    End Sub
End Module
