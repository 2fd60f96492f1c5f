Imports System.Web.Services.Protocols

' The program's SOAP client of the LiveUpdate service (missing from the tree), as wsdl.exe writes one, with the
' one operation frmStartClient calls: RestituisciDataset(Qry, TableName), the rows of the query as a DataSet.
Namespace WebServiceLiveUpdate

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Web.Services.WebServiceBindingAttribute(Name:="ServizioLiveUpdateSoap", [Namespace]:="http://tempuri.org/")>
    Public Class ServizioLiveUpdate
        Inherits SoapHttpClientProtocol

        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.ElvaRo_WebServiceLiveUpdate_ServizioLiveUpdate
        End Sub

        <SoapDocumentMethodAttribute("http://tempuri.org/RestituisciDataset", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function RestituisciDataset(ByVal Qry As String, ByVal TableName As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("RestituisciDataset", New Object() {Qry, TableName})
            Return CType(results(0), System.Data.DataSet)
        End Function
    End Class

End Namespace
