<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMessageGE
#Region "Windows Form-Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents LinkLabelGearEngineer As System.Windows.Forms.LinkLabel
	Friend WithEvents lblGE As System.Windows.Forms.Label
	Friend WithEvents lblFertigung As System.Windows.Forms.Label
	Friend WithEvents OKButton As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMessageGE))
		Me.LinkLabelGearEngineer = New System.Windows.Forms.LinkLabel()
		Me.lblGE = New System.Windows.Forms.Label()
		Me.lblFertigung = New System.Windows.Forms.Label()
		Me.OKButton = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'LinkLabelGearEngineer
		'
		Me.LinkLabelGearEngineer.Location = New System.Drawing.Point(13, 105)
		Me.LinkLabelGearEngineer.Name = "LinkLabelGearEngineer"
		Me.LinkLabelGearEngineer.Size = New System.Drawing.Size(390, 20)
		Me.LinkLabelGearEngineer.TabIndex = 7
		Me.LinkLabelGearEngineer.TabStop = True
		Me.LinkLabelGearEngineer.Text = "www.product-info.example"
		Me.LinkLabelGearEngineer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblGE
		'
		Me.lblGE.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblGE.BackColor = System.Drawing.SystemColors.Control
		Me.lblGE.Location = New System.Drawing.Point(13, 60)
		Me.lblGE.Name = "lblGE"
		Me.lblGE.Size = New System.Drawing.Size(390, 40)
		Me.lblGE.TabIndex = 6
		Me.lblGE.Text = "LblGE: Hinweis auf GE"
		'
		'lblFertigung
		'
		Me.lblFertigung.BackColor = System.Drawing.SystemColors.Control
		Me.lblFertigung.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFertigung.Location = New System.Drawing.Point(13, 13)
		Me.lblFertigung.Name = "lblFertigung"
		Me.lblFertigung.Size = New System.Drawing.Size(390, 40)
		Me.lblFertigung.TabIndex = 5
		Me.lblFertigung.Text = "lblfertigung: Hinweis keine Fertigung"
		'
		'OKButton
		'
		Me.OKButton.Location = New System.Drawing.Point(332, 139)
		Me.OKButton.Name = "OKButton"
		Me.OKButton.Size = New System.Drawing.Size(75, 23)
		Me.OKButton.TabIndex = 4
		Me.OKButton.Text = "OK"
		Me.OKButton.UseVisualStyleBackColor = True
		'
		'frmMessageGE
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(419, 174)
		Me.Controls.Add(Me.LinkLabelGearEngineer)
		Me.Controls.Add(Me.lblGE)
		Me.Controls.Add(Me.lblFertigung)
		Me.Controls.Add(Me.OKButton)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmMessageGE"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "frmMessageGE"
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
