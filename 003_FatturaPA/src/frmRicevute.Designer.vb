<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRicevute
    Inherits DevExpress.XtraEditors.XtraForm

    'Form esegue l’override del metodo Dispose per pulire l’elenco dei componenti.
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

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRicevute))
        Me.FrmElencoFattureContabilita = New FatturaPA.frmElencoFattureContabilita()
        Me.SuspendLayout()
        '
        'FrmElencoFattureContabilita
        '
        Me.FrmElencoFattureContabilita.BackColor = System.Drawing.Color.White
        Me.FrmElencoFattureContabilita.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmElencoFattureContabilita.Location = New System.Drawing.Point(0, 0)
        Me.FrmElencoFattureContabilita.Name = "FrmElencoFattureContabilita"
        Me.FrmElencoFattureContabilita.Size = New System.Drawing.Size(1234, 531)
        Me.FrmElencoFattureContabilita.TabIndex = 0
        '
        'frmRicevute
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1234, 531)
        Me.Controls.Add(Me.FrmElencoFattureContabilita)
        Me.IconOptions.Icon = CType(Resources.GetObject("frmRicevute.IconOptions.Icon"), System.Drawing.Icon)
        Me.Name = "frmRicevute"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Registra fatture elettroniche"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FrmElencoFattureContabilita As frmElencoFattureContabilita
End Class
