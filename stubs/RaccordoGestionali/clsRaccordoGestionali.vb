' Stands in for the clsRaccordoGestionali assembly, the bridge to the external accounting programs (Enterprise,
' Gestionale, Parcellazione), which is not part of this tree: only the members the program calls. With no accounting
' program attached it has no mapping to give: no account, no description, full (100) VAT deduction, the same values
' the callers start from; its windows of the accounting program open nothing and a registration registers nothing.
Namespace Global.clsRaccordoGestionali
    Public Class RaccordoGestionali
        Public Function ContoRicavoClienteEnterprise(PartitaIVA As String, CodiceFiscale As String) As String
            Return ""
        End Function

        Public Function ContodiCostoFornitoreEnterprise(PartitaIVA As String, CodiceFiscale As String) As String
            Return ""
        End Function

        Public Function DetraibilitaIVAFornitoreEnterprise(PartitaIVA As String, CodiceFiscale As String) As Double
            Return 100
        End Function

        Public Function DescrizioneContoEnterprise(Conto As String) As String
            Return ""
        End Function

        Public Sub InizializzaDll(Connessione As String, ConnessioneTMP As String, CodiceAzienda As String)
        End Sub

        ' The accounting program's look-ups: no account, code or chart is chosen.
        Public Function ApriPDC() As String
            Return ""
        End Function

        Public Function ApriCodiciIVA(Optional Programma As String = "") As String
            Return ""
        End Function

        Public Function ApriConti(Programma As String) As String
            Return ""
        End Function

        Public Sub ApriRegistrazioneInZallaFenEnterprise(DBAzienda As Object, Anno As Object, NTestata As Object, Optional Modifica As Boolean = True)
        End Sub

        Public Sub ApriRegistrazioneInZallaFenGestionale(NTestata As Object)
        End Sub

        Public Sub ApriRegistrazioneInZallaFenParcellazione(NTestata As Object)
        End Sub

        Public Function DettagliContabiliFornitoreEnterprise(PartitaIVA As Object, CodiceFiscale As Object) As Object
            Return Nothing
        End Function

        ' Nothing is registered: the callers read False as a registration that did not take place.
        Public Function RegistraInZallaFenEnterprise(NumeriTestate As Object, DBAzienda As Object, Opzione As Boolean, ControlloAutoparcella As Object, FormPadre As Object) As Boolean
            Return False
        End Function

        Public Sub RegistraInZallaFenGestionale(Raggruppamento As Object, FormPadre As Object)
        End Sub

        Public Sub RegistraInZallaFenParcellazione(Raggruppamento As Object, FormPadre As Object)
        End Sub
    End Class
End Namespace
