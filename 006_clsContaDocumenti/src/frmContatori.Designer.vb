<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmContatori
    Inherits DevExpress.XtraEditors.XtraForm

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

    'NOTA: la procedura che segue è obbligatoria per Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla  nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmContatori))
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ColumnAnno = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnNumero = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnDisponibili = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnDifferenza = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.lblProgramma = New System.Windows.Forms.Label()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GridControl1.Location = New System.Drawing.Point(3, 35)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(588, 412)
        Me.GridControl1.TabIndex = 12
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ColumnAnno, Me.ColumnNumero, Me.ColumnDisponibili, Me.ColumnDifferenza})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'ColumnAnno
        '
        Me.ColumnAnno.AppearanceCell.Options.UseTextOptions = True
        Me.ColumnAnno.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ColumnAnno.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.ColumnAnno.AppearanceHeader.Options.UseTextOptions = True
        Me.ColumnAnno.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ColumnAnno.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.ColumnAnno.Caption = "Anno"
        Me.ColumnAnno.FieldName = "Anno"
        Me.ColumnAnno.Name = "ColumnAnno"
        Me.ColumnAnno.OptionsColumn.AllowEdit = False
        Me.ColumnAnno.OptionsColumn.AllowMove = False
        Me.ColumnAnno.Visible = True
        Me.ColumnAnno.VisibleIndex = 0
        Me.ColumnAnno.Width = 69
        '
        'ColumnNumero
        '
        Me.ColumnNumero.AppearanceCell.Options.UseTextOptions = True
        Me.ColumnNumero.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ColumnNumero.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.ColumnNumero.AppearanceHeader.Options.UseTextOptions = True
        Me.ColumnNumero.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ColumnNumero.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.ColumnNumero.Caption = "Numero"
        Me.ColumnNumero.FieldName = "Numero"
        Me.ColumnNumero.Name = "ColumnNumero"
        Me.ColumnNumero.OptionsColumn.AllowEdit = False
        Me.ColumnNumero.OptionsColumn.AllowMove = False
        Me.ColumnNumero.Visible = True
        Me.ColumnNumero.VisibleIndex = 1
        Me.ColumnNumero.Width = 147
        '
        'ColumnDisponibili
        '
        Me.ColumnDisponibili.AppearanceCell.Options.UseTextOptions = True
        Me.ColumnDisponibili.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ColumnDisponibili.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.ColumnDisponibili.AppearanceHeader.Options.UseTextOptions = True
        Me.ColumnDisponibili.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ColumnDisponibili.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.ColumnDisponibili.Caption = "Disponibili"
        Me.ColumnDisponibili.FieldName = "Disponibili"
        Me.ColumnDisponibili.Name = "ColumnDisponibili"
        Me.ColumnDisponibili.OptionsColumn.AllowEdit = False
        Me.ColumnDisponibili.OptionsColumn.AllowMove = False
        Me.ColumnDisponibili.Visible = True
        Me.ColumnDisponibili.VisibleIndex = 2
        Me.ColumnDisponibili.Width = 160
        '
        'ColumnDifferenza
        '
        Me.ColumnDifferenza.AppearanceCell.Options.UseTextOptions = True
        Me.ColumnDifferenza.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ColumnDifferenza.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.ColumnDifferenza.AppearanceHeader.Options.UseTextOptions = True
        Me.ColumnDifferenza.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ColumnDifferenza.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.ColumnDifferenza.Caption = "Differenza"
        Me.ColumnDifferenza.FieldName = "Differenza"
        Me.ColumnDifferenza.Name = "ColumnDifferenza"
        Me.ColumnDifferenza.OptionsColumn.AllowEdit = False
        Me.ColumnDifferenza.OptionsColumn.AllowMove = False
        Me.ColumnDifferenza.Visible = True
        Me.ColumnDifferenza.VisibleIndex = 3
        Me.ColumnDifferenza.Width = 187
        '
        'lblProgramma
        '
        Me.lblProgramma.AutoSize = True
        Me.lblProgramma.Location = New System.Drawing.Point(12, 9)
        Me.lblProgramma.Name = "lblProgramma"
        Me.lblProgramma.Size = New System.Drawing.Size(175, 13)
        Me.lblProgramma.TabIndex = 11
        Me.lblProgramma.Text = "Numero documenti per anno solare:"
        '
        'frmContatori
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(596, 450)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.lblProgramma)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmContatori"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Contatore documenti"
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblProgramma As System.Windows.Forms.Label
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ColumnAnno As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColumnNumero As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColumnDisponibili As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColumnDifferenza As DevExpress.XtraGrid.Columns.GridColumn
End Class
