Partial Class frmInvioMassivoXMLDEV
    Inherits DevExpress.XtraEditors.XtraUserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInvioMassivoXMLDEV))
    Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
    Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
    Me.FileMenu = New DevExpress.XtraBars.BarSubItem()
    Me.BarButtonInserisci = New DevExpress.XtraBars.BarButtonItem()
    Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
    Me.BarButtonElimina = New DevExpress.XtraBars.BarButtonItem()
    Me.BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
    Me.BarButtonCopiaDa = New DevExpress.XtraBars.BarButtonItem()
    Me.BarButtonItem6 = New DevExpress.XtraBars.BarButtonItem()
    Me.BarButtonItem7 = New DevExpress.XtraBars.BarButtonItem()
    Me.BarButtonItem8 = New DevExpress.XtraBars.BarButtonItem()
    Me.BarButtonItem10 = New DevExpress.XtraBars.BarButtonItem()
    Me.ImportaMenu = New DevExpress.XtraBars.BarSubItem()
    Me.BarButtonItem12 = New DevExpress.XtraBars.BarButtonItem()
    Me.UtilitaMenu = New DevExpress.XtraBars.BarSubItem()
    Me.BarButtonItem16 = New DevExpress.XtraBars.BarButtonItem()
    Me.ManualeMenu = New DevExpress.XtraBars.BarSubItem()
    Me.DockManager1 = New DevExpress.XtraBars.Docking.DockManager(Me.components)
    Me.barSubItemForza = New DevExpress.XtraBars.BarSubItem()
    Me.BarButtonCompilata = New DevExpress.XtraBars.BarButtonItem()
    Me.BarButtonXML = New DevExpress.XtraBars.BarButtonItem()
    Me.BarButtonFirmata = New DevExpress.XtraBars.BarButtonItem()
    Me.BarButtonItemInviata = New DevExpress.XtraBars.BarButtonItem()
    Me.barButtonItemCollega = New DevExpress.XtraBars.BarButtonItem()
    Me.barButtonItemImportaRic = New DevExpress.XtraBars.BarButtonItem()
    Me.Bar4 = New DevExpress.XtraBars.Bar()
    Me.OfficeNavigationBarMenu = New DevExpress.XtraBars.Navigation.OfficeNavigationBar()
    Me.lblTest = New System.Windows.Forms.Label()
    Me.NavigationBarItemXml = New DevExpress.XtraBars.Navigation.NavigationBarItem()
    Me.NavigationBarItemInvia = New DevExpress.XtraBars.Navigation.NavigationBarItem()
    Me.NavigationBarItemInviati = New DevExpress.XtraBars.Navigation.NavigationBarItem()
    Me.rptcElencoControl = New DevExpress.XtraGrid.GridControl()
    Me.rptcElencoView = New DevExpress.XtraGrid.Views.Grid.GridView()
    Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.colData = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn12 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn13 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn14 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn15 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.lblCOMANDOVERIFICA = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
    Me.GridColumn16 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.lblAPRIRICEVUTE = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
    Me.GridColumn17 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn18 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn19 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn20 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn21 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.colStatoNumerico = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.GridColumn23 = New DevExpress.XtraGrid.Columns.GridColumn()
    Me.ImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
    Me.MDESTRO = New DevExpress.XtraBars.PopupMenu(Me.components)
    Me.cmdEsporta = New DevExpress.XtraBars.BarButtonItem()
    Me.RibbonControlMenu = New DevExpress.XtraBars.Ribbon.RibbonControl()
    Me.ApplicationMenu1 = New DevExpress.XtraBars.Ribbon.ApplicationMenu(Me.components)
    Me.BarButtonItem23 = New DevExpress.XtraBars.BarButtonItem()
    Me.BarButtonItem26 = New DevExpress.XtraBars.BarButtonItem()
    Me.BarButtonItem27 = New DevExpress.XtraBars.BarButtonItem()
    Me.BarButtonItem29 = New DevExpress.XtraBars.BarButtonItem()
    Me.BarButtonItem30 = New DevExpress.XtraBars.BarButtonItem()
    Me.chkInviate = New DevExpress.XtraBars.BarCheckItem()
    Me.chkRicevute = New DevExpress.XtraBars.BarCheckItem()
    Me.chkMC = New DevExpress.XtraBars.BarCheckItem()
    Me.chkScartate = New DevExpress.XtraBars.BarCheckItem()
    Me.BarButtonItemCons = New DevExpress.XtraBars.BarButtonItem()
    Me.cmbVerifica = New DevExpress.XtraBars.BarButtonItem()
    Me.cmdImportFirmati = New DevExpress.XtraBars.BarButtonItem()
    Me.cmdInvia = New DevExpress.XtraBars.BarButtonItem()
    Me.cmdFirma = New DevExpress.XtraBars.BarButtonItem()
    Me.lblstato0 = New DevExpress.XtraBars.BarStaticItem()
    Me.lblstato1 = New DevExpress.XtraBars.BarStaticItem()
    Me.lblstato2 = New DevExpress.XtraBars.BarStaticItem()
    Me.lblStato3 = New DevExpress.XtraBars.BarButtonItem()
    Me.lblStato4 = New DevExpress.XtraBars.BarStaticItem()
    Me.lblStato5 = New DevExpress.XtraBars.BarButtonItem()
    Me.lblstatoErrore = New DevExpress.XtraBars.BarStaticItem()
    Me.BarEditItemDa = New DevExpress.XtraBars.BarEditItem()
    Me.dtpDa = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
    Me.BarEditItemA = New DevExpress.XtraBars.BarEditItem()
    Me.dtpA = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
    Me.chkTutte = New DevExpress.XtraBars.BarCheckItem()
    Me.cmdAggiorna = New DevExpress.XtraBars.BarButtonItem()
    Me.SkinDropDownButtonItem1 = New DevExpress.XtraBars.SkinDropDownButtonItem()
    Me.BarButtonCartella = New DevExpress.XtraBars.BarButtonItem()
    Me.SkinPaletteDropDownButtonItem1 = New DevExpress.XtraBars.SkinPaletteDropDownButtonItem()
    Me.chkFormatoNumero = New DevExpress.XtraBars.BarCheckItem()
    Me.RibbonPage2 = New DevExpress.XtraBars.Ribbon.RibbonPage()
    Me.RibbonPageGroup5 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
    Me.RibbonPageGroup7 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
    Me.RibbonPageGroupDate = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
    Me.RibbonPage3 = New DevExpress.XtraBars.Ribbon.RibbonPage()
    Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
    Me.RibbonPage4 = New DevExpress.XtraBars.Ribbon.RibbonPage()
    Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
    Me.RibbonPage6 = New DevExpress.XtraBars.Ribbon.RibbonPage()
    Me.RibbonPageGroupInviati = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
    Me.RibbonPage7 = New DevExpress.XtraBars.Ribbon.RibbonPage()
    Me.RibbonPageGroup6 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
    Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
    Me.RibbonPageGroupLegenda = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
    Me.RibbonPage5 = New DevExpress.XtraBars.Ribbon.RibbonPage()
    Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
    Me.RepositoryItemDateEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
    Me.RepositoryItemDateTimeOffsetEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemDateTimeOffsetEdit()
    Me.RepositoryItemCalcEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCalcEdit()
    Me.RepositoryItemDateEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
    Me.FolderBrowserDialogFileTelematico = New System.Windows.Forms.FolderBrowserDialog()
    Me.TimerRicevute = New System.Windows.Forms.Timer(Me.components)
    Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, True, GetType(System.Windows.Forms.UserControl))
    CType(Me.DockManager1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.OfficeNavigationBarMenu, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.OfficeNavigationBarMenu.SuspendLayout()
    CType(Me.rptcElencoControl, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.rptcElencoView, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.lblCOMANDOVERIFICA, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.lblAPRIRICEVUTE, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.MDESTRO, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.RibbonControlMenu, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ApplicationMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dtpDa, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dtpDa.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dtpA, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dtpA.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.RepositoryItemDateEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.RepositoryItemDateEdit1.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.RepositoryItemDateTimeOffsetEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.RepositoryItemCalcEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.RepositoryItemDateEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.RepositoryItemDateEdit2.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'FileMenu
    '
    Me.FileMenu.Caption = "&File"
    Me.FileMenu.Id = 1
    Me.FileMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonInserisci), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem2), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonElimina), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem4), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonCopiaDa), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem6), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem7), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem8, True), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem10, True)})
    Me.FileMenu.Name = "FileMenu"
    '
    'BarButtonInserisci
    '
    Me.BarButtonInserisci.Caption = "Nuova fattura"
    Me.BarButtonInserisci.Id = 3
    Me.BarButtonInserisci.ImageOptions.Image = CType(resources.GetObject("BarButtonInserisci.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonInserisci.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonInserisci.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonInserisci.Name = "BarButtonInserisci"
    Me.BarButtonInserisci.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText
    '
    'BarButtonItem2
    '
    Me.BarButtonItem2.Caption = "Modifica fattura"
    Me.BarButtonItem2.Id = 4
    Me.BarButtonItem2.ImageOptions.Image = CType(resources.GetObject("BarButtonItem2.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonItem2.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem2.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonItem2.Name = "BarButtonItem2"
    Me.BarButtonItem2.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText
    '
    'BarButtonElimina
    '
    Me.BarButtonElimina.Caption = "Elimina fatture selezionate"
    Me.BarButtonElimina.Id = 5
    Me.BarButtonElimina.ImageOptions.Image = CType(resources.GetObject("BarButtonElimina.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonElimina.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonElimina.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonElimina.Name = "BarButtonElimina"
    Me.BarButtonElimina.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText
    '
    'BarButtonItem4
    '
    Me.BarButtonItem4.Caption = "Stampa"
    Me.BarButtonItem4.Id = 6
    Me.BarButtonItem4.ImageOptions.Image = CType(resources.GetObject("BarButtonItem4.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonItem4.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem4.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonItem4.Name = "BarButtonItem4"
    Me.BarButtonItem4.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText
    '
    'BarButtonCopiaDa
    '
    Me.BarButtonCopiaDa.Caption = "Copia da"
    Me.BarButtonCopiaDa.Id = 7
    Me.BarButtonCopiaDa.ImageOptions.Image = CType(resources.GetObject("BarButtonCopiaDa.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonCopiaDa.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonCopiaDa.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonCopiaDa.Name = "BarButtonCopiaDa"
    Me.BarButtonCopiaDa.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText
    '
    'BarButtonItem6
    '
    Me.BarButtonItem6.Caption = "Manutenzione numeratori"
    Me.BarButtonItem6.Id = 8
    Me.BarButtonItem6.ImageOptions.Image = CType(resources.GetObject("BarButtonItem6.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonItem6.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem6.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonItem6.Name = "BarButtonItem6"
    Me.BarButtonItem6.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
    '
    'BarButtonItem7
    '
    Me.BarButtonItem7.Caption = "Stampa lista"
    Me.BarButtonItem7.Id = 9
    Me.BarButtonItem7.ImageOptions.Image = CType(resources.GetObject("BarButtonItem7.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonItem7.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem7.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonItem7.Name = "BarButtonItem7"
    Me.BarButtonItem7.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText
    '
    'BarButtonItem8
    '
    Me.BarButtonItem8.Caption = "Opzioni di firma"
    Me.BarButtonItem8.Id = 10
    Me.BarButtonItem8.ImageOptions.Image = CType(resources.GetObject("BarButtonItem8.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonItem8.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem8.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonItem8.Name = "BarButtonItem8"
    Me.BarButtonItem8.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
    '
    'BarButtonItem10
    '
    Me.BarButtonItem10.Caption = "Anagrafica azienda"
    Me.BarButtonItem10.Id = 12
    Me.BarButtonItem10.ImageOptions.Image = CType(resources.GetObject("BarButtonItem10.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonItem10.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem10.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonItem10.Name = "BarButtonItem10"
    Me.BarButtonItem10.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
    '
    'ImportaMenu
    '
    Me.ImportaMenu.Caption = "&Importa"
    Me.ImportaMenu.Id = 17
    Me.ImportaMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem12)})
    Me.ImportaMenu.Name = "ImportaMenu"
    '
    'BarButtonItem12
    '
    Me.BarButtonItem12.Caption = "Importa fatture"
    Me.BarButtonItem12.Id = 19
    Me.BarButtonItem12.ImageOptions.Image = CType(resources.GetObject("BarButtonItem12.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonItem12.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem12.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonItem12.Name = "BarButtonItem12"
    ToolTipItem1.Text = "Importa file xml, zip, o p7m"
    SuperToolTip1.Items.Add(ToolTipItem1)
    Me.BarButtonItem12.SuperTip = SuperToolTip1
    '
    'UtilitaMenu
    '
    Me.UtilitaMenu.Caption = "&Utilità"
    Me.UtilitaMenu.Id = 21
    Me.UtilitaMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem16)})
    Me.UtilitaMenu.Name = "UtilitaMenu"
    '
    'BarButtonItem16
    '
    Me.BarButtonItem16.Caption = "Allinea database"
    Me.BarButtonItem16.Id = 24
    Me.BarButtonItem16.ImageOptions.Image = CType(resources.GetObject("BarButtonItem16.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonItem16.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem16.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonItem16.Name = "BarButtonItem16"
    '
    'ManualeMenu
    '
    Me.ManualeMenu.Caption = "&?"
    Me.ManualeMenu.Id = 25
    Me.ManualeMenu.Name = "ManualeMenu"
    '
    'DockManager1
    '
    Me.DockManager1.Form = Me
    Me.DockManager1.TopZIndexControls.AddRange(New String() {"DevExpress.XtraBars.BarDockControl", "DevExpress.XtraBars.StandaloneBarDockControl", "System.Windows.Forms.MenuStrip", "System.Windows.Forms.StatusStrip", "System.Windows.Forms.StatusBar", "DevExpress.XtraBars.Ribbon.RibbonStatusBar", "DevExpress.XtraBars.Ribbon.RibbonControl", "DevExpress.XtraBars.Navigation.OfficeNavigationBar", "DevExpress.XtraBars.Navigation.TileNavPane", "DevExpress.XtraBars.TabFormControl", "DevExpress.XtraBars.FluentDesignSystem.FluentDesignFormControl", "DevExpress.XtraBars.ToolbarForm.ToolbarFormControl"})
    '
    'barSubItemForza
    '
    Me.barSubItemForza.Caption = "Forza stato"
    Me.barSubItemForza.Id = 28
    Me.barSubItemForza.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonCompilata), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonXML), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonFirmata), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItemInviata)})
    Me.barSubItemForza.Name = "barSubItemForza"
    '
    'BarButtonCompilata
    '
    Me.BarButtonCompilata.Caption = "1 - Compilata"
    Me.BarButtonCompilata.Id = 29
    Me.BarButtonCompilata.Name = "BarButtonCompilata"
    '
    'BarButtonXML
    '
    Me.BarButtonXML.Caption = "2 - Xml"
    Me.BarButtonXML.Id = 30
    Me.BarButtonXML.Name = "BarButtonXML"
    '
    'BarButtonFirmata
    '
    Me.BarButtonFirmata.Caption = "3 - Firmata"
    Me.BarButtonFirmata.Id = 31
    Me.BarButtonFirmata.Name = "BarButtonFirmata"
    Me.BarButtonFirmata.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
    '
    'BarButtonItemInviata
    '
    Me.BarButtonItemInviata.Caption = "4 - Inviata"
    Me.BarButtonItemInviata.Id = 32
    Me.BarButtonItemInviata.Name = "BarButtonItemInviata"
    Me.BarButtonItemInviata.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
    '
    'barButtonItemCollega
    '
    Me.barButtonItemCollega.Caption = "Collega file xml"
    Me.barButtonItemCollega.Id = 33
    Me.barButtonItemCollega.Name = "barButtonItemCollega"
    '
    'barButtonItemImportaRic
    '
    Me.barButtonItemImportaRic.Caption = "Importa ricevuta"
    Me.barButtonItemImportaRic.Id = 34
    Me.barButtonItemImportaRic.Name = "barButtonItemImportaRic"
    '
    'Bar4
    '
    Me.Bar4.BarName = "Custom 5"
    Me.Bar4.DockCol = 0
    Me.Bar4.DockRow = 2
    Me.Bar4.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
    Me.Bar4.Text = "Custom 5"
    '
    'OfficeNavigationBarMenu
    '
    Me.OfficeNavigationBarMenu.AppearanceItem.Normal.FontSizeDelta = 4
    Me.OfficeNavigationBarMenu.AppearanceItem.Normal.FontStyleDelta = System.Drawing.FontStyle.Underline
    Me.OfficeNavigationBarMenu.AppearanceItem.Normal.Options.UseFont = True
    Me.OfficeNavigationBarMenu.AutoSize = False
    Me.OfficeNavigationBarMenu.BackColor = System.Drawing.Color.Transparent
    Me.OfficeNavigationBarMenu.Controls.Add(Me.lblTest)
    Me.OfficeNavigationBarMenu.CustomizationButtonVisibility = DevExpress.XtraBars.Navigation.CustomizationButtonVisibility.Always
    Me.OfficeNavigationBarMenu.Dock = System.Windows.Forms.DockStyle.Top
    Me.OfficeNavigationBarMenu.Items.AddRange(New DevExpress.XtraBars.Navigation.NavigationBarItem() {Me.NavigationBarItemXml, Me.NavigationBarItemInvia, Me.NavigationBarItemInviati})
    Me.OfficeNavigationBarMenu.Location = New System.Drawing.Point(0, 57)
    Me.OfficeNavigationBarMenu.Name = "OfficeNavigationBarMenu"
    Me.OfficeNavigationBarMenu.Size = New System.Drawing.Size(1209, 25)
    Me.OfficeNavigationBarMenu.TabIndex = 5
    Me.OfficeNavigationBarMenu.Text = "OfficeNavigationBar1"
    '
    'lblTest
    '
    Me.lblTest.AutoSize = True
    Me.lblTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTest.ForeColor = System.Drawing.Color.Red
    Me.lblTest.Location = New System.Drawing.Point(806, 3)
    Me.lblTest.Name = "lblTest"
    Me.lblTest.Size = New System.Drawing.Size(172, 20)
    Me.lblTest.TabIndex = 4
    Me.lblTest.Text = "AMBIENTE DI TEST"
    Me.lblTest.Visible = False
    '
    'NavigationBarItemXml
    '
    Me.NavigationBarItemXml.Name = "NavigationBarItemXml"
    Me.NavigationBarItemXml.Tag = "Documenti da creare"
    Me.NavigationBarItemXml.Text = "Documenti da creare"
    '
    'NavigationBarItemInvia
    '
    Me.NavigationBarItemInvia.Name = "NavigationBarItemInvia"
    Me.NavigationBarItemInvia.Tag = "Documenti da inviare"
    Me.NavigationBarItemInvia.Text = "Documenti da inviare"
    '
    'NavigationBarItemInviati
    '
    Me.NavigationBarItemInviati.Name = "NavigationBarItemInviati"
    Me.NavigationBarItemInviati.Tag = "Documenti inviati"
    Me.NavigationBarItemInviati.Text = "Documenti inviati"
    '
    'rptcElencoControl
    '
    Me.rptcElencoControl.Dock = System.Windows.Forms.DockStyle.Fill
    Me.rptcElencoControl.EmbeddedNavigator.Buttons.Append.Visible = False
    Me.rptcElencoControl.EmbeddedNavigator.Buttons.CancelEdit.Visible = False
    Me.rptcElencoControl.EmbeddedNavigator.Buttons.Edit.Visible = False
    Me.rptcElencoControl.EmbeddedNavigator.Buttons.EndEdit.Visible = False
    Me.rptcElencoControl.EmbeddedNavigator.Buttons.NextPage.Visible = False
    Me.rptcElencoControl.EmbeddedNavigator.Buttons.PrevPage.Visible = False
    Me.rptcElencoControl.EmbeddedNavigator.Buttons.Remove.Visible = False
    Me.rptcElencoControl.Location = New System.Drawing.Point(0, 82)
    Me.rptcElencoControl.MainView = Me.rptcElencoView
    Me.rptcElencoControl.Name = "rptcElencoControl"
    Me.rptcElencoControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.lblCOMANDOVERIFICA, Me.lblAPRIRICEVUTE})
    Me.rptcElencoControl.Size = New System.Drawing.Size(1209, 441)
    Me.rptcElencoControl.TabIndex = 65
    Me.rptcElencoControl.UseEmbeddedNavigator = True
    Me.rptcElencoControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.rptcElencoView})
    '
    'rptcElencoView
    '
    Me.rptcElencoView.Appearance.HeaderPanel.Options.UseTextOptions = True
    Me.rptcElencoView.Appearance.HeaderPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
    Me.rptcElencoView.Appearance.HeaderPanel.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
    Me.rptcElencoView.Appearance.Row.Options.UseTextOptions = True
    Me.rptcElencoView.Appearance.Row.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
    Me.rptcElencoView.Appearance.Row.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
    Me.rptcElencoView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
    Me.rptcElencoView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.colData, Me.GridColumn6, Me.GridColumn7, Me.GridColumn8, Me.GridColumn9, Me.GridColumn10, Me.GridColumn11, Me.GridColumn12, Me.GridColumn13, Me.GridColumn14, Me.GridColumn15, Me.GridColumn16, Me.GridColumn17, Me.GridColumn18, Me.GridColumn19, Me.GridColumn20, Me.GridColumn21, Me.colStatoNumerico, Me.GridColumn23})
    Me.rptcElencoView.GridControl = Me.rptcElencoControl
    Me.rptcElencoView.GroupPanelText = "Cerca:"
    Me.rptcElencoView.Name = "rptcElencoView"
    Me.rptcElencoView.OptionsCustomization.AllowColumnMoving = False
    Me.rptcElencoView.OptionsCustomization.AllowGroup = False
    Me.rptcElencoView.OptionsFind.FindNullPrompt = "Cerca qui..."
    Me.rptcElencoView.OptionsSelection.MultiSelect = True
    Me.rptcElencoView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
    Me.rptcElencoView.OptionsView.ColumnAutoWidth = False
    Me.rptcElencoView.OptionsView.ShowIndicator = False
    '
    'GridColumn1
    '
    Me.GridColumn1.Caption = "Stato"
    Me.GridColumn1.FieldName = "Stato"
    Me.GridColumn1.Name = "GridColumn1"
    Me.GridColumn1.OptionsColumn.AllowEdit = False
    Me.GridColumn1.Visible = True
    Me.GridColumn1.VisibleIndex = 1
    Me.GridColumn1.Width = 83
    '
    'GridColumn2
    '
    Me.GridColumn2.Caption = "NTESTATA"
    Me.GridColumn2.FieldName = "NTESTATA"
    Me.GridColumn2.Name = "GridColumn2"
    Me.GridColumn2.OptionsColumn.AllowEdit = False
    '
    'GridColumn3
    '
    Me.GridColumn3.Caption = "Cessionario"
    Me.GridColumn3.FieldName = "Cessionario"
    Me.GridColumn3.Name = "GridColumn3"
    Me.GridColumn3.OptionsColumn.AllowEdit = False
    Me.GridColumn3.Visible = True
    Me.GridColumn3.VisibleIndex = 2
    Me.GridColumn3.Width = 220
    '
    'GridColumn4
    '
    Me.GridColumn4.Caption = "Tipo"
    Me.GridColumn4.FieldName = "TipoDocumento"
    Me.GridColumn4.Name = "GridColumn4"
    Me.GridColumn4.OptionsColumn.AllowEdit = False
    Me.GridColumn4.Visible = True
    Me.GridColumn4.VisibleIndex = 3
    Me.GridColumn4.Width = 88
    '
    'colData
    '
    Me.colData.Caption = "Data"
    Me.colData.DisplayFormat.FormatString = "d"
    Me.colData.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
    Me.colData.FieldName = "Data"
    Me.colData.Name = "colData"
    Me.colData.OptionsColumn.AllowEdit = False
    Me.colData.Visible = True
    Me.colData.VisibleIndex = 4
    Me.colData.Width = 103
    '
    'GridColumn6
    '
    Me.GridColumn6.Caption = "Numero"
    Me.GridColumn6.FieldName = "Numero"
    Me.GridColumn6.Name = "GridColumn6"
    Me.GridColumn6.OptionsColumn.AllowEdit = False
    Me.GridColumn6.Visible = True
    Me.GridColumn6.VisibleIndex = 5
    '
    'GridColumn7
    '
    Me.GridColumn7.Caption = "PROGRESSIVOINVIO"
    Me.GridColumn7.FieldName = "PROGRESSIVOINVIO"
    Me.GridColumn7.Name = "GridColumn7"
    Me.GridColumn7.OptionsColumn.AllowEdit = False
    '
    'GridColumn8
    '
    Me.GridColumn8.Caption = "ERRORE"
    Me.GridColumn8.FieldName = "ERRORE"
    Me.GridColumn8.Name = "GridColumn8"
    Me.GridColumn8.OptionsColumn.AllowEdit = False
    '
    'GridColumn9
    '
    Me.GridColumn9.Caption = "Codice Fiscale"
    Me.GridColumn9.FieldName = "CodiceFiscale"
    Me.GridColumn9.Name = "GridColumn9"
    Me.GridColumn9.OptionsColumn.AllowEdit = False
    Me.GridColumn9.Visible = True
    Me.GridColumn9.VisibleIndex = 6
    Me.GridColumn9.Width = 125
    '
    'GridColumn10
    '
    Me.GridColumn10.Caption = "Partita IVA"
    Me.GridColumn10.FieldName = "PartitaIVA"
    Me.GridColumn10.Name = "GridColumn10"
    Me.GridColumn10.OptionsColumn.AllowEdit = False
    Me.GridColumn10.Visible = True
    Me.GridColumn10.VisibleIndex = 7
    Me.GridColumn10.Width = 94
    '
    'GridColumn11
    '
    Me.GridColumn11.Caption = "Totale"
    Me.GridColumn11.FieldName = "TOTALEDOC"
    Me.GridColumn11.Name = "GridColumn11"
    Me.GridColumn11.OptionsColumn.AllowEdit = False
    Me.GridColumn11.Visible = True
    Me.GridColumn11.VisibleIndex = 8
    Me.GridColumn11.Width = 89
    '
    'GridColumn12
    '
    Me.GridColumn12.Caption = "TIPOINVIO"
    Me.GridColumn12.FieldName = "TIPOINVIO"
    Me.GridColumn12.Name = "GridColumn12"
    Me.GridColumn12.OptionsColumn.AllowEdit = False
    '
    'GridColumn13
    '
    Me.GridColumn13.Caption = "NOMEFILEXML"
    Me.GridColumn13.FieldName = "NOMEFILEXML"
    Me.GridColumn13.Name = "GridColumn13"
    Me.GridColumn13.OptionsColumn.AllowEdit = False
    '
    'GridColumn14
    '
    Me.GridColumn14.Caption = "NOMEFILEFIRMATO"
    Me.GridColumn14.FieldName = "NOMEFILEFIRMATO"
    Me.GridColumn14.Name = "GridColumn14"
    Me.GridColumn14.OptionsColumn.AllowEdit = False
    '
    'GridColumn15
    '
    Me.GridColumn15.Caption = "   "
    Me.GridColumn15.ColumnEdit = Me.lblCOMANDOVERIFICA
    Me.GridColumn15.FieldName = "COMANDOVERIFICA"
    Me.GridColumn15.Name = "GridColumn15"
    Me.GridColumn15.Visible = True
    Me.GridColumn15.VisibleIndex = 9
    Me.GridColumn15.Width = 57
    '
    'lblCOMANDOVERIFICA
    '
    Me.lblCOMANDOVERIFICA.AutoHeight = False
    Me.lblCOMANDOVERIFICA.Name = "lblCOMANDOVERIFICA"
    Me.lblCOMANDOVERIFICA.SingleClick = True
    '
    'GridColumn16
    '
    Me.GridColumn16.Caption = "   "
    Me.GridColumn16.ColumnEdit = Me.lblAPRIRICEVUTE
    Me.GridColumn16.FieldName = "APRIRICEVUTE"
    Me.GridColumn16.Name = "GridColumn16"
    Me.GridColumn16.Visible = True
    Me.GridColumn16.VisibleIndex = 10
    Me.GridColumn16.Width = 51
    '
    'lblAPRIRICEVUTE
    '
    Me.lblAPRIRICEVUTE.AutoHeight = False
    Me.lblAPRIRICEVUTE.Name = "lblAPRIRICEVUTE"
    Me.lblAPRIRICEVUTE.SingleClick = True
    '
    'GridColumn17
    '
    Me.GridColumn17.Caption = "Riferimenti invio"
    Me.GridColumn17.FieldName = "RIFERIMENTISDI"
    Me.GridColumn17.Name = "GridColumn17"
    Me.GridColumn17.OptionsColumn.AllowEdit = False
    Me.GridColumn17.Visible = True
    Me.GridColumn17.VisibleIndex = 11
    Me.GridColumn17.Width = 289
    '
    'GridColumn18
    '
    Me.GridColumn18.Caption = "ERRORESDI"
    Me.GridColumn18.FieldName = "ERRORESDI"
    Me.GridColumn18.Name = "GridColumn18"
    Me.GridColumn18.OptionsColumn.AllowEdit = False
    '
    'GridColumn19
    '
    Me.GridColumn19.Caption = "NOMEFILERICEVUTA"
    Me.GridColumn19.FieldName = "NOMEFILERICEVUTA"
    Me.GridColumn19.Name = "GridColumn19"
    Me.GridColumn19.OptionsColumn.AllowEdit = False
    '
    'GridColumn20
    '
    Me.GridColumn20.Caption = "NOMEFILESCARTO"
    Me.GridColumn20.FieldName = "NOMEFILESCARTO"
    Me.GridColumn20.Name = "GridColumn20"
    Me.GridColumn20.OptionsColumn.AllowEdit = False
    '
    'GridColumn21
    '
    Me.GridColumn21.Caption = "ALTRERICEVUTE"
    Me.GridColumn21.FieldName = "ALTRERICEVUTE"
    Me.GridColumn21.Name = "GridColumn21"
    Me.GridColumn21.OptionsColumn.AllowEdit = False
    '
    'colStatoNumerico
    '
    Me.colStatoNumerico.Caption = "STATONUMERICO"
    Me.colStatoNumerico.FieldName = "STATONUMERICO"
    Me.colStatoNumerico.Name = "colStatoNumerico"
    Me.colStatoNumerico.OptionsColumn.AllowEdit = False
    '
    'GridColumn23
    '
    Me.GridColumn23.Caption = "MANCATACONSEGNA"
    Me.GridColumn23.FieldName = "MANCATACONSEGNA"
    Me.GridColumn23.Name = "GridColumn23"
    Me.GridColumn23.OptionsColumn.AllowEdit = False
    '
    'ImageCollection
    '
    Me.ImageCollection.ImageSize = New System.Drawing.Size(32, 32)
    Me.ImageCollection.ImageStream = CType(resources.GetObject("ImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
    Me.ImageCollection.Images.SetKeyName(0, "exporttoxml_16x16.png")
    Me.ImageCollection.Images.SetKeyName(1, "next_16x16.png")
    Me.ImageCollection.Images.SetKeyName(2, "product_16x16.png")
    '
    'MDESTRO
    '
    Me.MDESTRO.ItemLinks.Add(Me.BarButtonItem2)
    Me.MDESTRO.ItemLinks.Add(Me.BarButtonElimina)
    Me.MDESTRO.ItemLinks.Add(Me.BarButtonItem4)
    Me.MDESTRO.ItemLinks.Add(Me.barSubItemForza)
    Me.MDESTRO.ItemLinks.Add(Me.barButtonItemCollega)
    Me.MDESTRO.ItemLinks.Add(Me.barButtonItemImportaRic)
    Me.MDESTRO.ItemLinks.Add(Me.cmdEsporta)
    Me.MDESTRO.Name = "MDESTRO"
    Me.MDESTRO.Ribbon = Me.RibbonControlMenu
    '
    'cmdEsporta
    '
    Me.cmdEsporta.Caption = "Esporta file XML"
    Me.cmdEsporta.Id = 14
    Me.cmdEsporta.ImageOptions.Image = CType(resources.GetObject("cmdEsporta.ImageOptions.Image"), System.Drawing.Image)
    Me.cmdEsporta.ImageOptions.LargeImage = CType(resources.GetObject("cmdEsporta.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.cmdEsporta.Name = "cmdEsporta"
    '
    'RibbonControlMenu
    '
    Me.RibbonControlMenu.ApplicationButtonDropDownControl = Me.ApplicationMenu1
    Me.RibbonControlMenu.ExpandCollapseItem.Id = 0
    Me.RibbonControlMenu.Images = Me.ImageCollection
    Me.RibbonControlMenu.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.RibbonControlMenu.ExpandCollapseItem, Me.FileMenu, Me.BarButtonInserisci, Me.BarButtonItem2, Me.BarButtonElimina, Me.BarButtonItem4, Me.BarButtonCopiaDa, Me.BarButtonItem6, Me.BarButtonItem7, Me.BarButtonItem8, Me.BarButtonItem10, Me.ImportaMenu, Me.BarButtonItem12, Me.UtilitaMenu, Me.BarButtonItem16, Me.ManualeMenu, Me.barSubItemForza, Me.BarButtonCompilata, Me.BarButtonXML, Me.BarButtonFirmata, Me.BarButtonItemInviata, Me.barButtonItemCollega, Me.barButtonItemImportaRic, Me.BarButtonItem23, Me.BarButtonItem26, Me.BarButtonItem27, Me.BarButtonItem29, Me.BarButtonItem30, Me.chkInviate, Me.chkRicevute, Me.chkMC, Me.chkScartate, Me.BarButtonItemCons, Me.cmdEsporta, Me.cmbVerifica, Me.cmdImportFirmati, Me.cmdInvia, Me.cmdFirma, Me.lblstato0, Me.lblstato1, Me.lblstato2, Me.lblStato3, Me.lblStato4, Me.lblStato5, Me.lblstatoErrore, Me.BarEditItemDa, Me.BarEditItemA, Me.chkTutte, Me.cmdAggiorna, Me.SkinDropDownButtonItem1, Me.BarButtonCartella, Me.SkinPaletteDropDownButtonItem1, Me.chkFormatoNumero})
    Me.RibbonControlMenu.LargeImages = Me.ImageCollection
    Me.RibbonControlMenu.Location = New System.Drawing.Point(0, 0)
    Me.RibbonControlMenu.MaxItemId = 45
    Me.RibbonControlMenu.Name = "RibbonControlMenu"
    Me.RibbonControlMenu.PageHeaderItemLinks.Add(Me.cmdInvia)
    Me.RibbonControlMenu.PageHeaderItemLinks.Add(Me.cmbVerifica)
    Me.RibbonControlMenu.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage2, Me.RibbonPage3, Me.RibbonPage4, Me.RibbonPage6, Me.RibbonPage7, Me.RibbonPage1, Me.RibbonPage5})
    Me.RibbonControlMenu.PopupShowMode = DevExpress.XtraBars.PopupShowMode.Classic
    Me.RibbonControlMenu.QuickToolbarItemLinks.Add(Me.BarButtonInserisci)
    Me.RibbonControlMenu.QuickToolbarItemLinks.Add(Me.BarButtonItem2)
    Me.RibbonControlMenu.QuickToolbarItemLinks.Add(Me.BarButtonElimina)
    Me.RibbonControlMenu.QuickToolbarItemLinks.Add(Me.BarButtonItem4)
    Me.RibbonControlMenu.QuickToolbarItemLinks.Add(Me.BarButtonCopiaDa)
    Me.RibbonControlMenu.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemDateEdit1, Me.RepositoryItemDateTimeOffsetEdit1, Me.RepositoryItemCalcEdit1, Me.RepositoryItemDateEdit2, Me.dtpDa, Me.dtpA})
    Me.RibbonControlMenu.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonControlStyle.Office2019
    Me.RibbonControlMenu.ShowToolbarCustomizeItem = False
    Me.RibbonControlMenu.Size = New System.Drawing.Size(1209, 57)
    Me.RibbonControlMenu.Toolbar.ShowCustomizeItem = False
    '
    'ApplicationMenu1
    '
    Me.ApplicationMenu1.ItemLinks.Add(Me.BarButtonItem10)
    Me.ApplicationMenu1.ItemLinks.Add(Me.BarButtonItem6)
    Me.ApplicationMenu1.ItemLinks.Add(Me.BarButtonItem8)
    Me.ApplicationMenu1.Name = "ApplicationMenu1"
    Me.ApplicationMenu1.Ribbon = Me.RibbonControlMenu
    '
    'BarButtonItem23
    '
    Me.BarButtonItem23.Caption = "Importa da file csv (Excel)"
    Me.BarButtonItem23.Id = 1
    Me.BarButtonItem23.ImageOptions.Image = CType(resources.GetObject("BarButtonItem23.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonItem23.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem23.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonItem23.Name = "BarButtonItem23"
    '
    'BarButtonItem26
    '
    Me.BarButtonItem26.Caption = "Importa file telematici"
    Me.BarButtonItem26.Id = 4
    Me.BarButtonItem26.ImageOptions.Image = CType(resources.GetObject("BarButtonItem26.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonItem26.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem26.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonItem26.Name = "BarButtonItem26"
    '
    'BarButtonItem27
    '
    Me.BarButtonItem27.Caption = "Alert email"
    Me.BarButtonItem27.Id = 5
    Me.BarButtonItem27.ImageOptions.Image = CType(resources.GetObject("BarButtonItem27.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonItem27.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem27.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonItem27.Name = "BarButtonItem27"
    '
    'BarButtonItem29
    '
    Me.BarButtonItem29.Caption = "Informazioni su..."
    Me.BarButtonItem29.Id = 7
    Me.BarButtonItem29.ImageOptions.Image = CType(resources.GetObject("BarButtonItem29.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonItem29.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem29.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonItem29.Name = "BarButtonItem29"
    '
    'BarButtonItem30
    '
    Me.BarButtonItem30.Caption = "Controllo aggiornamenti"
    Me.BarButtonItem30.Id = 8
    Me.BarButtonItem30.ImageOptions.Image = CType(resources.GetObject("BarButtonItem30.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonItem30.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem30.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonItem30.Name = "BarButtonItem30"
    '
    'chkInviate
    '
    Me.chkInviate.BindableChecked = True
    Me.chkInviate.Caption = "Inviate"
    Me.chkInviate.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
    Me.chkInviate.Checked = True
    Me.chkInviate.Id = 9
    Me.chkInviate.Name = "chkInviate"
    '
    'chkRicevute
    '
    Me.chkRicevute.BindableChecked = True
    Me.chkRicevute.Caption = "Ricevute"
    Me.chkRicevute.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
    Me.chkRicevute.Checked = True
    Me.chkRicevute.Id = 10
    Me.chkRicevute.Name = "chkRicevute"
    '
    'chkMC
    '
    Me.chkMC.BindableChecked = True
    Me.chkMC.Caption = "Mancata consegna"
    Me.chkMC.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
    Me.chkMC.Checked = True
    Me.chkMC.Id = 11
    Me.chkMC.Name = "chkMC"
    '
    'chkScartate
    '
    Me.chkScartate.BindableChecked = True
    Me.chkScartate.Caption = "Scartate"
    Me.chkScartate.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
    Me.chkScartate.Checked = True
    Me.chkScartate.Id = 12
    Me.chkScartate.Name = "chkScartate"
    '
    'BarButtonItemCons
    '
    Me.BarButtonItemCons.Caption = "Invia in conservazione"
    Me.BarButtonItemCons.Id = 13
    Me.BarButtonItemCons.ImageOptions.Image = CType(resources.GetObject("BarButtonItemCons.ImageOptions.Image"), System.Drawing.Image)
    Me.BarButtonItemCons.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItemCons.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.BarButtonItemCons.Name = "BarButtonItemCons"
    '
    'cmbVerifica
    '
    Me.cmbVerifica.Caption = "Verifica nuove ricevute"
    Me.cmbVerifica.Id = 15
    Me.cmbVerifica.ImageOptions.Image = CType(resources.GetObject("cmbVerifica.ImageOptions.Image"), System.Drawing.Image)
    Me.cmbVerifica.ImageOptions.LargeImage = CType(resources.GetObject("cmbVerifica.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.cmbVerifica.Name = "cmbVerifica"
    Me.cmbVerifica.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
    '
    'cmdImportFirmati
    '
    Me.cmdImportFirmati.Caption = "Importa file firmati"
    Me.cmdImportFirmati.Id = 16
    Me.cmdImportFirmati.ImageOptions.Image = CType(resources.GetObject("cmdImportFirmati.ImageOptions.Image"), System.Drawing.Image)
    Me.cmdImportFirmati.ImageOptions.LargeImage = CType(resources.GetObject("cmdImportFirmati.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.cmdImportFirmati.Name = "cmdImportFirmati"
    '
    'cmdInvia
    '
    Me.cmdInvia.Caption = "Crea file XML"
    Me.cmdInvia.Id = 17
    Me.cmdInvia.ImageOptions.ImageIndex = 0
    Me.cmdInvia.Name = "cmdInvia"
    Me.cmdInvia.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
    '
    'cmdFirma
    '
    Me.cmdFirma.Caption = "Firma file xml"
    Me.cmdFirma.Id = 18
    Me.cmdFirma.ImageOptions.ImageIndex = 1
    Me.cmdFirma.Name = "cmdFirma"
    Me.cmdFirma.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
    '
    'lblstato0
    '
    Me.lblstato0.Caption = "1 - Compilata"
    Me.lblstato0.Id = 23
    Me.lblstato0.ItemAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.lblstato0.ItemAppearance.Normal.Options.UseBackColor = True
    Me.lblstato0.Name = "lblstato0"
    '
    'lblstato1
    '
    Me.lblstato1.Caption = "2 - Xml          "
    Me.lblstato1.Id = 24
    Me.lblstato1.ItemAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.lblstato1.ItemAppearance.Normal.Options.UseBackColor = True
    Me.lblstato1.Name = "lblstato1"
    '
    'lblstato2
    '
    Me.lblstato2.Caption = "3 - Firmata    "
    Me.lblstato2.Id = 25
    Me.lblstato2.ItemAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.lblstato2.ItemAppearance.Normal.Options.UseBackColor = True
    Me.lblstato2.Name = "lblstato2"
    '
    'lblStato3
    '
    Me.lblStato3.Caption = "4 - Inviata   "
    Me.lblStato3.Id = 26
    Me.lblStato3.ItemAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.lblStato3.ItemAppearance.Normal.Options.UseBackColor = True
    Me.lblStato3.Name = "lblStato3"
    '
    'lblStato4
    '
    Me.lblStato4.Caption = "5 - Ricevuta"
    Me.lblStato4.Id = 27
    Me.lblStato4.ItemAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.lblStato4.ItemAppearance.Normal.Options.UseBackColor = True
    Me.lblStato4.Name = "lblStato4"
    '
    'lblStato5
    '
    Me.lblStato5.Caption = "6 - Scartata"
    Me.lblStato5.Id = 28
    Me.lblStato5.ItemAppearance.Normal.BackColor = System.Drawing.Color.Silver
    Me.lblStato5.ItemAppearance.Normal.Options.UseBackColor = True
    Me.lblStato5.Name = "lblStato5"
    '
    'lblstatoErrore
    '
    Me.lblstatoErrore.Caption = "Presenza di errori"
    Me.lblstatoErrore.Id = 29
    Me.lblstatoErrore.ItemAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(91, Byte), Integer))
    Me.lblstatoErrore.ItemAppearance.Normal.Options.UseBackColor = True
    Me.lblstatoErrore.Name = "lblstatoErrore"
    '
    'BarEditItemDa
    '
    Me.BarEditItemDa.Caption = "Da: "
    Me.BarEditItemDa.Edit = Me.dtpDa
    Me.BarEditItemDa.EditValue = New Date(2021, 10, 22, 10, 30, 55, 598)
    Me.BarEditItemDa.EditWidth = 85
    Me.BarEditItemDa.Id = 34
    Me.BarEditItemDa.Name = "BarEditItemDa"
    '
    'dtpDa
    '
    Me.dtpDa.AutoHeight = False
    Me.dtpDa.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    Me.dtpDa.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    Me.dtpDa.Name = "dtpDa"
    Me.dtpDa.NullDate = New Date(2021, 10, 22, 10, 36, 2, 911)
    '
    'BarEditItemA
    '
    Me.BarEditItemA.Caption = "A:   "
    Me.BarEditItemA.Edit = Me.dtpA
    Me.BarEditItemA.EditValue = New Date(2021, 10, 22, 10, 30, 55, 598)
    Me.BarEditItemA.EditWidth = 85
    Me.BarEditItemA.Id = 35
    Me.BarEditItemA.Name = "BarEditItemA"
    '
    'dtpA
    '
    Me.dtpA.AutoHeight = False
    Me.dtpA.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    Me.dtpA.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    Me.dtpA.Name = "dtpA"
    '
    'chkTutte
    '
    Me.chkTutte.Caption = "Tutti"
    Me.chkTutte.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
    Me.chkTutte.Id = 36
    Me.chkTutte.Name = "chkTutte"
    '
    'cmdAggiorna
    '
    Me.cmdAggiorna.Caption = "Aggiorna"
    Me.cmdAggiorna.Id = 37
    Me.cmdAggiorna.ImageOptions.Image = CType(resources.GetObject("cmdAggiorna.ImageOptions.Image"), System.Drawing.Image)
    Me.cmdAggiorna.ImageOptions.LargeImage = CType(resources.GetObject("cmdAggiorna.ImageOptions.LargeImage"), System.Drawing.Image)
    Me.cmdAggiorna.Name = "cmdAggiorna"
    '
    'SkinDropDownButtonItem1
    '
    Me.SkinDropDownButtonItem1.Id = 40
    Me.SkinDropDownButtonItem1.Name = "SkinDropDownButtonItem1"
    '
    'BarButtonCartella
    '
    Me.BarButtonCartella.Caption = "Importa cartella con più fatture"
    Me.BarButtonCartella.Id = 41
    Me.BarButtonCartella.ImageOptions.SvgImage = CType(resources.GetObject("BarButtonCartella.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
    Me.BarButtonCartella.Name = "BarButtonCartella"
    Me.BarButtonCartella.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
    '
    'SkinPaletteDropDownButtonItem1
    '
    Me.SkinPaletteDropDownButtonItem1.Id = 42
    Me.SkinPaletteDropDownButtonItem1.Name = "SkinPaletteDropDownButtonItem1"
    '
    'chkFormatoNumero
    '
    Me.chkFormatoNumero.Caption = "Formatta numero fattura"
    Me.chkFormatoNumero.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
    Me.chkFormatoNumero.Id = 44
    Me.chkFormatoNumero.Name = "chkFormatoNumero"
    '
    'RibbonPage2
    '
    Me.RibbonPage2.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup5, Me.RibbonPageGroup7, Me.RibbonPageGroupDate})
    Me.RibbonPage2.Name = "RibbonPage2"
    Me.RibbonPage2.Text = "Home"
    '
    'RibbonPageGroup5
    '
    Me.RibbonPageGroup5.ItemLinks.Add(Me.cmdInvia)
    Me.RibbonPageGroup5.ItemLinks.Add(Me.cmbVerifica)
    Me.RibbonPageGroup5.ItemLinks.Add(Me.cmdEsporta)
    Me.RibbonPageGroup5.ItemLinks.Add(Me.cmdImportFirmati)
    Me.RibbonPageGroup5.ItemLinks.Add(Me.cmdFirma)
    Me.RibbonPageGroup5.Name = "RibbonPageGroup5"
    '
    'RibbonPageGroup7
    '
    Me.RibbonPageGroup7.ItemLinks.Add(Me.BarButtonInserisci)
    Me.RibbonPageGroup7.ItemLinks.Add(Me.BarButtonItem2)
    Me.RibbonPageGroup7.ItemLinks.Add(Me.BarButtonElimina)
    Me.RibbonPageGroup7.ItemLinks.Add(Me.BarButtonItem4)
    Me.RibbonPageGroup7.ItemLinks.Add(Me.BarButtonItem7)
    Me.RibbonPageGroup7.ItemLinks.Add(Me.BarButtonCopiaDa)
    Me.RibbonPageGroup7.Name = "RibbonPageGroup7"
    '
    'RibbonPageGroupDate
    '
    Me.RibbonPageGroupDate.ItemLinks.Add(Me.BarEditItemDa)
    Me.RibbonPageGroupDate.ItemLinks.Add(Me.BarEditItemA)
    Me.RibbonPageGroupDate.ItemLinks.Add(Me.cmdAggiorna)
    Me.RibbonPageGroupDate.Name = "RibbonPageGroupDate"
    '
    'RibbonPage3
    '
    Me.RibbonPage3.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup2})
    Me.RibbonPage3.Name = "RibbonPage3"
    Me.RibbonPage3.Text = "Importa/Esporta"
    '
    'RibbonPageGroup2
    '
    Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem12)
    Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonCartella)
    Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem23)
    Me.RibbonPageGroup2.ItemLinks.Add(Me.cmdEsporta)
    Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
    '
    'RibbonPage4
    '
    Me.RibbonPage4.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup3})
    Me.RibbonPage4.Name = "RibbonPage4"
    Me.RibbonPage4.Text = "Utilità"
    '
    'RibbonPageGroup3
    '
    Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItem26)
    Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItem27)
    Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItem16)
    Me.RibbonPageGroup3.ItemLinks.Add(Me.chkFormatoNumero)
    Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
    '
    'RibbonPage6
    '
    Me.RibbonPage6.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroupInviati})
    Me.RibbonPage6.Name = "RibbonPage6"
    Me.RibbonPage6.Text = "Filtro"
    '
    'RibbonPageGroupInviati
    '
    Me.RibbonPageGroupInviati.ItemLinks.Add(Me.chkInviate)
    Me.RibbonPageGroupInviati.ItemLinks.Add(Me.chkRicevute)
    Me.RibbonPageGroupInviati.ItemLinks.Add(Me.chkScartate)
    Me.RibbonPageGroupInviati.ItemLinks.Add(Me.chkMC)
    Me.RibbonPageGroupInviati.ItemLinks.Add(Me.cmdAggiorna)
    Me.RibbonPageGroupInviati.Name = "RibbonPageGroupInviati"
    Me.RibbonPageGroupInviati.Text = "Documenti inviati"
    '
    'RibbonPage7
    '
    Me.RibbonPage7.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup6})
    Me.RibbonPage7.Name = "RibbonPage7"
    Me.RibbonPage7.Text = "Conservazione"
    '
    'RibbonPageGroup6
    '
    Me.RibbonPageGroup6.ItemLinks.Add(Me.BarButtonItemCons)
    Me.RibbonPageGroup6.Name = "RibbonPageGroup6"
    Me.RibbonPageGroup6.Text = "Aruba Doc Fly"
    '
    'RibbonPage1
    '
    Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroupLegenda})
    Me.RibbonPage1.Name = "RibbonPage1"
    Me.RibbonPage1.Text = "Legenda"
    '
    'RibbonPageGroupLegenda
    '
    Me.RibbonPageGroupLegenda.ItemLinks.Add(Me.lblstato0)
    Me.RibbonPageGroupLegenda.ItemLinks.Add(Me.lblstato1)
    Me.RibbonPageGroupLegenda.ItemLinks.Add(Me.lblstato2)
    Me.RibbonPageGroupLegenda.ItemLinks.Add(Me.lblStato3)
    Me.RibbonPageGroupLegenda.ItemLinks.Add(Me.lblStato4)
    Me.RibbonPageGroupLegenda.ItemLinks.Add(Me.lblStato5)
    Me.RibbonPageGroupLegenda.ItemLinks.Add(Me.lblstatoErrore)
    Me.RibbonPageGroupLegenda.Name = "RibbonPageGroupLegenda"
    '
    'RibbonPage5
    '
    Me.RibbonPage5.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup4})
    Me.RibbonPage5.Name = "RibbonPage5"
    Me.RibbonPage5.Text = "?"
    '
    'RibbonPageGroup4
    '
    Me.RibbonPageGroup4.ItemLinks.Add(Me.BarButtonItem29)
    Me.RibbonPageGroup4.ItemLinks.Add(Me.BarButtonItem30)
    Me.RibbonPageGroup4.ItemLinks.Add(Me.SkinDropDownButtonItem1)
    Me.RibbonPageGroup4.ItemLinks.Add(Me.SkinPaletteDropDownButtonItem1)
    Me.RibbonPageGroup4.Name = "RibbonPageGroup4"
    Me.RibbonPageGroup4.Text = "RibbonPageGroup4"
    '
    'RepositoryItemDateEdit1
    '
    Me.RepositoryItemDateEdit1.AutoHeight = False
    Me.RepositoryItemDateEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    Me.RepositoryItemDateEdit1.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    Me.RepositoryItemDateEdit1.Name = "RepositoryItemDateEdit1"
    '
    'RepositoryItemDateTimeOffsetEdit1
    '
    Me.RepositoryItemDateTimeOffsetEdit1.AutoHeight = False
    Me.RepositoryItemDateTimeOffsetEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    Me.RepositoryItemDateTimeOffsetEdit1.Name = "RepositoryItemDateTimeOffsetEdit1"
    '
    'RepositoryItemCalcEdit1
    '
    Me.RepositoryItemCalcEdit1.AutoHeight = False
    Me.RepositoryItemCalcEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    Me.RepositoryItemCalcEdit1.Name = "RepositoryItemCalcEdit1"
    '
    'RepositoryItemDateEdit2
    '
    Me.RepositoryItemDateEdit2.AutoHeight = False
    Me.RepositoryItemDateEdit2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    Me.RepositoryItemDateEdit2.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    Me.RepositoryItemDateEdit2.Name = "RepositoryItemDateEdit2"
    '
    'FolderBrowserDialogFileTelematico
    '
    Me.FolderBrowserDialogFileTelematico.Description = "Cartella destinazione file XML"
    '
    'TimerRicevute
    '
    Me.TimerRicevute.Interval = 1000
    '
    'SplashScreenManager1
    '
    Me.SplashScreenManager1.ClosingDelay = 500
    '
    'frmInvioMassivoXMLDEV
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.rptcElencoControl)
    Me.Controls.Add(Me.OfficeNavigationBarMenu)
    Me.Controls.Add(Me.RibbonControlMenu)
    Me.Name = "frmInvioMassivoXMLDEV"
    Me.Size = New System.Drawing.Size(1209, 523)
    CType(Me.DockManager1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.OfficeNavigationBarMenu, System.ComponentModel.ISupportInitialize).EndInit()
    Me.OfficeNavigationBarMenu.ResumeLayout(False)
    Me.OfficeNavigationBarMenu.PerformLayout()
    CType(Me.rptcElencoControl, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.rptcElencoView, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.lblCOMANDOVERIFICA, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.lblAPRIRICEVUTE, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.MDESTRO, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.RibbonControlMenu, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ApplicationMenu1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dtpDa.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dtpDa, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dtpA.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dtpA, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.RepositoryItemDateEdit1.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.RepositoryItemDateEdit1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.RepositoryItemDateTimeOffsetEdit1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.RepositoryItemCalcEdit1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.RepositoryItemDateEdit2.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.RepositoryItemDateEdit2, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

End Class
