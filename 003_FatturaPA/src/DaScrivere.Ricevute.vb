' Members that the received-invoice lists (issue 14) call on the stand-in
' clsRaccordoGestionali.RaccordoGestionali (002_quaviRel) and that it lacks: the bridge to the
' external accounting packages (ZallaFen Gestionale, Parcellazione, Jalvevio Enterprise). They keep
' the signatures their callers use and throw, as no such package is part of this project.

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
