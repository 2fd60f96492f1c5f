Partial Class frmElencoFattureContabilita
    Inherits System.Windows.Forms.UserControl

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  Non
    'modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim rptcLista_DesignTimeLayout As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        Dim UiStatusBar_Panel0 As Janus.Windows.UI.StatusBar.UIStatusBarPanel = New Janus.Windows.UI.StatusBar.UIStatusBarPanel()
        Dim grCedenti_DesignTimeLayout As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        Dim grCessionari_DesignTimeLayout As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmElencoFattureContabilita))
        Me.UiCommandManager1 = New Janus.Windows.UI.CommandBars.UICommandManager(Me.components)
        Me.BottomRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.MENU = New Janus.Windows.UI.CommandBars.UICommandBar()
        Me.File1 = New Janus.Windows.UI.CommandBars.UICommand("File")
        Me.Importa1 = New Janus.Windows.UI.CommandBars.UICommand("Importa")
        Me.Utilità1 = New Janus.Windows.UI.CommandBars.UICommand("Utilità")
        Me.About1 = New Janus.Windows.UI.CommandBars.UICommand("About")
        Me.BARRA = New Janus.Windows.UI.CommandBars.UICommandBar()
        Me.Filtrodate1 = New Janus.Windows.UI.CommandBars.UICommand("Filtrodate")
        Me.gbDate = New Janus.Windows.EditControls.UIGroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtpDa = New Janus.Windows.CalendarCombo.CalendarCombo()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dtpA = New Janus.Windows.CalendarCombo.CalendarCombo()
        Me.FIltroER1 = New Janus.Windows.UI.CommandBars.UICommand("FIltroER")
        Me.cmbRE = New Janus.Windows.EditControls.UIComboBox()
        Me.FILTRAREGISTRAZIONE1 = New Janus.Windows.UI.CommandBars.UICommand("FILTRAREGISTRAZIONE")
        Me.cmbRegistrate = New Janus.Windows.EditControls.UIComboBox()
        Me.Separator3 = New Janus.Windows.UI.CommandBars.UICommand("Separator")
        Me.Aggiorna1 = New Janus.Windows.UI.CommandBars.UICommand("Aggiorna")
        Me.UiCommand57 = New Janus.Windows.UI.CommandBars.UICommand("Importa fatture da sistema SDI")
        Me.UiCommand58 = New Janus.Windows.UI.CommandBars.UICommand("Registra fatture")
        Me.UiCommand12 = New Janus.Windows.UI.CommandBars.UICommand("Esporta file")
        Me.File = New Janus.Windows.UI.CommandBars.UICommand("File")
        Me.Stampa1 = New Janus.Windows.UI.CommandBars.UICommand("Stampa")
        Me.UiCommand20 = New Janus.Windows.UI.CommandBars.UICommand("Stampa selezionati")
        Me.Elimina1 = New Janus.Windows.UI.CommandBars.UICommand("Elimina")
        Me.UiCommand15 = New Janus.Windows.UI.CommandBars.UICommand("Ripristina visualizzazione")
        Me.Esci1 = New Janus.Windows.UI.CommandBars.UICommand("Esci")
        Me.Esci = New Janus.Windows.UI.CommandBars.UICommand("Esci")
        Me.Importa = New Janus.Windows.UI.CommandBars.UICommand("Importa")
        Me.UiCommand8 = New Janus.Windows.UI.CommandBars.UICommand("Importa fatture")
        Me.UiCommand2 = New Janus.Windows.UI.CommandBars.UICommand("Fatture elettroniche")
        Me.UiCommand49 = New Janus.Windows.UI.CommandBars.UICommand("Importa fatture da sistema SDI")
        Me.Separator1 = New Janus.Windows.UI.CommandBars.UICommand("Separator")
        Me.EMESSECONTAB = New Janus.Windows.UI.CommandBars.UICommand("Importa fatture emesse per contabilità")
        Me.UiCommand1 = New Janus.Windows.UI.CommandBars.UICommand("Fatture elettroniche")
        Me.UiCommand4 = New Janus.Windows.UI.CommandBars.UICommand("Esporta in formato CSV")
        Me.Stampa = New Janus.Windows.UI.CommandBars.UICommand("Stampa")
        Me.Comprimi = New Janus.Windows.UI.CommandBars.UICommand("Comprimi")
        Me.Espandi = New Janus.Windows.UI.CommandBars.UICommand("Espandi")
        Me.UiCommand6 = New Janus.Windows.UI.CommandBars.UICommand("Importa fatture")
        Me.UiCommand9 = New Janus.Windows.UI.CommandBars.UICommand("Importa fatture da sistema SDI")
        Me.Elimina = New Janus.Windows.UI.CommandBars.UICommand("Elimina")
        Me.UiCommand10 = New Janus.Windows.UI.CommandBars.UICommand("Invia notifica di esito committente")
        Me.UiCommand11 = New Janus.Windows.UI.CommandBars.UICommand("Visualizza notifica di esito committente")
        Me.UiCommand14 = New Janus.Windows.UI.CommandBars.UICommand("Ripristina visualizzazione")
        Me.UiCommand16 = New Janus.Windows.UI.CommandBars.UICommand("Aggiungi campi alla lista")
        Me.Raggruppa = New Janus.Windows.UI.CommandBars.UICommand("Raggruppa")
        Me.UiCommand18 = New Janus.Windows.UI.CommandBars.UICommand("Stampa selezionati")
        Me.UiCommand41 = New Janus.Windows.UI.CommandBars.UICommand("Stampa diretta su stampante predefinita")
        Me.UiCommand42 = New Janus.Windows.UI.CommandBars.UICommand("Stampa in pdf")
        Me.UiCommand52 = New Janus.Windows.UI.CommandBars.UICommand("Stampa lista")
        Me.UiCommand22 = New Janus.Windows.UI.CommandBars.UICommand("Dettaglio registrazione")
        Me.UiCommand23 = New Janus.Windows.UI.CommandBars.UICommand("Registra fatture in contabilità")
        Me.ImportaMenu = New Janus.Windows.UI.CommandBars.UICommand("ImportaMenu")
        Me.UiCommand3 = New Janus.Windows.UI.CommandBars.UICommand("Importa fatture")
        Me.UiCommand7 = New Janus.Windows.UI.CommandBars.UICommand("Fatture elettroniche")
        Me.UiCommand37 = New Janus.Windows.UI.CommandBars.UICommand("Importa fatture da sistema SDI")
        Me.FIltroER = New Janus.Windows.UI.CommandBars.UICommand("FIltroER")
        Me.FILTRAREGISTRAZIONE = New Janus.Windows.UI.CommandBars.UICommand("FILTRAREGISTRAZIONE")
        Me.UiCommand24 = New Janus.Windows.UI.CommandBars.UICommand("Segna come da leggere")
        Me.UiCommand25 = New Janus.Windows.UI.CommandBars.UICommand("Segna come già letto")
        Me.UiCommand28 = New Janus.Windows.UI.CommandBars.UICommand("Registra in ZallaFen Gestionale")
        Me.UiCommand29 = New Janus.Windows.UI.CommandBars.UICommand("Apri in ZallaFen Gestionale")
        Me.UiCommand32 = New Janus.Windows.UI.CommandBars.UICommand("Registra in ZallaFen Parcellazione")
        Me.UiCommand33 = New Janus.Windows.UI.CommandBars.UICommand("Apri in ZallaFen Parcellazione")
        Me.UiCommand36 = New Janus.Windows.UI.CommandBars.UICommand("Aggiorna conti")
        Me.UiCommand39 = New Janus.Windows.UI.CommandBars.UICommand("Stampa diretta su stampante predefinita")
        Me.UiCommand40 = New Janus.Windows.UI.CommandBars.UICommand("Stampa in pdf")
        Me.UiCommand43 = New Janus.Windows.UI.CommandBars.UICommand("Esporta file")
        Me.UiCommand45 = New Janus.Windows.UI.CommandBars.UICommand("Informazioni su...")
        Me.About = New Janus.Windows.UI.CommandBars.UICommand("About")
        Me.UiCommand46 = New Janus.Windows.UI.CommandBars.UICommand("Informazioni su...")
        Me.FiltroRicerca = New Janus.Windows.UI.CommandBars.UICommand("FiltroRicerca")
        Me.Aggiorna = New Janus.Windows.UI.CommandBars.UICommand("Aggiorna")
        Me.UiCommand47 = New Janus.Windows.UI.CommandBars.UICommand("Esporta allegati")
        Me.UiCommand13 = New Janus.Windows.UI.CommandBars.UICommand("Segna come già registrata")
        Me.UiCommand51 = New Janus.Windows.UI.CommandBars.UICommand("Stampa lista")
        Me.Utilità = New Janus.Windows.UI.CommandBars.UICommand("Utilità")
        Me.UiCommand54 = New Janus.Windows.UI.CommandBars.UICommand("Verifica fatture ricevute")
        Me.UiCommand38 = New Janus.Windows.UI.CommandBars.UICommand("Aggiorna conti")
        Me.UiCommand61 = New Janus.Windows.UI.CommandBars.UICommand("Recupera conto fornitore")
        Me.Separator7 = New Janus.Windows.UI.CommandBars.UICommand("Separator")
        Me.UiCommand59 = New Janus.Windows.UI.CommandBars.UICommand("Esporta in formato CSV")
        Me.UiCommand65 = New Janus.Windows.UI.CommandBars.UICommand("Esporta documenti in formato csv")
        Me.UiCommand53 = New Janus.Windows.UI.CommandBars.UICommand("Verifica fatture ricevute")
        Me.UiCommand55 = New Janus.Windows.UI.CommandBars.UICommand("Dettagli contabili fornitore")
        Me.UiCommand5 = New Janus.Windows.UI.CommandBars.UICommand("Registra fatture")
        Me.UiCommand60 = New Janus.Windows.UI.CommandBars.UICommand("Recupera conto fornitore")
        Me.UiCommand62 = New Janus.Windows.UI.CommandBars.UICommand("Segna come da registrare")
        Me.UiCommand64 = New Janus.Windows.UI.CommandBars.UICommand("Esporta documenti in formato csv")
        Me.cmdFiltroBottone = New Janus.Windows.UI.CommandBars.UICommand("cmdFiltroBottone")
        Me.EMESSECONTAB1 = New Janus.Windows.UI.CommandBars.UICommand("Importa fatture emesse per contabilità")
        Me.Filtrodate = New Janus.Windows.UI.CommandBars.UICommand("Filtrodate")
        Me.EmettiTD16 = New Janus.Windows.UI.CommandBars.UICommand("EmettiTD16")
        Me.MDESTRO = New Janus.Windows.UI.CommandBars.UIContextMenu()
        Me.Stampa3 = New Janus.Windows.UI.CommandBars.UICommand("Stampa")
        Me.UiCommand21 = New Janus.Windows.UI.CommandBars.UICommand("Stampa selezionati")
        Me.Elimina2 = New Janus.Windows.UI.CommandBars.UICommand("Elimina")
        Me.Separator2 = New Janus.Windows.UI.CommandBars.UICommand("Separator")
        Me.UiCommand17 = New Janus.Windows.UI.CommandBars.UICommand("Aggiungi campi alla lista")
        Me.Raggruppa1 = New Janus.Windows.UI.CommandBars.UICommand("Raggruppa")
        Me.Comprimi1 = New Janus.Windows.UI.CommandBars.UICommand("Comprimi")
        Me.Espandi1 = New Janus.Windows.UI.CommandBars.UICommand("Espandi")
        Me.UiCommand26 = New Janus.Windows.UI.CommandBars.UICommand("Segna come da leggere")
        Me.UiCommand27 = New Janus.Windows.UI.CommandBars.UICommand("Segna come già letto")
        Me.UiCommand44 = New Janus.Windows.UI.CommandBars.UICommand("Esporta file")
        Me.UiCommand48 = New Janus.Windows.UI.CommandBars.UICommand("Esporta allegati")
        Me.UiCommand50 = New Janus.Windows.UI.CommandBars.UICommand("Segna come già registrata")
        Me.UiCommand63 = New Janus.Windows.UI.CommandBars.UICommand("Segna come da registrare")
        Me.EmettiTD161 = New Janus.Windows.UI.CommandBars.UICommand("EmettiTD16")
        Me.Separator4 = New Janus.Windows.UI.CommandBars.UICommand("Separator")
        Me.UiCmdRegistraJalvevio = New Janus.Windows.UI.CommandBars.UICommand("Registra fatture in contabilità")
        Me.UiCmdDettagglioJalvevio = New Janus.Windows.UI.CommandBars.UICommand("Dettaglio registrazione")
        Me.UiCommand56 = New Janus.Windows.UI.CommandBars.UICommand("Dettagli contabili fornitore")
        Me.Separator5 = New Janus.Windows.UI.CommandBars.UICommand("Separator")
        Me.UiCommand30 = New Janus.Windows.UI.CommandBars.UICommand("Registra in ZallaFen Gestionale")
        Me.UiCommand31 = New Janus.Windows.UI.CommandBars.UICommand("Apri in ZallaFen Gestionale")
        Me.Separator6 = New Janus.Windows.UI.CommandBars.UICommand("Separator")
        Me.UiCommand34 = New Janus.Windows.UI.CommandBars.UICommand("Registra in ZallaFen Parcellazione")
        Me.UiCommand35 = New Janus.Windows.UI.CommandBars.UICommand("Apri in ZallaFen Parcellazione")
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.LeftRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.RightRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.TopRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.rptcLista = New Janus.Windows.GridEX.GridEX()
        Me.UiStatusBar = New Janus.Windows.UI.StatusBar.UIStatusBar()
        Me.TimerListaDaSdi = New System.Windows.Forms.Timer(Me.components)
        Me.UiPanelManager1 = New Janus.Windows.UI.Dock.UIPanelManager(Me.components)
        Me.uiPanelLegenda = New Janus.Windows.UI.Dock.UIPanel()
        Me.uiPanelLegendaContainer = New Janus.Windows.UI.Dock.UIPanelInnerContainer()
        Me.UiGroupBox1 = New Janus.Windows.EditControls.UIGroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblTD01N6 = New System.Windows.Forms.Label()
        Me.lblNC = New System.Windows.Forms.Label()
        Me.UiPanelGroup1 = New Janus.Windows.UI.Dock.UIPanelGroup()
        Me.uiPanelCedente = New Janus.Windows.UI.Dock.UIPanel()
        Me.uiPanelCedenteContainer = New Janus.Windows.UI.Dock.UIPanelInnerContainer()
        Me.grCedenti = New Janus.Windows.GridEX.GridEX()
        Me.txtCercaCedenti = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.uiPanelCessionari = New Janus.Windows.UI.Dock.UIPanel()
        Me.uiPanelCessionariContainer = New Janus.Windows.UI.Dock.UIPanelInnerContainer()
        Me.grCessionari = New Janus.Windows.GridEX.GridEX()
        Me.txtCercaCessionari = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.uiPanelMezzo = New Janus.Windows.UI.Dock.UIPanel()
        Me.uiPanelMezzoContainer = New Janus.Windows.UI.Dock.UIPanelInnerContainer()
        Me.uiPanelAnteprima = New Janus.Windows.UI.Dock.UIPanel()
        Me.uiPanelAnteprimaContainer = New Janus.Windows.UI.Dock.UIPanelInnerContainer()
        Me.uiZoom = New Janus.Windows.EditControls.UITrackBar()
        Me.cmbModulo = New Janus.Windows.EditControls.UIComboBox()
        Me.cmdStampa = New Janus.Windows.EditControls.UIButton()
        Me.lblDescFatt = New System.Windows.Forms.Label()
        Me.wbAnteprima = New System.Windows.Forms.WebBrowser()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bgLegenda = New Janus.Windows.EditControls.UIGroupBox()
        Me.PrintDocument = New Janus.Windows.GridEX.GridEXPrintDocument()
        Me.TimerListaDaSdiConteggio = New System.Windows.Forms.Timer(Me.components)
        Me.UiCommand19 = New Janus.Windows.UI.CommandBars.UICommand("Esporta singoli file xml")
        Me.UiCommand66 = New Janus.Windows.UI.CommandBars.UICommand("Esporta singoli file xml")
        CType(Me.UiCommandManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BottomRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MENU, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BARRA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BARRA.SuspendLayout()
        CType(Me.gbDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbDate.SuspendLayout()
        CType(Me.MDESTRO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LeftRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RightRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TopRebar1.SuspendLayout()
        CType(Me.rptcLista, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UiPanelManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uiPanelLegenda, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uiPanelLegenda.SuspendLayout()
        Me.uiPanelLegendaContainer.SuspendLayout()
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox1.SuspendLayout()
        CType(Me.UiPanelGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uiPanelCedente, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uiPanelCedente.SuspendLayout()
        Me.uiPanelCedenteContainer.SuspendLayout()
        CType(Me.grCedenti, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uiPanelCessionari, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uiPanelCessionari.SuspendLayout()
        Me.uiPanelCessionariContainer.SuspendLayout()
        CType(Me.grCessionari, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uiPanelMezzo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uiPanelMezzo.SuspendLayout()
        Me.uiPanelMezzoContainer.SuspendLayout()
        CType(Me.uiPanelAnteprima, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uiPanelAnteprima.SuspendLayout()
        Me.uiPanelAnteprimaContainer.SuspendLayout()
        CType(Me.bgLegenda, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UiCommandManager1
        '
        Me.UiCommandManager1.BottomRebar = Me.BottomRebar1
        Me.UiCommandManager1.CommandBars.AddRange(New Janus.Windows.UI.CommandBars.UICommandBar() {Me.MENU, Me.BARRA})
        Me.UiCommandManager1.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.File, Me.Esci, Me.Importa, Me.UiCommand1, Me.UiCommand4, Me.Stampa, Me.Comprimi, Me.Espandi, Me.UiCommand6, Me.UiCommand9, Me.Elimina, Me.UiCommand10, Me.UiCommand11, Me.UiCommand14, Me.UiCommand16, Me.Raggruppa, Me.UiCommand18, Me.UiCommand22, Me.UiCommand23, Me.ImportaMenu, Me.FIltroER, Me.FILTRAREGISTRAZIONE, Me.UiCommand24, Me.UiCommand25, Me.UiCommand28, Me.UiCommand29, Me.UiCommand32, Me.UiCommand33, Me.UiCommand36, Me.UiCommand39, Me.UiCommand40, Me.UiCommand43, Me.UiCommand45, Me.About, Me.FiltroRicerca, Me.Aggiorna, Me.UiCommand47, Me.UiCommand13, Me.UiCommand51, Me.Utilità, Me.UiCommand53, Me.UiCommand55, Me.UiCommand5, Me.UiCommand60, Me.UiCommand62, Me.UiCommand64, Me.cmdFiltroBottone, Me.EMESSECONTAB1, Me.Filtrodate, Me.EmettiTD16, Me.UiCommand19})
        Me.UiCommandManager1.ContainerControl = Me
        Me.UiCommandManager1.ContextMenus.AddRange(New Janus.Windows.UI.CommandBars.UIContextMenu() {Me.MDESTRO})
        Me.UiCommandManager1.EditContextMenu.Key = ""
        Me.UiCommandManager1.Id = New System.Guid("037f0d8a-b3de-4c29-8e53-d729d21f696c")
        Me.UiCommandManager1.ImageList = Me.ImageList1
        Me.UiCommandManager1.LeftRebar = Me.LeftRebar1
        Me.UiCommandManager1.RightRebar = Me.RightRebar1
        Me.UiCommandManager1.TopRebar = Me.TopRebar1
        Me.UiCommandManager1.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'BottomRebar1
        '
        Me.BottomRebar1.CommandManager = Me.UiCommandManager1
        Me.BottomRebar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomRebar1.Location = New System.Drawing.Point(0, 711)
        Me.BottomRebar1.Name = "BottomRebar1"
        Me.BottomRebar1.Size = New System.Drawing.Size(1003, 0)
        '
        'MENU
        '
        Me.MENU.CommandBarType = Janus.Windows.UI.CommandBars.CommandBarType.Menu
        Me.MENU.CommandManager = Me.UiCommandManager1
        Me.MENU.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.File1, Me.Importa1, Me.Utilità1, Me.About1})
        Me.MENU.Key = "MENU"
        Me.MENU.Location = New System.Drawing.Point(0, 0)
        Me.MENU.Name = "MENU"
        Me.MENU.RowIndex = 0
        Me.MENU.Size = New System.Drawing.Size(821, 22)
        Me.MENU.Text = "CommandBar1"
        Me.MENU.Visible = False
        '
        'File1
        '
        Me.File1.Key = "File"
        Me.File1.Name = "File1"
        '
        'Importa1
        '
        Me.Importa1.Key = "Importa"
        Me.Importa1.Name = "Importa1"
        '
        'Utilità1
        '
        Me.Utilità1.Key = "Utilità"
        Me.Utilità1.Name = "Utilità1"
        '
        'About1
        '
        Me.About1.Key = "About"
        Me.About1.Name = "About1"
        '
        'BARRA
        '
        Me.BARRA.CommandManager = Me.UiCommandManager1
        Me.BARRA.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.Filtrodate1, Me.FIltroER1, Me.FILTRAREGISTRAZIONE1, Me.Separator3, Me.Aggiorna1, Me.UiCommand57, Me.UiCommand58, Me.UiCommand12})
        Me.BARRA.Key = "BARRA"
        Me.BARRA.Location = New System.Drawing.Point(0, 22)
        Me.BARRA.Name = "BARRA"
        Me.BARRA.RowIndex = 1
        Me.BARRA.Size = New System.Drawing.Size(821, 35)
        Me.BARRA.Text = "CommandBar2"
        '
        'Filtrodate1
        '
        Me.Filtrodate1.Control = Me.gbDate
        Me.Filtrodate1.Key = "Filtrodate"
        Me.Filtrodate1.Name = "Filtrodate1"
        '
        'gbDate
        '
        Me.gbDate.Controls.Add(Me.Label2)
        Me.gbDate.Controls.Add(Me.dtpDa)
        Me.gbDate.Controls.Add(Me.Label3)
        Me.gbDate.Controls.Add(Me.dtpA)
        Me.gbDate.Enabled = False
        Me.gbDate.FrameStyle = Janus.Windows.EditControls.FrameStyle.None
        Me.gbDate.Location = New System.Drawing.Point(9, 2)
        Me.gbDate.MaximumSize = New System.Drawing.Size(215, 31)
        Me.gbDate.MinimumSize = New System.Drawing.Size(215, 31)
        Me.gbDate.Name = "gbDate"
        Me.gbDate.Size = New System.Drawing.Size(215, 31)
        Me.gbDate.TabIndex = 23
        Me.gbDate.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2007
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(109, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(16, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "a:"
        '
        'dtpDa
        '
        Me.dtpDa.DropDownCalendar.VisualStyle = Janus.Windows.CalendarCombo.VisualStyle.Office2007
        Me.dtpDa.Location = New System.Drawing.Point(21, 6)
        Me.dtpDa.Name = "dtpDa"
        Me.dtpDa.Size = New System.Drawing.Size(84, 20)
        Me.dtpDa.TabIndex = 1
        Me.dtpDa.VisualStyle = Janus.Windows.CalendarCombo.VisualStyle.Office2007
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(-3, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Da:"
        '
        'dtpA
        '
        Me.dtpA.DropDownCalendar.VisualStyle = Janus.Windows.CalendarCombo.VisualStyle.Office2007
        Me.dtpA.Location = New System.Drawing.Point(126, 6)
        Me.dtpA.Name = "dtpA"
        Me.dtpA.Size = New System.Drawing.Size(84, 20)
        Me.dtpA.TabIndex = 3
        Me.dtpA.VisualStyle = Janus.Windows.CalendarCombo.VisualStyle.Office2007
        '
        'FIltroER1
        '
        Me.FIltroER1.Control = Me.cmbRE
        Me.FIltroER1.ControlWidth = 50
        Me.FIltroER1.Key = "FIltroER"
        Me.FIltroER1.Name = "FIltroER1"
        '
        'cmbRE
        '
        Me.cmbRE.ComboStyle = Janus.Windows.EditControls.ComboStyle.DropDownList
        Me.cmbRE.Location = New System.Drawing.Point(226, 8)
        Me.cmbRE.Name = "cmbRE"
        Me.cmbRE.Size = New System.Drawing.Size(100, 20)
        Me.cmbRE.TabIndex = 13
        Me.cmbRE.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'FILTRAREGISTRAZIONE1
        '
        Me.FILTRAREGISTRAZIONE1.Control = Me.cmbRegistrate
        Me.FILTRAREGISTRAZIONE1.ControlWidth = 50
        Me.FILTRAREGISTRAZIONE1.Key = "FILTRAREGISTRAZIONE"
        Me.FILTRAREGISTRAZIONE1.Name = "FILTRAREGISTRAZIONE1"
        '
        'cmbRegistrate
        '
        Me.cmbRegistrate.ComboStyle = Janus.Windows.EditControls.ComboStyle.DropDownList
        Me.cmbRegistrate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRegistrate.Location = New System.Drawing.Point(328, 8)
        Me.cmbRegistrate.Name = "cmbRegistrate"
        Me.cmbRegistrate.Size = New System.Drawing.Size(100, 20)
        Me.cmbRegistrate.TabIndex = 14
        Me.cmbRegistrate.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'Separator3
        '
        Me.Separator3.CommandType = Janus.Windows.UI.CommandBars.CommandType.Separator
        Me.Separator3.Key = "Separator"
        Me.Separator3.Name = "Separator3"
        '
        'Aggiorna1
        '
        Me.Aggiorna1.Key = "Aggiorna"
        Me.Aggiorna1.Name = "Aggiorna1"
        Me.Aggiorna1.Text = "Cerca"
        Me.Aggiorna1.ToolTipText = "Aggiorna"
        '
        'UiCommand57
        '
        Me.UiCommand57.Key = "Importa fatture da sistema SDI"
        Me.UiCommand57.Name = "UiCommand57"
        '
        'UiCommand58
        '
        Me.UiCommand58.Key = "Registra fatture"
        Me.UiCommand58.Name = "UiCommand58"
        '
        'UiCommand12
        '
        Me.UiCommand12.Key = "Esporta file"
        Me.UiCommand12.Name = "UiCommand12"
        '
        'File
        '
        Me.File.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.Stampa1, Me.UiCommand20, Me.Elimina1, Me.UiCommand15, Me.Esci1})
        Me.File.Key = "File"
        Me.File.Name = "File"
        Me.File.Text = "&File"
        '
        'Stampa1
        '
        Me.Stampa1.Key = "Stampa"
        Me.Stampa1.Name = "Stampa1"
        '
        'UiCommand20
        '
        Me.UiCommand20.Key = "Stampa selezionati"
        Me.UiCommand20.Name = "UiCommand20"
        '
        'Elimina1
        '
        Me.Elimina1.Key = "Elimina"
        Me.Elimina1.Name = "Elimina1"
        '
        'UiCommand15
        '
        Me.UiCommand15.Key = "Ripristina visualizzazione"
        Me.UiCommand15.Name = "UiCommand15"
        '
        'Esci1
        '
        Me.Esci1.Key = "Esci"
        Me.Esci1.Name = "Esci1"
        '
        'Esci
        '
        Me.Esci.ImageIndex = 1
        Me.Esci.Key = "Esci"
        Me.Esci.Name = "Esci"
        Me.Esci.Text = "&Esci"
        Me.Esci.ToolTipText = "Esci"
        '
        'Importa
        '
        Me.Importa.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.UiCommand8, Me.UiCommand2, Me.UiCommand49, Me.Separator1, Me.EMESSECONTAB})
        Me.Importa.Key = "Importa"
        Me.Importa.Name = "Importa"
        Me.Importa.Text = "&Importa"
        '
        'UiCommand8
        '
        Me.UiCommand8.Key = "Importa fatture"
        Me.UiCommand8.Name = "UiCommand8"
        '
        'UiCommand2
        '
        Me.UiCommand2.Key = "Fatture elettroniche"
        Me.UiCommand2.Name = "UiCommand2"
        '
        'UiCommand49
        '
        Me.UiCommand49.Key = "Importa fatture da sistema SDI"
        Me.UiCommand49.Name = "UiCommand49"
        '
        'Separator1
        '
        Me.Separator1.CommandType = Janus.Windows.UI.CommandBars.CommandType.Separator
        Me.Separator1.Key = "Separator"
        Me.Separator1.Name = "Separator1"
        '
        'EMESSECONTAB
        '
        Me.EMESSECONTAB.Key = "Importa fatture emesse per contabilità"
        Me.EMESSECONTAB.Name = "EMESSECONTAB"
        Me.EMESSECONTAB.Visible = Janus.Windows.UI.InheritableBoolean.[False]
        '
        'UiCommand1
        '
        Me.UiCommand1.ImageIndex = 4
        Me.UiCommand1.Key = "Fatture elettroniche"
        Me.UiCommand1.Name = "UiCommand1"
        Me.UiCommand1.Text = "Importa &Cartella con più fatture"
        Me.UiCommand1.ToolTipText = "Importa Cartella con più fatture"
        '
        'UiCommand4
        '
        Me.UiCommand4.ImageIndex = 2
        Me.UiCommand4.Key = "Esporta in formato CSV"
        Me.UiCommand4.Name = "UiCommand4"
        Me.UiCommand4.Text = "Esporta in formato CSV"
        '
        'Stampa
        '
        Me.Stampa.CommandStyle = Janus.Windows.UI.CommandBars.CommandStyle.TextImage
        Me.Stampa.ImageIndex = 7
        Me.Stampa.Key = "Stampa"
        Me.Stampa.Name = "Stampa"
        Me.Stampa.Text = "Anteprima di stampa"
        Me.Stampa.ToolTipText = "Anteprima di stampa"
        '
        'Comprimi
        '
        Me.Comprimi.Key = "Comprimi"
        Me.Comprimi.Name = "Comprimi"
        Me.Comprimi.Text = "Comprimi"
        '
        'Espandi
        '
        Me.Espandi.Key = "Espandi"
        Me.Espandi.Name = "Espandi"
        Me.Espandi.Text = "Espandi"
        '
        'UiCommand6
        '
        Me.UiCommand6.ImageIndex = 0
        Me.UiCommand6.Key = "Importa fatture"
        Me.UiCommand6.Name = "UiCommand6"
        Me.UiCommand6.Text = "Importa fatture"
        '
        'UiCommand9
        '
        Me.UiCommand9.ImageIndex = 5
        Me.UiCommand9.Key = "Importa fatture da sistema SDI"
        Me.UiCommand9.Name = "UiCommand9"
        Me.UiCommand9.Text = "Scarica nuove fatture ricevute"
        '
        'Elimina
        '
        Me.Elimina.ImageIndex = 6
        Me.Elimina.Key = "Elimina"
        Me.Elimina.Name = "Elimina"
        Me.Elimina.Text = "Elimina"
        '
        'UiCommand10
        '
        Me.UiCommand10.Key = "Invia notifica di esito committente"
        Me.UiCommand10.Name = "UiCommand10"
        Me.UiCommand10.Text = "Invia notifica di esito committente"
        '
        'UiCommand11
        '
        Me.UiCommand11.Key = "Visualizza notifica di esito committente"
        Me.UiCommand11.Name = "UiCommand11"
        Me.UiCommand11.Text = "Visualizza notifica di esito committente"
        '
        'UiCommand14
        '
        Me.UiCommand14.Key = "Ripristina visualizzazione"
        Me.UiCommand14.Name = "UiCommand14"
        Me.UiCommand14.Text = "Ripristina visualizzazione"
        '
        'UiCommand16
        '
        Me.UiCommand16.Key = "Aggiungi campi alla lista"
        Me.UiCommand16.Name = "UiCommand16"
        Me.UiCommand16.Text = "Aggiungi campi alla lista"
        '
        'Raggruppa
        '
        Me.Raggruppa.Key = "Raggruppa"
        Me.Raggruppa.Name = "Raggruppa"
        Me.Raggruppa.Text = "Raggruppa"
        '
        'UiCommand18
        '
        Me.UiCommand18.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.UiCommand41, Me.UiCommand42, Me.UiCommand52})
        Me.UiCommand18.ImageIndex = 8
        Me.UiCommand18.Key = "Stampa selezionati"
        Me.UiCommand18.Name = "UiCommand18"
        Me.UiCommand18.Text = "Stampa selezionati"
        '
        'UiCommand41
        '
        Me.UiCommand41.Key = "Stampa diretta su stampante predefinita"
        Me.UiCommand41.Name = "UiCommand41"
        '
        'UiCommand42
        '
        Me.UiCommand42.Key = "Stampa in pdf"
        Me.UiCommand42.Name = "UiCommand42"
        '
        'UiCommand52
        '
        Me.UiCommand52.Key = "Stampa lista"
        Me.UiCommand52.Name = "UiCommand52"
        '
        'UiCommand22
        '
        Me.UiCommand22.ImageIndex = 9
        Me.UiCommand22.Key = "Dettaglio registrazione"
        Me.UiCommand22.Name = "UiCommand22"
        Me.UiCommand22.Text = "Dettaglio registrazione"
        '
        'UiCommand23
        '
        Me.UiCommand23.ImageIndex = 9
        Me.UiCommand23.Key = "Registra fatture in contabilità"
        Me.UiCommand23.Name = "UiCommand23"
        Me.UiCommand23.Text = "Registra fatture in contabilità"
        '
        'ImportaMenu
        '
        Me.ImportaMenu.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.UiCommand3, Me.UiCommand7, Me.UiCommand37})
        Me.ImportaMenu.CommandType = Janus.Windows.UI.CommandBars.CommandType.DropDownForm
        Me.ImportaMenu.DropDownButtonStyle = Janus.Windows.UI.CommandBars.DropDownButtonStyle.VSSplitButton
        Me.ImportaMenu.ImageIndex = 0
        Me.ImportaMenu.Key = "ImportaMenu"
        Me.ImportaMenu.Name = "ImportaMenu"
        Me.ImportaMenu.Text = "Importa"
        Me.ImportaMenu.ToolTipText = "Importa"
        '
        'UiCommand3
        '
        Me.UiCommand3.Key = "Importa fatture"
        Me.UiCommand3.Name = "UiCommand3"
        '
        'UiCommand7
        '
        Me.UiCommand7.Key = "Fatture elettroniche"
        Me.UiCommand7.Name = "UiCommand7"
        '
        'UiCommand37
        '
        Me.UiCommand37.Key = "Importa fatture da sistema SDI"
        Me.UiCommand37.Name = "UiCommand37"
        '
        'FIltroER
        '
        Me.FIltroER.CommandType = Janus.Windows.UI.CommandBars.CommandType.ControlContainer
        Me.FIltroER.Control = Me.cmbRE
        Me.FIltroER.Key = "FIltroER"
        Me.FIltroER.Name = "FIltroER"
        Me.FIltroER.ToolTipText = "Fatture Emesse Ricevute"
        '
        'FILTRAREGISTRAZIONE
        '
        Me.FILTRAREGISTRAZIONE.CommandType = Janus.Windows.UI.CommandBars.CommandType.ControlContainer
        Me.FILTRAREGISTRAZIONE.Control = Me.cmbRegistrate
        Me.FILTRAREGISTRAZIONE.Key = "FILTRAREGISTRAZIONE"
        Me.FILTRAREGISTRAZIONE.Name = "FILTRAREGISTRAZIONE"
        Me.FILTRAREGISTRAZIONE.Text = "FILTRAREGISTRAZIONE"
        '
        'UiCommand24
        '
        Me.UiCommand24.Key = "Segna come da leggere"
        Me.UiCommand24.Name = "UiCommand24"
        Me.UiCommand24.Text = "Segna come da leggere"
        '
        'UiCommand25
        '
        Me.UiCommand25.Key = "Segna come già letto"
        Me.UiCommand25.Name = "UiCommand25"
        Me.UiCommand25.Text = "Segna come già letto"
        '
        'UiCommand28
        '
        Me.UiCommand28.ImageIndex = 10
        Me.UiCommand28.Key = "Registra in ZallaFen Gestionale"
        Me.UiCommand28.Name = "UiCommand28"
        Me.UiCommand28.Text = "Registra in ZallaFen Gestionale"
        '
        'UiCommand29
        '
        Me.UiCommand29.ImageIndex = 10
        Me.UiCommand29.Key = "Apri in ZallaFen Gestionale"
        Me.UiCommand29.Name = "UiCommand29"
        Me.UiCommand29.Text = "Apri in ZallaFen Gestionale"
        '
        'UiCommand32
        '
        Me.UiCommand32.ImageIndex = 11
        Me.UiCommand32.Key = "Registra in ZallaFen Parcellazione"
        Me.UiCommand32.Name = "UiCommand32"
        Me.UiCommand32.Text = "Registra in ZallaFen Parcellazione"
        '
        'UiCommand33
        '
        Me.UiCommand33.ImageIndex = 11
        Me.UiCommand33.Key = "Apri in ZallaFen Parcellazione"
        Me.UiCommand33.Name = "UiCommand33"
        Me.UiCommand33.Text = "Apri in ZallaFen Parcellazione"
        '
        'UiCommand36
        '
        Me.UiCommand36.ImageIndex = 12
        Me.UiCommand36.Key = "Aggiorna conti"
        Me.UiCommand36.Name = "UiCommand36"
        Me.UiCommand36.Text = "Aggiorna conti"
        '
        'UiCommand39
        '
        Me.UiCommand39.Key = "Stampa diretta su stampante predefinita"
        Me.UiCommand39.Name = "UiCommand39"
        Me.UiCommand39.Text = "Stampa diretta su stampante predefinita"
        '
        'UiCommand40
        '
        Me.UiCommand40.Key = "Stampa in pdf"
        Me.UiCommand40.Name = "UiCommand40"
        Me.UiCommand40.Text = "Stampa in pdf"
        '
        'UiCommand43
        '
        Me.UiCommand43.ImageIndex = 14
        Me.UiCommand43.Key = "Esporta file"
        Me.UiCommand43.Name = "UiCommand43"
        Me.UiCommand43.Text = "Esporta files XML per commercialisti"
        '
        'UiCommand45
        '
        Me.UiCommand45.Key = "Informazioni su..."
        Me.UiCommand45.Name = "UiCommand45"
        Me.UiCommand45.Text = "Informazioni su..."
        '
        'About
        '
        Me.About.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.UiCommand46})
        Me.About.Key = "About"
        Me.About.Name = "About"
        Me.About.Text = "?"
        '
        'UiCommand46
        '
        Me.UiCommand46.Key = "Informazioni su..."
        Me.UiCommand46.Name = "UiCommand46"
        '
        'FiltroRicerca
        '
        Me.FiltroRicerca.CommandType = Janus.Windows.UI.CommandBars.CommandType.Text
        Me.FiltroRicerca.Key = "FiltroRicerca"
        Me.FiltroRicerca.Name = "FiltroRicerca"
        Me.FiltroRicerca.Text = "Filtro:"
        '
        'Aggiorna
        '
        Me.Aggiorna.ImageIndex = 13
        Me.Aggiorna.Key = "Aggiorna"
        Me.Aggiorna.Name = "Aggiorna"
        Me.Aggiorna.ToolTipText = "Aggiorna"
        '
        'UiCommand47
        '
        Me.UiCommand47.Key = "Esporta allegati"
        Me.UiCommand47.Name = "UiCommand47"
        Me.UiCommand47.Text = "Esporta allegati"
        '
        'UiCommand13
        '
        Me.UiCommand13.Key = "Segna come già registrata"
        Me.UiCommand13.Name = "UiCommand13"
        Me.UiCommand13.Text = "Segna come già registrata"
        '
        'UiCommand51
        '
        Me.UiCommand51.Key = "Stampa lista"
        Me.UiCommand51.Name = "UiCommand51"
        Me.UiCommand51.Text = "Stampa elenco"
        '
        'Utilità
        '
        Me.Utilità.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.UiCommand54, Me.UiCommand38, Me.UiCommand61, Me.Separator7, Me.UiCommand59, Me.UiCommand65, Me.UiCommand66})
        Me.Utilità.Key = "Utilità"
        Me.Utilità.Name = "Utilità"
        Me.Utilità.Text = "&Utilità"
        '
        'UiCommand54
        '
        Me.UiCommand54.Key = "Verifica fatture ricevute"
        Me.UiCommand54.Name = "UiCommand54"
        '
        'UiCommand38
        '
        Me.UiCommand38.Key = "Aggiorna conti"
        Me.UiCommand38.Name = "UiCommand38"
        '
        'UiCommand61
        '
        Me.UiCommand61.Key = "Recupera conto fornitore"
        Me.UiCommand61.Name = "UiCommand61"
        '
        'Separator7
        '
        Me.Separator7.CommandType = Janus.Windows.UI.CommandBars.CommandType.Separator
        Me.Separator7.Key = "Separator"
        Me.Separator7.Name = "Separator7"
        '
        'UiCommand59
        '
        Me.UiCommand59.Key = "Esporta in formato CSV"
        Me.UiCommand59.Name = "UiCommand59"
        '
        'UiCommand65
        '
        Me.UiCommand65.Key = "Esporta documenti in formato csv"
        Me.UiCommand65.Name = "UiCommand65"
        '
        'UiCommand53
        '
        Me.UiCommand53.Key = "Verifica fatture ricevute"
        Me.UiCommand53.Name = "UiCommand53"
        Me.UiCommand53.Text = "Reimporta fatture ricevute"
        '
        'UiCommand55
        '
        Me.UiCommand55.Key = "Dettagli contabili fornitore"
        Me.UiCommand55.Name = "UiCommand55"
        Me.UiCommand55.Text = "Dettagli contabili fornitore"
        '
        'UiCommand5
        '
        Me.UiCommand5.ImageIndex = 15
        Me.UiCommand5.Key = "Registra fatture"
        Me.UiCommand5.Name = "UiCommand5"
        Me.UiCommand5.Text = "Registra fatture"
        '
        'UiCommand60
        '
        Me.UiCommand60.Key = "Recupera conto fornitore"
        Me.UiCommand60.Name = "UiCommand60"
        Me.UiCommand60.Text = "Recupera conto fornitore/cliente"
        '
        'UiCommand62
        '
        Me.UiCommand62.Key = "Segna come da registrare"
        Me.UiCommand62.Name = "UiCommand62"
        Me.UiCommand62.Text = "Segna come da registrare"
        '
        'UiCommand64
        '
        Me.UiCommand64.ImageIndex = 2
        Me.UiCommand64.Key = "Esporta documenti in formato csv"
        Me.UiCommand64.Name = "UiCommand64"
        Me.UiCommand64.Text = "Esporta documenti in formato csv"
        '
        'cmdFiltroBottone
        '
        Me.cmdFiltroBottone.CommandStyle = Janus.Windows.UI.CommandBars.CommandStyle.TextImage
        Me.cmdFiltroBottone.ImageIndex = 16
        Me.cmdFiltroBottone.Key = "cmdFiltroBottone"
        Me.cmdFiltroBottone.Name = "cmdFiltroBottone"
        Me.cmdFiltroBottone.Text = "Filtra"
        '
        'EMESSECONTAB1
        '
        Me.EMESSECONTAB1.Key = "Importa fatture emesse per contabilità"
        Me.EMESSECONTAB1.Name = "EMESSECONTAB1"
        Me.EMESSECONTAB1.Text = "Importa fatture emesse per contabilità"
        '
        'Filtrodate
        '
        Me.Filtrodate.CommandType = Janus.Windows.UI.CommandBars.CommandType.ControlContainer
        Me.Filtrodate.Control = Me.gbDate
        Me.Filtrodate.Key = "Filtrodate"
        Me.Filtrodate.Name = "Filtrodate"
        Me.Filtrodate.Text = "Filtrodate"
        '
        'EmettiTD16
        '
        Me.EmettiTD16.Key = "EmettiTD16"
        Me.EmettiTD16.Name = "EmettiTD16"
        Me.EmettiTD16.Text = "Emetti TD16 integrazione fattura reverse charge interno"
        '
        'MDESTRO
        '
        Me.MDESTRO.CommandManager = Me.UiCommandManager1
        Me.MDESTRO.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.Stampa3, Me.UiCommand21, Me.Elimina2, Me.Separator2, Me.UiCommand17, Me.Raggruppa1, Me.Comprimi1, Me.Espandi1, Me.UiCommand26, Me.UiCommand27, Me.UiCommand44, Me.UiCommand48, Me.UiCommand50, Me.UiCommand63, Me.EmettiTD161, Me.Separator4, Me.UiCmdRegistraJalvevio, Me.UiCmdDettagglioJalvevio, Me.UiCommand56, Me.Separator5, Me.UiCommand30, Me.UiCommand31, Me.Separator6, Me.UiCommand34, Me.UiCommand35})
        Me.MDESTRO.Key = "MDESTRO"
        '
        'Stampa3
        '
        Me.Stampa3.Key = "Stampa"
        Me.Stampa3.Name = "Stampa3"
        '
        'UiCommand21
        '
        Me.UiCommand21.Key = "Stampa selezionati"
        Me.UiCommand21.Name = "UiCommand21"
        '
        'Elimina2
        '
        Me.Elimina2.Key = "Elimina"
        Me.Elimina2.Name = "Elimina2"
        '
        'Separator2
        '
        Me.Separator2.CommandType = Janus.Windows.UI.CommandBars.CommandType.Separator
        Me.Separator2.Key = "Separator"
        Me.Separator2.Name = "Separator2"
        '
        'UiCommand17
        '
        Me.UiCommand17.Key = "Aggiungi campi alla lista"
        Me.UiCommand17.Name = "UiCommand17"
        '
        'Raggruppa1
        '
        Me.Raggruppa1.Key = "Raggruppa"
        Me.Raggruppa1.Name = "Raggruppa1"
        '
        'Comprimi1
        '
        Me.Comprimi1.Key = "Comprimi"
        Me.Comprimi1.Name = "Comprimi1"
        '
        'Espandi1
        '
        Me.Espandi1.Key = "Espandi"
        Me.Espandi1.Name = "Espandi1"
        '
        'UiCommand26
        '
        Me.UiCommand26.Key = "Segna come da leggere"
        Me.UiCommand26.Name = "UiCommand26"
        '
        'UiCommand27
        '
        Me.UiCommand27.Key = "Segna come già letto"
        Me.UiCommand27.Name = "UiCommand27"
        '
        'UiCommand44
        '
        Me.UiCommand44.Key = "Esporta file"
        Me.UiCommand44.Name = "UiCommand44"
        '
        'UiCommand48
        '
        Me.UiCommand48.Key = "Esporta allegati"
        Me.UiCommand48.Name = "UiCommand48"
        '
        'UiCommand50
        '
        Me.UiCommand50.Key = "Segna come già registrata"
        Me.UiCommand50.Name = "UiCommand50"
        '
        'UiCommand63
        '
        Me.UiCommand63.Key = "Segna come da registrare"
        Me.UiCommand63.Name = "UiCommand63"
        '
        'EmettiTD161
        '
        Me.EmettiTD161.Key = "EmettiTD16"
        Me.EmettiTD161.Name = "EmettiTD161"
        '
        'Separator4
        '
        Me.Separator4.CommandType = Janus.Windows.UI.CommandBars.CommandType.Separator
        Me.Separator4.Key = "Separator"
        Me.Separator4.Name = "Separator4"
        '
        'UiCmdRegistraJalvevio
        '
        Me.UiCmdRegistraJalvevio.Key = "Registra fatture in contabilità"
        Me.UiCmdRegistraJalvevio.Name = "UiCmdRegistraJalvevio"
        '
        'UiCmdDettagglioJalvevio
        '
        Me.UiCmdDettagglioJalvevio.Key = "Dettaglio registrazione"
        Me.UiCmdDettagglioJalvevio.Name = "UiCmdDettagglioJalvevio"
        '
        'UiCommand56
        '
        Me.UiCommand56.Key = "Dettagli contabili fornitore"
        Me.UiCommand56.Name = "UiCommand56"
        '
        'Separator5
        '
        Me.Separator5.CommandType = Janus.Windows.UI.CommandBars.CommandType.Separator
        Me.Separator5.Key = "Separator"
        Me.Separator5.Name = "Separator5"
        '
        'UiCommand30
        '
        Me.UiCommand30.Key = "Registra in ZallaFen Gestionale"
        Me.UiCommand30.Name = "UiCommand30"
        '
        'UiCommand31
        '
        Me.UiCommand31.Key = "Apri in ZallaFen Gestionale"
        Me.UiCommand31.Name = "UiCommand31"
        '
        'Separator6
        '
        Me.Separator6.CommandType = Janus.Windows.UI.CommandBars.CommandType.Separator
        Me.Separator6.Key = "Separator"
        Me.Separator6.Name = "Separator6"
        '
        'UiCommand34
        '
        Me.UiCommand34.Key = "Registra in ZallaFen Parcellazione"
        Me.UiCommand34.Name = "UiCommand34"
        '
        'UiCommand35
        '
        Me.UiCommand35.Key = "Apri in ZallaFen Parcellazione"
        Me.UiCommand35.Name = "UiCommand35"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "fatturaxml.ico")
        Me.ImageList1.Images.SetKeyName(1, "exit.ico")
        Me.ImageList1.Images.SetKeyName(2, "csv.ico")
        Me.ImageList1.Images.SetKeyName(3, "print.ico")
        Me.ImageList1.Images.SetKeyName(4, "folderopen2.bmp")
        Me.ImageList1.Images.SetKeyName(5, "down_arrow.ico")
        Me.ImageList1.Images.SetKeyName(6, "delete.ico")
        Me.ImageList1.Images.SetKeyName(7, "PrintPreview.bmp")
        Me.ImageList1.Images.SetKeyName(8, "Print.bmp")
        Me.ImageList1.Images.SetKeyName(9, "Jalvevio4.ico")
        Me.ImageList1.Images.SetKeyName(10, "fatturazione.ico")
        Me.ImageList1.Images.SetKeyName(11, "parcellazione.ico")
        Me.ImageList1.Images.SetKeyName(12, "execute.ico")
        Me.ImageList1.Images.SetKeyName(13, "refresh.ico")
        Me.ImageList1.Images.SetKeyName(14, "IE_Export.ico")
        Me.ImageList1.Images.SetKeyName(15, "")
        Me.ImageList1.Images.SetKeyName(16, "Find_16x16.png")
        '
        'LeftRebar1
        '
        Me.LeftRebar1.CommandManager = Me.UiCommandManager1
        Me.LeftRebar1.Dock = System.Windows.Forms.DockStyle.Left
        Me.LeftRebar1.Location = New System.Drawing.Point(0, 50)
        Me.LeftRebar1.Name = "LeftRebar1"
        Me.LeftRebar1.Size = New System.Drawing.Size(0, 661)
        '
        'RightRebar1
        '
        Me.RightRebar1.CommandManager = Me.UiCommandManager1
        Me.RightRebar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.RightRebar1.Location = New System.Drawing.Point(1003, 50)
        Me.RightRebar1.Name = "RightRebar1"
        Me.RightRebar1.Size = New System.Drawing.Size(0, 661)
        '
        'TopRebar1
        '
        Me.TopRebar1.CommandBars.AddRange(New Janus.Windows.UI.CommandBars.UICommandBar() {Me.BARRA, Me.MENU})
        Me.TopRebar1.CommandManager = Me.UiCommandManager1
        Me.TopRebar1.Controls.Add(Me.BARRA)
        Me.TopRebar1.Controls.Add(Me.MENU)
        Me.TopRebar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopRebar1.Location = New System.Drawing.Point(0, 0)
        Me.TopRebar1.Name = "TopRebar1"
        Me.TopRebar1.Size = New System.Drawing.Size(821, 57)
        '
        'rptcLista
        '
        Me.rptcLista.AllowCardSizing = False
        Me.rptcLista.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.[False]
        Me.rptcLista.BorderStyle = Janus.Windows.GridEX.BorderStyle.None
        Me.rptcLista.BoundMode = Janus.Windows.GridEX.BoundMode.Bound
        Me.rptcLista.BuiltInTextsData = resources.GetString("rptcLista.BuiltInTextsData")
        Me.UiCommandManager1.SetContextMenu(Me.rptcLista, Me.MDESTRO)
        rptcLista_DesignTimeLayout.LayoutString = resources.GetString("rptcLista_DesignTimeLayout.LayoutString")
        Me.rptcLista.DesignTimeLayout = rptcLista_DesignTimeLayout
        Me.rptcLista.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rptcLista.FilterMode = Janus.Windows.GridEX.FilterMode.Automatic
        Me.rptcLista.FilterRowButtonStyle = Janus.Windows.GridEX.FilterRowButtonStyle.ConditionOperatorDropDown
        Me.rptcLista.FilterRowUpdateMode = Janus.Windows.GridEX.FilterRowUpdateMode.WhenValueChanges
        Me.rptcLista.GroupByBoxVisible = False
        Me.rptcLista.Hierarchical = True
        Me.rptcLista.HierarchicalExpandBoxStyle = Janus.Windows.GridEX.ExpandBoxStyle.Glyphs
        Me.rptcLista.Location = New System.Drawing.Point(0, 0)
        Me.rptcLista.Name = "rptcLista"
        Me.rptcLista.RecordNavigator = True
        Me.rptcLista.SelectionMode = Janus.Windows.GridEX.SelectionMode.MultipleSelection
        Me.rptcLista.Size = New System.Drawing.Size(629, 529)
        Me.rptcLista.TabIndex = 6
        Me.rptcLista.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007
        '
        'UiStatusBar
        '
        Me.UiStatusBar.Location = New System.Drawing.Point(0, 688)
        Me.UiStatusBar.Name = "UiStatusBar"
        UiStatusBar_Panel0.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        UiStatusBar_Panel0.BorderColor = System.Drawing.Color.Empty
        UiStatusBar_Panel0.Key = "pgbTempo"
        UiStatusBar_Panel0.PanelType = Janus.Windows.UI.StatusBar.StatusBarPanelType.ProgressBar
        UiStatusBar_Panel0.ProgressBarValue = 0
        UiStatusBar_Panel0.Visible = False
        Me.UiStatusBar.Panels.AddRange(New Janus.Windows.UI.StatusBar.UIStatusBarPanel() {UiStatusBar_Panel0})
        Me.UiStatusBar.Size = New System.Drawing.Size(821, 23)
        Me.UiStatusBar.TabIndex = 25
        Me.UiStatusBar.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'TimerListaDaSdi
        '
        Me.TimerListaDaSdi.Interval = 1000
        '
        'UiPanelManager1
        '
        Me.UiPanelManager1.ContainerControl = Me
        Me.UiPanelManager1.OfficeCustomColor = System.Drawing.Color.Transparent
        Me.UiPanelManager1.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2007
        Me.uiPanelLegenda.Id = New System.Guid("6baacad6-1fdb-4404-a828-ff0fe11f6911")
        Me.UiPanelManager1.Panels.Add(Me.uiPanelLegenda)
        Me.UiPanelGroup1.Id = New System.Guid("5d549938-3510-4771-af98-18bf7a5dac7f")
        Me.uiPanelCedente.Id = New System.Guid("d653e65d-be19-41f8-bc9b-02007e112898")
        Me.UiPanelGroup1.Panels.Add(Me.uiPanelCedente)
        Me.uiPanelCessionari.Id = New System.Guid("41fe2fbb-f66d-48a8-b934-e124c2233f9a")
        Me.UiPanelGroup1.Panels.Add(Me.uiPanelCessionari)
        Me.UiPanelManager1.Panels.Add(Me.UiPanelGroup1)
        Me.uiPanelMezzo.Id = New System.Guid("ebb472fd-680a-4e63-b598-98334bd53424")
        Me.UiPanelManager1.Panels.Add(Me.uiPanelMezzo)
        Me.uiPanelAnteprima.Id = New System.Guid("dbea1ca8-b188-4a99-a0dc-1b9491a1896b")
        Me.UiPanelManager1.Panels.Add(Me.uiPanelAnteprima)
        Me.UiPanelManager1.BeginPanelInfo()
        Me.UiPanelManager1.AddDockPanelInfo(New System.Guid("6baacad6-1fdb-4404-a828-ff0fe11f6911"), Janus.Windows.UI.Dock.PanelDockStyle.Bottom, New System.Drawing.Size(791, 94), True)
        Me.UiPanelManager1.AddDockPanelInfo(New System.Guid("5d549938-3510-4771-af98-18bf7a5dac7f"), Janus.Windows.UI.Dock.PanelGroupStyle.Outlook, Janus.Windows.UI.Dock.PanelDockStyle.Left, False, New System.Drawing.Size(156, 625), True)
        Me.UiPanelManager1.AddDockPanelInfo(New System.Guid("d653e65d-be19-41f8-bc9b-02007e112898"), New System.Guid("5d549938-3510-4771-af98-18bf7a5dac7f"), 191, True)
        Me.UiPanelManager1.AddDockPanelInfo(New System.Guid("41fe2fbb-f66d-48a8-b934-e124c2233f9a"), New System.Guid("5d549938-3510-4771-af98-18bf7a5dac7f"), 192, True)
        Me.UiPanelManager1.AddDockPanelInfo(New System.Guid("dbea1ca8-b188-4a99-a0dc-1b9491a1896b"), Janus.Windows.UI.Dock.PanelDockStyle.Right, New System.Drawing.Size(156, 531), True)
        Me.UiPanelManager1.AddDockPanelInfo(New System.Guid("ebb472fd-680a-4e63-b598-98334bd53424"), Janus.Windows.UI.Dock.PanelDockStyle.Left, New System.Drawing.Size(635, 531), True)
        Me.UiPanelManager1.AddDockPanelInfo(New System.Guid("ebb472fd-680a-4e63-b598-98334bd53424"), Janus.Windows.UI.Dock.PanelDockStyle.Left, New System.Drawing.Size(764, 632), True)
        Me.UiPanelManager1.AddFloatingPanelInfo(New System.Guid("41fe2fbb-f66d-48a8-b934-e124c2233f9a"), New System.Drawing.Point(312, 541), New System.Drawing.Size(200, 200), False)
        Me.UiPanelManager1.AddFloatingPanelInfo(New System.Guid("dbea1ca8-b188-4a99-a0dc-1b9491a1896b"), New System.Drawing.Point(1176, 495), New System.Drawing.Size(200, 200), False)
        Me.UiPanelManager1.AddFloatingPanelInfo(New System.Guid("d653e65d-be19-41f8-bc9b-02007e112898"), New System.Drawing.Point(-1, -1), New System.Drawing.Size(-1, -1), False)
        Me.UiPanelManager1.AddFloatingPanelInfo(New System.Guid("ebb472fd-680a-4e63-b598-98334bd53424"), New System.Drawing.Point(-1, -1), New System.Drawing.Size(-1, -1), False)
        Me.UiPanelManager1.AddFloatingPanelInfo(New System.Guid("9f048c09-7300-48d4-bbca-594bec1e68ca"), New System.Drawing.Point(555, 535), New System.Drawing.Size(200, 200), False)
        Me.UiPanelManager1.AddFloatingPanelInfo(New System.Guid("f88e480d-c434-40f4-addb-96dd8ede13c9"), New System.Drawing.Point(-1, -1), New System.Drawing.Size(-1, -1), False)
        Me.UiPanelManager1.AddFloatingPanelInfo(New System.Guid("6baacad6-1fdb-4404-a828-ff0fe11f6911"), New System.Drawing.Point(1202, 703), New System.Drawing.Size(200, 200), False)
        Me.UiPanelManager1.EndPanelInfo()
        '
        'uiPanelLegenda
        '
        Me.uiPanelLegenda.CloseButtonVisible = Janus.Windows.UI.InheritableBoolean.[False]
        Me.uiPanelLegenda.FloatingLocation = New System.Drawing.Point(1202, 703)
        Me.uiPanelLegenda.InnerContainer = Me.uiPanelLegendaContainer
        Me.uiPanelLegenda.Location = New System.Drawing.Point(27, 591)
        Me.uiPanelLegenda.Name = "uiPanelLegenda"
        Me.uiPanelLegenda.Size = New System.Drawing.Size(791, 94)
        Me.uiPanelLegenda.TabIndex = 4
        Me.uiPanelLegenda.Text = "Legenda"
        '
        'uiPanelLegendaContainer
        '
        Me.uiPanelLegendaContainer.Controls.Add(Me.UiGroupBox1)
        Me.uiPanelLegendaContainer.Location = New System.Drawing.Point(1, 27)
        Me.uiPanelLegendaContainer.Name = "uiPanelLegendaContainer"
        Me.uiPanelLegendaContainer.Size = New System.Drawing.Size(789, 66)
        Me.uiPanelLegendaContainer.TabIndex = 0
        '
        'UiGroupBox1
        '
        Me.UiGroupBox1.Controls.Add(Me.Label6)
        Me.UiGroupBox1.Controls.Add(Me.Label7)
        Me.UiGroupBox1.Controls.Add(Me.lblTD01N6)
        Me.UiGroupBox1.Controls.Add(Me.lblNC)
        Me.UiGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UiGroupBox1.FrameStyle = Janus.Windows.EditControls.FrameStyle.None
        Me.UiGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.UiGroupBox1.Name = "UiGroupBox1"
        Me.UiGroupBox1.Size = New System.Drawing.Size(789, 66)
        Me.UiGroupBox1.TabIndex = 34
        Me.UiGroupBox1.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2007
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(149, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(337, 17)
        Me.Label6.TabIndex = 25
        Me.Label6.Text = "Documento da registrare come nota di credito"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(149, 4)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(606, 31)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "Fattura in reverse charge, è necessario emettere un documento elettronico di tipo" &
    ": TD16" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(tasto destro del mouse ""Emetti TD16 integ" &
    "razione fattura reverse charge interno"")"
        '
        'lblTD01N6
        '
        Me.lblTD01N6.BackColor = System.Drawing.Color.Orange
        Me.lblTD01N6.ForeColor = System.Drawing.Color.Black
        Me.lblTD01N6.Location = New System.Drawing.Point(9, 4)
        Me.lblTD01N6.Name = "lblTD01N6"
        Me.lblTD01N6.Size = New System.Drawing.Size(134, 20)
        Me.lblTD01N6.TabIndex = 23
        Me.lblTD01N6.Text = "Reverse charge"
        Me.lblTD01N6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNC
        '
        Me.lblNC.BackColor = System.Drawing.Color.LightBlue
        Me.lblNC.ForeColor = System.Drawing.Color.Black
        Me.lblNC.Location = New System.Drawing.Point(9, 41)
        Me.lblNC.Name = "lblNC"
        Me.lblNC.Size = New System.Drawing.Size(134, 20)
        Me.lblNC.TabIndex = 21
        Me.lblNC.Text = "Nota di credito"
        Me.lblNC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UiPanelGroup1
        '
        Me.UiPanelGroup1.AutoHide = True
        Me.UiPanelGroup1.Closed = True
        Me.UiPanelGroup1.Location = New System.Drawing.Point(27, 60)
        Me.UiPanelGroup1.Name = "UiPanelGroup1"
        Me.UiPanelGroup1.Size = New System.Drawing.Size(156, 625)
        Me.UiPanelGroup1.TabIndex = 31
        '
        'uiPanelCedente
        '
        Me.uiPanelCedente.AutoHide = True
        Me.uiPanelCedente.CloseButtonVisible = Janus.Windows.UI.InheritableBoolean.[False]
        Me.uiPanelCedente.InnerContainer = Me.uiPanelCedenteContainer
        Me.uiPanelCedente.Location = New System.Drawing.Point(0, 0)
        Me.uiPanelCedente.Name = "uiPanelCedente"
        Me.uiPanelCedente.Size = New System.Drawing.Size(152, 310)
        Me.uiPanelCedente.TabIndex = 0
        Me.uiPanelCedente.Text = "Cedenti"
        '
        'uiPanelCedenteContainer
        '
        Me.uiPanelCedenteContainer.Controls.Add(Me.grCedenti)
        Me.uiPanelCedenteContainer.Controls.Add(Me.txtCercaCedenti)
        Me.uiPanelCedenteContainer.Location = New System.Drawing.Point(0, 0)
        Me.uiPanelCedenteContainer.Name = "uiPanelCedenteContainer"
        Me.uiPanelCedenteContainer.Size = New System.Drawing.Size(152, 310)
        Me.uiPanelCedenteContainer.TabIndex = 0
        '
        'grCedenti
        '
        Me.grCedenti.AllowCardSizing = False
        Me.grCedenti.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.[False]
        Me.grCedenti.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grCedenti.BorderStyle = Janus.Windows.GridEX.BorderStyle.None
        Me.grCedenti.BuiltInTextsData = "<LocalizableData ID=""LocalizableStrings"" Collection=""true""><GroupByBoxInfo>Trasci" &
    "na qui una colonna per raggruppare la lista</GroupByBoxInfo></LocalizableData>"
        Me.grCedenti.ColumnAutoResize = True
        grCedenti_DesignTimeLayout.LayoutString = resources.GetString("grCedenti_DesignTimeLayout.LayoutString")
        Me.grCedenti.DesignTimeLayout = grCedenti_DesignTimeLayout
        Me.grCedenti.FilterRowButtonStyle = Janus.Windows.GridEX.FilterRowButtonStyle.ConditionOperatorDropDown
        Me.grCedenti.GroupByBoxVisible = False
        Me.grCedenti.Hierarchical = True
        Me.grCedenti.HierarchicalExpandBoxStyle = Janus.Windows.GridEX.ExpandBoxStyle.Glyphs
        Me.grCedenti.Location = New System.Drawing.Point(0, 16)
        Me.grCedenti.Name = "grCedenti"
        Me.grCedenti.Size = New System.Drawing.Size(262, 399)
        Me.grCedenti.TabIndex = 9
        Me.grCedenti.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007
        '
        'txtCercaCedenti
        '
        Me.txtCercaCedenti.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCercaCedenti.BorderStyle = Janus.Windows.GridEX.BorderStyle.None
        Me.txtCercaCedenti.ButtonImage = CType(resources.GetObject("txtCercaCedenti.ButtonImage"), System.Drawing.Image)
        Me.txtCercaCedenti.ButtonStyle = Janus.Windows.GridEX.EditControls.EditButtonStyle.Image
        Me.txtCercaCedenti.Location = New System.Drawing.Point(0, -4)
        Me.txtCercaCedenti.Name = "txtCercaCedenti"
        Me.txtCercaCedenti.Size = New System.Drawing.Size(259, 18)
        Me.txtCercaCedenti.TabIndex = 8
        '
        'uiPanelCessionari
        '
        Me.uiPanelCessionari.AutoHide = True
        Me.uiPanelCessionari.CloseButtonVisible = Janus.Windows.UI.InheritableBoolean.[False]
        Me.uiPanelCessionari.FloatingLocation = New System.Drawing.Point(312, 541)
        Me.uiPanelCessionari.InnerContainer = Me.uiPanelCessionariContainer
        Me.uiPanelCessionari.Location = New System.Drawing.Point(0, 0)
        Me.uiPanelCessionari.Name = "uiPanelCessionari"
        Me.uiPanelCessionari.Size = New System.Drawing.Size(152, 625)
        Me.uiPanelCessionari.TabIndex = 1
        Me.uiPanelCessionari.Text = "Cessionari"
        '
        'uiPanelCessionariContainer
        '
        Me.uiPanelCessionariContainer.Controls.Add(Me.grCessionari)
        Me.uiPanelCessionariContainer.Controls.Add(Me.txtCercaCessionari)
        Me.uiPanelCessionariContainer.Location = New System.Drawing.Point(0, 0)
        Me.uiPanelCessionariContainer.Name = "uiPanelCessionariContainer"
        Me.uiPanelCessionariContainer.Size = New System.Drawing.Size(152, 625)
        Me.uiPanelCessionariContainer.TabIndex = 0
        '
        'grCessionari
        '
        Me.grCessionari.AllowCardSizing = False
        Me.grCessionari.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.[False]
        Me.grCessionari.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grCessionari.BorderStyle = Janus.Windows.GridEX.BorderStyle.None
        Me.grCessionari.BuiltInTextsData = "<LocalizableData ID=""LocalizableStrings"" Collection=""true""><GroupByBoxInfo>Trasci" &
    "na qui una colonna per raggruppare la lista</GroupByBoxInfo></LocalizableData>"
        Me.grCessionari.ColumnAutoResize = True
        grCessionari_DesignTimeLayout.LayoutString = resources.GetString("grCessionari_DesignTimeLayout.LayoutString")
        Me.grCessionari.DesignTimeLayout = grCessionari_DesignTimeLayout
        Me.grCessionari.FilterRowButtonStyle = Janus.Windows.GridEX.FilterRowButtonStyle.ConditionOperatorDropDown
        Me.grCessionari.GroupByBoxVisible = False
        Me.grCessionari.Hierarchical = True
        Me.grCessionari.HierarchicalExpandBoxStyle = Janus.Windows.GridEX.ExpandBoxStyle.Glyphs
        Me.grCessionari.Location = New System.Drawing.Point(1, 17)
        Me.grCessionari.Name = "grCessionari"
        Me.grCessionari.Size = New System.Drawing.Size(262, 715)
        Me.grCessionari.TabIndex = 11
        Me.grCessionari.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007
        '
        'txtCercaCessionari
        '
        Me.txtCercaCessionari.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCercaCessionari.BorderStyle = Janus.Windows.GridEX.BorderStyle.None
        Me.txtCercaCessionari.ButtonImage = CType(resources.GetObject("txtCercaCessionari.ButtonImage"), System.Drawing.Image)
        Me.txtCercaCessionari.ButtonStyle = Janus.Windows.GridEX.EditControls.EditButtonStyle.Image
        Me.txtCercaCessionari.Location = New System.Drawing.Point(0, -3)
        Me.txtCercaCessionari.Name = "txtCercaCessionari"
        Me.txtCercaCessionari.Size = New System.Drawing.Size(259, 18)
        Me.txtCercaCessionari.TabIndex = 10
        '
        'uiPanelMezzo
        '
        Me.uiPanelMezzo.CaptionVisible = Janus.Windows.UI.InheritableBoolean.[False]
        Me.uiPanelMezzo.CloseButtonVisible = Janus.Windows.UI.InheritableBoolean.[False]
        Me.uiPanelMezzo.InnerContainer = Me.uiPanelMezzoContainer
        Me.uiPanelMezzo.Location = New System.Drawing.Point(27, 60)
        Me.uiPanelMezzo.Name = "uiPanelMezzo"
        Me.uiPanelMezzo.Size = New System.Drawing.Size(635, 531)
        Me.uiPanelMezzo.TabIndex = 32
        Me.uiPanelMezzo.Text = "Lista"
        '
        'uiPanelMezzoContainer
        '
        Me.uiPanelMezzoContainer.Controls.Add(Me.rptcLista)
        Me.uiPanelMezzoContainer.Location = New System.Drawing.Point(1, 1)
        Me.uiPanelMezzoContainer.Name = "uiPanelMezzoContainer"
        Me.uiPanelMezzoContainer.Size = New System.Drawing.Size(629, 529)
        Me.uiPanelMezzoContainer.TabIndex = 0
        '
        'uiPanelAnteprima
        '
        Me.uiPanelAnteprima.AutoHideButtonVisible = Janus.Windows.UI.InheritableBoolean.[True]
        Me.uiPanelAnteprima.CloseButtonVisible = Janus.Windows.UI.InheritableBoolean.[False]
        Me.uiPanelAnteprima.FloatingLocation = New System.Drawing.Point(1176, 495)
        Me.uiPanelAnteprima.InnerContainer = Me.uiPanelAnteprimaContainer
        Me.uiPanelAnteprima.Location = New System.Drawing.Point(662, 60)
        Me.uiPanelAnteprima.Name = "uiPanelAnteprima"
        Me.uiPanelAnteprima.Size = New System.Drawing.Size(156, 531)
        Me.uiPanelAnteprima.TabIndex = 30
        Me.uiPanelAnteprima.Text = "Anteprima"
        '
        'uiPanelAnteprimaContainer
        '
        Me.uiPanelAnteprimaContainer.Controls.Add(Me.uiZoom)
        Me.uiPanelAnteprimaContainer.Controls.Add(Me.cmbModulo)
        Me.uiPanelAnteprimaContainer.Controls.Add(Me.cmdStampa)
        Me.uiPanelAnteprimaContainer.Controls.Add(Me.lblDescFatt)
        Me.uiPanelAnteprimaContainer.Controls.Add(Me.wbAnteprima)
        Me.uiPanelAnteprimaContainer.Controls.Add(Me.Label1)
        Me.uiPanelAnteprimaContainer.Location = New System.Drawing.Point(1, 23)
        Me.uiPanelAnteprimaContainer.Name = "uiPanelAnteprimaContainer"
        Me.uiPanelAnteprimaContainer.Size = New System.Drawing.Size(154, 507)
        Me.uiPanelAnteprimaContainer.TabIndex = 0
        '
        'uiZoom
        '
        Me.uiZoom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uiZoom.LargeChange = 1
        Me.uiZoom.Location = New System.Drawing.Point(-1, 473)
        Me.uiZoom.Maximum = 150
        Me.uiZoom.Minimum = 50
        Me.uiZoom.Name = "uiZoom"
        Me.uiZoom.Size = New System.Drawing.Size(155, 32)
        Me.uiZoom.TabIndex = 11
        Me.uiZoom.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.uiZoom.Value = 100
        '
        'cmbModulo
        '
        Me.cmbModulo.ComboStyle = Janus.Windows.EditControls.ComboStyle.DropDownList
        Me.cmbModulo.Location = New System.Drawing.Point(4, 9)
        Me.cmbModulo.Name = "cmbModulo"
        Me.cmbModulo.Size = New System.Drawing.Size(93, 20)
        Me.cmbModulo.TabIndex = 10
        Me.cmbModulo.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'cmdStampa
        '
        Me.cmdStampa.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStampa.Image = CType(resources.GetObject("cmdStampa.Image"), System.Drawing.Image)
        Me.cmdStampa.Location = New System.Drawing.Point(113, 2)
        Me.cmdStampa.Name = "cmdStampa"
        Me.cmdStampa.Size = New System.Drawing.Size(33, 34)
        Me.cmdStampa.TabIndex = 9
        Me.cmdStampa.ToolTipText = "Stampa"
        Me.cmdStampa.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'lblDescFatt
        '
        Me.lblDescFatt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescFatt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescFatt.Location = New System.Drawing.Point(96, 2)
        Me.lblDescFatt.Name = "lblDescFatt"
        Me.lblDescFatt.Size = New System.Drawing.Size(154, 34)
        Me.lblDescFatt.TabIndex = 8
        Me.lblDescFatt.Text = "FATTURA NUMERO 52 DEL 10/10/2018"
        Me.lblDescFatt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'wbAnteprima
        '
        Me.wbAnteprima.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wbAnteprima.Location = New System.Drawing.Point(-1, 35)
        Me.wbAnteprima.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbAnteprima.Name = "wbAnteprima"
        Me.wbAnteprima.Size = New System.Drawing.Size(155, 433)
        Me.wbAnteprima.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(154, 34)
        Me.Label1.TabIndex = 12
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'bgLegenda
        '
        Me.bgLegenda.Location = New System.Drawing.Point(0, 0)
        Me.bgLegenda.Name = "bgLegenda"
        Me.bgLegenda.Size = New System.Drawing.Size(200, 100)
        Me.bgLegenda.TabIndex = 0
        '
        'TimerListaDaSdiConteggio
        '
        Me.TimerListaDaSdiConteggio.Interval = 1000
        '
        'UiCommand19
        '
        Me.UiCommand19.Key = "Esporta singoli file xml"
        Me.UiCommand19.Name = "UiCommand19"
        Me.UiCommand19.Text = "Esporta singoli file xml"
        '
        'UiCommand66
        '
        Me.UiCommand66.Key = "Esporta singoli file xml"
        Me.UiCommand66.Name = "UiCommand66"
        '
        'frmElencoFattureContabilita
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.uiPanelAnteprima)
        Me.Controls.Add(Me.uiPanelMezzo)
        Me.Controls.Add(Me.uiPanelLegenda)
        Me.Controls.Add(Me.UiStatusBar)
        Me.Controls.Add(Me.TopRebar1)
        Me.Name = "frmElencoFattureContabilita"
        Me.Size = New System.Drawing.Size(821, 711)
        CType(Me.UiCommandManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BottomRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MENU, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BARRA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BARRA.ResumeLayout(False)
        CType(Me.gbDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbDate.ResumeLayout(False)
        Me.gbDate.PerformLayout()
        CType(Me.MDESTRO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LeftRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RightRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TopRebar1.ResumeLayout(False)
        CType(Me.rptcLista, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UiPanelManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uiPanelLegenda, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uiPanelLegenda.ResumeLayout(False)
        Me.uiPanelLegendaContainer.ResumeLayout(False)
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox1.ResumeLayout(False)
        CType(Me.UiPanelGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uiPanelCedente, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uiPanelCedente.ResumeLayout(False)
        Me.uiPanelCedenteContainer.ResumeLayout(False)
        Me.uiPanelCedenteContainer.PerformLayout()
        CType(Me.grCedenti, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uiPanelCessionari, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uiPanelCessionari.ResumeLayout(False)
        Me.uiPanelCessionariContainer.ResumeLayout(False)
        Me.uiPanelCessionariContainer.PerformLayout()
        CType(Me.grCessionari, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uiPanelMezzo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uiPanelMezzo.ResumeLayout(False)
        Me.uiPanelMezzoContainer.ResumeLayout(False)
        CType(Me.uiPanelAnteprima, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uiPanelAnteprima.ResumeLayout(False)
        Me.uiPanelAnteprimaContainer.ResumeLayout(False)
        CType(Me.bgLegenda, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
