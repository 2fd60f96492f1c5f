' Declares the designer-managed half of a DevExpress XtraUserControl: its ribbon pages and groups,
' bar check and button items, date editors hosted in the ribbon, hyperlink editors, a Windows
' Forms timer, a folder browser dialog and a splash screen manager, plus a few private state
' fields. Declaring the controls WithEvents lets any method with a matching Handles clause receive
' their events without wiring them up by hand.
Imports FatturaPA.My.Resources

Imports System.Data.OleDb
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports System.ComponentModel
Imports System.Threading
Imports System.Net.Mail
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Utils
Imports DevExpress.XtraGrid
Imports FatturaPA.ConservaSostitutivaType
Imports System.Runtime.Remoting.Channels
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports DevExpress.XtraBars.Docking2010.Views.NativeMdi
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmInvioMassivoXMLDEV
    Inherits DevExpress.XtraEditors.XtraUserControl

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each RibbonPage holds RibbonPageGroups, and each group holds bar items. Friend scope makes
    ''' these controls reachable from any code in the same assembly.
    ''' </summary>
    Friend WithEvents RibbonPage4 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPage5 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup4 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    ''' <summary>
    ''' These four BarCheckItems keep a Checked state that flips on each click and raises
    ''' CheckedChanged.
    ''' </summary>
    Friend WithEvents chkInviate As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents chkRicevute As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents chkMC As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents chkScartate As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents BarButtonItemCons As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage6 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroupInviati As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPage7 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup6 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    ''' <summary>
    ''' Each BarButtonItem raises ItemClick when pressed, which is where its action runs.
    ''' </summary>
    Friend WithEvents cmdEsporta As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cmbVerifica As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cmdImportFirmati As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cmdInvia As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cmdFirma As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ApplicationMenu1 As DevExpress.XtraBars.Ribbon.ApplicationMenu
    Friend WithEvents RibbonPageGroup7 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroupLegenda As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    ''' <summary>
    ''' lblStato3 and lblStato5 are BarButtonItems and so can be clicked. The other labels here are
    ''' BarStaticItems, which only display text.
    ''' </summary>
    Friend WithEvents lblstato0 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents lblstato1 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents lblstato2 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents lblStato3 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents lblStato4 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents lblStato5 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents lblstatoErrore As DevExpress.XtraBars.BarStaticItem
    ''' <summary>
    ''' A BarEditItem shows an editor described by a repository item and exposes the current value
    ''' through EditValue, which is Nothing until a value is set.
    ''' </summary>
    Friend WithEvents BarEditItemDa As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemDateEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Friend WithEvents RibbonPageGroupDate As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RepositoryItemDateEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Friend WithEvents RepositoryItemDateTimeOffsetEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemDateTimeOffsetEdit
    Friend WithEvents RepositoryItemCalcEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCalcEdit
    ''' <summary>
    ''' dtpDa and dtpA are date repository items like RepositoryItemDateEdit1 and 2, so a date can
    ''' be read only from the BarEditItem that hosts one of them.
    ''' </summary>
    Friend WithEvents dtpDa As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Friend WithEvents BarEditItemA As DevExpress.XtraBars.BarEditItem
    Friend WithEvents chkTutte As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents dtpA As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Friend WithEvents cmdAggiorna As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' After ShowDialog returns OK, the chosen folder is in SelectedPath.
    ''' </summary>
    Friend WithEvents FolderBrowserDialogFileTelematico As System.Windows.Forms.FolderBrowserDialog
    ''' <summary>
    ''' This timer raises Tick on the UI thread and only while Enabled is True, so a handler can
    ''' update controls directly.
    ''' </summary>
    Friend WithEvents TimerRicevute As System.Windows.Forms.Timer
    Friend WithEvents SkinDropDownButtonItem1 As DevExpress.XtraBars.SkinDropDownButtonItem
    ''' <summary>
    ''' A RepositoryItemHyperLinkEdit shows its value as a link and raises OpenLink when the link is
    ''' clicked.
    ''' </summary>
    Friend WithEvents lblCOMANDOVERIFICA As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents lblAPRIRICEVUTE As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents BarButtonCartella As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SkinPaletteDropDownButtonItem1 As DevExpress.XtraBars.SkinPaletteDropDownButtonItem
    Friend WithEvents chkFormatoNumero As DevExpress.XtraBars.BarCheckItem
    ''' <summary>
    ''' SplashScreenManager shows its wait form on a separate thread, so the UI thread stays free
    ''' while long work runs.
    ''' </summary>
    Friend WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

    ''' <summary>
    ''' These are public fields with no property around them, so any caller can write them at any
    ''' time and nothing checks the value. NTestataJalvevio starts at 0 and AnnoJalvevio starts as
    ''' Nothing.
    ''' </summary>
    Public NTestataJalvevio As Long
    Public AnnoJalvevio As String
    ''' <summary>
    ''' Dim at class level makes these fields Private. AZIONE starts as Nothing, and DaImportatore
    ''' and RicontrollaRicevute start as False.
    ''' </summary>
    Dim AZIONE As String
    Dim DaImportatore As Boolean

    Dim RicontrollaRicevute As Boolean

    ''' <summary>
    ''' TabellaLista stays Nothing until it is assigned, so reading its rows before then throws
    ''' NullReferenceException.
    ''' </summary>
    Dim TabellaLista As DataTable
    ''' <summary>
    ''' RigaMouse starts at 0, which is also the handle of the first grid row, so 0 alone cannot
    ''' tell "not set" from "first row".
    ''' </summary>
    Dim RigaMouse As Integer

End Class
