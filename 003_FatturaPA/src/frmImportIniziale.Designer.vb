<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportIniziale
   Inherits DevExpress.XtraEditors.XtraForm

     'Form esegue il dispose della lista dei componenti.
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

    'Richiesto da Progettazione Windows Form'
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form'
    'Può essere modificata in Progettazione Windows Form'.  'Non modificarla nell'editor del codice'.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportIniziale))
        Me.cmdImportCSV = New DevExpress.XtraEditors.SimpleButton()
        Me.smallImageListStandard = New System.Windows.Forms.ImageList(Me.components)
        Me.cmbImportXML = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdImportXLSX = New DevExpress.XtraEditors.SimpleButton()
        Me.SuspendLayout()
        '
        'cmdImportCSV
        '
        Me.cmdImportCSV.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdImportCSV.ImageOptions.Image = CType(resources.GetObject("cmdImportCSV.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdImportCSV.ImageOptions.ImageIndex = 22
        Me.cmdImportCSV.ImageOptions.ImageList = Me.smallImageListStandard
        Me.cmdImportCSV.Location = New System.Drawing.Point(12, 55)
        Me.cmdImportCSV.Name = "cmdImportCSV"
        Me.cmdImportCSV.Size = New System.Drawing.Size(373, 29)
        Me.cmdImportCSV.TabIndex = 1
        Me.cmdImportCSV.Text = "Importa da file &csv"
        '
        'smallImageListStandard
        '
        Me.smallImageListStandard.ImageStream = CType(resources.GetObject("smallImageListStandard.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.smallImageListStandard.TransparentColor = System.Drawing.Color.Transparent
        Me.smallImageListStandard.Images.SetKeyName(0, "save.ico")
        Me.smallImageListStandard.Images.SetKeyName(1, "undo.ico")
        Me.smallImageListStandard.Images.SetKeyName(2, "delete.ico")
        Me.smallImageListStandard.Images.SetKeyName(3, "print.ico")
        Me.smallImageListStandard.Images.SetKeyName(4, "exit.ico")
        Me.smallImageListStandard.Images.SetKeyName(5, "filter.ico")
        Me.smallImageListStandard.Images.SetKeyName(6, "grid row insert.ico")
        Me.smallImageListStandard.Images.SetKeyName(7, "edit.ico")
        Me.smallImageListStandard.Images.SetKeyName(8, "eu1.jpg")
        Me.smallImageListStandard.Images.SetKeyName(9, "cambia_Modello.jpg")
        Me.smallImageListStandard.Images.SetKeyName(10, "grid row delete-2.ico")
        Me.smallImageListStandard.Images.SetKeyName(11, "db previous.ico")
        Me.smallImageListStandard.Images.SetKeyName(12, "invio.jpg")
        Me.smallImageListStandard.Images.SetKeyName(13, "zoom-2.ico")
        Me.smallImageListStandard.Images.SetKeyName(14, "clear.ico")
        Me.smallImageListStandard.Images.SetKeyName(15, "options.ico")
        Me.smallImageListStandard.Images.SetKeyName(16, "pen tool.ico")
        Me.smallImageListStandard.Images.SetKeyName(17, "email3.ico")
        Me.smallImageListStandard.Images.SetKeyName(18, "email2.ico")
        Me.smallImageListStandard.Images.SetKeyName(19, "Jalvevio4.ico")
        Me.smallImageListStandard.Images.SetKeyName(20, "parcellazione.ico")
        Me.smallImageListStandard.Images.SetKeyName(21, "fatturazione.ico")
        Me.smallImageListStandard.Images.SetKeyName(22, "doc excel.ico")
        Me.smallImageListStandard.Images.SetKeyName(23, "xml.ico")
        Me.smallImageListStandard.Images.SetKeyName(24, "fatturaxml.ico")
        '
        'cmbImportXML
        '
        Me.cmbImportXML.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbImportXML.ImageOptions.Image = CType(resources.GetObject("cmbImportXML.ImageOptions.Image"), System.Drawing.Image)
        Me.cmbImportXML.ImageOptions.ImageIndex = 24
        Me.cmbImportXML.ImageOptions.ImageList = Me.smallImageListStandard
        Me.cmbImportXML.Location = New System.Drawing.Point(12, 12)
        Me.cmbImportXML.Name = "cmbImportXML"
        Me.cmbImportXML.Size = New System.Drawing.Size(373, 29)
        Me.cmbImportXML.TabIndex = 0
        Me.cmbImportXML.Text = "Importa da file &xml"
        '
        'cmdImportXLSX
        '
        Me.cmdImportXLSX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdImportXLSX.ImageOptions.Image = CType(resources.GetObject("cmdImportXLSX.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdImportXLSX.ImageOptions.ImageIndex = 22
        Me.cmdImportXLSX.ImageOptions.ImageList = Me.smallImageListStandard
        Me.cmdImportXLSX.Location = New System.Drawing.Point(12, 98)
        Me.cmdImportXLSX.Name = "cmdImportXLSX"
        Me.cmdImportXLSX.Size = New System.Drawing.Size(373, 29)
        Me.cmdImportXLSX.TabIndex = 2
        Me.cmdImportXLSX.Text = "Importa da file &Excel (xlsx)"
        Me.cmdImportXLSX.Visible = False
        '
        'frmImportIniziale
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(397, 93)
        Me.Controls.Add(Me.cmdImportXLSX)
        Me.Controls.Add(Me.cmbImportXML)
        Me.Controls.Add(Me.cmdImportCSV)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.IconOptions.Icon = CType(resources.GetObject("frmImportIniziale.IconOptions.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportIniziale"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seleziona un metodo di import:"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdImportCSV As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents smallImageListStandard As System.Windows.Forms.ImageList
    Friend WithEvents cmbImportXML As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdImportXLSX As DevExpress.XtraEditors.SimpleButton
End Class
