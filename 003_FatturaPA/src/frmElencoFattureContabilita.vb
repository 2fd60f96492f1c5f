' Declares the controls of a UserControl for a grid view of invoices. A Janus command manager
' works with a rebar on each of the four edges and two command bars. The commands include delete,
' date-filter and several emit actions. A group box holds a pair of date pickers, and a docked
' legend panel holds labels. Every control field is declared WithEvents, so methods of this
' partial class can bind to its events through Handles clauses. Assigning a new instance to such a
' field re-binds those handlers to the new object.
Imports System
Imports ADODB
Imports System.Data
Imports System.Data.SqlClient
imports System.Windows.Forms
Imports System.Math
Imports System.net
Imports Janus.Windows.GridEX
Imports Janus.Data
Imports Janus.Windows.Common
Imports Janus.Windows.UI
Imports Janus.Utils
Imports Janus.Windows.EditControls
Imports System.Data.OleDb

Imports System.Xml.Serialization

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmElencoFattureContabilita
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These command-bar fields are Public while the rest are Friend, so only these can be reached
    ''' from outside the assembly.
    ''' </summary>
    Public WithEvents UiCommandManager1 As Janus.Windows.UI.CommandBars.UICommandManager
    Public WithEvents BottomRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Public WithEvents LeftRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Public WithEvents RightRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Public WithEvents TopRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Public WithEvents BARRA As Janus.Windows.UI.CommandBars.UICommandBar
    ''' <summary>
    ''' Elimina and Elimina1 are two distinct UICommand objects, so each raises its own events.
    ''' </summary>
    Public WithEvents Elimina1 As Janus.Windows.UI.CommandBars.UICommand
    Public WithEvents Elimina As Janus.Windows.UI.CommandBars.UICommand
    Public WithEvents UiCmdRegistraJalvevio As Janus.Windows.UI.CommandBars.UICommand
    Public WithEvents UiCmdDettagglioJalvevio As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents UiCommand64 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents MENU As Janus.Windows.UI.CommandBars.UICommandBar
    Friend WithEvents File1 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents Importa1 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents Utilità1 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents About1 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents cmdFiltroBottone As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents EMESSECONTAB As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents EMESSECONTAB1 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents gbDate As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' dtpDa and dtpA are independent CalendarCombo controls inside gbDate. Any ordering between
    ''' the two dates must be kept by the code that reads them.
    ''' </summary>
    Friend WithEvents dtpDa As Janus.Windows.CalendarCombo.CalendarCombo
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dtpA As Janus.Windows.CalendarCombo.CalendarCombo
    Friend WithEvents Filtrodate1 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents Filtrodate As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents EmettiTD16 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents EmettiTD161 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents bgLegenda As Janus.Windows.EditControls.UIGroupBox
    ''' <summary>
    ''' Controls shown in the docked legend panel are placed in its inner container rather than in
    ''' the panel itself.
    ''' </summary>
    Friend WithEvents uiPanelLegenda As Janus.Windows.UI.Dock.UIPanel
    Friend WithEvents uiPanelLegendaContainer As Janus.Windows.UI.Dock.UIPanelInnerContainer
    Friend WithEvents UiGroupBox1 As Janus.Windows.EditControls.UIGroupBox
    ''' <summary>
    ''' The plain Label type resolves through the System.Windows.Forms import above.
    ''' </summary>
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents lblTD01N6 As Label
    Friend WithEvents lblNC As Label
    Friend WithEvents UiCommand66 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents UiCommand19 As Janus.Windows.UI.CommandBars.UICommand

    ''' <summary>
    ''' CodiceAzEsterno is plain state, not a control. It is 0 until something assigns it.
    ''' </summary>
    Public CodiceAzEsterno As Long

End Class
