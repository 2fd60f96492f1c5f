' clsQRCode: the QR code of a company's invoicing data (the JSON of the revenue agency's QR code:
' anag with piva, cf, denom, naz, domFisc; SDI with cod, pec), read from a code reader that types
' its content into the box shown, as keyboard-emulating readers do.
Namespace clsQRCode
    Public Class leggiQRCode
        Private Letto As RootObject

        Public Sub LeggiQRCode()
            Letto = Nothing
            Dim Testo As String = InputBox("Leggere il QR code con il lettore (o incollarne il contenuto)", "QR code")
            If Len(Trim(Testo)) = 0 Then Exit Sub
            Letto = Newtonsoft.Json.JsonConvert.DeserializeObject(Of RootObject)(Testo)
        End Sub

        Public Function RestiutisciQRCode() As RootObject
            Return Letto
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
