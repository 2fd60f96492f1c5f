<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportaCSV
    Inherits DevExpress.XtraEditors.XtraForm

    Public Sub New()
        InitializeComponent()
    End Sub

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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportaCSV))
        Me.cmdGeneraFileEsempio = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdImporta = New DevExpress.XtraEditors.SimpleButton()
        Me.UiGroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkIntestazioni = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.gbFile = New System.Windows.Forms.GroupBox()
        Me.txtDesc = New System.Windows.Forms.RichTextBox()
        Me.FolderBrowserDialogCSV = New System.Windows.Forms.FolderBrowserDialog()
        Me.optFilesO = New System.Windows.Forms.RadioButton()
        Me.optTuttiF = New System.Windows.Forms.RadioButton()
        Me.UiGroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PBar = New System.Windows.Forms.ProgressBar()
        Me.UiGroupBox2.SuspendLayout()
        Me.gbFile.SuspendLayout()
        Me.UiGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdGeneraFileEsempio
        '
        Me.cmdGeneraFileEsempio.Location = New System.Drawing.Point(11, 15)
        Me.cmdGeneraFileEsempio.Name = "cmdGeneraFileEsempio"
        Me.cmdGeneraFileEsempio.Size = New System.Drawing.Size(129, 36)
        Me.cmdGeneraFileEsempio.TabIndex = 32
        Me.cmdGeneraFileEsempio.Text = "&Genera file di esempio"
        '
        'cmdImporta
        '
        Me.cmdImporta.Location = New System.Drawing.Point(403, 71)
        Me.cmdImporta.Name = "cmdImporta"
        Me.cmdImporta.Size = New System.Drawing.Size(129, 36)
        Me.cmdImporta.TabIndex = 30
        Me.cmdImporta.Text = "&Importa"
        '
        'UiGroupBox2
        '
        Me.UiGroupBox2.Controls.Add(Me.chkIntestazioni)
        Me.UiGroupBox2.Controls.Add(Me.cmdImporta)
        Me.UiGroupBox2.Controls.Add(Me.Label3)
        Me.UiGroupBox2.Location = New System.Drawing.Point(9, -5)
        Me.UiGroupBox2.Name = "UiGroupBox2"
        Me.UiGroupBox2.Size = New System.Drawing.Size(569, 112)
        Me.UiGroupBox2.TabIndex = 33
        Me.UiGroupBox2.TabStop = False
        '
        'chkIntestazioni
        '
        Me.chkIntestazioni.Checked = True
        Me.chkIntestazioni.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIntestazioni.Location = New System.Drawing.Point(209, 83)
        Me.chkIntestazioni.Name = "chkIntestazioni"
        Me.chkIntestazioni.Size = New System.Drawing.Size(188, 23)
        Me.chkIntestazioni.TabIndex = 31
        Me.chkIntestazioni.Text = "Escludi prima riga (Titoli colonne)"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(14, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(532, 65)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'gbFile
        '
        Me.gbFile.Controls.Add(Me.txtDesc)
        Me.gbFile.Location = New System.Drawing.Point(6, 327)
        Me.gbFile.Name = "gbFile"
        Me.gbFile.Size = New System.Drawing.Size(572, 307)
        Me.gbFile.TabIndex = 0
        Me.gbFile.TabStop = False
        Me.gbFile.Text = "Elenco files importabili:"
        '
        'txtDesc
        '
        Me.txtDesc.BackColor = System.Drawing.SystemColors.Window
        Me.txtDesc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDesc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDesc.Location = New System.Drawing.Point(3, 17)
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.ReadOnly = True
        Me.txtDesc.Size = New System.Drawing.Size(566, 287)
        Me.txtDesc.TabIndex = 9
        Me.txtDesc.Text = ""
        '
        'optFilesO
        '
        Me.optFilesO.Checked = True
        Me.optFilesO.Location = New System.Drawing.Point(173, 23)
        Me.optFilesO.Name = "optFilesO"
        Me.optFilesO.Size = New System.Drawing.Size(173, 19)
        Me.optFilesO.TabIndex = 36
        Me.optFilesO.TabStop = True
        Me.optFilesO.Text = "Solo campi obbligatori (4 files)"
        '
        'optTuttiF
        '
        Me.optTuttiF.Location = New System.Drawing.Point(359, 23)
        Me.optTuttiF.Name = "optTuttiF"
        Me.optTuttiF.Size = New System.Drawing.Size(173, 19)
        Me.optTuttiF.TabIndex = 37
        Me.optTuttiF.Text = "Tutti i campi (20 files)"
        '
        'UiGroupBox1
        '
        Me.UiGroupBox1.Controls.Add(Me.Label2)
        Me.UiGroupBox1.Controls.Add(Me.optTuttiF)
        Me.UiGroupBox1.Controls.Add(Me.optFilesO)
        Me.UiGroupBox1.Controls.Add(Me.cmdGeneraFileEsempio)
        Me.UiGroupBox1.Location = New System.Drawing.Point(9, 105)
        Me.UiGroupBox1.Name = "UiGroupBox1"
        Me.UiGroupBox1.Size = New System.Drawing.Size(569, 223)
        Me.UiGroupBox1.TabIndex = 38
        Me.UiGroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(554, 161)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'PBar
        '
        Me.PBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBar.Location = New System.Drawing.Point(6, 637)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(572, 17)
        Me.PBar.TabIndex = 39
        '
        'frmImportaCSV
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(586, 659)
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.UiGroupBox2)
        Me.Controls.Add(Me.UiGroupBox1)
        Me.Controls.Add(Me.gbFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.IconOptions.Icon = CType(resources.GetObject("frmImportaCSV.IconOptions.Icon"), System.Drawing.Icon)
        Me.IconOptions.Image = CType(resources.GetObject("frmImportaCSV.IconOptions.Image"), System.Drawing.Image)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportaCSV"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import fatture da file .CSV"
        Me.UiGroupBox2.ResumeLayout(False)
        Me.gbFile.ResumeLayout(False)
        Me.UiGroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdGeneraFileEsempio As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdImporta As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents UiGroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents gbFile As System.Windows.Forms.GroupBox
    Friend WithEvents FolderBrowserDialogCSV As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents optFilesO As System.Windows.Forms.RadioButton
    Friend WithEvents optTuttiF As System.Windows.Forms.RadioButton
    Friend WithEvents txtDesc As System.Windows.Forms.RichTextBox
    Friend WithEvents chkIntestazioni As System.Windows.Forms.CheckBox
    Friend WithEvents UiGroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents PBar As ProgressBar
End Class
