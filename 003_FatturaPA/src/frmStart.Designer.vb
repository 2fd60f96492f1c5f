<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStart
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStart))
        Me.openfiledialogDatabase = New System.Windows.Forms.OpenFileDialog()
        Me.Copyright = New System.Windows.Forms.Label()
        Me.Version = New System.Windows.Forms.Label()
        Me.ApplicationTitle = New System.Windows.Forms.Label()
        Me.lblConversioni = New System.Windows.Forms.Label()
        Me.PictureBoxOnda = New System.Windows.Forms.PictureBox()
        Me.PictureBoxLogo = New System.Windows.Forms.PictureBox()
        Me.TimerChiudi = New System.Windows.Forms.Timer(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PictureBoxOnda, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'openfiledialogDatabase
        '
        Me.openfiledialogDatabase.FileName = "Dati.mdb"
        Me.openfiledialogDatabase.Filter = "File Dati|*.mdb"
        '
        'Copyright
        '
        Me.Copyright.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Copyright.AutoSize = True
        Me.Copyright.BackColor = System.Drawing.Color.Transparent
        Me.Copyright.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Copyright.Location = New System.Drawing.Point(14, 173)
        Me.Copyright.Name = "Copyright"
        Me.Copyright.Size = New System.Drawing.Size(142, 15)
        Me.Copyright.TabIndex = 5
        Me.Copyright.Text = "Copyright Contoso Software"
        '
        'Version
        '
        Me.Version.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Version.AutoSize = True
        Me.Version.BackColor = System.Drawing.Color.Transparent
        Me.Version.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Version.Location = New System.Drawing.Point(14, 189)
        Me.Version.Name = "Version"
        Me.Version.Size = New System.Drawing.Size(58, 15)
        Me.Version.TabIndex = 4
        Me.Version.Text = "Versione "
        '
        'ApplicationTitle
        '
        Me.ApplicationTitle.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ApplicationTitle.AutoSize = True
        Me.ApplicationTitle.BackColor = System.Drawing.Color.Transparent
        Me.ApplicationTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplicationTitle.Location = New System.Drawing.Point(12, 139)
        Me.ApplicationTitle.Name = "ApplicationTitle"
        Me.ApplicationTitle.Size = New System.Drawing.Size(265, 29)
        Me.ApplicationTitle.TabIndex = 3
        Me.ApplicationTitle.Text = "Fatturazione Elettronica"
        Me.ApplicationTitle.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblConversioni
        '
        Me.lblConversioni.AutoSize = True
        Me.lblConversioni.Location = New System.Drawing.Point(14, 219)
        Me.lblConversioni.Name = "lblConversioni"
        Me.lblConversioni.Size = New System.Drawing.Size(238, 13)
        Me.lblConversioni.TabIndex = 8
        Me.lblConversioni.Text = "Verifica conversioni in corso. Attendere prego..."
        Me.lblConversioni.Visible = False
        '
        'PictureBoxOnda
        '
        Me.PictureBoxOnda.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBoxOnda.Image = CType(resources.GetObject("PictureBoxOnda.Image"), System.Drawing.Image)
        Me.PictureBoxOnda.InitialImage = CType(resources.GetObject("PictureBoxOnda.InitialImage"), System.Drawing.Image)
        Me.PictureBoxOnda.Location = New System.Drawing.Point(0, 0)
        Me.PictureBoxOnda.Name = "PictureBoxOnda"
        Me.PictureBoxOnda.Size = New System.Drawing.Size(478, 71)
        Me.PictureBoxOnda.TabIndex = 9
        Me.PictureBoxOnda.TabStop = False
        '
        'PictureBoxLogo
        '
        Me.PictureBoxLogo.Image = CType(resources.GetObject("PictureBoxLogo.Image"), System.Drawing.Image)
        Me.PictureBoxLogo.InitialImage = CType(resources.GetObject("PictureBoxLogo.InitialImage"), System.Drawing.Image)
        Me.PictureBoxLogo.Location = New System.Drawing.Point(0, 65)
        Me.PictureBoxLogo.Name = "PictureBoxLogo"
        Me.PictureBoxLogo.Size = New System.Drawing.Size(431, 71)
        Me.PictureBoxLogo.TabIndex = 10
        Me.PictureBoxLogo.TabStop = False
        '
        'TimerChiudi
        '
        Me.TimerChiudi.Interval = 1000
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'frmStart
        '
        Me.Appearance.BackColor = System.Drawing.Color.White
        Me.Appearance.Options.UseBackColor = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(478, 241)
        Me.ControlBox = False
        Me.Controls.Add(Me.PictureBoxLogo)
        Me.Controls.Add(Me.PictureBoxOnda)
        Me.Controls.Add(Me.lblConversioni)
        Me.Controls.Add(Me.Copyright)
        Me.Controls.Add(Me.Version)
        Me.Controls.Add(Me.ApplicationTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.IconOptions.Icon = CType(resources.GetObject("frmStart.IconOptions.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStart"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PictureBoxOnda, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents openfiledialogDatabase As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Copyright As System.Windows.Forms.Label
    Friend WithEvents Version As System.Windows.Forms.Label
    Friend WithEvents ApplicationTitle As System.Windows.Forms.Label
    Friend WithEvents lblConversioni As System.Windows.Forms.Label
    Friend WithEvents PictureBoxOnda As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxLogo As System.Windows.Forms.PictureBox
    Friend WithEvents TimerChiudi As System.Windows.Forms.Timer
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
