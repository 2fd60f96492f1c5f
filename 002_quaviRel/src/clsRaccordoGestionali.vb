' Stands in for the clsRaccordoGestionali assembly, the bridge to the external accounting program
' ("Enterprise"), which is not part of this tree. Only the members 002 calls. With no accounting program
' attached it has no mapping to give: no account, no description, full (100) VAT deduction, the same values
' the callers start from.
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
    End Class
End Namespace
