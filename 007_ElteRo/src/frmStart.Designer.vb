<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStart
	Inherits System.Windows.Forms.Form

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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStart))
		Me.cmdDisattiva = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.txtGuid = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.cmdEsci = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'cmdDisattiva
		'
		Me.cmdDisattiva.Location = New System.Drawing.Point(12, 100)
		Me.cmdDisattiva.Name = "cmdDisattiva"
		Me.cmdDisattiva.Size = New System.Drawing.Size(75, 23)
		Me.cmdDisattiva.TabIndex = 0
		Me.cmdDisattiva.Text = "Disattiva"
		Me.cmdDisattiva.UseVisualStyleBackColor = True
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(0, 65)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(79, 13)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "Codice licenza:"
		'
		'txtGuid
		'
		Me.txtGuid.BackColor = System.Drawing.Color.White
		Me.txtGuid.Location = New System.Drawing.Point(85, 62)
		Me.txtGuid.Name = "txtGuid"
		Me.txtGuid.ReadOnly = True
		Me.txtGuid.Size = New System.Drawing.Size(396, 20)
		Me.txtGuid.TabIndex = 1
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(0, 9)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(481, 50)
		Me.Label2.TabIndex = 3
		Me.Label2.Text = resources.GetString("Label2.Text")
		'
		'cmdEsci
		'
		Me.cmdEsci.Location = New System.Drawing.Point(406, 100)
		Me.cmdEsci.Name = "cmdEsci"
		Me.cmdEsci.Size = New System.Drawing.Size(75, 23)
		Me.cmdEsci.TabIndex = 4
		Me.cmdEsci.Text = "Esci"
		Me.cmdEsci.UseVisualStyleBackColor = True
		'
		'frmStart
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(493, 145)
		Me.Controls.Add(Me.cmdEsci)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.txtGuid)
		Me.Controls.Add(Me.cmdDisattiva)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmStart"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Licenza da disattivare:"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents cmdDisattiva As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents txtGuid As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents cmdEsci As System.Windows.Forms.Button

End Class
