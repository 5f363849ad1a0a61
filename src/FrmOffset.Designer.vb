<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOffset
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Public WithEvents lblFraeserRadius As System.Windows.Forms.Label
    Public WithEvents tfFraeserRadius As System.Windows.Forms.TextBox
    Public WithEvents cbAuslaufAnfang As System.Windows.Forms.CheckBox
    Public WithEvents tfAuslauf1 As System.Windows.Forms.TextBox
    Public WithEvents cbAuslaufEnde As System.Windows.Forms.CheckBox
    Public WithEvents tfAuslauf2 As System.Windows.Forms.TextBox
    Public WithEvents OKButton As System.Windows.Forms.Button
    Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmOffset))
        Me.lblFraeserRadius = New System.Windows.Forms.Label
        Me.tfFraeserRadius = New System.Windows.Forms.TextBox
        Me.cbAuslaufAnfang = New System.Windows.Forms.CheckBox
        Me.tfAuslauf1 = New System.Windows.Forms.TextBox
        Me.cbAuslaufEnde = New System.Windows.Forms.CheckBox
        Me.tfAuslauf2 = New System.Windows.Forms.TextBox
        Me.OKButton = New System.Windows.Forms.Button
        Me.CancelButton_Renamed = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblFraeserRadius
        '
        Me.lblFraeserRadius.Location = New System.Drawing.Point(12, 15)
        Me.lblFraeserRadius.Name = "lblFraeserRadius"
        Me.lblFraeserRadius.Size = New System.Drawing.Size(160, 20)
        Me.lblFraeserRadius.TabIndex = 0
        '
        'tfFraeserRadius
        '
        Me.tfFraeserRadius.Location = New System.Drawing.Point(180, 12)
        Me.tfFraeserRadius.Name = "tfFraeserRadius"
        Me.tfFraeserRadius.Size = New System.Drawing.Size(80, 20)
        Me.tfFraeserRadius.TabIndex = 1
        '
        'cbAuslaufAnfang
        '
        Me.cbAuslaufAnfang.Location = New System.Drawing.Point(12, 43)
        Me.cbAuslaufAnfang.Name = "cbAuslaufAnfang"
        Me.cbAuslaufAnfang.Size = New System.Drawing.Size(160, 20)
        Me.cbAuslaufAnfang.TabIndex = 2
        '
        'tfAuslauf1
        '
        Me.tfAuslauf1.Location = New System.Drawing.Point(180, 42)
        Me.tfAuslauf1.Name = "tfAuslauf1"
        Me.tfAuslauf1.Size = New System.Drawing.Size(80, 20)
        Me.tfAuslauf1.TabIndex = 3
        '
        'cbAuslaufEnde
        '
        Me.cbAuslaufEnde.Location = New System.Drawing.Point(12, 73)
        Me.cbAuslaufEnde.Name = "cbAuslaufEnde"
        Me.cbAuslaufEnde.Size = New System.Drawing.Size(160, 20)
        Me.cbAuslaufEnde.TabIndex = 4
        '
        'tfAuslauf2
        '
        Me.tfAuslauf2.Location = New System.Drawing.Point(180, 72)
        Me.tfAuslauf2.Name = "tfAuslauf2"
        Me.tfAuslauf2.Size = New System.Drawing.Size(80, 20)
        Me.tfAuslauf2.TabIndex = 5
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(94, 108)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(80, 25)
        Me.OKButton.TabIndex = 6
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton_Renamed.Location = New System.Drawing.Point(180, 108)
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(80, 25)
        Me.CancelButton_Renamed.TabIndex = 7
        '
        'FrmOffset
        '
        Me.AcceptButton = Me.OKButton
        Me.CancelButton = Me.CancelButton_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(274, 145)
        Me.Controls.Add(Me.lblFraeserRadius)
        Me.Controls.Add(Me.tfFraeserRadius)
        Me.Controls.Add(Me.cbAuslaufAnfang)
        Me.Controls.Add(Me.tfAuslauf1)
        Me.Controls.Add(Me.cbAuslaufEnde)
        Me.Controls.Add(Me.tfAuslauf2)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmOffset"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
