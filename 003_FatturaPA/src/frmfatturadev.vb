' Declares a DevExpress XtraForm as a designer-generated partial class. WithEvents grid columns
' and repository editors let Handles clauses bind to their events, and the plain fields below them
' hold the form's data objects and state flags.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Repository items are editor templates that a grid column uses for in-cell editing, so one
    ''' item can serve several columns.
    ''' </summary>
    Friend WithEvents txtScontoPag As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GridColumn26 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents txtDataLimitePag As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GridColumn27 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents txtPenalePag As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GridColumn28 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents txtDatapenale As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GridColumn29 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents txtCodicePag As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents EliminaColumn As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' A RepositoryItemButtonEdit shows buttons inside the cell, and its ButtonClick event is
    ''' raised through this WithEvents field.
    ''' </summary>
    Friend WithEvents grPagamentocmbElimina As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents txtScadenzaPagS As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents ToolTipControllerNuovo As DevExpress.Utils.ToolTipController

    Private DataSetRiepilogo As DataSet
    Private ModificaDaJalvevio As Boolean
    Private Semplificata As Boolean
    ''' <summary>
    ''' An OleDbDataAdapter fills a DataSet through Fill and writes changed rows back through
    ''' Update.
    ''' </summary>
    Private daRighe As System.Data.OleDb.OleDbDataAdapter
    Private dsRighe As DataSet
    ''' <summary>
    ''' Public fields like this one can be read and set by code outside the form.
    ''' </summary>
    Public NTestata As Long
    Private ControllaUscita As Boolean
    Private NRigoP As Long
    Private CalcoloAttivo As Boolean
    Private Caricamento As Boolean
    Public NumeratoriAggiornati As Boolean
    Public ApriFormInvioTD16 As Boolean

End Class
