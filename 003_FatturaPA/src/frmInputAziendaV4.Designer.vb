<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInputAziendaV4
    Inherits DevExpress.XtraBars.FluentDesignSystem.FluentDesignForm

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TileItemElement1 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement2 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement3 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement4 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement5 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement6 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement7 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement8 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement9 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement10 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement11 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement12 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement13 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement14 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement15 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInputAziendaV4))
        Me.AccordionControlJalvevio = New DevExpress.XtraBars.Navigation.AccordionControl()
        Me.ACElencofatture = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACNuovaFattura = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACCopiaDA = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACAnteprimaStampaVen = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACManutenzioneNumeratori = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACRicevute = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACAnteprimaStampaACQ = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.AccordionControlElement1 = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACStampaAcqPred = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACStampaPDF = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACStampaElenco = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACScaricaFatt = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACCommercialisti = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACUtilita = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACReimporta = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACConti = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACEsportaListaCSV = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACEsportaDocCSV = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACACQVisualizzazione = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACImport = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACImportXML = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACImportZIP = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACImportCSV = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACModificaAzienda = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACServizio = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACAlert = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACAssistente = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACAbout = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ACEsci = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.FluentDesignFormControl1 = New DevExpress.XtraBars.FluentDesignSystem.FluentDesignFormControl()
        Me.FluentDesignFormContainer1 = New DevExpress.XtraBars.FluentDesignSystem.FluentDesignFormContainer()
        Me.tabpCRM = New DevExpress.XtraBars.Navigation.TabPane()
        Me.TabEmesse = New DevExpress.XtraBars.Navigation.TabNavigationPage()
        Me.ListaEmesse = New FatturaPA.frmInvioMassivoXMLDEV()
        Me.TabRicevute = New DevExpress.XtraBars.Navigation.TabNavigationPage()
        Me.ListaRicevute = New FatturaPA.frmElencoFattureContabilitaDEV()
        Me.TabHome = New DevExpress.XtraBars.Navigation.TabNavigationPage()
        Me.PictPaprika = New DevExpress.XtraEditors.PictureEdit()
        Me.TileControl = New DevExpress.XtraEditors.TileControl()
        Me.TileGroup2 = New DevExpress.XtraEditors.TileGroup()
        Me.TLVerificaRicevute = New DevExpress.XtraEditors.TileItem()
        Me.TLScaricaFattRicevute = New DevExpress.XtraEditors.TileItem()
        Me.TileGroup3 = New DevExpress.XtraEditors.TileGroup()
        Me.TLimportFatture = New DevExpress.XtraEditors.TileItem()
        Me.TLManuale = New DevExpress.XtraEditors.TileItem()
        Me.TlFaq = New DevExpress.XtraEditors.TileItem()
        Me.TileGroup5 = New DevExpress.XtraEditors.TileGroup()
        Me.TLNoteRilascio = New DevExpress.XtraEditors.TileItem()
        Me.TlInfo = New DevExpress.XtraEditors.TileItem()
        Me.TileAss = New DevExpress.XtraEditors.TileItem()
        Me.TimerAPI = New System.Windows.Forms.Timer(Me.components)
        Me.ACImportCLSX = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        CType(Me.AccordionControlJalvevio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FluentDesignFormControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FluentDesignFormContainer1.SuspendLayout()
        CType(Me.tabpCRM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabpCRM.SuspendLayout()
        Me.TabEmesse.SuspendLayout()
        Me.TabRicevute.SuspendLayout()
        Me.TabHome.SuspendLayout()
        CType(Me.PictPaprika.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AccordionControlJalvevio
        '
        Me.AccordionControlJalvevio.AnimationType = DevExpress.XtraBars.Navigation.AnimationType.Bounce
        Me.AccordionControlJalvevio.Dock = System.Windows.Forms.DockStyle.Left
        Me.AccordionControlJalvevio.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.ACElencofatture, Me.ACRicevute, Me.ACImport, Me.ACModificaAzienda, Me.ACServizio, Me.ACAlert, Me.ACAssistente, Me.ACAbout, Me.ACEsci})
        Me.AccordionControlJalvevio.Location = New System.Drawing.Point(0, 31)
        Me.AccordionControlJalvevio.Margin = New System.Windows.Forms.Padding(2)
        Me.AccordionControlJalvevio.Name = "AccordionControlJalvevio"
        Me.AccordionControlJalvevio.ScrollBarMode = DevExpress.XtraBars.Navigation.ScrollBarMode.Touch
        Me.AccordionControlJalvevio.ShowFilterControl = DevExpress.XtraBars.Navigation.ShowFilterControl.Never
        Me.AccordionControlJalvevio.Size = New System.Drawing.Size(192, 540)
        Me.AccordionControlJalvevio.TabIndex = 1
        Me.AccordionControlJalvevio.ViewType = DevExpress.XtraBars.Navigation.AccordionControlViewType.HamburgerMenu
        '
        'ACElencofatture
        '
        Me.ACElencofatture.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.ACNuovaFattura, Me.ACCopiaDA, Me.ACAnteprimaStampaVen, Me.ACManutenzioneNumeratori})
        Me.ACElencofatture.Name = "ACElencofatture"
        Me.ACElencofatture.Text = "Fatture emesse"
        '
        'ACNuovaFattura
        '
        Me.ACNuovaFattura.Name = "ACNuovaFattura"
        Me.ACNuovaFattura.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACNuovaFattura.Text = "Nuova fattura"
        '
        'ACCopiaDA
        '
        Me.ACCopiaDA.Name = "ACCopiaDA"
        Me.ACCopiaDA.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACCopiaDA.Text = "Copia da"
        '
        'ACAnteprimaStampaVen
        '
        Me.ACAnteprimaStampaVen.Name = "ACAnteprimaStampaVen"
        Me.ACAnteprimaStampaVen.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACAnteprimaStampaVen.Text = "Anteprima di stampa"
        '
        'ACManutenzioneNumeratori
        '
        Me.ACManutenzioneNumeratori.Name = "ACManutenzioneNumeratori"
        Me.ACManutenzioneNumeratori.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACManutenzioneNumeratori.Text = "Manutenzione numeratori"
        '
        'ACRicevute
        '
        Me.ACRicevute.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.ACAnteprimaStampaACQ, Me.AccordionControlElement1, Me.ACScaricaFatt, Me.ACCommercialisti, Me.ACUtilita})
        Me.ACRicevute.Name = "ACRicevute"
        Me.ACRicevute.Text = "Fatture ricevute"
        '
        'ACAnteprimaStampaACQ
        '
        Me.ACAnteprimaStampaACQ.Name = "ACAnteprimaStampaACQ"
        Me.ACAnteprimaStampaACQ.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACAnteprimaStampaACQ.Text = "Anteprima di stampa"
        '
        'AccordionControlElement1
        '
        Me.AccordionControlElement1.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.ACStampaAcqPred, Me.ACStampaPDF, Me.ACStampaElenco})
        Me.AccordionControlElement1.Name = "AccordionControlElement1"
        Me.AccordionControlElement1.Text = "Stampa"
        '
        'ACStampaAcqPred
        '
        Me.ACStampaAcqPred.Name = "ACStampaAcqPred"
        Me.ACStampaAcqPred.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACStampaAcqPred.Text = "Stampa diretta su stampante predefinita"
        '
        'ACStampaPDF
        '
        Me.ACStampaPDF.Name = "ACStampaPDF"
        Me.ACStampaPDF.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACStampaPDF.Text = "Stampa in PDF"
        '
        'ACStampaElenco
        '
        Me.ACStampaElenco.Name = "ACStampaElenco"
        Me.ACStampaElenco.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACStampaElenco.Text = "Stampa elenco"
        '
        'ACScaricaFatt
        '
        Me.ACScaricaFatt.Name = "ACScaricaFatt"
        Me.ACScaricaFatt.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACScaricaFatt.Text = "Scarica nuove fatture ricevute"
        '
        'ACCommercialisti
        '
        Me.ACCommercialisti.Name = "ACCommercialisti"
        Me.ACCommercialisti.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACCommercialisti.Text = "Esporta files XML per commercialsti"
        '
        'ACUtilita
        '
        Me.ACUtilita.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.ACReimporta, Me.ACConti, Me.ACEsportaListaCSV, Me.ACEsportaDocCSV, Me.ACACQVisualizzazione})
        Me.ACUtilita.Name = "ACUtilita"
        Me.ACUtilita.Text = "Utilità"
        '
        'ACReimporta
        '
        Me.ACReimporta.Name = "ACReimporta"
        Me.ACReimporta.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACReimporta.Text = "Reimporta fatture ricevute"
        '
        'ACConti
        '
        Me.ACConti.Name = "ACConti"
        Me.ACConti.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACConti.Text = "Aggiorna conti"
        '
        'ACEsportaListaCSV
        '
        Me.ACEsportaListaCSV.Name = "ACEsportaListaCSV"
        Me.ACEsportaListaCSV.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACEsportaListaCSV.Text = "Esporta lista in formato CSV"
        '
        'ACEsportaDocCSV
        '
        Me.ACEsportaDocCSV.Name = "ACEsportaDocCSV"
        Me.ACEsportaDocCSV.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACEsportaDocCSV.Text = "Esporta documenti in formato CSV"
        '
        'ACACQVisualizzazione
        '
        Me.ACACQVisualizzazione.Name = "ACACQVisualizzazione"
        Me.ACACQVisualizzazione.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACACQVisualizzazione.Text = "Ripristina visualizzazione"
        '
        'ACImport
        '
        Me.ACImport.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.ACImportXML, Me.ACImportZIP, Me.ACImportCSV, Me.ACImportCLSX})
        Me.ACImport.Name = "ACImport"
        Me.ACImport.Text = "Importa fatture"
        '
        'ACImportXML
        '
        Me.ACImportXML.Name = "ACImportXML"
        Me.ACImportXML.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACImportXML.Text = "Importa singola fattura"
        '
        'ACImportZIP
        '
        Me.ACImportZIP.Name = "ACImportZIP"
        Me.ACImportZIP.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACImportZIP.Text = "Importa cartella con più fatture"
        '
        'ACImportCSV
        '
        Me.ACImportCSV.Name = "ACImportCSV"
        Me.ACImportCSV.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACImportCSV.Text = "Importa da file csv (xml)"
        '
        'ACModificaAzienda
        '
        Me.ACModificaAzienda.Expanded = True
        Me.ACModificaAzienda.Name = "ACModificaAzienda"
        Me.ACModificaAzienda.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACModificaAzienda.Text = "Anagrafica azienda"
        '
        'ACServizio
        '
        Me.ACServizio.Name = "ACServizio"
        Me.ACServizio.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACServizio.Text = "Sottoscrizione contratto di servizio"
        '
        'ACAlert
        '
        Me.ACAlert.Name = "ACAlert"
        Me.ACAlert.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACAlert.Text = "Alert Email"
        '
        'ACAssistente
        '
        Me.ACAssistente.Name = "ACAssistente"
        Me.ACAssistente.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACAssistente.Text = "Assistente virtuale"
        '
        'ACAbout
        '
        Me.ACAbout.Name = "ACAbout"
        Me.ACAbout.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACAbout.Text = "Informazioni su..."
        '
        'ACEsci
        '
        Me.ACEsci.Name = "ACEsci"
        Me.ACEsci.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACEsci.Text = "Esci"
        '
        'FluentDesignFormControl1
        '
        Me.FluentDesignFormControl1.FluentDesignForm = Me
        Me.FluentDesignFormControl1.Location = New System.Drawing.Point(0, 0)
        Me.FluentDesignFormControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.FluentDesignFormControl1.Name = "FluentDesignFormControl1"
        Me.FluentDesignFormControl1.Size = New System.Drawing.Size(1013, 31)
        Me.FluentDesignFormControl1.TabIndex = 2
        Me.FluentDesignFormControl1.TabStop = False
        '
        'FluentDesignFormContainer1
        '
        Me.FluentDesignFormContainer1.Appearance.BackColor = System.Drawing.Color.White
        Me.FluentDesignFormContainer1.Appearance.Options.UseBackColor = True
        Me.FluentDesignFormContainer1.Controls.Add(Me.tabpCRM)
        Me.FluentDesignFormContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FluentDesignFormContainer1.Location = New System.Drawing.Point(192, 31)
        Me.FluentDesignFormContainer1.Margin = New System.Windows.Forms.Padding(2)
        Me.FluentDesignFormContainer1.Name = "FluentDesignFormContainer1"
        Me.FluentDesignFormContainer1.Size = New System.Drawing.Size(821, 540)
        Me.FluentDesignFormContainer1.TabIndex = 0
        '
        'tabpCRM
        '
        Me.tabpCRM.Appearance.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabpCRM.Appearance.Options.UseFont = True
        Me.tabpCRM.AppearanceButton.Hovered.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabpCRM.AppearanceButton.Hovered.Options.UseFont = True
        Me.tabpCRM.AppearanceButton.Normal.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabpCRM.AppearanceButton.Normal.Options.UseFont = True
        Me.tabpCRM.AppearanceButton.Pressed.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabpCRM.AppearanceButton.Pressed.Options.UseFont = True
        Me.tabpCRM.Controls.Add(Me.TabEmesse)
        Me.tabpCRM.Controls.Add(Me.TabRicevute)
        Me.tabpCRM.Controls.Add(Me.TabHome)
        Me.tabpCRM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabpCRM.Location = New System.Drawing.Point(0, 0)
        Me.tabpCRM.LookAndFeel.SkinName = "DevExpress Style"
        Me.tabpCRM.Name = "tabpCRM"
        Me.tabpCRM.PageProperties.AppearanceCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabpCRM.PageProperties.AppearanceCaption.Options.UseFont = True
        Me.tabpCRM.Pages.AddRange(New DevExpress.XtraBars.Navigation.NavigationPageBase() {Me.TabHome, Me.TabEmesse, Me.TabRicevute})
        Me.tabpCRM.RegularSize = New System.Drawing.Size(821, 540)
        Me.tabpCRM.SelectedPage = Me.TabHome
        Me.tabpCRM.Size = New System.Drawing.Size(821, 540)
        Me.tabpCRM.TabIndex = 1
        '
        'TabEmesse
        '
        Me.TabEmesse.Caption = "Fatture emesse"
        Me.TabEmesse.Controls.Add(Me.ListaEmesse)
        Me.TabEmesse.Name = "TabEmesse"
        Me.TabEmesse.Size = New System.Drawing.Size(821, 498)
        '
        'ListaEmesse
        '
        Me.ListaEmesse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListaEmesse.Location = New System.Drawing.Point(0, 0)
        Me.ListaEmesse.Name = "ListaEmesse"
        Me.ListaEmesse.Size = New System.Drawing.Size(821, 498)
        Me.ListaEmesse.TabIndex = 0
        '
        'TabRicevute
        '
        Me.TabRicevute.Caption = "Fatture ricevute"
        Me.TabRicevute.Controls.Add(Me.ListaRicevute)
        Me.TabRicevute.Name = "TabRicevute"
        Me.TabRicevute.Size = New System.Drawing.Size(821, 498)
        '
        'ListaRicevute
        '
        Me.ListaRicevute.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListaRicevute.Location = New System.Drawing.Point(0, 0)
        Me.ListaRicevute.Name = "ListaRicevute"
        Me.ListaRicevute.Size = New System.Drawing.Size(821, 498)
        Me.ListaRicevute.TabIndex = 0
        '
        'TabHome
        '
        Me.TabHome.Appearance.BackColor = System.Drawing.Color.Gainsboro
        Me.TabHome.Appearance.Options.UseBackColor = True
        Me.TabHome.Caption = "Home"
        Me.TabHome.Controls.Add(Me.PictPaprika)
        Me.TabHome.Controls.Add(Me.TileControl)
        Me.TabHome.Name = "TabHome"
        Me.TabHome.Size = New System.Drawing.Size(821, 498)
        '
        'PictPaprika
        '
        Me.PictPaprika.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictPaprika.EditValue = Global.FatturaPA.My.Resources.Resources.logo_Paprika_Software
        Me.PictPaprika.Location = New System.Drawing.Point(649, 14)
        Me.PictPaprika.Name = "PictPaprika"
        Me.PictPaprika.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictPaprika.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.PictPaprika.Size = New System.Drawing.Size(160, 50)
        Me.PictPaprika.TabIndex = 11
        Me.PictPaprika.Visible = False
        '
        'TileControl
        '
        Me.TileControl.AllowItemHover = True
        Me.TileControl.AppearanceText.Font = New System.Drawing.Font("Tahoma", 18.0!)
        Me.TileControl.AppearanceText.Options.UseFont = True
        Me.TileControl.BackColor = System.Drawing.Color.Gainsboro
        Me.TileControl.Groups.Add(Me.TileGroup2)
        Me.TileControl.Groups.Add(Me.TileGroup3)
        Me.TileControl.Groups.Add(Me.TileGroup5)
        Me.TileControl.IndentBetweenGroups = 8
        Me.TileControl.Location = New System.Drawing.Point(0, 0)
        Me.TileControl.MaxId = 9
        Me.TileControl.Name = "TileControl"
        Me.TileControl.ShowText = True
        Me.TileControl.Size = New System.Drawing.Size(829, 512)
        Me.TileControl.TabIndex = 10
        Me.TileControl.Text = "AZIENDA"
        '
        'TileGroup2
        '
        Me.TileGroup2.Items.Add(Me.TLVerificaRicevute)
        Me.TileGroup2.Items.Add(Me.TLScaricaFattRicevute)
        Me.TileGroup2.Name = "TileGroup2"
        Me.TileGroup2.Text = "Uno"
        '
        'TLVerificaRicevute
        '
        Me.TLVerificaRicevute.AppearanceItem.Hovered.BorderColor = System.Drawing.Color.DarkBlue
        Me.TLVerificaRicevute.AppearanceItem.Hovered.Options.UseBorderColor = True
        Me.TLVerificaRicevute.AppearanceItem.Normal.BackColor = System.Drawing.Color.White
        Me.TLVerificaRicevute.AppearanceItem.Normal.BorderColor = System.Drawing.Color.Transparent
        Me.TLVerificaRicevute.AppearanceItem.Normal.ForeColor = System.Drawing.Color.Black
        Me.TLVerificaRicevute.AppearanceItem.Normal.Options.UseBackColor = True
        Me.TLVerificaRicevute.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.TLVerificaRicevute.AppearanceItem.Normal.Options.UseForeColor = True
        TileItemElement1.Appearance.Hovered.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement1.Appearance.Hovered.Options.UseFont = True
        TileItemElement1.Appearance.Hovered.Options.UseTextOptions = True
        TileItemElement1.Appearance.Hovered.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement1.Appearance.Hovered.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement1.Appearance.Normal.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement1.Appearance.Normal.Options.UseFont = True
        TileItemElement1.Appearance.Normal.Options.UseTextOptions = True
        TileItemElement1.Appearance.Normal.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement1.Appearance.Normal.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement1.Appearance.Selected.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement1.Appearance.Selected.Options.UseFont = True
        TileItemElement1.Appearance.Selected.Options.UseTextOptions = True
        TileItemElement1.Appearance.Selected.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement1.Appearance.Selected.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement1.Text = "Verifica nuove ricevute"
        TileItemElement1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.Manual
        TileItemElement1.TextLocation = New System.Drawing.Point(4, 0)
        TileItemElement2.Appearance.Hovered.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement2.Appearance.Hovered.Options.UseFont = True
        TileItemElement2.Appearance.Hovered.Options.UseTextOptions = True
        TileItemElement2.Appearance.Hovered.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement2.Appearance.Normal.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement2.Appearance.Normal.Options.UseFont = True
        TileItemElement2.Appearance.Normal.Options.UseTextOptions = True
        TileItemElement2.Appearance.Normal.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement2.Appearance.Selected.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement2.Appearance.Selected.Options.UseFont = True
        TileItemElement2.Appearance.Selected.Options.UseTextOptions = True
        TileItemElement2.Appearance.Selected.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement2.MaxWidth = 900
        TileItemElement2.Text = "Scarica le ricevute delle fature inviate"
        TileItemElement2.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.Manual
        TileItemElement2.TextLocation = New System.Drawing.Point(4, 37)
        Me.TLVerificaRicevute.Elements.Add(TileItemElement1)
        Me.TLVerificaRicevute.Elements.Add(TileItemElement2)
        Me.TLVerificaRicevute.Id = 2
        Me.TLVerificaRicevute.ItemSize = DevExpress.XtraEditors.TileItemSize.Wide
        Me.TLVerificaRicevute.Name = "TLVerificaRicevute"
        '
        'TLScaricaFattRicevute
        '
        Me.TLScaricaFattRicevute.AppearanceItem.Hovered.BorderColor = System.Drawing.Color.DarkBlue
        Me.TLScaricaFattRicevute.AppearanceItem.Hovered.Options.UseBorderColor = True
        Me.TLScaricaFattRicevute.AppearanceItem.Normal.BackColor = System.Drawing.Color.White
        Me.TLScaricaFattRicevute.AppearanceItem.Normal.BorderColor = System.Drawing.Color.Transparent
        Me.TLScaricaFattRicevute.AppearanceItem.Normal.ForeColor = System.Drawing.Color.Black
        Me.TLScaricaFattRicevute.AppearanceItem.Normal.Options.UseBackColor = True
        Me.TLScaricaFattRicevute.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.TLScaricaFattRicevute.AppearanceItem.Normal.Options.UseForeColor = True
        TileItemElement3.Appearance.Hovered.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement3.Appearance.Hovered.Options.UseFont = True
        TileItemElement3.Appearance.Hovered.Options.UseTextOptions = True
        TileItemElement3.Appearance.Hovered.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement3.Appearance.Hovered.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement3.Appearance.Normal.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement3.Appearance.Normal.Options.UseFont = True
        TileItemElement3.Appearance.Normal.Options.UseTextOptions = True
        TileItemElement3.Appearance.Normal.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement3.Appearance.Normal.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement3.Appearance.Pressed.Options.UseTextOptions = True
        TileItemElement3.Appearance.Pressed.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement3.Appearance.Selected.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement3.Appearance.Selected.Options.UseFont = True
        TileItemElement3.Appearance.Selected.Options.UseTextOptions = True
        TileItemElement3.Appearance.Selected.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement3.Appearance.Selected.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement3.Text = "Scarica nuove fatture ricevute"
        TileItemElement3.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.Manual
        TileItemElement3.TextLocation = New System.Drawing.Point(4, 0)
        TileItemElement4.Appearance.Hovered.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement4.Appearance.Hovered.Options.UseFont = True
        TileItemElement4.Appearance.Hovered.Options.UseTextOptions = True
        TileItemElement4.Appearance.Hovered.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement4.Appearance.Normal.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement4.Appearance.Normal.Options.UseFont = True
        TileItemElement4.Appearance.Selected.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement4.Appearance.Selected.Options.UseFont = True
        TileItemElement4.Appearance.Selected.Options.UseTextOptions = True
        TileItemElement4.Appearance.Selected.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement4.MaxWidth = 900
        TileItemElement4.Text = "Verifica le fatture fornitori"
        TileItemElement4.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.Manual
        TileItemElement4.TextLocation = New System.Drawing.Point(4, 67)
        Me.TLScaricaFattRicevute.Elements.Add(TileItemElement3)
        Me.TLScaricaFattRicevute.Elements.Add(TileItemElement4)
        Me.TLScaricaFattRicevute.Id = 0
        Me.TLScaricaFattRicevute.ItemSize = DevExpress.XtraEditors.TileItemSize.Wide
        Me.TLScaricaFattRicevute.Name = "TLScaricaFattRicevute"
        '
        'TileGroup3
        '
        Me.TileGroup3.Items.Add(Me.TLimportFatture)
        Me.TileGroup3.Items.Add(Me.TLManuale)
        Me.TileGroup3.Items.Add(Me.TlFaq)
        Me.TileGroup3.Name = "TileGroup3"
        Me.TileGroup3.Text = "Due"
        '
        'TLimportFatture
        '
        Me.TLimportFatture.AppearanceItem.Hovered.BorderColor = System.Drawing.Color.DarkBlue
        Me.TLimportFatture.AppearanceItem.Hovered.Options.UseBorderColor = True
        Me.TLimportFatture.AppearanceItem.Normal.BackColor = System.Drawing.Color.White
        Me.TLimportFatture.AppearanceItem.Normal.BorderColor = System.Drawing.Color.White
        Me.TLimportFatture.AppearanceItem.Normal.ForeColor = System.Drawing.Color.Black
        Me.TLimportFatture.AppearanceItem.Normal.Options.UseBackColor = True
        Me.TLimportFatture.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.TLimportFatture.AppearanceItem.Normal.Options.UseForeColor = True
        TileItemElement5.Appearance.Hovered.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement5.Appearance.Hovered.Options.UseFont = True
        TileItemElement5.Appearance.Hovered.Options.UseTextOptions = True
        TileItemElement5.Appearance.Hovered.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement5.Appearance.Hovered.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement5.Appearance.Normal.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement5.Appearance.Normal.Options.UseFont = True
        TileItemElement5.Appearance.Normal.Options.UseTextOptions = True
        TileItemElement5.Appearance.Normal.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement5.Appearance.Normal.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement5.Appearance.Selected.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement5.Appearance.Selected.Options.UseFont = True
        TileItemElement5.Appearance.Selected.Options.UseTextOptions = True
        TileItemElement5.Appearance.Selected.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement5.Appearance.Selected.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement5.Text = "Importa fatture"
        TileItemElement5.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.Manual
        TileItemElement5.TextLocation = New System.Drawing.Point(4, 0)
        TileItemElement6.Appearance.Hovered.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement6.Appearance.Hovered.Options.UseFont = True
        TileItemElement6.Appearance.Hovered.Options.UseTextOptions = True
        TileItemElement6.Appearance.Hovered.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement6.Appearance.Normal.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement6.Appearance.Normal.Options.UseFont = True
        TileItemElement6.Appearance.Normal.Options.UseTextOptions = True
        TileItemElement6.Appearance.Normal.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement6.Appearance.Selected.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement6.Appearance.Selected.Options.UseFont = True
        TileItemElement6.Appearance.Selected.Options.UseTextOptions = True
        TileItemElement6.Appearance.Selected.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement6.MaxWidth = 900
        TileItemElement6.Text = "Importa fatture xml, zip e csv"
        TileItemElement6.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.Manual
        TileItemElement6.TextLocation = New System.Drawing.Point(4, 37)
        Me.TLimportFatture.Elements.Add(TileItemElement5)
        Me.TLimportFatture.Elements.Add(TileItemElement6)
        Me.TLimportFatture.Id = 1
        Me.TLimportFatture.ItemSize = DevExpress.XtraEditors.TileItemSize.Wide
        Me.TLimportFatture.Name = "TLimportFatture"
        '
        'TLManuale
        '
        Me.TLManuale.AppearanceItem.Hovered.BorderColor = System.Drawing.Color.DarkBlue
        Me.TLManuale.AppearanceItem.Hovered.Options.UseBorderColor = True
        Me.TLManuale.AppearanceItem.Normal.BackColor = System.Drawing.Color.White
        Me.TLManuale.AppearanceItem.Normal.BorderColor = System.Drawing.Color.Transparent
        Me.TLManuale.AppearanceItem.Normal.ForeColor = System.Drawing.Color.Black
        Me.TLManuale.AppearanceItem.Normal.Options.UseBackColor = True
        Me.TLManuale.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.TLManuale.AppearanceItem.Normal.Options.UseForeColor = True
        TileItemElement7.Appearance.Hovered.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement7.Appearance.Hovered.Options.UseFont = True
        TileItemElement7.Appearance.Hovered.Options.UseTextOptions = True
        TileItemElement7.Appearance.Hovered.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement7.Appearance.Hovered.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement7.Appearance.Normal.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement7.Appearance.Normal.Options.UseFont = True
        TileItemElement7.Appearance.Normal.Options.UseTextOptions = True
        TileItemElement7.Appearance.Normal.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement7.Appearance.Normal.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement7.Appearance.Selected.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement7.Appearance.Selected.Options.UseFont = True
        TileItemElement7.Appearance.Selected.Options.UseTextOptions = True
        TileItemElement7.Appearance.Selected.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement7.Appearance.Selected.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement7.Text = "Manuale"
        TileItemElement7.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.Manual
        TileItemElement7.TextLocation = New System.Drawing.Point(4, 0)
        TileItemElement8.Appearance.Hovered.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement8.Appearance.Hovered.Options.UseFont = True
        TileItemElement8.Appearance.Hovered.Options.UseTextOptions = True
        TileItemElement8.Appearance.Hovered.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement8.Appearance.Hovered.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement8.Appearance.Normal.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement8.Appearance.Normal.Options.UseFont = True
        TileItemElement8.Appearance.Normal.Options.UseTextOptions = True
        TileItemElement8.Appearance.Normal.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement8.Appearance.Normal.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement8.Appearance.Selected.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement8.Appearance.Selected.Options.UseFont = True
        TileItemElement8.Appearance.Selected.Options.UseTextOptions = True
        TileItemElement8.Appearance.Selected.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement8.Appearance.Selected.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement8.Text = "Consulta il manuale"
        TileItemElement8.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.Manual
        TileItemElement8.TextLocation = New System.Drawing.Point(4, 37)
        Me.TLManuale.Elements.Add(TileItemElement7)
        Me.TLManuale.Elements.Add(TileItemElement8)
        Me.TLManuale.Id = 5
        Me.TLManuale.ItemSize = DevExpress.XtraEditors.TileItemSize.Medium
        Me.TLManuale.Name = "TLManuale"
        '
        'TlFaq
        '
        Me.TlFaq.AppearanceItem.Hovered.BorderColor = System.Drawing.Color.DarkBlue
        Me.TlFaq.AppearanceItem.Hovered.Options.UseBorderColor = True
        Me.TlFaq.AppearanceItem.Normal.BackColor = System.Drawing.Color.White
        Me.TlFaq.AppearanceItem.Normal.BorderColor = System.Drawing.Color.Transparent
        Me.TlFaq.AppearanceItem.Normal.ForeColor = System.Drawing.Color.Black
        Me.TlFaq.AppearanceItem.Normal.Options.UseBackColor = True
        Me.TlFaq.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.TlFaq.AppearanceItem.Normal.Options.UseForeColor = True
        TileItemElement9.Appearance.Hovered.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement9.Appearance.Hovered.Options.UseFont = True
        TileItemElement9.Appearance.Hovered.Options.UseTextOptions = True
        TileItemElement9.Appearance.Hovered.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement9.Appearance.Hovered.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement9.Appearance.Normal.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement9.Appearance.Normal.Options.UseFont = True
        TileItemElement9.Appearance.Normal.Options.UseTextOptions = True
        TileItemElement9.Appearance.Normal.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement9.Appearance.Normal.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement9.Appearance.Selected.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement9.Appearance.Selected.Options.UseFont = True
        TileItemElement9.Appearance.Selected.Options.UseTextOptions = True
        TileItemElement9.Appearance.Selected.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement9.Appearance.Selected.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement9.Text = "FAQ"
        TileItemElement9.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.Manual
        TileItemElement9.TextLocation = New System.Drawing.Point(4, 0)
        TileItemElement10.Appearance.Hovered.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement10.Appearance.Hovered.Options.UseFont = True
        TileItemElement10.Appearance.Hovered.Options.UseTextOptions = True
        TileItemElement10.Appearance.Hovered.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement10.Appearance.Hovered.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement10.Appearance.Normal.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement10.Appearance.Normal.Options.UseFont = True
        TileItemElement10.Appearance.Normal.Options.UseTextOptions = True
        TileItemElement10.Appearance.Normal.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement10.Appearance.Normal.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement10.Appearance.Selected.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement10.Appearance.Selected.Options.UseFont = True
        TileItemElement10.Appearance.Selected.Options.UseTextOptions = True
        TileItemElement10.Appearance.Selected.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement10.Appearance.Selected.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement10.Text = "Domande frequenti"
        TileItemElement10.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.Manual
        TileItemElement10.TextLocation = New System.Drawing.Point(4, 37)
        Me.TlFaq.Elements.Add(TileItemElement9)
        Me.TlFaq.Elements.Add(TileItemElement10)
        Me.TlFaq.Id = 4
        Me.TlFaq.ItemSize = DevExpress.XtraEditors.TileItemSize.Medium
        Me.TlFaq.Name = "TlFaq"
        '
        'TileGroup5
        '
        Me.TileGroup5.Items.Add(Me.TLNoteRilascio)
        Me.TileGroup5.Items.Add(Me.TlInfo)
        Me.TileGroup5.Items.Add(Me.TileAss)
        Me.TileGroup5.Name = "TileGroup5"
        '
        'TLNoteRilascio
        '
        Me.TLNoteRilascio.AppearanceItem.Hovered.BorderColor = System.Drawing.Color.DarkBlue
        Me.TLNoteRilascio.AppearanceItem.Hovered.Options.UseBorderColor = True
        Me.TLNoteRilascio.AppearanceItem.Normal.BackColor = System.Drawing.Color.White
        Me.TLNoteRilascio.AppearanceItem.Normal.BorderColor = System.Drawing.Color.Transparent
        Me.TLNoteRilascio.AppearanceItem.Normal.ForeColor = System.Drawing.Color.Black
        Me.TLNoteRilascio.AppearanceItem.Normal.Options.UseBackColor = True
        Me.TLNoteRilascio.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.TLNoteRilascio.AppearanceItem.Normal.Options.UseForeColor = True
        TileItemElement11.Appearance.Hovered.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement11.Appearance.Hovered.Options.UseFont = True
        TileItemElement11.Appearance.Hovered.Options.UseTextOptions = True
        TileItemElement11.Appearance.Hovered.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement11.Appearance.Hovered.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement11.Appearance.Normal.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement11.Appearance.Normal.Options.UseFont = True
        TileItemElement11.Appearance.Normal.Options.UseTextOptions = True
        TileItemElement11.Appearance.Normal.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement11.Appearance.Normal.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement11.Appearance.Selected.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement11.Appearance.Selected.Options.UseFont = True
        TileItemElement11.Appearance.Selected.Options.UseTextOptions = True
        TileItemElement11.Appearance.Selected.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement11.Appearance.Selected.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement11.Text = "Note di rilascio"
        TileItemElement11.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.Manual
        TileItemElement11.TextLocation = New System.Drawing.Point(4, 0)
        TileItemElement12.Appearance.Hovered.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement12.Appearance.Hovered.Options.UseFont = True
        TileItemElement12.Appearance.Hovered.Options.UseTextOptions = True
        TileItemElement12.Appearance.Hovered.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement12.Appearance.Hovered.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement12.Appearance.Normal.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement12.Appearance.Normal.Options.UseFont = True
        TileItemElement12.Appearance.Normal.Options.UseTextOptions = True
        TileItemElement12.Appearance.Normal.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement12.Appearance.Normal.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement12.Appearance.Selected.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement12.Appearance.Selected.Options.UseFont = True
        TileItemElement12.Appearance.Selected.Options.UseTextOptions = True
        TileItemElement12.Appearance.Selected.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement12.Appearance.Selected.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement12.Text = "Leggi le novità della nuova versione"
        TileItemElement12.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.Manual
        TileItemElement12.TextLocation = New System.Drawing.Point(4, 37)
        Me.TLNoteRilascio.Elements.Add(TileItemElement11)
        Me.TLNoteRilascio.Elements.Add(TileItemElement12)
        Me.TLNoteRilascio.Id = 3
        Me.TLNoteRilascio.ItemSize = DevExpress.XtraEditors.TileItemSize.Wide
        Me.TLNoteRilascio.Name = "TLNoteRilascio"
        '
        'TlInfo
        '
        Me.TlInfo.AppearanceItem.Hovered.BorderColor = System.Drawing.Color.DarkBlue
        Me.TlInfo.AppearanceItem.Hovered.Options.UseBorderColor = True
        Me.TlInfo.AppearanceItem.Normal.BackColor = System.Drawing.Color.White
        Me.TlInfo.AppearanceItem.Normal.BorderColor = System.Drawing.Color.Transparent
        Me.TlInfo.AppearanceItem.Normal.ForeColor = System.Drawing.Color.Black
        Me.TlInfo.AppearanceItem.Normal.Options.UseBackColor = True
        Me.TlInfo.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.TlInfo.AppearanceItem.Normal.Options.UseForeColor = True
        TileItemElement13.Appearance.Hovered.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement13.Appearance.Hovered.Options.UseFont = True
        TileItemElement13.Appearance.Hovered.Options.UseTextOptions = True
        TileItemElement13.Appearance.Hovered.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement13.Appearance.Hovered.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement13.Appearance.Normal.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement13.Appearance.Normal.Options.UseFont = True
        TileItemElement13.Appearance.Normal.Options.UseTextOptions = True
        TileItemElement13.Appearance.Normal.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement13.Appearance.Normal.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement13.Appearance.Selected.Font = New System.Drawing.Font("Segoe UI Light", 17.0!)
        TileItemElement13.Appearance.Selected.Options.UseFont = True
        TileItemElement13.Appearance.Selected.Options.UseTextOptions = True
        TileItemElement13.Appearance.Selected.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement13.Appearance.Selected.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        TileItemElement13.Text = "?"
        TileItemElement13.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.Manual
        TileItemElement13.TextLocation = New System.Drawing.Point(4, 0)
        TileItemElement14.Appearance.Hovered.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement14.Appearance.Hovered.Options.UseFont = True
        TileItemElement14.Appearance.Hovered.Options.UseTextOptions = True
        TileItemElement14.Appearance.Hovered.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement14.Appearance.Hovered.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement14.Appearance.Normal.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement14.Appearance.Normal.Options.UseFont = True
        TileItemElement14.Appearance.Normal.Options.UseTextOptions = True
        TileItemElement14.Appearance.Normal.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement14.Appearance.Normal.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement14.Appearance.Selected.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        TileItemElement14.Appearance.Selected.Options.UseFont = True
        TileItemElement14.Appearance.Selected.Options.UseTextOptions = True
        TileItemElement14.Appearance.Selected.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        TileItemElement14.Appearance.Selected.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        TileItemElement14.Text = "Informazioni su...."
        TileItemElement14.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.Manual
        TileItemElement14.TextLocation = New System.Drawing.Point(4, 37)
        Me.TlInfo.Elements.Add(TileItemElement13)
        Me.TlInfo.Elements.Add(TileItemElement14)
        Me.TlInfo.Id = 6
        Me.TlInfo.ItemSize = DevExpress.XtraEditors.TileItemSize.Medium
        Me.TlInfo.Name = "TlInfo"
        '
        'TileAss
        '
        Me.TileAss.AppearanceItem.Hovered.BackColor = System.Drawing.Color.White
        Me.TileAss.AppearanceItem.Hovered.BorderColor = System.Drawing.Color.DarkBlue
        Me.TileAss.AppearanceItem.Hovered.ForeColor = System.Drawing.Color.Black
        Me.TileAss.AppearanceItem.Hovered.Options.UseBackColor = True
        Me.TileAss.AppearanceItem.Hovered.Options.UseBorderColor = True
        Me.TileAss.AppearanceItem.Hovered.Options.UseForeColor = True
        Me.TileAss.AppearanceItem.Normal.BackColor = System.Drawing.Color.White
        Me.TileAss.AppearanceItem.Normal.BorderColor = System.Drawing.Color.White
        Me.TileAss.AppearanceItem.Normal.ForeColor = System.Drawing.Color.Black
        Me.TileAss.AppearanceItem.Normal.Options.UseBackColor = True
        Me.TileAss.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.TileAss.AppearanceItem.Normal.Options.UseForeColor = True
        TileItemElement15.ImageOptions.Image = CType(resources.GetObject("resource.Image"), System.Drawing.Image)
        TileItemElement15.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TileItemElement15.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.Squeeze
        TileItemElement15.Text = ""
        Me.TileAss.Elements.Add(TileItemElement15)
        Me.TileAss.Id = 23
        Me.TileAss.ItemSize = DevExpress.XtraEditors.TileItemSize.Medium
        Me.TileAss.Name = "TileAss"
        ToolTipItem1.Text = "Ciao, sono il tuo assistente AI, posso aiutarti a trovare le informazioni di cui h" & _
    "ai bisogno."
        SuperToolTip1.Items.Add(ToolTipItem1)
        Me.TileAss.SuperTip = SuperToolTip1
        '
        'TimerAPI
        '
        Me.TimerAPI.Interval = 2000
        '
        'ACImportCLSX
        '
        Me.ACImportCLSX.Name = "ACImportCLSX"
        Me.ACImportCLSX.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ACImportCLSX.Text = "Importa da file Excel (xlsx)"
        '
        'frmInputAziendaV4
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1013, 571)
        Me.ControlContainer = Me.FluentDesignFormContainer1
        Me.Controls.Add(Me.FluentDesignFormContainer1)
        Me.Controls.Add(Me.AccordionControlJalvevio)
        Me.Controls.Add(Me.FluentDesignFormControl1)
        Me.FluentDesignFormControl = Me.FluentDesignFormControl1
        Me.FormBorderEffect = DevExpress.XtraEditors.FormBorderEffect.Default
        Me.IconOptions.Image = CType(resources.GetObject("frmInputAziendaV4.IconOptions.Image"), System.Drawing.Image)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmInputAziendaV4"
        Me.NavigationControl = Me.AccordionControlJalvevio
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Studio Delta Fatturazione Elettronica"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.AccordionControlJalvevio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FluentDesignFormControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FluentDesignFormContainer1.ResumeLayout(False)
        CType(Me.tabpCRM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabpCRM.ResumeLayout(False)
        Me.TabEmesse.ResumeLayout(False)
        Me.TabRicevute.ResumeLayout(False)
        Me.TabHome.ResumeLayout(False)
        CType(Me.PictPaprika.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AccordionControlJalvevio As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents FluentDesignFormControl1 As DevExpress.XtraBars.FluentDesignSystem.FluentDesignFormControl
    Friend WithEvents ACElencofatture As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACRicevute As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACImport As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACEsci As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACNuovaFattura As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents FluentDesignFormContainer1 As DevExpress.XtraBars.FluentDesignSystem.FluentDesignFormContainer
    Friend WithEvents tabpCRM As DevExpress.XtraBars.Navigation.TabPane
    Friend WithEvents TabEmesse As DevExpress.XtraBars.Navigation.TabNavigationPage
    Friend WithEvents TabRicevute As DevExpress.XtraBars.Navigation.TabNavigationPage
    Friend WithEvents TabHome As DevExpress.XtraBars.Navigation.TabNavigationPage
    Friend WithEvents ACCopiaDA As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACManutenzioneNumeratori As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACPosta As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACModificaAzienda As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACAnteprimaStampaVen As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACAnteprimaStampaACQ As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents AccordionControlElement1 As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACStampaAcqPred As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACStampaPDF As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACStampaElenco As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACScaricaFatt As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACUtilita As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACReimporta As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACConti As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACEsportaListaCSV As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACEsportaDocCSV As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACImportXML As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACImportZIP As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACImportCSV As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACCommercialisti As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ACACQVisualizzazione As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents TileControl As DevExpress.XtraEditors.TileControl
    Friend WithEvents TileGroup2 As DevExpress.XtraEditors.TileGroup
    Friend WithEvents TLScaricaFattRicevute As DevExpress.XtraEditors.TileItem
    Friend WithEvents TileGroup3 As DevExpress.XtraEditors.TileGroup
    Friend WithEvents TLimportFatture As DevExpress.XtraEditors.TileItem
    Friend WithEvents TLVerificaRicevute As DevExpress.XtraEditors.TileItem
    Friend WithEvents TileGroup5 As DevExpress.XtraEditors.TileGroup
    Friend WithEvents TLNoteRilascio As DevExpress.XtraEditors.TileItem
    Friend WithEvents TlFaq As DevExpress.XtraEditors.TileItem
    Friend WithEvents TLManuale As DevExpress.XtraEditors.TileItem
    Friend WithEvents ACServizio As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents TlInfo As DevExpress.XtraEditors.TileItem
    Friend WithEvents ACAbout As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents PictPaprika As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents ACAlert As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents ListaEmesse As frmInvioMassivoXMLDEV
    Friend WithEvents TimerAPI As Timer
    Friend WithEvents ListaRicevute As frmElencoFattureContabilitaDEV
    Friend WithEvents ACAssistente As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents TileAss As DevExpress.XtraEditors.TileItem
    Friend WithEvents ACImportCLSX As DevExpress.XtraBars.Navigation.AccordionControlElement
End Class
