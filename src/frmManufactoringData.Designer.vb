<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmManufactoringdata
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmManufactoringdata))
        Me.TemplateSelectionLabel = New System.Windows.Forms.Label()
        Me.ShowManufacturingDataDialogCheckBox = New System.Windows.Forms.CheckBox()
        Me.TemplateSelectionComboBox = New System.Windows.Forms.ComboBox()
        Me.CancelButton_Renamed = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TemplateSelectionLabel
        '
        Me.TemplateSelectionLabel.AutoSize = True
        Me.TemplateSelectionLabel.Location = New System.Drawing.Point(13, 13)
        Me.TemplateSelectionLabel.Name = "TemplateSelectionLabel"
        Me.TemplateSelectionLabel.Size = New System.Drawing.Size(138, 13)
        Me.TemplateSelectionLabel.TabIndex = 1
        Me.TemplateSelectionLabel.Text = "txt_TemplateSelectionLabel"
        '
        'ShowManufacturingDataDialogCheckBox
        '
        Me.ShowManufacturingDataDialogCheckBox.AutoSize = True
        Me.ShowManufacturingDataDialogCheckBox.Location = New System.Drawing.Point(16, 57)
        Me.ShowManufacturingDataDialogCheckBox.Name = "ShowManufacturingDataDialogCheckBox"
        Me.ShowManufacturingDataDialogCheckBox.Size = New System.Drawing.Size(191, 17)
        Me.ShowManufacturingDataDialogCheckBox.TabIndex = 3
        Me.ShowManufacturingDataDialogCheckBox.Text = "txt_ShowManufactoringDataDialog"
        Me.ShowManufacturingDataDialogCheckBox.UseVisualStyleBackColor = True
        '
        'TemplateSelectionComboBox
        '
        Me.TemplateSelectionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TemplateSelectionComboBox.FormattingEnabled = True
        Me.TemplateSelectionComboBox.Location = New System.Drawing.Point(78, 10)
        Me.TemplateSelectionComboBox.Name = "TemplateSelectionComboBox"
        Me.TemplateSelectionComboBox.Size = New System.Drawing.Size(410, 21)
        Me.TemplateSelectionComboBox.TabIndex = 2
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelButton_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelButton_Renamed.Location = New System.Drawing.Point(388, 52)
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(100, 25)
        Me.CancelButton_Renamed.TabIndex = 5
        Me.CancelButton_Renamed.Text = "Abbrechen"
        Me.CancelButton_Renamed.UseVisualStyleBackColor = False
        '
        'OKButton
        '
        Me.OKButton.BackColor = System.Drawing.SystemColors.Control
        Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OKButton.Location = New System.Drawing.Point(282, 52)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OKButton.Size = New System.Drawing.Size(100, 25)
        Me.OKButton.TabIndex = 4
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = False
        '
        'frmManufactoringdata
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(505, 96)
        Me.Controls.Add(Me.TemplateSelectionLabel)
        Me.Controls.Add(Me.ShowManufacturingDataDialogCheckBox)
        Me.Controls.Add(Me.TemplateSelectionComboBox)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.Controls.Add(Me.OKButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmManufactoringdata"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmManufactoringdata"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TemplateSelectionLabel As System.Windows.Forms.Label
    Friend WithEvents ShowManufacturingDataDialogCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TemplateSelectionComboBox As System.Windows.Forms.ComboBox
    Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
    Public WithEvents OKButton As System.Windows.Forms.Button
End Class
