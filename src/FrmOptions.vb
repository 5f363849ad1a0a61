''' <summary>
''' Options dialog for gear settings: it shows the shared accuracy, tooth count, connection type and
''' surface flags, lets the user edit them and hands the result to XML.SetOptions. Loading sets
''' bOptions True, fills captions through lang.GetText and then copies the shared values into the
''' controls. Every way of closing resets bOptions to False. Edited numbers are checked when their
''' field loses focus.
''' </summary>
Friend Class FrmOptions
	Dim eingabeOK As Boolean

	Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
		bOptions = False
		Me.Close()
	End Sub

	Private Sub FrmOptions_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		bOptions = False
	End Sub

	Private Sub FrmOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		bOptions = True
		InitForm()
		SetValues()
		eingabeOK = True
	End Sub

	Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
		Dim Success As Boolean
		' The combo's SelectedIndex is passed as the connection type. If saving fails, a message
		' appears but the dialog still closes.
		Success = XML.SetOptions(tfAccuracy.Text, tfToothCount.Text, cbPunkteVerbinden.SelectedIndex, cbUseToothCount.Checked, cbShowSurface.Checked)

		If Not Success Then
			MsgBox(lang.GetText("err_options"), MsgBoxStyle.OkOnly, msgboxHeadline)
		End If

		bOptions = False
		Me.Close()
	End Sub

	Private Sub TfAccuracy_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tfAccuracy.Enter
		' Selecting the whole text on entry lets typing replace the old value.
		tfAccuracy.SelectionStart = 0
		tfAccuracy.SelectionLength = Len(tfAccuracy.Text)
	End Sub

	Private Sub TfAccuracy_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tfAccuracy.LostFocus
		Dim notNumeric As Boolean
		Dim value As String
		' notNumeric is True when the text is not numeric.
		notNumeric = Not IsNumeric(tfAccuracy.Text)
		value = Testdezimal(tfAccuracy.Text)
		' Or evaluates both sides. Text such as "abc", "0" or "-2" reverts to the stored accuracy.
		If notNumeric Or Val(value) <= 0 Then
			tfAccuracy.Text = CStr(accuracy)
		End If
	End Sub

	Private Sub TfToothCount_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tfToothCount.Enter
		tfToothCount.SelectionStart = 0
		tfToothCount.SelectionLength = Len(tfToothCount.Text)
	End Sub

	Private Sub TfToothCount_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tfToothCount.LostFocus
		Dim notNumeric As Boolean
		Dim value As String
		notNumeric = Not IsNumeric(tfToothCount.Text)
		value = Testdezimal(tfToothCount.Text)
		If notNumeric Or Val(value) <= 0 Then
			tfToothCount.Text = CStr(toothCount)
		Else
			' Valid input is stored as a whole number: 12.7 becomes 13, because CInt rounds and
			' sends .5 cases to the nearest even number.
			tfToothCount.Text = CStr(CInt(Val(Testdezimal(tfToothCount.Text))))
		End If
	End Sub

	Private Sub InitForm()
		Text = lang.GetText("txt_Options")
		lblOptionsGear.Text = lang.GetText("txt_OptionsGear")
		lblOptionsGearBevelgear.Text = lang.GetText("txt_OptionsGearBevelgear")
		lblAccuracy.Text = lang.GetText("txt_Accuracy")
		lblToothCount.Text = lang.GetText("txt_ToothCount")
		lblPunkteVerbinden.Text = lang.GetText("txt_verbindenMit")
		cbShowSurface.Text = lang.GetText("txt_showSurface")
		OKButton.Text = lang.GetText("txt_OK")
		CancelButton_Renamed.Text = lang.GetText("txt_Abbrechen")
	End Sub

	Private Sub SetValues()
		' Commas are replaced with dots so the value shows with a dot whatever decimal separator
		' the culture uses.
		tfAccuracy.Text = accuracy.ToString.Replace(",", ".")
		tfToothCount.Text = CStr(toothCount)

		cbUseToothCount.Checked = useToothCount
		If cbUseToothCount.Checked Then
			tfToothCount.Enabled = True
		Else : tfToothCount.Enabled = False
		End If
		' Order matters: index 0 is spline and index 1 is arc, matching connectionType.
		cbPunkteVerbinden.Items.Add(lang.GetText("txt_Spline"))
		cbPunkteVerbinden.Items.Add(lang.GetText("txt_Kreisbogen"))

		cbShowSurface.Checked = showSurface

		Try
			' An out-of-range connectionType throws here. The handler then falls back to 0 in both
			' the combo and the shared value.
			cbPunkteVerbinden.SelectedIndex = connectionType
		Catch ex As Exception
			' Nicht gesetzt
			cbPunkteVerbinden.SelectedIndex = 0
			connectionType = 0
		End Try

		lblWarning.Text = ""
	End Sub

	Private Sub CbUseToothCount_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbUseToothCount.CheckedChanged
		If cbUseToothCount.Checked Then
			tfToothCount.Enabled = True
		Else : tfToothCount.Enabled = False
		End If
	End Sub
End Class
