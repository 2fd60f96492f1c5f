<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AllegatiDoc
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AllegatiDoc))
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.UiGroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdSeleziona = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdScansiona = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdApri = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdElimina = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdRinomina = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdSalvaConNome = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCarica = New DevExpress.XtraEditors.SimpleButton()
        Me.FileSystemWatcher1 = New System.IO.FileSystemWatcher()
        Me.TimerS = New System.Windows.Forms.Timer(Me.components)
        Me.UiGroupBox1.SuspendLayout()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ListView2
        '
        Me.ListView2.AllowDrop = True
        Me.ListView2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView2.HideSelection = False
        Me.ListView2.Location = New System.Drawing.Point(3, 3)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(637, 332)
        Me.ListView2.TabIndex = 0
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.Tile
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Allegato"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Dimensione"
        '
        'UiGroupBox1
        '
        Me.UiGroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UiGroupBox1.Controls.Add(Me.cmdSeleziona)
        Me.UiGroupBox1.Controls.Add(Me.cmdScansiona)
        Me.UiGroupBox1.Controls.Add(Me.cmdApri)
        Me.UiGroupBox1.Controls.Add(Me.cmdElimina)
        Me.UiGroupBox1.Controls.Add(Me.cmdRinomina)
        Me.UiGroupBox1.Controls.Add(Me.cmdSalvaConNome)
        Me.UiGroupBox1.Controls.Add(Me.cmdCarica)
        Me.UiGroupBox1.Location = New System.Drawing.Point(6, 341)
        Me.UiGroupBox1.Name = "UiGroupBox1"
        Me.UiGroupBox1.Size = New System.Drawing.Size(633, 83)
        Me.UiGroupBox1.TabIndex = 1
        Me.UiGroupBox1.TabStop = False
        '
        'cmdSeleziona
        '
        Me.cmdSeleziona.ImageOptions.Image = CType(resources.GetObject("cmdSeleziona.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdSeleziona.Location = New System.Drawing.Point(108, 23)
        Me.cmdSeleziona.Name = "cmdSeleziona"
        Me.cmdSeleziona.Size = New System.Drawing.Size(28, 36)
        Me.cmdSeleziona.TabIndex = 1
        '
        'cmdScansiona
        '
        Me.cmdScansiona.ImageOptions.Image = CType(resources.GetObject("cmdScansiona.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdScansiona.Location = New System.Drawing.Point(15, 23)
        Me.cmdScansiona.Name = "cmdScansiona"
        Me.cmdScansiona.Size = New System.Drawing.Size(93, 36)
        Me.cmdScansiona.TabIndex = 0
        Me.cmdScansiona.Text = "Scansiona"
        '
        'cmdApri
        '
        Me.cmdApri.ImageOptions.Image = CType(resources.GetObject("cmdApri.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdApri.Location = New System.Drawing.Point(248, 23)
        Me.cmdApri.Name = "cmdApri"
        Me.cmdApri.Size = New System.Drawing.Size(84, 36)
        Me.cmdApri.TabIndex = 3
        Me.cmdApri.Text = "Apri"
        '
        'cmdElimina
        '
        Me.cmdElimina.ImageOptions.Image = CType(resources.GetObject("cmdElimina.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdElimina.Location = New System.Drawing.Point(535, 23)
        Me.cmdElimina.Name = "cmdElimina"
        Me.cmdElimina.Size = New System.Drawing.Size(82, 36)
        Me.cmdElimina.TabIndex = 6
        Me.cmdElimina.Text = "Elimina"
        '
        'cmdRinomina
        '
        Me.cmdRinomina.ImageOptions.Image = CType(resources.GetObject("cmdRinomina.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdRinomina.Location = New System.Drawing.Point(447, 23)
        Me.cmdRinomina.Name = "cmdRinomina"
        Me.cmdRinomina.Size = New System.Drawing.Size(82, 36)
        Me.cmdRinomina.TabIndex = 5
        Me.cmdRinomina.Text = "Rinomina"
        '
        'cmdSalvaConNome
        '
        Me.cmdSalvaConNome.ImageOptions.Image = CType(resources.GetObject("cmdSalvaConNome.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdSalvaConNome.Location = New System.Drawing.Point(338, 23)
        Me.cmdSalvaConNome.Name = "cmdSalvaConNome"
        Me.cmdSalvaConNome.Size = New System.Drawing.Size(103, 36)
        Me.cmdSalvaConNome.TabIndex = 4
        Me.cmdSalvaConNome.Text = "Salva con nome"
        '
        'cmdCarica
        '
        Me.cmdCarica.ImageOptions.Image = CType(resources.GetObject("cmdCarica.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdCarica.Location = New System.Drawing.Point(159, 23)
        Me.cmdCarica.Name = "cmdCarica"
        Me.cmdCarica.Size = New System.Drawing.Size(82, 36)
        Me.cmdCarica.TabIndex = 2
        Me.cmdCarica.Text = "Carica"
        '
        'FileSystemWatcher1
        '
        Me.FileSystemWatcher1.EnableRaisingEvents = True
        Me.FileSystemWatcher1.SynchronizingObject = Me
        '
        'TimerS
        '
        Me.TimerS.Interval = 1000
        '
        'AllegatiDoc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.UiGroupBox1)
        Me.Controls.Add(Me.ListView2)
        Me.Name = "AllegatiDoc"
        Me.Size = New System.Drawing.Size(643, 427)
        Me.UiGroupBox1.ResumeLayout(False)
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents UiGroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSalvaConNome As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCarica As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdElimina As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdRinomina As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdApri As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents FileSystemWatcher1 As System.IO.FileSystemWatcher
    Friend WithEvents cmdScansiona As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TimerS As System.Windows.Forms.Timer
    Friend WithEvents cmdSeleziona As DevExpress.XtraEditors.SimpleButton

End Class
