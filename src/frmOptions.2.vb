Option Strict Off
Option Explicit On
Friend Class frmOptions
	Inherits System.Windows.Forms.Form
	Dim eingabeOK As Boolean
	
	Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
        INV.bOptions = False
        Me.Close()
	End Sub
	
    Private Sub frmOptions_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Clears the flag also when the dialog is closed from the title bar.
        INV.bOptions = False
    End Sub

    Private Sub frmOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        INV.bOptions = True
        initForm()
        setValues()
        eingabeOK = True
    End Sub
	
    Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
        Dim istOK As Boolean
        ' The dialog closes whether saving succeeds or not; a failure only shows a message.
        istOK = XML.SetOptions(Me.tfAccuracy.Text, Me.tfToothCount.Text, Me.cbPunkteVerbinden.SelectedIndex, Me.cbUseToothCount.Checked)
        If istOK = False Then
            MsgBox(lang.getText(("err_options")), , msgboxHeadline)
        End If
        INV.bOptions = False
        Me.Close()
    End Sub

    Private Sub tfAccuracy_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tfAccuracy.Enter
        tfAccuracy.SelectionStart = 0
        tfAccuracy.SelectionLength = Len(tfAccuracy.Text)
    End Sub

    Private Sub tfAccuracy_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tfAccuracy.LostFocus
        Dim tfValue As Boolean
        tfValue = Not IsNumeric(tfAccuracy.Text)
        ' Non-numeric, zero or negative input reverts to the stored accuracy.
        If tfValue Or Val(Allgemeines.testdezimal(tfAccuracy.Text)) <= 0 Then
            tfAccuracy.Text = accuracy
        End If
    End Sub

    Private Sub tfToothCount_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        tfToothCount.SelectionStart = 0
        tfToothCount.SelectionLength = Len(tfToothCount.Text)
    End Sub

    Private Sub tfToothCount_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tfToothCount.LostFocus
        Dim tfValue As Boolean
        tfValue = Not IsNumeric(tfToothCount.Text)
        If tfValue Or Val(Allgemeines.testdezimal(tfToothCount.Text)) <= 0 Then
            tfToothCount.Text = toothCount
        Else
            ' A fractional entry is rounded to a whole count; CInt rounds halves to even, so 12.5
            ' becomes 12.
            tfToothCount.Text = CInt(Val(Allgemeines.testdezimal(tfToothCount.Text)))
        End If

    End Sub

    Private Sub initForm()
        Me.Text = lang.getText(("txt_Options"))
        lblOptionsGear.Text = lang.getText(("txt_OptionsGear"))
        lblOptionsGearBevelgear.Text = lang.getText(("txt_OptionsGearBevelgear"))
        lblAccuracy.Text = lang.getText(("txt_Accuracy"))
        lblToothCount.Text = lang.getText(("txt_ToothCount"))
        lblPunkteVerbinden.Text = lang.getText(("txt_verbindenMit"))
        OKButton.Text = lang.getText(("txt_OK"))
        CancelButton_Renamed.Text = lang.getText(("txt_Abbrechen"))
    End Sub
    Private Sub setValues()
        tfAccuracy.Text = accuracy.ToString.Replace(",", ".")
        tfToothCount.Text = toothCount
        cbUseToothCount.Checked = useToothCount
        ' Set the enabled state directly, because CheckedChanged does not fire when Checked keeps
        ' its old value.
        If cbUseToothCount.Checked = True Then
            tfToothCount.Enabled = True
        Else
            tfToothCount.Enabled = False
        End If
        ' Order matters: SelectedIndex 0 means spline and 1 means arc, and that index is what gets
        ' saved.
        cbPunkteVerbinden.Items.Add(lang.getText(("txt_Spline")))
        cbPunkteVerbinden.Items.Add(lang.getText(("txt_Kreisbogen")))
        ' The list holds only two entries, so a stored connectionType outside 0 to 1 throws here;
        ' fall back to spline and reset the stored value.
        Try
            cbPunkteVerbinden.SelectedIndex = connectionType
        Catch ex As Exception
            cbPunkteVerbinden.SelectedIndex = 0
            connectionType = 0
        End Try
        lblWarning.Text = ""
    End Sub

    Private Sub cbUseToothCount_CheckedChanged(sender As Object, e As EventArgs) Handles cbUseToothCount.CheckedChanged
        If cbUseToothCount.Checked = True Then
            tfToothCount.Enabled = True
        Else
            tfToothCount.Enabled = False
        End If
    End Sub
End Class
