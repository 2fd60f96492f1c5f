' clsWBIPA: client of the public-administration index (IPA) searches, a SOAP web service
' (ServiziIPA.asmx, address in the setting FatturaPA_clsWBIPA_ServiziIPA) answering a DataSet whose
' table T_Cessionario holds the offices found.
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace clsWBIPA
    Public Class ServiziIPA
        Private Risultato As DataSet

        ''' <summary>Searches the offices of the administration with this fiscal code.</summary>
        Public Sub CercaPerCodiceFiscale(ByVal CodiceFiscale As String, ByVal CodiceAzienda As String, ByVal Opzione As Boolean, ByVal Filtro As String)
            Try
                Risultato = New Servizio().CercaPerCodiceFiscale(CodiceFiscale, CodiceAzienda)
            Catch ex As Exception
                Risultato = Nothing
                GestioneErroreNet(0, ex.Message, "CercaPerCodiceFiscale", False)
            End Try
        End Sub

        ''' <summary>Searches the office with this office code (codice univoco ufficio).</summary>
        Public Sub CercaPerCodiceAmm(ByVal CodiceAmm As String, ByVal Opzione As Boolean, ByVal CodiceAzienda As String, ByVal Opzione2 As Boolean)
            Try
                Risultato = New Servizio().CercaPerCodiceAmm(CodiceAmm, CodiceAzienda)
            Catch ex As Exception
                Risultato = Nothing
                GestioneErroreNet(0, ex.Message, "CercaPerCodiceAmm", False)
            End Try
        End Sub

        ''' <summary>The offices found by the last search (Nothing when the service did not answer).</summary>
        Public Function RestituisciDataset() As DataSet
            Return Risultato
        End Function

        <WebServiceBinding(Name:="ServiziIPASoap", Namespace:="http://tempuri.org/")>
        Public Class Servizio
            Inherits SoapHttpClientProtocol

            Public Sub New()
                Url = My.Settings.FatturaPA_clsWBIPA_ServiziIPA
            End Sub

            <SoapDocumentMethod("http://tempuri.org/CercaPerCodiceFiscale", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
            Public Function CercaPerCodiceFiscale(ByVal CodiceFiscale As String, ByVal CodiceAzienda As String) As DataSet
                Return CType(Invoke("CercaPerCodiceFiscale", New Object() {CodiceFiscale, CodiceAzienda})(0), DataSet)
            End Function

            <SoapDocumentMethod("http://tempuri.org/CercaPerCodiceAmm", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
            Public Function CercaPerCodiceAmm(ByVal CodiceAmm As String, ByVal CodiceAzienda As String) As DataSet
                Return CType(Invoke("CercaPerCodiceAmm", New Object() {CodiceAmm, CodiceAzienda})(0), DataSet)
            End Function
        End Class
    End Class
End Namespace
