' Partial DevExpress form class holding designer-managed state: the constructor builds the
' controls, Dispose releases the components container, and the fields hold grid columns, editors,
' text boxes and form-level flags and identifiers.
Imports DevExpress.XtraScheduler

Imports System.DirectoryServices.AccountManagement

Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports GestioneErrorePA
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository
Imports System.ComponentModel
Imports System.Web.Services.Protocols
Imports Registrazione

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmFTRigheDEV
    Inherits DevExpress.XtraEditors.XtraForm

    Public Sub New()
        InitializeComponent()
    End Sub

    'XtraForm esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the container throws.
        Try
            ' components stays Nothing when no container was created, so the check avoids a null
            ' call.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each grid column is declared next to a repository text editor.
    ''' </summary>
    Friend WithEvents GridColumnRIFERIMENTOTESTO As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GridColumnRIFERIMENTONUMERO As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemTextEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GridColumnRIFERIMENTODATA As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemTextEdit4 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents txtInizioPeriodo As System.Windows.Forms.TextBox
    Friend WithEvents txtFinePeriodo As System.Windows.Forms.TextBox
    Friend WithEvents txtPREZZOTOTALE As TextBox

    Dim Modifica As Boolean = False

    ''' <summary>
    ''' Ntestata and NrigoPrincipale start at 0 until assigned.
    ''' </summary>
    Dim Ntestata As Long
    Dim NrigoPrincipale As Long
    Dim Slocation As String
    ''' <summary>
    ''' Caricamento, like DisabilitaDaJalvevio below, has no initializer and therefore starts False.
    ''' </summary>
    Dim Caricamento As Boolean

    Dim ForzaTotaleRigo As Boolean = False
    ''' <summary>
    ''' This is the only Boolean flag here that starts True; the others start False.
    ''' </summary>
    Dim ControlloAliquotaNormativa As Boolean = True
    Dim DisabilitaDaJalvevio As Boolean

    ''' <summary>
    ''' TipoDoc starts as Nothing, not an empty string.
    ''' </summary>
    Dim TipoDoc As String

End Class
