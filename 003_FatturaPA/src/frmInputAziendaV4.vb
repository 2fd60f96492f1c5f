' Hosts the program's main window and its startup and shutdown. AttivaProgramma must be called
' once after the form is created: it runs the setup routines in a fixed order, starts the
' issued-invoice and received-invoice lists, shows an XML document on first start and arms the
' polling timer. The accordion menu and the tiles mostly switch tabpCRM to page 1 (ListaEmesse) or
' page 2 (ListaRicevute) and pass a command string to that list's ComandiMenu, so those strings
' must match what ComandiMenu accepts. Leaving the received-invoices page or closing the form
' saves the module choice and grid profiles. Closing also releases the shared connection Base and
' hands shutdown to the owning WaitFormL.
Imports ADODB
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors


Public Class frmInputAziendaV4

    ''' <summary>
    ''' Entry point called from outside the form. The four setup calls sit before the Try, so an
    ''' exception there reaches the caller instead of GestioneErroreNet. ListaEmesse gets
    ''' AttivaGestione(0), while ListaRicevute gets the call without arguments.
    ''' </summary>
    Public Sub AttivaProgramma()
        Verificapath()
        ImpostaTipoInvio()
        AggiornaFoglioDiStile()
        ListaEmesse.AttivaGestione(0)
        ListaRicevute.AttivaGestione()
        ' Any exception in this block is reported, and the remaining steps are skipped.
        Try
            Dim arlDocumento As String = ""
            Dim rst As ADODB.Recordset
            rst = New ADODB.Recordset
            ' Reads at most one row through the shared connection Base, using a keyset cursor (1)
            ' and a read-only lock (1). If FILECREATI is empty, arlDocumento stays an empty
            ' string, and that is what StampaXmlPrimoAvvio receives.
            rst.Open("SELECT TOP 1 NOMEFILEXML FROM FILECREATI", Base, 1, 1)
            If Not rst.EOF Then arlDocumento = rst.Fields("NOMEFILEXML").Value
            rst.Close()
            rst = Nothing
            StampaXmlPrimoAvvio(arlDocumento)
            VerificaNoteDiRilascio()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "AttivaProgramma", False)
        End Try
        ' Runs after the Try, so the timer is set even if the first-start steps failed. It polls
        ' only when Paprika is True.
        TimerAPI.Enabled = Paprika
        ' When ImportateFatturedaWB returns True, the form opens on the issued-invoices page
        ' (index 1) instead of the current page.
        If ListaEmesse.ImportateFatturedaWB() = True Then tabpCRM.SelectedPageIndex = 1
    End Sub
    Private Sub frmInputAziendaDEV_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With TsPlus False the border becomes FixedSingle, so the window cannot be resized.
        ' PictPaprika is shown under the same Paprika condition that enables TimerAPI.
        If TsPlus = False Then FormBorderStyle = FormBorderStyle.FixedSingle
        If Paprika = True Then PictPaprika.Visible = True
    End Sub
    Private Sub frmInputAziendaDEV_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Chiudi()
    End Sub
    ''' <summary>
    ''' Shuts down in three stages. First it closes Base, ignoring errors. Then it saves Chiudi=SI
    ''' and enables TimerChiudi on the owning WaitFormL. Finally it disposes the form. If there is
    ''' no owner, the owner is not a WaitFormL, or any step throws, End terminates the process at
    ''' once. Base is set to Nothing, so a second call (FormClosed after ACEsci) fails at Close, and
    ''' that error is swallowed.
    ''' </summary>
    Private Sub Chiudi()
        Try
            Try
                Base.Close()
                Base = Nothing
            Catch ex As Exception
            End Try
            Try
                Dim f As WaitFormL = DirectCast(Owner, WaitFormL)
                If f Is Nothing Then
                    End
                End If
                SaveSetting("FatturaPAUI", "Costanti", "Chiudi", "SI")
                f.TimerChiudi.Enabled = True
            Catch ex As Exception
                End
            End Try
            Me.Dispose()
        Catch ex As Exception
            End
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked element's Name, and names not listed do nothing. On page 2,
    ''' commands that act on rows are skipped when GridListaView is empty, while SDI import,
    ''' verification and view reset run regardless. Any exception a branch does not catch itself is
    ''' reported under this handler's name.
    ''' </summary>
    Private Sub AccordionControlJalvevio_ElementClick(sender As Object, e As DevExpress.XtraBars.Navigation.ElementClickEventArgs) Handles AccordionControlJalvevio.ElementClick
        Try
            ' A failed cast of the arguments to AccordionControlElementEventArgs also ends in the
            ' outer Catch.
            Select Case CType(e, DevExpress.XtraBars.Navigation.AccordionControlElementEventArgs).Element.Name
                Case "ACAssistente"
                    ApriSito("https://www.studiodelta.example/?openChat=true")
                Case "ACNuovaFattura"
                    Dim frm As New frmFatturadev
                    frm.Show(Me)
                Case "ACCopiaDA"
                    Dim frm As New frmCopiaDa
                    frm.Show(Me)
                Case "ACAnteprimaStampaVen"
                    tabpCRM.SelectedPageIndex = 1
                    If ListaEmesse.rptcElencoView.RowCount > 0 Then ListaEmesse.ComandiMenu("Stampa")
                Case "ACManutenzioneNumeratori"
                    tabpCRM.SelectedPageIndex = 1
                    ListaEmesse.ComandiMenu("Manutenzione numeratori")
                Case "ACFirma"
                    tabpCRM.SelectedPageIndex = 1
                    ListaEmesse.ComandiMenu("Opzioni")
                Case "ACAnteprimaStampaACQ"
                    tabpCRM.SelectedPageIndex = 2
                    If ListaRicevute.GridListaView.RowCount > 0 Then ListaRicevute.ComandiMenu("Stampa")
                Case "ACStampaAcqPred"
                    tabpCRM.SelectedPageIndex = 2
                    If ListaRicevute.GridListaView.RowCount > 0 Then ListaRicevute.ComandiMenu("Stampa diretta su stampante predefinita")
                Case "ACStampaPDF"
                    tabpCRM.SelectedPageIndex = 2
                    If ListaRicevute.GridListaView.RowCount > 0 Then ListaRicevute.ComandiMenu("Stampa in pdf")
                Case "ACStampaElenco"
                    tabpCRM.SelectedPageIndex = 2
                    If ListaRicevute.GridListaView.RowCount > 0 Then ListaRicevute.ComandiMenu("Stampa lista")
                Case "ACScaricaFatt"
                    tabpCRM.SelectedPageIndex = 2
                    ListaRicevute.ComandiMenu("Importa fatture da sistema SDI")
                Case "ACCommercialisti"
                    tabpCRM.SelectedPageIndex = 2
                    If ListaRicevute.GridListaView.RowCount > 0 Then ListaRicevute.ComandiMenu("Esporta file")
                Case "ACReimporta"
                    tabpCRM.SelectedPageIndex = 2
                    ListaRicevute.ComandiMenu("Verifica fatture ricevute")
                Case "ACConti"
                    tabpCRM.SelectedPageIndex = 2
                    If ListaRicevute.GridListaView.RowCount > 0 Then ListaRicevute.ComandiMenu("Aggiorna conti")
                Case "ACRecuperaConti"
                    tabpCRM.SelectedPageIndex = 2
                    If ListaRicevute.GridListaView.RowCount > 0 Then ListaRicevute.ComandiMenu("Recupera conto fornitore")
                Case "ACEsportaListaCSV"
                    tabpCRM.SelectedPageIndex = 2
                    If ListaRicevute.GridListaView.RowCount > 0 Then ListaRicevute.ComandiMenu("Esporta in formato CSV")
                Case "ACEsportaDocCSV"
                    tabpCRM.SelectedPageIndex = 2
                    If ListaRicevute.GridListaView.RowCount > 0 Then ListaRicevute.ComandiMenu("Esporta documenti in formato csv")
                Case "ACACQVisualizzazione"
                    tabpCRM.SelectedPageIndex = 2
                    ListaRicevute.ComandiMenu("Ripristina visualizzazione")
                Case "ACImportXML"
                    ' The XML and ZIP entries both make this same call, with an empty path and
                    ' True.
                    ImportDaXmlForm(Me, "", True)
                Case "ACImportZIP"
                    ImportDaXmlForm(Me, "", True)
                Case "ACImportCSV"
                    ' The CSV and CLSX entries both open frmImportaCSV modally, and each reports
                    ' its own errors under the label ImportaCSV.
                    Try
                        Dim frm As New frmImportaCSV
                        frm.ShowDialog(Me)
                    Catch exs As Exception
                        GestioneErroreNet(0, exs.Message, "ImportaCSV", False)
                    End Try
                Case "ACImportCLSX"
                    Try
                        Dim frm As New frmImportaCSV
                        frm.ShowDialog(Me)
                    Catch exs As Exception
                        GestioneErroreNet(0, exs.Message, "ImportaCSV", False)
                    End Try
                Case "ACAlert"
                    Dim frm As New frmAlert
                    ' Unlike the other dialogs, frmAlert is shown without an owner.
                    frm.ShowDialog()
                Case "ACModificaAzienda"
                    Dim frm As New frmAziendaCedente
                    frm.Show(Me)
                    ' The code field is set only after Show, when the form is already on screen.
                    frm.txtCodiceAz.Text = CodAnaAzienda
                Case "ACServizio"
                    Try
                        ' The main window is disabled while the notice is open. It is re-enabled
                        ' after the Try, so it comes back even if the dialog throws.
                        Enabled = False
                        Dim f As New frmAvvisoPrivacy
                        f.ShowDialog(Me)
                    Catch ex As Exception
                    End Try
                    Enabled = True
                Case "ACEsci"
                    Chiudi()
            End Select
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "AccordionControlJalvevio_ElementClick", False)
        End Try
    End Sub
    Private Sub lblMondo_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        ApriSito("https://www.studiodelta.example")
    End Sub
    Private Sub lblMail_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        ApriSito("mailto:info@studiodelta.example")
    End Sub
    Private Sub lblContratto_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Try
            ' Follows the same disable, show and re-enable pattern as the ACServizio menu entry.
            Enabled = False
            Dim f As New frmAvvisoPrivacy
            f.ShowDialog(Me)
        Catch ex As Exception
        End Try
        Enabled = True
    End Sub
    Private Sub tabpCRM_Click(sender As Object, e As EventArgs) Handles tabpCRM.Click
    End Sub
    Private Sub tabpCRM_TabIndexChanged(sender As Object, e As EventArgs) Handles tabpCRM.TabIndexChanged
    End Sub
    ''' <summary>
    ''' Runs on each page switch. Leaving "Fatture ricevute" saves the module choice and profiles,
    ''' ignoring errors. Arriving at "Fatture emesse" runs the alert-service check. When OldPage is
    ''' Nothing, neither step runs.
    ''' </summary>
    Private Sub tabpCRM_SelectedPageChanged(sender As Object, e As SelectedPageChangedEventArgs) Handles tabpCRM.SelectedPageChanged
        Try
            If e.OldPage Is Nothing Then Exit Sub
            Dim page As String = e.OldPage.Caption
            Select Case page
                Case "Fatture ricevute"
                    Try
                        SaveSetting("FatturaPAUI", "Costanti", "Modulo", ListaRicevute.BarEditItemModulo.EditValue)
                        ListaRicevute.SalvaProfili()
                    Catch ex As Exception
                    End Try
            End Select

            If e.Page.Caption = "Fatture emesse" Then
                Try
                    ' Len returns 0 for a Nothing string as well as an empty one, so an unset
                    ' PROGRAMMADIORIGINE also triggers VerificaServizioAlert.
                    If Len(PROGRAMMADIORIGINE) = 0 Then
                        VerificaServizioAlert()
                    End If
                Catch ex As Exception
                    GestioneErroreNet(0, ex.Message, "", False)
                End Try
            End If
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "tabpCRM_SelectedPageChanged", False)
        End Try

    End Sub
    ''' <summary>
    ''' Switches to issued invoices and selects the NavigationBarItemInvia entry. AggiornaLista runs
    ''' before VerificaRicevute, so the check sees the refreshed list.
    ''' </summary>
    Private Sub TLVerificaRicevute_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles TLVerificaRicevute.ItemClick
        Try
            tabpCRM.SelectedPageIndex = 1
            ListaEmesse.OfficeNavigationBarMenu.SelectedItem = ListaEmesse.NavigationBarItemInvia
            ListaEmesse.AggiornaLista()
            ListaEmesse.VerificaRicevute()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "TLVerificaRicevute_ItemClick", False)
        End Try
    End Sub
    Private Sub TLScaricaFattRicevute_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles TLScaricaFattRicevute.ItemClick
        Try
            tabpCRM.SelectedPageIndex = 2
            ListaRicevute.ComandiMenu("Importa fatture da sistema SDI")
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "TLScaricaFattRicevute_ItemClick", False)
        End Try
    End Sub
    Private Sub TLimportFatture_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles TLimportFatture.ItemClick
        Try
            Dim frm As New frmImportIniziale
            frm.ShowDialog(Me)
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "TLimportFatture_ItemClick", False)
        End Try
    End Sub
    Private Sub TLNoteRilascio_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles TLNoteRilascio.ItemClick
        ApriSito("https://www.studiodelta.example/prodotti/fatturapa/novitaversione.aspx")
    End Sub
    Private Sub TlFaq_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles TlFaq.ItemClick
        ApriSito(" https://www.studiodelta.example/prodotti/fatturapa/faq.aspx")
    End Sub
    Private Sub TLManuale_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles TLManuale.ItemClick
        ApriSito(" https://www.studiodelta.example/prodotti/fatturapa/manuale.aspx")
    End Sub
    Private Sub TlInfo_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles TlInfo.ItemClick
        Dim frm As New frmAbout
        frm.ShowDialog(Me)
    End Sub
    Private Sub ACAbout_Click(sender As Object, e As EventArgs) Handles ACAbout.Click
        Dim frm As New frmAbout
        frm.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Polls for a Lettura.txt marker in the importxml folder of UtenteUI. The base folder is
    ''' DATABASEABBINATOAPI when that is set; otherwise it is PartitaIVAAz plus "fe" (for example,
    ''' 12345678901 gives 12345678901fe). When the marker exists, Importatore runs and the marker is
    ''' then deleted, so each marker triggers one import. If Importatore throws, the marker is kept
    ''' and the next tick retries. The timer is stopped during the work so ticks cannot overlap, and
    ''' it is restarted even after an error.
    ''' </summary>
    Private Sub TimerAPI_Tick(sender As Object, e As EventArgs) Handles TimerAPI.Tick
        TimerAPI.Enabled = False
        Try
            Dim NomeFile As String
            If Len(DATABASEABBINATOAPI) > 0 Then
                NomeFile = "\\192.168.1.3\DatabaseNuvola\" & DATABASEABBINATOAPI & "\FattureElettroniche\importxml\" & UtenteUI & "\Lettura.txt"
            Else
                NomeFile = "\\192.168.1.3\DatabaseNuvola\" & PartitaIVAAz & "fe\FattureElettroniche\importxml\" & UtenteUI & "\Lettura.txt"
            End If
            If IO.File.Exists(NomeFile) = True Then
                Importatore(Me)
                IO.File.Delete(NomeFile)
            End If
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "TimerAPI_Tick", False)
        End Try
        TimerAPI.Enabled = True
    End Sub

    Private Sub TileAss_ItemClick(sender As Object, e As TileItemEventArgs) Handles TileAss.ItemClick
        ApriSito("https://www.studiodelta.example/?openChat=true")
    End Sub

    ''' <summary>
    ''' Saves the same settings as leaving the received-invoices page, so they also persist when the
    ''' form closes while that page is active. Errors are ignored and e.Cancel is never set, so
    ''' saving never blocks closing.
    ''' </summary>
    Private Sub frmInputAziendaV4_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            SaveSetting("FatturaPAUI", "Costanti", "Modulo", ListaRicevute.BarEditItemModulo.EditValue)
            ListaRicevute.SalvaProfili()
        Catch ex As Exception
        End Try
    End Sub
End Class
