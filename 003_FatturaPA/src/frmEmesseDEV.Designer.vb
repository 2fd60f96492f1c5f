<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmesseDEV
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

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEmesseDEV))
        Me.FrmInvioMassivo = New FatturaPA.frmInvioMassivoXMLDEV()
        Me.SuspendLayout()
        '
        'FrmInvioMassivo
        '
        Me.FrmInvioMassivo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmInvioMassivo.Location = New System.Drawing.Point(0, 0)
        Me.FrmInvioMassivo.Name = "FrmInvioMassivo"
        Me.FrmInvioMassivo.Size = New System.Drawing.Size(1093, 491)
        Me.FrmInvioMassivo.TabIndex = 0
        '
        'frmEmesseDEV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1093, 491)
        Me.Controls.Add(Me.FrmInvioMassivo)
        Me.IconOptions.Image = CType(resources.GetObject("frmEmesseDEV.IconOptions.Image"), System.Drawing.Image)
        Me.Name = "frmEmesseDEV"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Invio documenti"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FrmInvioMassivo As frmInvioMassivoXMLDEV
End Class
