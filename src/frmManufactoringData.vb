''' <summary>
''' Dialog for manufacturing-data options. The caller fills the combo box through SetTemplates,
''' shows the form, then reads the chosen template's file name through GetSelectedTemplateFileName.
''' The shared flag bManufactoringDataOptions is True while the form is loaded and is reset by every
''' closing path. OK saves the inverted checkbox state through XML.SetManufactoringdataOptions. Even
''' when saving fails and a message is shown, it still closes with DialogResult.OK.
''' </summary>
Friend Class FrmManufactoringdata
    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
        bManufactoringDataOptions = False
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
        Dim showDialog As Boolean
        ' The checkbox is inverted: checking it stores False for showing the dialog.
        showDialog = Not Me.ShowManufacturingDataDialogCheckBox.Checked

        If Not XML.SetManufactoringdataOptions(showDialog) Then
            MsgBox(lang.getText("err_options"), MsgBoxStyle.OkOnly, msgboxHeadline)
        End If
        bManufactoringDataOptions = False
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub frmManufactoringdata_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        bManufactoringDataOptions = False
    End Sub

    Private Sub frmManufactoringdata_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        bManufactoringDataOptions = True
        Call InitForm()
    End Sub

    Private Sub InitForm()
        Me.Text = lang.getText("txt_ManufactoringDataOptionsDialog")
        Me.TemplateSelectionLabel.Text = lang.getText("txt_TemplateSelectionLabel")
        Me.ShowManufacturingDataDialogCheckBox.Text = lang.getText("txt_ShowManufactoringDataDialog")
        Me.OKButton.Text = lang.getText("txt_OK")
        Me.CancelButton_Renamed.Text = lang.getText("txt_Abbrechen")
    End Sub

    Public Sub SetTemplates(ByRef templatesArrayList As ArrayList)
        Dim i As Integer
        templatesList = templatesArrayList
        For i = 0 To templatesList.Count - 1
            TemplateSelectionComboBox.Items.Add(templatesList(i))
        Next i
        ' An empty list makes this assignment throw, since index 0 does not exist.
        TemplateSelectionComboBox.SelectedIndex = 0
    End Sub

    Public Function GetSelectedTemplateFileName() As String
        ' TryCast yields Nothing for an item of another type, and calling GetFileName on it then
        ' throws NullReferenceException.
        Return TryCast(TemplateSelectionComboBox.SelectedItem, ManufacturingDataComboBoxItem).GetFileName()
    End Function

    Private templatesList As ArrayList
End Class
