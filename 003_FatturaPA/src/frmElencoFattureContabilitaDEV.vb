' Declares the members of a DevExpress user control: a ribbon of commands and filter editors, a
' dock panel, a grid, a web browser, a zoom track bar, two timers and an in-memory DataSet of five
' tables. The controls are declared WithEvents, so any handler bound to them with a Handles clause
' follows the control each time its field is reassigned. Nothing is created here, and every field
' holds Nothing, False or zero until it is assigned. The plain Dim fields at the end keep
' selection state, strings and database names for the life of the instance, shared by every
' handler that reads them.
Imports System.Data.SqlClient
Imports DevExpress.XtraSplashScreen
Imports System.Web
Imports Newtonsoft.Json

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmElencoFattureContabilitaDEV
    Inherits DevExpress.XtraEditors.XtraUserControl

    ''' <summary>
    ''' Components added to this container are disposed along with it, so disposing the container
    ''' releases them together.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Ribbon pages and page groups are declared as separate fields, and a page only shows on
    ''' screen once it is added to a ribbon's Pages collection.
    ''' </summary>
    Friend WithEvents RibbonControlMenu As DevExpress.XtraBars.Ribbon.RibbonControl
    Friend WithEvents RibbonHome As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonImporta As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonUtilita As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonHelp As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup4 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    ''' <summary>
    ''' A BarEditItem draws its editor from a repository item that holds only the editor's settings,
    ''' so the date a user picks is read from the BarEditItem's EditValue, never from dtpDa or dtpA.
    ''' </summary>
    Friend WithEvents BarEditItemDa As DevExpress.XtraBars.BarEditItem
    Friend WithEvents dtpDa As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Friend WithEvents BarEditItemA As DevExpress.XtraBars.BarEditItem
    Friend WithEvents dtpA As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    ''' <summary>
    ''' The combo repository items likewise keep just the list and its options, and the chosen entry
    ''' belongs to the matching BarEditItem's EditValue, which stays Nothing until something is
    ''' chosen or assigned.
    ''' </summary>
    Friend WithEvents BarEditItemRE As DevExpress.XtraBars.BarEditItem
    Friend WithEvents cmbRE As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents BarEditItemRegistrate As DevExpress.XtraBars.BarEditItem
    Friend WithEvents cmbRegistrate As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    ''' <summary>
    ''' Each BarButtonItem raises ItemClick when pressed, and that event is where a handler bound to
    ''' the button runs.
    ''' </summary>
    Friend WithEvents BarButtonItemCerca As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem1 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem4 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonRegistra As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem6 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem7 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ApplicationMenu1 As DevExpress.XtraBars.Ribbon.ApplicationMenu
    Friend WithEvents BarButtonItem15 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem8 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItemImportContabilita As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem9 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem10 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItemRecuperaConto As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem11 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem12 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem13 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem14 As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A DockManager manages its panels, and the controls shown inside DockPanel2 are hosted in
    ''' DockPanel2_Container rather than in the panel itself.
    ''' </summary>
    Friend WithEvents DockManager1 As DevExpress.XtraBars.Docking.DockManager
    Friend WithEvents DockPanel2 As DevExpress.XtraBars.Docking.DockPanel
    Friend WithEvents DockPanel2_Container As DevExpress.XtraBars.Docking.ControlContainer
    Friend WithEvents BarEditItemModulo As DevExpress.XtraBars.BarEditItem
    Friend WithEvents cmbModulo As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RibbonPage2 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup6 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents wbAnteprima As System.Windows.Forms.WebBrowser
    Friend WithEvents cmdStampa As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem17 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem19 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem20 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem21 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem22 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem23 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem24 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem25 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonEmettiTD16 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonJalvevioRC As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonJalvevioDR As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonJalvevioCF As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonGestionaleR As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonGestionaleA As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonParcellazioneR As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A PopupMenu stays hidden until code calls its ShowPopup method at a screen point.
    ''' </summary>
    Friend WithEvents MDESTRO As DevExpress.XtraBars.PopupMenu
    Friend WithEvents BarButtonParcellazioneA As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread only while Enabled is True, so a Tick
    ''' handler can touch controls directly but freezes the interface for as long as it runs.
    ''' </summary>
    Friend WithEvents TimerListaDaSdi As System.Windows.Forms.Timer
    Friend WithEvents TimerListaDaSdiConteggio As System.Windows.Forms.Timer
    Friend WithEvents RepositoryItemTrackBar1 As DevExpress.XtraEditors.Repository.RepositoryItemTrackBar
    ''' <summary>
    ''' uiZoom is a standalone zoom track bar, separate from RepositoryItemTrackBar1, which only
    ''' describes a track bar editor for some other host.
    ''' </summary>
    Friend WithEvents uiZoom As DevExpress.XtraEditors.ZoomTrackBarControl
    ''' <summary>
    ''' A GridControl shows its rows through a view, so the focused row, the selection and the
    ''' column layout are read from GridListaView, not from GridListaView's control.
    ''' </summary>
    Friend WithEvents GridListaControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridListaView As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' Static bar items only display their Caption text, so any change to them means assigning a
    ''' new Caption.
    ''' </summary>
    Friend WithEvents lblTD01N6 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents lblNC As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents RibbonPage3 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup8 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup7 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    ''' <summary>
    ''' DS and the five DataTable fields form an in-memory store, and the field names do not say
    ''' which table each DataColumn belongs to.
    ''' </summary>
    Friend WithEvents DS As System.Data.DataSet
    Friend WithEvents TESTATE As System.Data.DataTable
    ''' <summary>
    ''' DataColumn1 through DataColumn55 are all declared, but not in numeric order, so a column
    ''' should be found through its table and ColumnName instead of by its position among these
    ''' fields.
    ''' </summary>
    Friend WithEvents DataColumn1 As System.Data.DataColumn
    Friend WithEvents DataColumn2 As System.Data.DataColumn
    Friend WithEvents RIGHI As System.Data.DataTable
    Friend WithEvents DataColumn3 As System.Data.DataColumn
    Friend WithEvents RIEPILOGO As System.Data.DataTable
    Friend WithEvents DataColumn5 As System.Data.DataColumn
    Friend WithEvents DataColumn6 As System.Data.DataColumn
    Friend WithEvents PAGAMENTI As System.Data.DataTable
    Friend WithEvents DataColumn7 As System.Data.DataColumn
    Friend WithEvents DataColumn8 As System.Data.DataColumn
    Friend WithEvents ALLEGATI As System.Data.DataTable
    Friend WithEvents DataColumn9 As System.Data.DataColumn
    Friend WithEvents DataColumn10 As System.Data.DataColumn
    Friend WithEvents DataColumn11 As System.Data.DataColumn
    Friend WithEvents DataColumn12 As System.Data.DataColumn
    Friend WithEvents DataColumn13 As System.Data.DataColumn
    Friend WithEvents DataColumn14 As System.Data.DataColumn
    Friend WithEvents DataColumn15 As System.Data.DataColumn
    Friend WithEvents DataColumn16 As System.Data.DataColumn
    Friend WithEvents DataColumn17 As System.Data.DataColumn
    Friend WithEvents DataColumn18 As System.Data.DataColumn
    Friend WithEvents DataColumn19 As System.Data.DataColumn
    Friend WithEvents DataColumn20 As System.Data.DataColumn
    Friend WithEvents DataColumn21 As System.Data.DataColumn
    Friend WithEvents DataColumn22 As System.Data.DataColumn
    Friend WithEvents DataColumn23 As System.Data.DataColumn
    Friend WithEvents DataColumn24 As System.Data.DataColumn
    Friend WithEvents DataColumn25 As System.Data.DataColumn
    Friend WithEvents DataColumn26 As System.Data.DataColumn
    Friend WithEvents DataColumn27 As System.Data.DataColumn
    Friend WithEvents DataColumn28 As System.Data.DataColumn
    Friend WithEvents DataColumn29 As System.Data.DataColumn
    Friend WithEvents DataColumn30 As System.Data.DataColumn
    Friend WithEvents DataColumn31 As System.Data.DataColumn
    Friend WithEvents DataColumn32 As System.Data.DataColumn
    Friend WithEvents DataColumn33 As System.Data.DataColumn
    Friend WithEvents DataColumn35 As System.Data.DataColumn
    Friend WithEvents DataColumn36 As System.Data.DataColumn
    Friend WithEvents DataColumn34 As System.Data.DataColumn
    Friend WithEvents DataColumn4 As System.Data.DataColumn
    Friend WithEvents DataColumn37 As System.Data.DataColumn
    Friend WithEvents DataColumn38 As System.Data.DataColumn
    Friend WithEvents DataColumn39 As System.Data.DataColumn
    Friend WithEvents DataColumn40 As System.Data.DataColumn
    Friend WithEvents DataColumn41 As System.Data.DataColumn
    Friend WithEvents DataColumn42 As System.Data.DataColumn
    Friend WithEvents DataColumn43 As System.Data.DataColumn
    Friend WithEvents DataColumn44 As System.Data.DataColumn
    Friend WithEvents DataColumn45 As System.Data.DataColumn
    Friend WithEvents DataColumn46 As System.Data.DataColumn
    Friend WithEvents DataColumn47 As System.Data.DataColumn
    Friend WithEvents DataColumn48 As System.Data.DataColumn
    Friend WithEvents DataColumn49 As System.Data.DataColumn
    Friend WithEvents DataColumn50 As System.Data.DataColumn
    Friend WithEvents DataColumn51 As System.Data.DataColumn
    Friend WithEvents DataColumn52 As System.Data.DataColumn
    Friend WithEvents DataColumn53 As System.Data.DataColumn
    Friend WithEvents DataColumn54 As System.Data.DataColumn
    Friend WithEvents DataColumn55 As System.Data.DataColumn
    ''' <summary>
    ''' colNTESTATA is the only grid column kept as a field, and it shows whichever data field its
    ''' FieldName names.
    ''' </summary>
    Friend WithEvents colNTESTATA As DevExpress.XtraGrid.Columns.GridColumn

    ''' <summary>
    ''' A DataRowView is a live view of its DataRow, so a stored reference shows later edits to that
    ''' row and may no longer be usable once the row is deleted.
    ''' </summary>
    Dim DettaglioFocus As DataRowView
    Dim RigoFocus As DataRowView
    ''' <summary>
    ''' StoSelezionando starts False and is per instance, so every handler of this control sees the
    ''' same flag.
    ''' </summary>
    Dim StoSelezionando As Boolean
    ''' <summary>
    ''' Both strings start as Nothing, so calling an instance member such as Length on them before
    ''' they are assigned throws a NullReferenceException.
    ''' </summary>
    Dim StringaTuttiCedenti As String
    Dim StringaTuttiCessionari As String

    ''' <summary>
    ''' These three database names also start as Nothing, so any query built from them needs the
    ''' right one assigned first.
    ''' </summary>
    Dim DBAziendaJalvevio As String
    Dim DbAziendaGestionale As String
    Dim DbAziendaParcellazione As String

    ''' <summary>
    ''' NomeFileStampato keeps a single file name across handler calls, and each assignment
    ''' overwrites the one before.
    ''' </summary>
    Dim NomeFileStampato As String

    ''' <summary>
    ''' CARICA starts False when the control is constructed and keeps its value across all handler
    ''' calls until code changes it.
    ''' </summary>
    Dim CARICA As Boolean
    ''' <summary>
    ''' CodiceAzEsterno is the only Public member, so code outside the assembly can set it too; it
    ''' starts at zero, and as a Long it holds a 64-bit signed code.
    ''' </summary>
    Public CodiceAzEsterno As Long

End Class
