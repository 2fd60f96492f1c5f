' Provides fields, the constructor and disposal for a user control: two tables, one per party
' side, each with an integer count column; a two-entry module combo; and three connection settings
' read from the registry.
Imports quaviRel
Imports System.ComponentModel
Imports DevExpress.Printing.Core
Imports System.Drawing.Printing

Partial Public Class frmElencoFattureContabilita
    Inherits System.Windows.Forms.UserControl

    'Richiesto da Progettazione Windows Form

    Dim TabellaCedenti As New DataTable
    Dim TabellaCessionari As New DataTable
    Dim StringaTuttiCedenti As String = "Tutti"
    Dim StringaTuttiCessionari As String = "Tutti"
    ''' <summary>
    ''' GetSetting reads the value when the instance is built, and a missing key gives the
    ''' empty-string default rather than an error.
    ''' </summary>
    Dim DBAziendaJalvevio As String = GetSetting("JalvevioUI", "Costanti", "DBAzienda", "")
    Dim DbAziendaGestionale As String = GetSetting("FatturazioneUI", "Costanti", "Connessione", "")
    Dim DbAziendaParcellazione As String = GetSetting("ParcellazioneUI", "Costanti", "Connessione", "")
    Dim NomeFileStampato As String = ""
    Dim CARICA As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' The name column has no type given, so it holds String.
        TabellaCedenti.Columns.AddRange({New DataColumn("CONTA", GetType(Integer)), New DataColumn("CEDENTI")})
        TabellaCessionari.Columns.AddRange({New DataColumn("CONTA", GetType(Integer)), New DataColumn("CESSIONARI")})
        cmbModulo.Items.AddRange({"Ministeriale", "AssoSoftware"})
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Owned components are released only on an explicit Dispose call, not during
            ' finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
