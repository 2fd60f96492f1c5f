Partial Class frmElencoFattureContabilitaDEV
    Inherits DevExpress.XtraEditors.XtraUserControl

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim GridLevelNode2 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim GridLevelNode3 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim GridLevelNode4 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmElencoFattureContabilitaDEV))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions2 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject5 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject6 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject8 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions3 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject9 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject10 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject11 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject12 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions4 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject13 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject14 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject15 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject16 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions5 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject17 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject18 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject19 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject20 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions6 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject21 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject22 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject23 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject24 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions7 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject25 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject26 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject27 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject28 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions8 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject29 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject30 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject31 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject32 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions9 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject33 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject34 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject35 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject36 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions10 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject37 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject38 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject39 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject40 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        GridViewLinee = New DevExpress.XtraGrid.Views.Grid.GridView()
        colNRLINEA = New DevExpress.XtraGrid.Columns.GridColumn()
        colDescrizione = New DevExpress.XtraGrid.Columns.GridColumn()
        colQTA = New DevExpress.XtraGrid.Columns.GridColumn()
        colPREZZOTOTALE = New DevExpress.XtraGrid.Columns.GridColumn()
        colALIQUOTAIVA = New DevExpress.XtraGrid.Columns.GridColumn()
        colCONTO = New DevExpress.XtraGrid.Columns.GridColumn()
        txtContoLineeLista = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        colCONTODESCRIZIONE = New DevExpress.XtraGrid.Columns.GridColumn()
        colNTESTATA1 = New DevExpress.XtraGrid.Columns.GridColumn()
        GridListaControl = New DevExpress.XtraGrid.GridControl()
        DS = New System.Data.DataSet()
        TESTATE = New System.Data.DataTable()
        DataColumn1 = New System.Data.DataColumn()
        DataColumn2 = New System.Data.DataColumn()
        DataColumn11 = New System.Data.DataColumn()
        DataColumn12 = New System.Data.DataColumn()
        DataColumn13 = New System.Data.DataColumn()
        DataColumn14 = New System.Data.DataColumn()
        DataColumn15 = New System.Data.DataColumn()
        DataColumn16 = New System.Data.DataColumn()
        DataColumn17 = New System.Data.DataColumn()
        DataColumn18 = New System.Data.DataColumn()
        DataColumn19 = New System.Data.DataColumn()
        DataColumn20 = New System.Data.DataColumn()
        DataColumn21 = New System.Data.DataColumn()
        DataColumn22 = New System.Data.DataColumn()
        DataColumn23 = New System.Data.DataColumn()
        DataColumn24 = New System.Data.DataColumn()
        DataColumn25 = New System.Data.DataColumn()
        DataColumn26 = New System.Data.DataColumn()
        DataColumn27 = New System.Data.DataColumn()
        DataColumn28 = New System.Data.DataColumn()
        DataColumn29 = New System.Data.DataColumn()
        DataColumn30 = New System.Data.DataColumn()
        DataColumn31 = New System.Data.DataColumn()
        DataColumn32 = New System.Data.DataColumn()
        DataColumn33 = New System.Data.DataColumn()
        DataColumn35 = New System.Data.DataColumn()
        DataColumn36 = New System.Data.DataColumn()
        DataColumn34 = New System.Data.DataColumn()
        DataColumn52 = New System.Data.DataColumn()
        RIGHI = New System.Data.DataTable()
        DataColumn3 = New System.Data.DataColumn()
        DataColumn4 = New System.Data.DataColumn()
        DataColumn37 = New System.Data.DataColumn()
        DataColumn38 = New System.Data.DataColumn()
        DataColumn39 = New System.Data.DataColumn()
        DataColumn40 = New System.Data.DataColumn()
        DataColumn41 = New System.Data.DataColumn()
        DataColumn42 = New System.Data.DataColumn()
        RIEPILOGO = New System.Data.DataTable()
        DataColumn5 = New System.Data.DataColumn()
        DataColumn6 = New System.Data.DataColumn()
        DataColumn43 = New System.Data.DataColumn()
        DataColumn44 = New System.Data.DataColumn()
        DataColumn45 = New System.Data.DataColumn()
        DataColumn46 = New System.Data.DataColumn()
        DataColumn47 = New System.Data.DataColumn()
        DataColumn48 = New System.Data.DataColumn()
        DataColumn53 = New System.Data.DataColumn()
        PAGAMENTI = New System.Data.DataTable()
        DataColumn7 = New System.Data.DataColumn()
        DataColumn8 = New System.Data.DataColumn()
        DataColumn49 = New System.Data.DataColumn()
        DataColumn50 = New System.Data.DataColumn()
        DataColumn51 = New System.Data.DataColumn()
        DataColumn54 = New System.Data.DataColumn()
        ALLEGATI = New System.Data.DataTable()
        DataColumn9 = New System.Data.DataColumn()
        DataColumn10 = New System.Data.DataColumn()
        DataColumn55 = New System.Data.DataColumn()
        GridViewRiepilogo = New DevExpress.XtraGrid.Views.Grid.GridView()
        colIVA = New DevExpress.XtraGrid.Columns.GridColumn()
        colNATURA = New DevExpress.XtraGrid.Columns.GridColumn()
        colIMPONIBILE = New DevExpress.XtraGrid.Columns.GridColumn()
        colIMPOSTA = New DevExpress.XtraGrid.Columns.GridColumn()
        colCONTODETT = New DevExpress.XtraGrid.Columns.GridColumn()
        txtCodiceIVARiepilogoLista = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        colDETRAIBILE = New DevExpress.XtraGrid.Columns.GridColumn()
        txtDetRiapilogoLista = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        colNormarif = New DevExpress.XtraGrid.Columns.GridColumn()
        colNTESTATA2 = New DevExpress.XtraGrid.Columns.GridColumn()
        GridViewPagamenti = New DevExpress.XtraGrid.Views.Grid.GridView()
        colCONDIZIONI = New DevExpress.XtraGrid.Columns.GridColumn()
        colMODALITA = New DevExpress.XtraGrid.Columns.GridColumn()
        colScadenza = New DevExpress.XtraGrid.Columns.GridColumn()
        colImporto = New DevExpress.XtraGrid.Columns.GridColumn()
        colNTESTATA3 = New DevExpress.XtraGrid.Columns.GridColumn()
        GridViewAllegati = New DevExpress.XtraGrid.Views.Grid.GridView()
        colAllegato = New DevExpress.XtraGrid.Columns.GridColumn()
        lblAllegatoLista = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        colNTESTATA4 = New DevExpress.XtraGrid.Columns.GridColumn()
        GridListaView = New DevExpress.XtraGrid.Views.Grid.GridView()
        colNTESTATA = New DevExpress.XtraGrid.Columns.GridColumn()
        colDATARICEZIONE = New DevExpress.XtraGrid.Columns.GridColumn()
        colTIPORE = New DevExpress.XtraGrid.Columns.GridColumn()
        colCODICEFISCALECEDENTE = New DevExpress.XtraGrid.Columns.GridColumn()
        colPARTITAIVACEDENTE = New DevExpress.XtraGrid.Columns.GridColumn()
        colCESSIONARIO = New DevExpress.XtraGrid.Columns.GridColumn()
        colCODICEFISCALECESSIONARIO = New DevExpress.XtraGrid.Columns.GridColumn()
        colPARTITAIVACESSIONARIO = New DevExpress.XtraGrid.Columns.GridColumn()
        colDATA = New DevExpress.XtraGrid.Columns.GridColumn()
        colNUMERO = New DevExpress.XtraGrid.Columns.GridColumn()
        colTOTALEDOC = New DevExpress.XtraGrid.Columns.GridColumn()
        colNOMEFILEXML = New DevExpress.XtraGrid.Columns.GridColumn()
        colVISUALIZZASTAMPA = New DevExpress.XtraGrid.Columns.GridColumn()
        colANNO = New DevExpress.XtraGrid.Columns.GridColumn()
        colMESE = New DevExpress.XtraGrid.Columns.GridColumn()
        colFormatoTrasmissione = New DevExpress.XtraGrid.Columns.GridColumn()
        colTipo = New DevExpress.XtraGrid.Columns.GridColumn()
        colPROGRESSIVOINVIO = New DevExpress.XtraGrid.Columns.GridColumn()
        colANNOABACO = New DevExpress.XtraGrid.Columns.GridColumn()
        colNTESTATAABACO = New DevExpress.XtraGrid.Columns.GridColumn()
        colRegistrata = New DevExpress.XtraGrid.Columns.GridColumn()
        colLETTO = New DevExpress.XtraGrid.Columns.GridColumn()
        colCONTOTESTATA = New DevExpress.XtraGrid.Columns.GridColumn()
        lblContoLista = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        colDETRAIBILETESTATA = New DevExpress.XtraGrid.Columns.GridColumn()
        lblDetLista = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        colCONTODESCRIZIONETESTATA = New DevExpress.XtraGrid.Columns.GridColumn()
        colIdSDI = New DevExpress.XtraGrid.Columns.GridColumn()
        colCOLORE = New DevExpress.XtraGrid.Columns.GridColumn()
        colROSSO = New DevExpress.XtraGrid.Columns.GridColumn()
        colCEDENTE = New DevExpress.XtraGrid.Columns.GridColumn()
        RibbonControlMenu = New DevExpress.XtraBars.Ribbon.RibbonControl()
        ApplicationMenu1 = New DevExpress.XtraBars.Ribbon.ApplicationMenu(components)
        BarButtonItem15 = New DevExpress.XtraBars.BarButtonItem()
        BarEditItemDa = New DevExpress.XtraBars.BarEditItem()
        dtpDa = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
        BarEditItemA = New DevExpress.XtraBars.BarEditItem()
        dtpA = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
        BarEditItemRE = New DevExpress.XtraBars.BarEditItem()
        cmbRE = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        BarEditItemRegistrate = New DevExpress.XtraBars.BarEditItem()
        cmbRegistrate = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        BarButtonItemCerca = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        BarSubItem1 = New DevExpress.XtraBars.BarSubItem()
        BarButtonItem16 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonRegistra = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem6 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem7 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem8 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItemImportContabilita = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem9 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem10 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItemRecuperaConto = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem11 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem12 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem13 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem14 = New DevExpress.XtraBars.BarButtonItem()
        BarEditItemModulo = New DevExpress.XtraBars.BarEditItem()
        cmbModulo = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        cmdStampa = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem17 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem19 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem20 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem21 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem22 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem23 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem24 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem25 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonEmettiTD16 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonJalvevioRC = New DevExpress.XtraBars.BarButtonItem()
        BarButtonJalvevioDR = New DevExpress.XtraBars.BarButtonItem()
        BarButtonJalvevioCF = New DevExpress.XtraBars.BarButtonItem()
        BarButtonGestionaleR = New DevExpress.XtraBars.BarButtonItem()
        BarButtonGestionaleA = New DevExpress.XtraBars.BarButtonItem()
        BarButtonParcellazioneR = New DevExpress.XtraBars.BarButtonItem()
        BarButtonParcellazioneA = New DevExpress.XtraBars.BarButtonItem()
        lblTD01N6 = New DevExpress.XtraBars.BarStaticItem()
        lblNC = New DevExpress.XtraBars.BarStaticItem()
        BarButtonItem26 = New DevExpress.XtraBars.BarButtonItem()
        RibbonHome = New DevExpress.XtraBars.Ribbon.RibbonPage()
        RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        RibbonImporta = New DevExpress.XtraBars.Ribbon.RibbonPage()
        RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        RibbonUtilita = New DevExpress.XtraBars.Ribbon.RibbonPage()
        RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        RibbonPage2 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        RibbonPageGroup6 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        RibbonPage3 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        RibbonPageGroup8 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        RibbonHelp = New DevExpress.XtraBars.Ribbon.RibbonPage()
        RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        RibbonPageGroup7 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        RepositoryItemTrackBar1 = New DevExpress.XtraEditors.Repository.RepositoryItemTrackBar()
        DockManager1 = New DevExpress.XtraBars.Docking.DockManager(components)
        DockPanel2 = New DevExpress.XtraBars.Docking.DockPanel()
        DockPanel2_Container = New DevExpress.XtraBars.Docking.ControlContainer()
        uiZoom = New DevExpress.XtraEditors.ZoomTrackBarControl()
        wbAnteprima = New System.Windows.Forms.WebBrowser()
        MDESTRO = New DevExpress.XtraBars.PopupMenu(components)
        TimerListaDaSdi = New System.Windows.Forms.Timer(components)
        TimerListaDaSdiConteggio = New System.Windows.Forms.Timer(components)
        RepositoryItemRibbonSearchEdit1 = New DevExpress.XtraBars.Ribbon.Internal.RepositoryItemRibbonSearchEdit()
        SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, True, GetType(System.Windows.Forms.UserControl))
        RepositoryItemRibbonSearchEdit2 = New DevExpress.XtraBars.Ribbon.Internal.RepositoryItemRibbonSearchEdit()
        RepositoryItemRibbonSearchEdit3 = New DevExpress.XtraBars.Ribbon.Internal.RepositoryItemRibbonSearchEdit()
        RepositoryItemRibbonSearchEdit4 = New DevExpress.XtraBars.Ribbon.Internal.RepositoryItemRibbonSearchEdit()
        RepositoryItemRibbonSearchEdit5 = New DevExpress.XtraBars.Ribbon.Internal.RepositoryItemRibbonSearchEdit()
        CType(Me.GridViewLinee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtContoLineeLista, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridListaControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TESTATE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RIGHI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RIEPILOGO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PAGAMENTI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ALLEGATI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewRiepilogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCodiceIVARiepilogoLista, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDetRiapilogoLista, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewPagamenti, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewAllegati, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblAllegatoLista, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridListaView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblContoLista, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblDetLista, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RibbonControlMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ApplicationMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpDa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpDa.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpA.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbRE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbRegistrate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbModulo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DockManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DockPanel2.SuspendLayout()
        Me.DockPanel2_Container.SuspendLayout()
        CType(Me.uiZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uiZoom.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MDESTRO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemRibbonSearchEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemRibbonSearchEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemRibbonSearchEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemRibbonSearchEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemRibbonSearchEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridViewLinee
        '
        Me.GridViewLinee.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colNRLINEA, Me.colDescrizione, Me.colQTA, Me.colPREZZOTOTALE, Me.colALIQUOTAIVA, Me.colCONTO, Me.colCONTODESCRIZIONE, Me.colNTESTATA1})
        Me.GridViewLinee.GridControl = Me.GridListaControl
        Me.GridViewLinee.Name = "GridViewLinee"
        Me.GridViewLinee.OptionsView.ColumnAutoWidth = False
        Me.GridViewLinee.OptionsView.ShowGroupPanel = False
        Me.GridViewLinee.OptionsView.ShowIndicator = False
        '
        'colNRLINEA
        '
        Me.colNRLINEA.Caption = "Nr.Linea"
        Me.colNRLINEA.FieldName = "NRLINEA"
        Me.colNRLINEA.Name = "colNRLINEA"
        Me.colNRLINEA.OptionsColumn.AllowEdit = False
        Me.colNRLINEA.OptionsColumn.AllowMove = False
        Me.colNRLINEA.Visible = True
        Me.colNRLINEA.VisibleIndex = 0
        Me.colNRLINEA.Width = 50
        '
        'colDescrizione
        '
        Me.colDescrizione.Caption = "Descrizione"
        Me.colDescrizione.FieldName = "Descrizione"
        Me.colDescrizione.Name = "colDescrizione"
        Me.colDescrizione.OptionsColumn.AllowEdit = False
        Me.colDescrizione.OptionsColumn.AllowMove = False
        Me.colDescrizione.Visible = True
        Me.colDescrizione.VisibleIndex = 1
        Me.colDescrizione.Width = 150
        '
        'colQTA
        '
        Me.colQTA.Caption = "Q.tà"
        Me.colQTA.FieldName = "QTA"
        Me.colQTA.Name = "colQTA"
        Me.colQTA.OptionsColumn.AllowEdit = False
        Me.colQTA.OptionsColumn.AllowMove = False
        Me.colQTA.Visible = True
        Me.colQTA.VisibleIndex = 2
        '
        'colPREZZOTOTALE
        '
        Me.colPREZZOTOTALE.Caption = "Prezzo totale"
        Me.colPREZZOTOTALE.FieldName = "PREZZOTOTALE"
        Me.colPREZZOTOTALE.Name = "colPREZZOTOTALE"
        Me.colPREZZOTOTALE.OptionsColumn.AllowEdit = False
        Me.colPREZZOTOTALE.OptionsColumn.AllowMove = False
        Me.colPREZZOTOTALE.Visible = True
        Me.colPREZZOTOTALE.VisibleIndex = 3
        '
        'colALIQUOTAIVA
        '
        Me.colALIQUOTAIVA.Caption = "IVA"
        Me.colALIQUOTAIVA.FieldName = "ALIQUOTAIVA"
        Me.colALIQUOTAIVA.Name = "colALIQUOTAIVA"
        Me.colALIQUOTAIVA.OptionsColumn.AllowEdit = False
        Me.colALIQUOTAIVA.OptionsColumn.AllowMove = False
        Me.colALIQUOTAIVA.Visible = True
        Me.colALIQUOTAIVA.VisibleIndex = 4
        Me.colALIQUOTAIVA.Width = 50
        '
        'colCONTO
        '
        Me.colCONTO.Caption = "Conto"
        Me.colCONTO.ColumnEdit = Me.txtContoLineeLista
        Me.colCONTO.FieldName = "CONTO"
        Me.colCONTO.Name = "colCONTO"
        Me.colCONTO.OptionsColumn.AllowMove = False
        Me.colCONTO.Visible = True
        Me.colCONTO.VisibleIndex = 5
        Me.colCONTO.Width = 150
        '
        'txtContoLineeLista
        '
        Me.txtContoLineeLista.AutoHeight = False
        Me.txtContoLineeLista.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtContoLineeLista.Name = "txtContoLineeLista"
        '
        'colCONTODESCRIZIONE
        '
        Me.colCONTODESCRIZIONE.Caption = "Descrizione conto"
        Me.colCONTODESCRIZIONE.FieldName = "CONTODESCRIZIONE"
        Me.colCONTODESCRIZIONE.Name = "colCONTODESCRIZIONE"
        Me.colCONTODESCRIZIONE.OptionsColumn.AllowEdit = False
        Me.colCONTODESCRIZIONE.OptionsColumn.AllowMove = False
        Me.colCONTODESCRIZIONE.Visible = True
        Me.colCONTODESCRIZIONE.VisibleIndex = 6
        Me.colCONTODESCRIZIONE.Width = 150
        '
        'colNTESTATA1
        '
        Me.colNTESTATA1.FieldName = "NTESTATA"
        Me.colNTESTATA1.Name = "colNTESTATA1"
        Me.colNTESTATA1.OptionsColumn.AllowMove = False
        Me.colNTESTATA1.OptionsColumn.ShowInCustomizationForm = False
        '
        'GridListaControl
        '
        Me.GridListaControl.DataMember = "TESTATE"
        Me.GridListaControl.DataSource = Me.DS
        Me.GridListaControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridListaControl.EmbeddedNavigator.Buttons.Append.Visible = False
        Me.GridListaControl.EmbeddedNavigator.Buttons.CancelEdit.Visible = False
        Me.GridListaControl.EmbeddedNavigator.Buttons.Edit.Visible = False
        Me.GridListaControl.EmbeddedNavigator.Buttons.EndEdit.Visible = False
        Me.GridListaControl.EmbeddedNavigator.Buttons.Remove.Visible = False
        GridLevelNode1.LevelTemplate = Me.GridViewLinee
        GridLevelNode1.RelationName = "Relation1"
        GridLevelNode2.LevelTemplate = Me.GridViewRiepilogo
        GridLevelNode2.RelationName = "Relation2"
        GridLevelNode3.LevelTemplate = Me.GridViewPagamenti
        GridLevelNode3.RelationName = "Relation3"
        GridLevelNode4.LevelTemplate = Me.GridViewAllegati
        GridLevelNode4.RelationName = "Relation4"
        Me.GridListaControl.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1, GridLevelNode2, GridLevelNode3, GridLevelNode4})
        Me.GridListaControl.Location = New System.Drawing.Point(0, 57)
        Me.GridListaControl.MainView = Me.GridListaView
        Me.GridListaControl.MenuManager = Me.RibbonControlMenu
        Me.GridListaControl.Name = "GridListaControl"
        Me.GridListaControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.lblContoLista, Me.lblDetLista, Me.txtContoLineeLista, Me.txtCodiceIVARiepilogoLista, Me.txtDetRiapilogoLista, Me.lblAllegatoLista})
        Me.GridListaControl.Size = New System.Drawing.Size(360, 654)
        Me.GridListaControl.TabIndex = 3
        Me.GridListaControl.UseEmbeddedNavigator = True
        Me.GridListaControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewRiepilogo, Me.GridViewPagamenti, Me.GridViewAllegati, Me.GridListaView, Me.GridViewLinee})
        '
        'DS
        '
        Me.DS.DataSetName = "DS"
        Me.DS.Relations.AddRange(New System.Data.DataRelation() {New System.Data.DataRelation("Relation1", "TESTATE", "RIGHI", New String() {"NTESTATA"}, New String() {"NTESTATA"}, False), New System.Data.DataRelation("Relation2", "TESTATE", "RIEPILOGO", New String() {"NTESTATA"}, New String() {"NTESTATA"}, False), New System.Data.DataRelation("Relation3", "TESTATE", "PAGAMENTI", New String() {"NTESTATA"}, New String() {"NTESTATA"}, False), New System.Data.DataRelation("Relation4", "TESTATE", "ALLEGATI", New String() {"NTESTATA"}, New String() {"NTESTATA"}, False)})
        Me.DS.Tables.AddRange(New System.Data.DataTable() {Me.TESTATE, Me.RIGHI, Me.RIEPILOGO, Me.PAGAMENTI, Me.ALLEGATI})
        '
        'TESTATE
        '
        Me.TESTATE.Columns.AddRange(New System.Data.DataColumn() {Me.DataColumn1, Me.DataColumn2, Me.DataColumn11, Me.DataColumn12, Me.DataColumn13, Me.DataColumn14, Me.DataColumn15, Me.DataColumn16, Me.DataColumn17, Me.DataColumn18, Me.DataColumn19, Me.DataColumn20, Me.DataColumn21, Me.DataColumn22, Me.DataColumn23, Me.DataColumn24, Me.DataColumn25, Me.DataColumn26, Me.DataColumn27, Me.DataColumn28, Me.DataColumn29, Me.DataColumn30, Me.DataColumn31, Me.DataColumn32, Me.DataColumn33, Me.DataColumn35, Me.DataColumn36, Me.DataColumn34, Me.DataColumn52})
        Me.TESTATE.Constraints.AddRange(New System.Data.Constraint() {New System.Data.UniqueConstraint("Constraint1", New String() {"NTESTATA"}, False)})
        Me.TESTATE.TableName = "TESTATE"
        '
        'DataColumn1
        '
        Me.DataColumn1.AllowDBNull = False
        Me.DataColumn1.ColumnName = "NTESTATA"
        Me.DataColumn1.DataType = GetType(Integer)
        '
        'DataColumn2
        '
        Me.DataColumn2.ColumnName = "DATARICEZIONE"
        Me.DataColumn2.DataType = GetType(Date)
        '
        'DataColumn11
        '
        Me.DataColumn11.ColumnName = "TIPORE"
        '
        'DataColumn12
        '
        Me.DataColumn12.ColumnName = "CODICEFISCALECEDENTE"
        '
        'DataColumn13
        '
        Me.DataColumn13.ColumnName = "PARTITAIVACEDENTE"
        '
        'DataColumn14
        '
        Me.DataColumn14.ColumnName = "CESSIONARIO"
        '
        'DataColumn15
        '
        Me.DataColumn15.ColumnName = "CODICEFISCALECESSIONARIO"
        '
        'DataColumn16
        '
        Me.DataColumn16.ColumnName = "PARTITAIVACESSIONARIO"
        '
        'DataColumn17
        '
        Me.DataColumn17.ColumnName = "DATA"
        Me.DataColumn17.DataType = GetType(Date)
        '
        'DataColumn18
        '
        Me.DataColumn18.ColumnName = "NUMERO"
        '
        'DataColumn19
        '
        Me.DataColumn19.ColumnName = "TOTALEDOC"
        Me.DataColumn19.DataType = GetType(Decimal)
        '
        'DataColumn20
        '
        Me.DataColumn20.ColumnName = "NOMEFILEXML"
        '
        'DataColumn21
        '
        Me.DataColumn21.ColumnName = "VISUALIZZASTAMPA"
        '
        'DataColumn22
        '
        Me.DataColumn22.ColumnName = "ANNO"
        Me.DataColumn22.DataType = GetType(Short)
        '
        'DataColumn23
        '
        Me.DataColumn23.ColumnName = "MESE"
        '
        'DataColumn24
        '
        Me.DataColumn24.ColumnName = "FormatoTrasmissione"
        '
        'DataColumn25
        '
        Me.DataColumn25.ColumnName = "Tipo"
        '
        'DataColumn26
        '
        Me.DataColumn26.ColumnName = "PROGRESSIVOINVIO"
        '
        'DataColumn27
        '
        Me.DataColumn27.ColumnName = "ANNOABACO"
        '
        'DataColumn28
        '
        Me.DataColumn28.ColumnName = "NTESTATAABACO"
        Me.DataColumn28.DataType = GetType(Integer)
        '
        'DataColumn29
        '
        Me.DataColumn29.ColumnName = "Registrata"
        Me.DataColumn29.DataType = GetType(Boolean)
        '
        'DataColumn30
        '
        Me.DataColumn30.ColumnName = "LETTO"
        Me.DataColumn30.DataType = GetType(Boolean)
        '
        'DataColumn31
        '
        Me.DataColumn31.ColumnName = "CONTOTESTATA"
        '
        'DataColumn32
        '
        Me.DataColumn32.ColumnName = "DETRAIBILETESTATA"
        '
        'DataColumn33
        '
        Me.DataColumn33.ColumnName = "CONTODESCRIZIONETESTATA"
        '
        'DataColumn35
        '
        Me.DataColumn35.ColumnName = "IdSDI"
        '
        'DataColumn36
        '
        Me.DataColumn36.ColumnName = "COLORE"
        '
        'DataColumn34
        '
        Me.DataColumn34.ColumnName = "ROSSO"
        Me.DataColumn34.DataType = GetType(Boolean)
        '
        'DataColumn52
        '
        Me.DataColumn52.ColumnName = "CEDENTE"
        '
        'RIGHI
        '
        Me.RIGHI.Columns.AddRange(New System.Data.DataColumn() {Me.DataColumn3, Me.DataColumn4, Me.DataColumn37, Me.DataColumn38, Me.DataColumn39, Me.DataColumn40, Me.DataColumn41, Me.DataColumn42})
        Me.RIGHI.Constraints.AddRange(New System.Data.Constraint() {New System.Data.UniqueConstraint("Constraint1", New String() {"NRLINEA", "NTESTATA"}, True), New System.Data.ForeignKeyConstraint("Relation1", "TESTATE", New String() {"NTESTATA"}, New String() {"NTESTATA"}, System.Data.AcceptRejectRule.None, System.Data.Rule.Cascade, System.Data.Rule.Cascade)})
        Me.RIGHI.PrimaryKey = New System.Data.DataColumn() {Me.DataColumn4, Me.DataColumn3}
        Me.RIGHI.TableName = "RIGHI"
        '
        'DataColumn3
        '
        Me.DataColumn3.AllowDBNull = False
        Me.DataColumn3.ColumnName = "NTESTATA"
        Me.DataColumn3.DataType = GetType(Integer)
        '
        'DataColumn4
        '
        Me.DataColumn4.AllowDBNull = False
        Me.DataColumn4.ColumnName = "NRLINEA"
        '
        'DataColumn37
        '
        Me.DataColumn37.ColumnName = "Descrizione"
        '
        'DataColumn38
        '
        Me.DataColumn38.ColumnName = "QTA"
        '
        'DataColumn39
        '
        Me.DataColumn39.ColumnName = "PREZZOTOTALE"
        Me.DataColumn39.DataType = GetType(Decimal)
        '
        'DataColumn40
        '
        Me.DataColumn40.ColumnName = "ALIQUOTAIVA"
        '
        'DataColumn41
        '
        Me.DataColumn41.ColumnName = "CONTO"
        '
        'DataColumn42
        '
        Me.DataColumn42.ColumnName = "CONTODESCRIZIONE"
        '
        'RIEPILOGO
        '
        Me.RIEPILOGO.Columns.AddRange(New System.Data.DataColumn() {Me.DataColumn5, Me.DataColumn6, Me.DataColumn43, Me.DataColumn44, Me.DataColumn45, Me.DataColumn46, Me.DataColumn47, Me.DataColumn48, Me.DataColumn53})
        Me.RIEPILOGO.Constraints.AddRange(New System.Data.Constraint() {New System.Data.UniqueConstraint("Constraint1", New String() {"NTESTATA", "RIGO"}, False), New System.Data.ForeignKeyConstraint("Relation2", "TESTATE", New String() {"NTESTATA"}, New String() {"NTESTATA"}, System.Data.AcceptRejectRule.None, System.Data.Rule.Cascade, System.Data.Rule.Cascade)})
        Me.RIEPILOGO.TableName = "RIEPILOGO"
        '
        'DataColumn5
        '
        Me.DataColumn5.AllowDBNull = False
        Me.DataColumn5.ColumnName = "NTESTATA"
        Me.DataColumn5.DataType = GetType(Integer)
        '
        'DataColumn6
        '
        Me.DataColumn6.ColumnName = "IVA"
        '
        'DataColumn43
        '
        Me.DataColumn43.ColumnName = "NATURA"
        '
        'DataColumn44
        '
        Me.DataColumn44.ColumnName = "IMPONIBILE"
        Me.DataColumn44.DataType = GetType(Decimal)
        '
        'DataColumn45
        '
        Me.DataColumn45.ColumnName = "IMPOSTA"
        Me.DataColumn45.DataType = GetType(Decimal)
        '
        'DataColumn46
        '
        Me.DataColumn46.ColumnName = "CONTODETT"
        '
        'DataColumn47
        '
        Me.DataColumn47.ColumnName = "DETRAIBILE"
        '
        'DataColumn48
        '
        Me.DataColumn48.ColumnName = "Normarif"
        '
        'DataColumn53
        '
        Me.DataColumn53.AllowDBNull = False
        Me.DataColumn53.ColumnName = "RIGO"
        Me.DataColumn53.DataType = GetType(Short)
        '
        'PAGAMENTI
        '
        Me.PAGAMENTI.Columns.AddRange(New System.Data.DataColumn() {Me.DataColumn7, Me.DataColumn8, Me.DataColumn49, Me.DataColumn50, Me.DataColumn51, Me.DataColumn54})
        Me.PAGAMENTI.Constraints.AddRange(New System.Data.Constraint() {New System.Data.UniqueConstraint("Constraint1", New String() {"NTESTATA", "RIGO"}, False), New System.Data.ForeignKeyConstraint("Relation3", "TESTATE", New String() {"NTESTATA"}, New String() {"NTESTATA"}, System.Data.AcceptRejectRule.None, System.Data.Rule.Cascade, System.Data.Rule.Cascade)})
        Me.PAGAMENTI.TableName = "PAGAMENTI"
        '
        'DataColumn7
        '
        Me.DataColumn7.AllowDBNull = False
        Me.DataColumn7.ColumnName = "NTESTATA"
        Me.DataColumn7.DataType = GetType(Integer)
        '
        'DataColumn8
        '
        Me.DataColumn8.ColumnName = "CONDIZIONI"
        '
        'DataColumn49
        '
        Me.DataColumn49.ColumnName = "MODALITA"
        '
        'DataColumn50
        '
        Me.DataColumn50.ColumnName = "Scadenza"
        '
        'DataColumn51
        '
        Me.DataColumn51.ColumnName = "Importo"
        Me.DataColumn51.DataType = GetType(Decimal)
        '
        'DataColumn54
        '
        Me.DataColumn54.AllowDBNull = False
        Me.DataColumn54.ColumnName = "RIGO"
        Me.DataColumn54.DataType = GetType(Short)
        '
        'ALLEGATI
        '
        Me.ALLEGATI.Columns.AddRange(New System.Data.DataColumn() {Me.DataColumn9, Me.DataColumn10, Me.DataColumn55})
        Me.ALLEGATI.Constraints.AddRange(New System.Data.Constraint() {New System.Data.UniqueConstraint("Constraint1", New String() {"NTESTATA", "RIGO"}, False), New System.Data.ForeignKeyConstraint("Relation4", "TESTATE", New String() {"NTESTATA"}, New String() {"NTESTATA"}, System.Data.AcceptRejectRule.None, System.Data.Rule.Cascade, System.Data.Rule.Cascade)})
        Me.ALLEGATI.TableName = "ALLEGATI"
        '
        'DataColumn9
        '
        Me.DataColumn9.AllowDBNull = False
        Me.DataColumn9.ColumnName = "NTESTATA"
        Me.DataColumn9.DataType = GetType(Integer)
        '
        'DataColumn10
        '
        Me.DataColumn10.ColumnName = "Allegato"
        '
        'DataColumn55
        '
        Me.DataColumn55.AllowDBNull = False
        Me.DataColumn55.ColumnName = "RIGO"
        Me.DataColumn55.DataType = GetType(Short)
        '
        'GridViewRiepilogo
        '
        Me.GridViewRiepilogo.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colIVA, Me.colNATURA, Me.colIMPONIBILE, Me.colIMPOSTA, Me.colCONTODETT, Me.colDETRAIBILE, Me.colNormarif, Me.colNTESTATA2})
        Me.GridViewRiepilogo.GridControl = Me.GridListaControl
        Me.GridViewRiepilogo.Name = "GridViewRiepilogo"
        Me.GridViewRiepilogo.OptionsView.ShowGroupPanel = False
        Me.GridViewRiepilogo.OptionsView.ShowIndicator = False
        '
        'colIVA
        '
        Me.colIVA.Caption = "IVA"
        Me.colIVA.FieldName = "IVA"
        Me.colIVA.Name = "colIVA"
        Me.colIVA.OptionsColumn.AllowEdit = False
        Me.colIVA.Visible = True
        Me.colIVA.VisibleIndex = 0
        Me.colIVA.Width = 56
        '
        'colNATURA
        '
        Me.colNATURA.Caption = "Natura"
        Me.colNATURA.FieldName = "NATURA"
        Me.colNATURA.Name = "colNATURA"
        Me.colNATURA.OptionsColumn.AllowEdit = False
        Me.colNATURA.Visible = True
        Me.colNATURA.VisibleIndex = 1
        Me.colNATURA.Width = 77
        '
        'colIMPONIBILE
        '
        Me.colIMPONIBILE.Caption = "Imponibile"
        Me.colIMPONIBILE.FieldName = "IMPONIBILE"
        Me.colIMPONIBILE.Name = "colIMPONIBILE"
        Me.colIMPONIBILE.OptionsColumn.AllowEdit = False
        Me.colIMPONIBILE.Visible = True
        Me.colIMPONIBILE.VisibleIndex = 2
        Me.colIMPONIBILE.Width = 88
        '
        'colIMPOSTA
        '
        Me.colIMPOSTA.Caption = "Imposta"
        Me.colIMPOSTA.FieldName = "IMPOSTA"
        Me.colIMPOSTA.Name = "colIMPOSTA"
        Me.colIMPOSTA.OptionsColumn.AllowEdit = False
        Me.colIMPOSTA.Visible = True
        Me.colIMPOSTA.VisibleIndex = 3
        Me.colIMPOSTA.Width = 88
        '
        'colCONTODETT
        '
        Me.colCONTODETT.Caption = "Codice IVA"
        Me.colCONTODETT.ColumnEdit = Me.txtCodiceIVARiepilogoLista
        Me.colCONTODETT.FieldName = "CONTODETT"
        Me.colCONTODETT.Name = "colCONTODETT"
        Me.colCONTODETT.Visible = True
        Me.colCONTODETT.VisibleIndex = 4
        Me.colCONTODETT.Width = 69
        '
        'txtCodiceIVARiepilogoLista
        '
        Me.txtCodiceIVARiepilogoLista.AutoHeight = False
        Me.txtCodiceIVARiepilogoLista.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtCodiceIVARiepilogoLista.Name = "txtCodiceIVARiepilogoLista"
        '
        'colDETRAIBILE
        '
        Me.colDETRAIBILE.Caption = "% Detr."
        Me.colDETRAIBILE.ColumnEdit = Me.txtDetRiapilogoLista
        Me.colDETRAIBILE.FieldName = "DETRAIBILE"
        Me.colDETRAIBILE.Name = "colDETRAIBILE"
        Me.colDETRAIBILE.Visible = True
        Me.colDETRAIBILE.VisibleIndex = 5
        Me.colDETRAIBILE.Width = 63
        '
        'txtDetRiapilogoLista
        '
        Me.txtDetRiapilogoLista.AutoHeight = False
        Me.txtDetRiapilogoLista.Name = "txtDetRiapilogoLista"
        '
        'colNormarif
        '
        Me.colNormarif.Caption = "Riferimento normativo"
        Me.colNormarif.FieldName = "Normarif"
        Me.colNormarif.Name = "colNormarif"
        Me.colNormarif.OptionsColumn.AllowEdit = False
        Me.colNormarif.Visible = True
        Me.colNormarif.VisibleIndex = 6
        Me.colNormarif.Width = 89
        '
        'colNTESTATA2
        '
        Me.colNTESTATA2.FieldName = "NTESTATA"
        Me.colNTESTATA2.Name = "colNTESTATA2"
        Me.colNTESTATA2.OptionsColumn.AllowEdit = False
        Me.colNTESTATA2.OptionsColumn.ShowInCustomizationForm = False
        Me.colNTESTATA2.Width = 69
        '
        'GridViewPagamenti
        '
        Me.GridViewPagamenti.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colCONDIZIONI, Me.colMODALITA, Me.colScadenza, Me.colImporto, Me.colNTESTATA3})
        Me.GridViewPagamenti.GridControl = Me.GridListaControl
        Me.GridViewPagamenti.Name = "GridViewPagamenti"
        Me.GridViewPagamenti.OptionsView.ShowGroupPanel = False
        Me.GridViewPagamenti.OptionsView.ShowIndicator = False
        '
        'colCONDIZIONI
        '
        Me.colCONDIZIONI.Caption = "Condizioni"
        Me.colCONDIZIONI.FieldName = "CONDIZIONI"
        Me.colCONDIZIONI.Name = "colCONDIZIONI"
        Me.colCONDIZIONI.OptionsColumn.AllowEdit = False
        Me.colCONDIZIONI.Visible = True
        Me.colCONDIZIONI.VisibleIndex = 0
        Me.colCONDIZIONI.Width = 199
        '
        'colMODALITA
        '
        Me.colMODALITA.Caption = "Modalità"
        Me.colMODALITA.FieldName = "MODALITA"
        Me.colMODALITA.Name = "colMODALITA"
        Me.colMODALITA.OptionsColumn.AllowEdit = False
        Me.colMODALITA.Visible = True
        Me.colMODALITA.VisibleIndex = 1
        Me.colMODALITA.Width = 167
        '
        'colScadenza
        '
        Me.colScadenza.Caption = "Scadenza"
        Me.colScadenza.FieldName = "Scadenza"
        Me.colScadenza.Name = "colScadenza"
        Me.colScadenza.OptionsColumn.AllowEdit = False
        Me.colScadenza.Visible = True
        Me.colScadenza.VisibleIndex = 2
        '
        'colImporto
        '
        Me.colImporto.Caption = "Importo"
        Me.colImporto.FieldName = "Importo"
        Me.colImporto.Name = "colImporto"
        Me.colImporto.OptionsColumn.AllowEdit = False
        Me.colImporto.Visible = True
        Me.colImporto.VisibleIndex = 3
        Me.colImporto.Width = 89
        '
        'colNTESTATA3
        '
        Me.colNTESTATA3.FieldName = "NTESTATA"
        Me.colNTESTATA3.Name = "colNTESTATA3"
        Me.colNTESTATA3.OptionsColumn.AllowEdit = False
        Me.colNTESTATA3.OptionsColumn.ShowInCustomizationForm = False
        '
        'GridViewAllegati
        '
        Me.GridViewAllegati.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colAllegato, Me.colNTESTATA4})
        Me.GridViewAllegati.GridControl = Me.GridListaControl
        Me.GridViewAllegati.Name = "GridViewAllegati"
        Me.GridViewAllegati.OptionsView.ShowGroupPanel = False
        Me.GridViewAllegati.OptionsView.ShowIndicator = False
        '
        'colAllegato
        '
        Me.colAllegato.ColumnEdit = Me.lblAllegatoLista
        Me.colAllegato.FieldName = "Allegato"
        Me.colAllegato.Name = "colAllegato"
        Me.colAllegato.Visible = True
        Me.colAllegato.VisibleIndex = 0
        Me.colAllegato.Width = 100
        '
        'lblAllegatoLista
        '
        Me.lblAllegatoLista.AutoHeight = False
        Me.lblAllegatoLista.Name = "lblAllegatoLista"
        '
        'colNTESTATA4
        '
        Me.colNTESTATA4.FieldName = "NTESTATA"
        Me.colNTESTATA4.Name = "colNTESTATA4"
        Me.colNTESTATA4.OptionsColumn.AllowEdit = False
        Me.colNTESTATA4.OptionsColumn.ShowInCustomizationForm = False
        '
        'GridListaView
        '
        Me.GridListaView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colNTESTATA, Me.colDATARICEZIONE, Me.colTIPORE, Me.colCODICEFISCALECEDENTE, Me.colPARTITAIVACEDENTE, Me.colCESSIONARIO, Me.colCODICEFISCALECESSIONARIO, Me.colPARTITAIVACESSIONARIO, Me.colDATA, Me.colNUMERO, Me.colTOTALEDOC, Me.colNOMEFILEXML, Me.colVISUALIZZASTAMPA, Me.colANNO, Me.colMESE, Me.colFormatoTrasmissione, Me.colTipo, Me.colPROGRESSIVOINVIO, Me.colANNOABACO, Me.colNTESTATAABACO, Me.colRegistrata, Me.colLETTO, Me.colCONTOTESTATA, Me.colDETRAIBILETESTATA, Me.colCONTODESCRIZIONETESTATA, Me.colIdSDI, Me.colCOLORE, Me.colROSSO, Me.colCEDENTE})
        Me.GridListaView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFullFocus
        Me.GridListaView.GridControl = Me.GridListaControl
        Me.GridListaView.GroupPanelText = "Cerca:"
        Me.GridListaView.Name = "GridListaView"
        Me.GridListaView.OptionsCustomization.AllowGroup = False
        Me.GridListaView.OptionsFind.AllowFindInExpandedDetails = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridListaView.OptionsFind.FindNullPrompt = "Cerca qui"
        Me.GridListaView.OptionsFind.SearchInPreview = True
        Me.GridListaView.OptionsSelection.CheckBoxSelectorColumnWidth = 20
        Me.GridListaView.OptionsSelection.MultiSelect = True
        Me.GridListaView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.GridListaView.OptionsView.ColumnAutoWidth = False
        Me.GridListaView.OptionsView.ShowIndicator = False
        Me.GridListaView.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.colDATARICEZIONE, DevExpress.Data.ColumnSortOrder.Descending)})
        '
        'colNTESTATA
        '
        Me.colNTESTATA.FieldName = "NTESTATA"
        Me.colNTESTATA.Name = "colNTESTATA"
        Me.colNTESTATA.OptionsColumn.AllowEdit = False
        Me.colNTESTATA.OptionsColumn.ShowInCustomizationForm = False
        '
        'colDATARICEZIONE
        '
        Me.colDATARICEZIONE.Caption = "Dara ricezione"
        Me.colDATARICEZIONE.FieldName = "DATARICEZIONE"
        Me.colDATARICEZIONE.Name = "colDATARICEZIONE"
        Me.colDATARICEZIONE.OptionsColumn.AllowEdit = False
        Me.colDATARICEZIONE.Visible = True
        Me.colDATARICEZIONE.VisibleIndex = 1
        Me.colDATARICEZIONE.Width = 100
        '
        'colTIPORE
        '
        Me.colTIPORE.FieldName = "TIPORE"
        Me.colTIPORE.Name = "colTIPORE"
        Me.colTIPORE.OptionsColumn.AllowEdit = False
        Me.colTIPORE.OptionsColumn.ShowInCustomizationForm = False
        '
        'colCODICEFISCALECEDENTE
        '
        Me.colCODICEFISCALECEDENTE.Caption = "Codice fiscale cedente"
        Me.colCODICEFISCALECEDENTE.FieldName = "CODICEFISCALECEDENTE"
        Me.colCODICEFISCALECEDENTE.Name = "colCODICEFISCALECEDENTE"
        Me.colCODICEFISCALECEDENTE.OptionsColumn.AllowEdit = False
        '
        'colPARTITAIVACEDENTE
        '
        Me.colPARTITAIVACEDENTE.Caption = "Partita iva cedente"
        Me.colPARTITAIVACEDENTE.FieldName = "PARTITAIVACEDENTE"
        Me.colPARTITAIVACEDENTE.Name = "colPARTITAIVACEDENTE"
        Me.colPARTITAIVACEDENTE.OptionsColumn.AllowEdit = False
        '
        'colCESSIONARIO
        '
        Me.colCESSIONARIO.Caption = "Cessionario"
        Me.colCESSIONARIO.FieldName = "CESSIONARIO"
        Me.colCESSIONARIO.Name = "colCESSIONARIO"
        Me.colCESSIONARIO.OptionsColumn.AllowEdit = False
        '
        'colCODICEFISCALECESSIONARIO
        '
        Me.colCODICEFISCALECESSIONARIO.Caption = "Codice fiscale cessionario"
        Me.colCODICEFISCALECESSIONARIO.FieldName = "CODICEFISCALECESSIONARIO"
        Me.colCODICEFISCALECESSIONARIO.Name = "colCODICEFISCALECESSIONARIO"
        Me.colCODICEFISCALECESSIONARIO.OptionsColumn.AllowEdit = False
        '
        'colPARTITAIVACESSIONARIO
        '
        Me.colPARTITAIVACESSIONARIO.Caption = "Partita iva cessionario"
        Me.colPARTITAIVACESSIONARIO.FieldName = "PARTITAIVACESSIONARIO"
        Me.colPARTITAIVACESSIONARIO.Name = "colPARTITAIVACESSIONARIO"
        Me.colPARTITAIVACESSIONARIO.OptionsColumn.AllowEdit = False
        '
        'colDATA
        '
        Me.colDATA.Caption = "Data"
        Me.colDATA.FieldName = "DATA"
        Me.colDATA.Name = "colDATA"
        Me.colDATA.OptionsColumn.AllowEdit = False
        Me.colDATA.Visible = True
        Me.colDATA.VisibleIndex = 3
        '
        'colNUMERO
        '
        Me.colNUMERO.Caption = "Numero"
        Me.colNUMERO.FieldName = "NUMERO"
        Me.colNUMERO.Name = "colNUMERO"
        Me.colNUMERO.OptionsColumn.AllowEdit = False
        Me.colNUMERO.Visible = True
        Me.colNUMERO.VisibleIndex = 4
        '
        'colTOTALEDOC
        '
        Me.colTOTALEDOC.Caption = "Totale doc."
        Me.colTOTALEDOC.FieldName = "TOTALEDOC"
        Me.colTOTALEDOC.Name = "colTOTALEDOC"
        Me.colTOTALEDOC.OptionsColumn.AllowEdit = False
        Me.colTOTALEDOC.Visible = True
        Me.colTOTALEDOC.VisibleIndex = 6
        Me.colTOTALEDOC.Width = 81
        '
        'colNOMEFILEXML
        '
        Me.colNOMEFILEXML.Caption = "Nome file xml"
        Me.colNOMEFILEXML.FieldName = "NOMEFILEXML"
        Me.colNOMEFILEXML.Name = "colNOMEFILEXML"
        Me.colNOMEFILEXML.OptionsColumn.AllowEdit = False
        '
        'colVISUALIZZASTAMPA
        '
        Me.colVISUALIZZASTAMPA.FieldName = "VISUALIZZASTAMPA"
        Me.colVISUALIZZASTAMPA.Name = "colVISUALIZZASTAMPA"
        Me.colVISUALIZZASTAMPA.OptionsColumn.AllowEdit = False
        Me.colVISUALIZZASTAMPA.OptionsColumn.ShowInCustomizationForm = False
        '
        'colANNO
        '
        Me.colANNO.Caption = "Anno"
        Me.colANNO.FieldName = "ANNO"
        Me.colANNO.Name = "colANNO"
        Me.colANNO.OptionsColumn.AllowEdit = False
        '
        'colMESE
        '
        Me.colMESE.Caption = "Mese"
        Me.colMESE.FieldName = "MESE"
        Me.colMESE.Name = "colMESE"
        Me.colMESE.OptionsColumn.AllowEdit = False
        '
        'colFormatoTrasmissione
        '
        Me.colFormatoTrasmissione.FieldName = "FormatoTrasmissione"
        Me.colFormatoTrasmissione.Name = "colFormatoTrasmissione"
        Me.colFormatoTrasmissione.OptionsColumn.AllowEdit = False
        '
        'colTipo
        '
        Me.colTipo.Caption = "Tipo doc."
        Me.colTipo.FieldName = "Tipo"
        Me.colTipo.Name = "colTipo"
        Me.colTipo.OptionsColumn.AllowEdit = False
        Me.colTipo.Visible = True
        Me.colTipo.VisibleIndex = 5
        '
        'colPROGRESSIVOINVIO
        '
        Me.colPROGRESSIVOINVIO.FieldName = "PROGRESSIVOINVIO"
        Me.colPROGRESSIVOINVIO.Name = "colPROGRESSIVOINVIO"
        Me.colPROGRESSIVOINVIO.OptionsColumn.AllowEdit = False
        Me.colPROGRESSIVOINVIO.OptionsColumn.ShowInCustomizationForm = False
        '
        'colANNOABACO
        '
        Me.colANNOABACO.FieldName = "ANNOABACO"
        Me.colANNOABACO.Name = "colANNOABACO"
        Me.colANNOABACO.OptionsColumn.AllowEdit = False
        Me.colANNOABACO.OptionsColumn.ShowInCustomizationForm = False
        '
        'colNTESTATAABACO
        '
        Me.colNTESTATAABACO.FieldName = "NTESTATAABACO"
        Me.colNTESTATAABACO.Name = "colNTESTATAABACO"
        Me.colNTESTATAABACO.OptionsColumn.AllowEdit = False
        Me.colNTESTATAABACO.OptionsColumn.ShowInCustomizationForm = False
        '
        'colRegistrata
        '
        Me.colRegistrata.FieldName = "Registrata"
        Me.colRegistrata.Name = "colRegistrata"
        Me.colRegistrata.OptionsColumn.AllowEdit = False
        Me.colRegistrata.OptionsColumn.ShowInCustomizationForm = False
        '
        'colLETTO
        '
        Me.colLETTO.FieldName = "LETTO"
        Me.colLETTO.Name = "colLETTO"
        Me.colLETTO.OptionsColumn.AllowEdit = False
        Me.colLETTO.OptionsColumn.ShowInCustomizationForm = False
        '
        'colCONTOTESTATA
        '
        Me.colCONTOTESTATA.Caption = "Conto"
        Me.colCONTOTESTATA.ColumnEdit = Me.lblContoLista
        Me.colCONTOTESTATA.FieldName = "CONTOTESTATA"
        Me.colCONTOTESTATA.Name = "colCONTOTESTATA"
        Me.colCONTOTESTATA.Visible = True
        Me.colCONTOTESTATA.VisibleIndex = 7
        Me.colCONTOTESTATA.Width = 150
        '
        'lblContoLista
        '
        Me.lblContoLista.AutoHeight = False
        Me.lblContoLista.Name = "lblContoLista"
        '
        'colDETRAIBILETESTATA
        '
        Me.colDETRAIBILETESTATA.Caption = "% detr."
        Me.colDETRAIBILETESTATA.ColumnEdit = Me.lblDetLista
        Me.colDETRAIBILETESTATA.FieldName = "DETRAIBILETESTATA"
        Me.colDETRAIBILETESTATA.Name = "colDETRAIBILETESTATA"
        Me.colDETRAIBILETESTATA.Visible = True
        Me.colDETRAIBILETESTATA.VisibleIndex = 8
        Me.colDETRAIBILETESTATA.Width = 49
        '
        'lblDetLista
        '
        Me.lblDetLista.AutoHeight = False
        Me.lblDetLista.Name = "lblDetLista"
        '
        'colCONTODESCRIZIONETESTATA
        '
        Me.colCONTODESCRIZIONETESTATA.Caption = "Descrizione conto"
        Me.colCONTODESCRIZIONETESTATA.FieldName = "CONTODESCRIZIONETESTATA"
        Me.colCONTODESCRIZIONETESTATA.Name = "colCONTODESCRIZIONETESTATA"
        Me.colCONTODESCRIZIONETESTATA.OptionsColumn.AllowEdit = False
        Me.colCONTODESCRIZIONETESTATA.Visible = True
        Me.colCONTODESCRIZIONETESTATA.VisibleIndex = 9
        Me.colCONTODESCRIZIONETESTATA.Width = 200
        '
        'colIdSDI
        '
        Me.colIdSDI.Caption = "Identificativo SDI"
        Me.colIdSDI.FieldName = "IdSDI"
        Me.colIdSDI.Name = "colIdSDI"
        Me.colIdSDI.OptionsColumn.AllowEdit = False
        '
        'colCOLORE
        '
        Me.colCOLORE.FieldName = "COLORE"
        Me.colCOLORE.Name = "colCOLORE"
        Me.colCOLORE.OptionsColumn.AllowEdit = False
        Me.colCOLORE.OptionsColumn.ShowInCustomizationForm = False
        '
        'colROSSO
        '
        Me.colROSSO.FieldName = "ROSSO"
        Me.colROSSO.Name = "colROSSO"
        Me.colROSSO.OptionsColumn.AllowEdit = False
        Me.colROSSO.OptionsColumn.ShowInCustomizationForm = False
        '
        'colCEDENTE
        '
        Me.colCEDENTE.Caption = "Cedente"
        Me.colCEDENTE.FieldName = "CEDENTE"
        Me.colCEDENTE.Name = "colCEDENTE"
        Me.colCEDENTE.OptionsColumn.AllowEdit = False
        Me.colCEDENTE.Visible = True
        Me.colCEDENTE.VisibleIndex = 2
        Me.colCEDENTE.Width = 140
        '
        'RibbonControlMenu
        '
        Me.RibbonControlMenu.ApplicationButtonDropDownControl = Me.ApplicationMenu1
        Me.RibbonControlMenu.ExpandCollapseItem.Id = 0
        Me.RibbonControlMenu.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.RibbonControlMenu.ExpandCollapseItem, Me.BarEditItemDa, Me.BarEditItemA, Me.BarEditItemRE, Me.BarEditItemRegistrate, Me.BarButtonItemCerca, Me.BarButtonItem1, Me.BarSubItem1, Me.BarButtonItem2, Me.BarButtonItem3, Me.BarButtonItem4, Me.BarButtonRegistra, Me.BarButtonItem6, Me.BarButtonItem7, Me.BarButtonItem8, Me.BarButtonItemImportContabilita, Me.BarButtonItem9, Me.BarButtonItem10, Me.BarButtonItemRecuperaConto, Me.BarButtonItem11, Me.BarButtonItem12, Me.BarButtonItem13, Me.BarButtonItem15, Me.BarButtonItem14, Me.BarEditItemModulo, Me.cmdStampa, Me.BarButtonItem17, Me.BarButtonItem19, Me.BarButtonItem20, Me.BarButtonItem21, Me.BarButtonItem22, Me.BarButtonItem23, Me.BarButtonItem24, Me.BarButtonItem25, Me.BarButtonEmettiTD16, Me.BarButtonJalvevioRC, Me.BarButtonJalvevioDR, Me.BarButtonJalvevioCF, Me.BarButtonGestionaleR, Me.BarButtonGestionaleA, Me.BarButtonParcellazioneR, Me.BarButtonParcellazioneA, Me.lblTD01N6, Me.lblNC, Me.BarButtonItem16, Me.BarButtonItem26})
        Me.RibbonControlMenu.Location = New System.Drawing.Point(0, 0)
        Me.RibbonControlMenu.MaxItemId = 57
        Me.RibbonControlMenu.Name = "RibbonControlMenu"
        Me.RibbonControlMenu.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonHome, Me.RibbonImporta, Me.RibbonUtilita, Me.RibbonPage2, Me.RibbonPage3, Me.RibbonHelp})
        Me.RibbonControlMenu.PopupShowMode = DevExpress.XtraBars.PopupShowMode.Classic
        Me.RibbonControlMenu.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.dtpDa, Me.dtpA, Me.cmbRE, Me.cmbRegistrate, Me.cmbModulo, Me.RepositoryItemTrackBar1})
        Me.RibbonControlMenu.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonControlStyle.Office2019
        Me.RibbonControlMenu.Size = New System.Drawing.Size(1010, 57)
        '
        'ApplicationMenu1
        '
        Me.ApplicationMenu1.ItemLinks.Add(Me.BarButtonItem15)
        Me.ApplicationMenu1.Name = "ApplicationMenu1"
        Me.ApplicationMenu1.Ribbon = Me.RibbonControlMenu
        '
        'BarButtonItem15
        '
        Me.BarButtonItem15.Caption = "Ripristina visualizzazione"
        Me.BarButtonItem15.Id = 23
        Me.BarButtonItem15.ImageOptions.Image = CType(resources.GetObject("BarButtonItem15.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem15.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem15.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItem15.Name = "BarButtonItem15"
        '
        'BarEditItemDa
        '
        Me.BarEditItemDa.Caption = "Da: "
        Me.BarEditItemDa.Edit = Me.dtpDa
        Me.BarEditItemDa.EditValue = New Date(2021, 10, 22, 10, 30, 55, 598)
        Me.BarEditItemDa.EditWidth = 85
        Me.BarEditItemDa.Id = 1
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
        Me.BarEditItemA.Caption = "A:"
        Me.BarEditItemA.Edit = Me.dtpA
        Me.BarEditItemA.EditValue = New Date(2021, 10, 27, 10, 55, 30, 724)
        Me.BarEditItemA.EditWidth = 85
        Me.BarEditItemA.Id = 2
        Me.BarEditItemA.Name = "BarEditItemA"
        '
        'dtpA
        '
        Me.dtpA.AutoHeight = False
        Me.dtpA.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dtpA.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dtpA.Name = "dtpA"
        '
        'BarEditItemRE
        '
        Me.BarEditItemRE.Edit = Me.cmbRE
        Me.BarEditItemRE.EditValue = "Ricevute"
        Me.BarEditItemRE.EditWidth = 85
        Me.BarEditItemRE.Id = 3
        Me.BarEditItemRE.Name = "BarEditItemRE"
        '
        'cmbRE
        '
        Me.cmbRE.AutoHeight = False
        Me.cmbRE.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbRE.Name = "cmbRE"
        Me.cmbRE.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'BarEditItemRegistrate
        '
        Me.BarEditItemRegistrate.Edit = Me.cmbRegistrate
        Me.BarEditItemRegistrate.EditValue = "Non registrate"
        Me.BarEditItemRegistrate.EditWidth = 100
        Me.BarEditItemRegistrate.Id = 4
        Me.BarEditItemRegistrate.Name = "BarEditItemRegistrate"
        '
        'cmbRegistrate
        '
        Me.cmbRegistrate.AutoHeight = False
        Me.cmbRegistrate.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbRegistrate.Name = "cmbRegistrate"
        Me.cmbRegistrate.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'BarButtonItemCerca
        '
        Me.BarButtonItemCerca.Caption = "Cerca"
        Me.BarButtonItemCerca.Id = 5
        Me.BarButtonItemCerca.ImageOptions.Image = CType(resources.GetObject("BarButtonItemCerca.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItemCerca.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItemCerca.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItemCerca.Name = "BarButtonItemCerca"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Scarica nuove fatture ricevute"
        Me.BarButtonItem1.Id = 6
        Me.BarButtonItem1.ImageOptions.Image = CType(resources.GetObject("BarButtonItem1.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem1.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem1.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'BarSubItem1
        '
        Me.BarSubItem1.Caption = "Stampa"
        Me.BarSubItem1.Id = 7
        Me.BarSubItem1.ImageOptions.Image = CType(resources.GetObject("BarSubItem1.ImageOptions.Image"), System.Drawing.Image)
        Me.BarSubItem1.ImageOptions.LargeImage = CType(resources.GetObject("BarSubItem1.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarSubItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem16), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem2), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem3), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem4)})
        Me.BarSubItem1.MenuCaption = "Stampa"
        Me.BarSubItem1.Name = "BarSubItem1"
        Me.BarSubItem1.ShowNavigationHeader = DevExpress.Utils.DefaultBoolean.[False]
        Me.BarSubItem1.Tag = "SUBMENU"
        '
        'BarButtonItem16
        '
        Me.BarButtonItem16.Caption = "Stampa anteprima"
        Me.BarButtonItem16.Id = 54
        Me.BarButtonItem16.Name = "BarButtonItem16"
        '
        'BarButtonItem2
        '
        Me.BarButtonItem2.Caption = "Stampa diretta su stampante predefinita"
        Me.BarButtonItem2.Id = 8
        Me.BarButtonItem2.Name = "BarButtonItem2"
        '
        'BarButtonItem3
        '
        Me.BarButtonItem3.Caption = "Stampa in pdf"
        Me.BarButtonItem3.Id = 9
        Me.BarButtonItem3.Name = "BarButtonItem3"
        '
        'BarButtonItem4
        '
        Me.BarButtonItem4.Caption = "Stampa elenco"
        Me.BarButtonItem4.Id = 10
        Me.BarButtonItem4.Name = "BarButtonItem4"
        '
        'BarButtonRegistra
        '
        Me.BarButtonRegistra.Caption = "Registra fatture"
        Me.BarButtonRegistra.Id = 11
        Me.BarButtonRegistra.ImageOptions.Image = CType(resources.GetObject("BarButtonRegistra.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonRegistra.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonRegistra.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonRegistra.Name = "BarButtonRegistra"
        '
        'BarButtonItem6
        '
        Me.BarButtonItem6.Caption = "Esporta file xml per commercialisti"
        Me.BarButtonItem6.Id = 12
        Me.BarButtonItem6.ImageOptions.Image = CType(resources.GetObject("BarButtonItem6.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem6.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem6.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItem6.Name = "BarButtonItem6"
        '
        'BarButtonItem7
        '
        Me.BarButtonItem7.Caption = "Importa fatture"
        Me.BarButtonItem7.Id = 13
        Me.BarButtonItem7.ImageOptions.Image = CType(resources.GetObject("BarButtonItem7.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem7.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem7.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItem7.Name = "BarButtonItem7"
        '
        'BarButtonItem8
        '
        Me.BarButtonItem8.Caption = "Importa cartella con più fatture"
        Me.BarButtonItem8.Id = 14
        Me.BarButtonItem8.ImageOptions.Image = CType(resources.GetObject("BarButtonItem8.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem8.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem8.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItem8.Name = "BarButtonItem8"
        '
        'BarButtonItemImportContabilita
        '
        Me.BarButtonItemImportContabilita.Caption = "Importa fatture emesse per contabilità"
        Me.BarButtonItemImportContabilita.Id = 15
        Me.BarButtonItemImportContabilita.ImageOptions.Image = CType(resources.GetObject("BarButtonItemImportContabilita.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItemImportContabilita.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItemImportContabilita.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItemImportContabilita.Name = "BarButtonItemImportContabilita"
        '
        'BarButtonItem9
        '
        Me.BarButtonItem9.Caption = "Reimporta fatture ricevute"
        Me.BarButtonItem9.Id = 16
        Me.BarButtonItem9.ImageOptions.Image = CType(resources.GetObject("BarButtonItem9.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem9.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem9.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItem9.Name = "BarButtonItem9"
        '
        'BarButtonItem10
        '
        Me.BarButtonItem10.Caption = "Aggiorna conti"
        Me.BarButtonItem10.Id = 17
        Me.BarButtonItem10.ImageOptions.Image = CType(resources.GetObject("BarButtonItem10.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem10.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem10.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItem10.Name = "BarButtonItem10"
        '
        'BarButtonItemRecuperaConto
        '
        Me.BarButtonItemRecuperaConto.Caption = "Recupera conto fornitore/cliente"
        Me.BarButtonItemRecuperaConto.Id = 18
        Me.BarButtonItemRecuperaConto.ImageOptions.Image = CType(resources.GetObject("BarButtonItemRecuperaConto.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItemRecuperaConto.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItemRecuperaConto.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItemRecuperaConto.Name = "BarButtonItemRecuperaConto"
        '
        'BarButtonItem11
        '
        Me.BarButtonItem11.Caption = "Esporta in formato CSV"
        Me.BarButtonItem11.Id = 19
        Me.BarButtonItem11.ImageOptions.Image = CType(resources.GetObject("BarButtonItem11.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem11.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem11.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItem11.Name = "BarButtonItem11"
        '
        'BarButtonItem12
        '
        Me.BarButtonItem12.Caption = "Esporta documenti in formato CSV"
        Me.BarButtonItem12.Id = 20
        Me.BarButtonItem12.ImageOptions.Image = CType(resources.GetObject("BarButtonItem12.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem12.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem12.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItem12.Name = "BarButtonItem12"
        '
        'BarButtonItem13
        '
        Me.BarButtonItem13.Caption = "Informazioni su..."
        Me.BarButtonItem13.Id = 21
        Me.BarButtonItem13.ImageOptions.Image = CType(resources.GetObject("BarButtonItem13.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem13.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem13.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItem13.Name = "BarButtonItem13"
        '
        'BarButtonItem14
        '
        Me.BarButtonItem14.Caption = "Elimina"
        Me.BarButtonItem14.Id = 24
        Me.BarButtonItem14.ImageOptions.Image = CType(resources.GetObject("BarButtonItem14.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem14.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem14.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItem14.Name = "BarButtonItem14"
        '
        'BarEditItemModulo
        '
        Me.BarEditItemModulo.Caption = "Stile di stampa:"
        Me.BarEditItemModulo.Edit = Me.cmbModulo
        Me.BarEditItemModulo.EditWidth = 100
        Me.BarEditItemModulo.Id = 29
        Me.BarEditItemModulo.Name = "BarEditItemModulo"
        '
        'cmbModulo
        '
        Me.cmbModulo.AutoHeight = False
        Me.cmbModulo.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbModulo.Name = "cmbModulo"
        Me.cmbModulo.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'cmdStampa
        '
        Me.cmdStampa.Caption = "Attiva/disattiva anteprima di stampa"
        Me.cmdStampa.Id = 30
        Me.cmdStampa.ImageOptions.Image = CType(resources.GetObject("cmdStampa.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdStampa.ImageOptions.LargeImage = CType(resources.GetObject("cmdStampa.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.cmdStampa.Name = "cmdStampa"
        '
        'BarButtonItem17
        '
        Me.BarButtonItem17.Caption = "Aggiungi campi alla lista"
        Me.BarButtonItem17.Id = 31
        Me.BarButtonItem17.Name = "BarButtonItem17"
        '
        'BarButtonItem19
        '
        Me.BarButtonItem19.Caption = "Comprimi"
        Me.BarButtonItem19.Id = 33
        Me.BarButtonItem19.Name = "BarButtonItem19"
        '
        'BarButtonItem20
        '
        Me.BarButtonItem20.Caption = "Espandi"
        Me.BarButtonItem20.Id = 34
        Me.BarButtonItem20.Name = "BarButtonItem20"
        '
        'BarButtonItem21
        '
        Me.BarButtonItem21.Caption = "Segna come da leggere"
        Me.BarButtonItem21.Id = 35
        Me.BarButtonItem21.Name = "BarButtonItem21"
        '
        'BarButtonItem22
        '
        Me.BarButtonItem22.Caption = "Segna come già letto"
        Me.BarButtonItem22.Id = 36
        Me.BarButtonItem22.Name = "BarButtonItem22"
        '
        'BarButtonItem23
        '
        Me.BarButtonItem23.Caption = "Esporta allegati"
        Me.BarButtonItem23.Id = 37
        Me.BarButtonItem23.Name = "BarButtonItem23"
        '
        'BarButtonItem24
        '
        Me.BarButtonItem24.Caption = "Segna come già registrata"
        Me.BarButtonItem24.Id = 38
        Me.BarButtonItem24.Name = "BarButtonItem24"
        '
        'BarButtonItem25
        '
        Me.BarButtonItem25.Caption = "Segna come da registrare"
        Me.BarButtonItem25.Id = 39
        Me.BarButtonItem25.Name = "BarButtonItem25"
        '
        'BarButtonEmettiTD16
        '
        Me.BarButtonEmettiTD16.Caption = "Emetti TD16 integrazione fattura reverse charge interno"
        Me.BarButtonEmettiTD16.Id = 40
        Me.BarButtonEmettiTD16.Name = "BarButtonEmettiTD16"
        '
        'BarButtonJalvevioRC
        '
        Me.BarButtonJalvevioRC.Caption = "Registra fatture in contabilità"
        Me.BarButtonJalvevioRC.Id = 41
        Me.BarButtonJalvevioRC.ImageOptions.Image = CType(resources.GetObject("BarButtonJalvevioRC.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonJalvevioRC.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonJalvevioRC.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonJalvevioRC.Name = "BarButtonJalvevioRC"
        '
        'BarButtonJalvevioDR
        '
        Me.BarButtonJalvevioDR.Caption = "Dettaglio registrazione"
        Me.BarButtonJalvevioDR.Id = 42
        Me.BarButtonJalvevioDR.Name = "BarButtonJalvevioDR"
        '
        'BarButtonJalvevioCF
        '
        Me.BarButtonJalvevioCF.Caption = "Dettagli contabili fornitore"
        Me.BarButtonJalvevioCF.Id = 43
        Me.BarButtonJalvevioCF.Name = "BarButtonJalvevioCF"
        '
        'BarButtonGestionaleR
        '
        Me.BarButtonGestionaleR.Caption = "Registra in ZallaFen Gestionale"
        Me.BarButtonGestionaleR.Id = 44
        Me.BarButtonGestionaleR.ImageOptions.Image = CType(resources.GetObject("BarButtonGestionaleR.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonGestionaleR.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonGestionaleR.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonGestionaleR.Name = "BarButtonGestionaleR"
        '
        'BarButtonGestionaleA
        '
        Me.BarButtonGestionaleA.Caption = "Apri in ZallaFen Gestionale"
        Me.BarButtonGestionaleA.Id = 45
        Me.BarButtonGestionaleA.Name = "BarButtonGestionaleA"
        '
        'BarButtonParcellazioneR
        '
        Me.BarButtonParcellazioneR.Caption = "Registra in ZallaFen Parcellazione"
        Me.BarButtonParcellazioneR.Id = 46
        Me.BarButtonParcellazioneR.ImageOptions.Image = CType(resources.GetObject("BarButtonParcellazioneR.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonParcellazioneR.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonParcellazioneR.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonParcellazioneR.Name = "BarButtonParcellazioneR"
        '
        'BarButtonParcellazioneA
        '
        Me.BarButtonParcellazioneA.Caption = "Apri in ZallaFen Parcellazione"
        Me.BarButtonParcellazioneA.Id = 47
        Me.BarButtonParcellazioneA.Name = "BarButtonParcellazioneA"
        '
        'lblTD01N6
        '
        Me.lblTD01N6.Caption = "Reverse charge"
        Me.lblTD01N6.Id = 49
        Me.lblTD01N6.ItemAppearance.Normal.BackColor = System.Drawing.Color.Orange
        Me.lblTD01N6.ItemAppearance.Normal.Options.UseBackColor = True
        Me.lblTD01N6.Name = "lblTD01N6"
        ToolTipItem1.Text = "Fattura in reverse charge, è necessario emettere un documento elettronico di tipo:" &
    " TD16" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(tasto destro del mouse ""Emetti TD16 integrazione fattura rever" &
    "se charge interno"")"
        SuperToolTip1.Items.Add(ToolTipItem1)
        Me.lblTD01N6.SuperTip = SuperToolTip1
        '
        'lblNC
        '
        Me.lblNC.Caption = "Nota di credito"
        Me.lblNC.Id = 50
        Me.lblNC.ItemAppearance.Normal.BackColor = System.Drawing.Color.LightBlue
        Me.lblNC.ItemAppearance.Normal.Options.UseBackColor = True
        Me.lblNC.Name = "lblNC"
        ToolTipItem2.Text = "Documento da registrare come nota di credito"
        SuperToolTip2.Items.Add(ToolTipItem2)
        Me.lblNC.SuperTip = SuperToolTip2
        '
        'BarButtonItem26
        '
        Me.BarButtonItem26.Caption = "Anteprima di stampa"
        Me.BarButtonItem26.Id = 55
        Me.BarButtonItem26.ImageOptions.Image = CType(resources.GetObject("BarButtonItem26.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem26.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem26.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItem26.Name = "BarButtonItem26"
        '
        'RibbonHome
        '
        Me.RibbonHome.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonHome.Name = "RibbonHome"
        Me.RibbonHome.Text = "Home"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarEditItemDa)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarEditItemA)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarEditItemRE)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarEditItemRegistrate)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItemCerca)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem1, True)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarSubItem1)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonRegistra)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem6)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "RibbonPageGroup1"
        '
        'RibbonImporta
        '
        Me.RibbonImporta.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup2})
        Me.RibbonImporta.Name = "RibbonImporta"
        Me.RibbonImporta.Text = "Importa/Esporta"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem7)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem8)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem11)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem12)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItemImportContabilita, True)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "RibbonPageGroup2"
        '
        'RibbonUtilita
        '
        Me.RibbonUtilita.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup3})
        Me.RibbonUtilita.Name = "RibbonUtilita"
        Me.RibbonUtilita.Text = "Utilità"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItem9)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItem10)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItemRecuperaConto)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.cmdStampa)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "RibbonPageGroup3"
        '
        'RibbonPage2
        '
        Me.RibbonPage2.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup6})
        Me.RibbonPage2.Name = "RibbonPage2"
        Me.RibbonPage2.Text = "Stile"
        '
        'RibbonPageGroup6
        '
        Me.RibbonPageGroup6.ItemLinks.Add(Me.BarEditItemModulo)
        Me.RibbonPageGroup6.Name = "RibbonPageGroup6"
        Me.RibbonPageGroup6.Text = "RibbonPageGroup6"
        '
        'RibbonPage3
        '
        Me.RibbonPage3.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup8})
        Me.RibbonPage3.Name = "RibbonPage3"
        Me.RibbonPage3.Text = "Legenda"
        '
        'RibbonPageGroup8
        '
        Me.RibbonPageGroup8.ItemLinks.Add(Me.lblTD01N6)
        Me.RibbonPageGroup8.ItemLinks.Add(Me.lblNC)
        Me.RibbonPageGroup8.Name = "RibbonPageGroup8"
        Me.RibbonPageGroup8.Text = "RibbonPageGroup8"
        '
        'RibbonHelp
        '
        Me.RibbonHelp.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup4, Me.RibbonPageGroup7})
        Me.RibbonHelp.Name = "RibbonHelp"
        Me.RibbonHelp.Text = "?"
        '
        'RibbonPageGroup4
        '
        Me.RibbonPageGroup4.ItemLinks.Add(Me.BarButtonItem13)
        Me.RibbonPageGroup4.Name = "RibbonPageGroup4"
        Me.RibbonPageGroup4.Text = "RibbonPageGroup4"
        '
        'RibbonPageGroup7
        '
        Me.RibbonPageGroup7.Name = "RibbonPageGroup7"
        Me.RibbonPageGroup7.Text = "RibbonPageGroup7"
        '
        'RepositoryItemTrackBar1
        '
        Me.RepositoryItemTrackBar1.LabelAppearance.Options.UseTextOptions = True
        Me.RepositoryItemTrackBar1.LabelAppearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.RepositoryItemTrackBar1.Name = "RepositoryItemTrackBar1"
        '
        'DockManager1
        '
        Me.DockManager1.Form = Me
        Me.DockManager1.RootPanels.AddRange(New DevExpress.XtraBars.Docking.DockPanel() {Me.DockPanel2})
        Me.DockManager1.TopZIndexControls.AddRange(New String() {"DevExpress.XtraBars.BarDockControl", "DevExpress.XtraBars.StandaloneBarDockControl", "System.Windows.Forms.MenuStrip", "System.Windows.Forms.StatusStrip", "System.Windows.Forms.StatusBar", "DevExpress.XtraBars.Ribbon.RibbonStatusBar", "DevExpress.XtraBars.Ribbon.RibbonControl", "DevExpress.XtraBars.Navigation.OfficeNavigationBar", "DevExpress.XtraBars.Navigation.TileNavPane", "DevExpress.XtraBars.TabFormControl", "DevExpress.XtraBars.FluentDesignSystem.FluentDesignFormControl", "DevExpress.XtraBars.ToolbarForm.ToolbarFormControl"})
        '
        'DockPanel2
        '
        Me.DockPanel2.AutoScroll = True
        Me.DockPanel2.Controls.Add(Me.DockPanel2_Container)
        Me.DockPanel2.Dock = DevExpress.XtraBars.Docking.DockingStyle.Right
        Me.DockPanel2.ID = New System.Guid("aa8198f9-0a94-47c9-80a5-892740a96afa")
        Me.DockPanel2.Location = New System.Drawing.Point(360, 57)
        Me.DockPanel2.Name = "DockPanel2"
        Me.DockPanel2.Options.ShowCloseButton = False
        Me.DockPanel2.OriginalSize = New System.Drawing.Size(650, 200)
        Me.DockPanel2.Size = New System.Drawing.Size(650, 654)
        '
        'DockPanel2_Container
        '
        Me.DockPanel2_Container.Controls.Add(Me.uiZoom)
        Me.DockPanel2_Container.Controls.Add(Me.wbAnteprima)
        Me.DockPanel2_Container.Location = New System.Drawing.Point(4, 46)
        Me.DockPanel2_Container.Name = "DockPanel2_Container"
        Me.DockPanel2_Container.Size = New System.Drawing.Size(643, 605)
        Me.DockPanel2_Container.TabIndex = 0
        '
        'uiZoom
        '
        Me.uiZoom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uiZoom.EditValue = 100
        Me.uiZoom.Location = New System.Drawing.Point(3, 584)
        Me.uiZoom.MenuManager = Me.RibbonControlMenu
        Me.uiZoom.Name = "uiZoom"
        Me.uiZoom.Properties.Maximum = 300
        Me.uiZoom.Size = New System.Drawing.Size(637, 16)
        Me.uiZoom.TabIndex = 9
        Me.uiZoom.Value = 100
        '
        'wbAnteprima
        '
        Me.wbAnteprima.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wbAnteprima.Location = New System.Drawing.Point(0, 0)
        Me.wbAnteprima.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbAnteprima.Name = "wbAnteprima"
        Me.wbAnteprima.Size = New System.Drawing.Size(643, 578)
        Me.wbAnteprima.TabIndex = 8
        '
        'MDESTRO
        '
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonItem26)
        Me.MDESTRO.ItemLinks.Add(Me.BarSubItem1)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonItem14)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonItem17, True)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonItem19)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonItem20)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonItem21)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonItem22)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonItem6)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonItem23)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonItem24)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonItem25)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonEmettiTD16)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonJalvevioDR, True)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonJalvevioCF)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonJalvevioRC)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonGestionaleR, True)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonGestionaleA)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonParcellazioneR, True)
        Me.MDESTRO.ItemLinks.Add(Me.BarButtonParcellazioneA)
        Me.MDESTRO.Name = "MDESTRO"
        Me.MDESTRO.Ribbon = Me.RibbonControlMenu
        '
        'TimerListaDaSdi
        '
        Me.TimerListaDaSdi.Interval = 1000
        '
        'TimerListaDaSdiConteggio
        '
        Me.TimerListaDaSdiConteggio.Interval = 1000
        '
        'RepositoryItemRibbonSearchEdit1
        '
        Me.RepositoryItemRibbonSearchEdit1.AllowFocused = False
        Me.RepositoryItemRibbonSearchEdit1.AutoHeight = False
        Me.RepositoryItemRibbonSearchEdit1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        EditorButtonImageOptions1.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        EditorButtonImageOptions1.SvgImage = CType(resources.GetObject("EditorButtonImageOptions1.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.RepositoryItemRibbonSearchEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, True, EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default]), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Clear, "", -1, True, False, False, EditorButtonImageOptions2, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject5, SerializableAppearanceObject6, SerializableAppearanceObject7, SerializableAppearanceObject8, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default])})
        Me.RepositoryItemRibbonSearchEdit1.Name = "RepositoryItemRibbonSearchEdit1"
        Me.RepositoryItemRibbonSearchEdit1.NullText = "Search"
        '
        'SplashScreenManager1
        '
        Me.SplashScreenManager1.ClosingDelay = 500
        '
        'RepositoryItemRibbonSearchEdit2
        '
        Me.RepositoryItemRibbonSearchEdit2.AllowFocused = False
        Me.RepositoryItemRibbonSearchEdit2.AutoHeight = False
        Me.RepositoryItemRibbonSearchEdit2.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        EditorButtonImageOptions3.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        EditorButtonImageOptions3.SvgImage = CType(resources.GetObject("EditorButtonImageOptions3.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.RepositoryItemRibbonSearchEdit2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, True, EditorButtonImageOptions3, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject9, SerializableAppearanceObject10, SerializableAppearanceObject11, SerializableAppearanceObject12, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default]), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Clear, "", -1, True, False, False, EditorButtonImageOptions4, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject13, SerializableAppearanceObject14, SerializableAppearanceObject15, SerializableAppearanceObject16, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default])})
        Me.RepositoryItemRibbonSearchEdit2.Name = "RepositoryItemRibbonSearchEdit2"
        Me.RepositoryItemRibbonSearchEdit2.NullText = "Search"
        '
        'RepositoryItemRibbonSearchEdit3
        '
        Me.RepositoryItemRibbonSearchEdit3.AllowFocused = False
        Me.RepositoryItemRibbonSearchEdit3.AutoHeight = False
        Me.RepositoryItemRibbonSearchEdit3.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        EditorButtonImageOptions5.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        EditorButtonImageOptions5.SvgImage = CType(resources.GetObject("EditorButtonImageOptions5.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.RepositoryItemRibbonSearchEdit3.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, True, EditorButtonImageOptions5, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject17, SerializableAppearanceObject18, SerializableAppearanceObject19, SerializableAppearanceObject20, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default]), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Clear, "", -1, True, False, False, EditorButtonImageOptions6, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject21, SerializableAppearanceObject22, SerializableAppearanceObject23, SerializableAppearanceObject24, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default])})
        Me.RepositoryItemRibbonSearchEdit3.Name = "RepositoryItemRibbonSearchEdit3"
        Me.RepositoryItemRibbonSearchEdit3.NullText = "Search"
        '
        'RepositoryItemRibbonSearchEdit4
        '
        Me.RepositoryItemRibbonSearchEdit4.AllowFocused = False
        Me.RepositoryItemRibbonSearchEdit4.AutoHeight = False
        Me.RepositoryItemRibbonSearchEdit4.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        EditorButtonImageOptions7.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        EditorButtonImageOptions7.SvgImage = CType(resources.GetObject("EditorButtonImageOptions7.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.RepositoryItemRibbonSearchEdit4.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, True, EditorButtonImageOptions7, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject25, SerializableAppearanceObject26, SerializableAppearanceObject27, SerializableAppearanceObject28, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default]), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Clear, "", -1, True, False, False, EditorButtonImageOptions8, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject29, SerializableAppearanceObject30, SerializableAppearanceObject31, SerializableAppearanceObject32, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default])})
        Me.RepositoryItemRibbonSearchEdit4.Name = "RepositoryItemRibbonSearchEdit4"
        Me.RepositoryItemRibbonSearchEdit4.NullText = "Search"
        '
        'RepositoryItemRibbonSearchEdit5
        '
        Me.RepositoryItemRibbonSearchEdit5.AllowFocused = False
        Me.RepositoryItemRibbonSearchEdit5.AutoHeight = False
        Me.RepositoryItemRibbonSearchEdit5.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        EditorButtonImageOptions9.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        EditorButtonImageOptions9.SvgImage = CType(resources.GetObject("EditorButtonImageOptions9.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.RepositoryItemRibbonSearchEdit5.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, True, EditorButtonImageOptions9, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject33, SerializableAppearanceObject34, SerializableAppearanceObject35, SerializableAppearanceObject36, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default]), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Clear, "", -1, True, False, False, EditorButtonImageOptions10, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject37, SerializableAppearanceObject38, SerializableAppearanceObject39, SerializableAppearanceObject40, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default])})
        Me.RepositoryItemRibbonSearchEdit5.Name = "RepositoryItemRibbonSearchEdit5"
        Me.RepositoryItemRibbonSearchEdit5.NullText = "Search"
        '
        'frmElencoFattureContabilitaDEV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GridListaControl)
        Me.Controls.Add(Me.DockPanel2)
        Me.Controls.Add(Me.RibbonControlMenu)
        Me.Name = "frmElencoFattureContabilitaDEV"
        Me.Size = New System.Drawing.Size(1010, 711)
        CType(Me.GridViewLinee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtContoLineeLista, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridListaControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TESTATE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RIGHI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RIEPILOGO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PAGAMENTI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ALLEGATI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewRiepilogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCodiceIVARiepilogoLista, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDetRiapilogoLista, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewPagamenti, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewAllegati, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblAllegatoLista, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridListaView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblContoLista, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblDetLista, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RibbonControlMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ApplicationMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpDa.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpDa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpA.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbRE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbRegistrate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbModulo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DockManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DockPanel2.ResumeLayout(False)
        Me.DockPanel2_Container.ResumeLayout(False)
        Me.DockPanel2_Container.PerformLayout()
        CType(Me.uiZoom.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uiZoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MDESTRO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemRibbonSearchEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemRibbonSearchEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemRibbonSearchEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemRibbonSearchEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemRibbonSearchEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
