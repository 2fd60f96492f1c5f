' Copies the invoice date and document type from the form's header fields into the five
' linked-document panels, so each panel works against the same document context. When no date is
' set, the panels are left untouched.
Imports System.Data.Odbc
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Docking2010.Views.BaseRegistrator
Imports DevExpress.XtraEditors.Popup
Imports System.Security.Cryptography
Imports DevExpress.XtraGrid.Views.Grid
Imports System.ServiceModel
Imports System.Drawing
Imports System.Diagnostics.Eventing
Imports clsFileXml
Imports Registrazione
Imports GestioneErrorePA
Imports DevExpress.XtraTreeList.Nodes
Imports System.Web.Services.Configuration
Imports clsSDI
Imports ZallaFenKeyDocFE.clsKeyDocumento


Partial Public Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm

    'Oggetti visuali del frm


    'FINE Oggetti visuali del frm

#Region "Dati Ricevuti da Chiamante"

Private Sub AssegnaDatiDocAiCollegati()
        'Se la data Fattura è vuota, non posso prendere dati.
        'Se tipo doc vuoto, lo lascio vuoto.
        Dim TipoDoc As String = ""
        ' VB's Len returns 0 for an empty string and also for Nothing, so an unset date value
        ' exits here too and no panel is updated.
        If Len(cmbDataFattura.Value) = 0 Then Exit Sub
        ' Only the first four characters are kept as the type code, so a combo text of "ABCD -
        ' description" passes "ABCD".
        If Len(cmbTipoDoc.Text) > 0 Then TipoDoc = Mid(cmbTipoDoc.Text, 1, 4)
        ' Each panel gets the same date and code, and the call still happens when TipoDoc is
        ' empty.
        LCOrdini.PrendiDatiDoc(cmbDataFattura.Value, TipoDoc)
        LCContratto.PrendiDatiDoc(cmbDataFattura.Value, TipoDoc)
        LCConvenzione.PrendiDatiDoc(cmbDataFattura.Value, TipoDoc)
        LCRicezione.PrendiDatiDoc(cmbDataFattura.Value, TipoDoc)
        LCFattureCollegate.PrendiDatiDoc(cmbDataFattura.Value, TipoDoc)

    End Sub


#End Region

End Class
