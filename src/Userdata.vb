''' <summary>
''' Dialog for entering access data. On load it sets bUserdata to True, fills the captions from
''' lang.GetText, and shows the current user and password. OK passes both texts and the checkbox
''' state to SetUserData, and shows the err_userdata message if that returns False. Cancel only
''' closes the form. Command1 sets earegistered to True while calling OpenURL with register, then
''' sets it back to False. Every close path, including FormClosed, leaves bUserdata False. Entering
''' either text box selects its whole contents, so typing replaces the value.
''' </summary>
Friend Class Userdata

	Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
		bUserdata = False
		Me.Close()

	End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		earegistered = True
		OpenURL(register, False)
        earegistered = False
        bUserdata = False
        Me.Close()
    End Sub
	
	Private Sub Userdata_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		bUserdata = False
	End Sub
	
	Private Sub Userdata_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		bUserdata = True
		InitForm()
		Text1.Text = user
		Text2.Text = password
	End Sub
	
	Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
        If SetUserData(Text1.Text, Text2.Text, Check1.Checked) = False Then MsgBox(lang.GetText("err_userdata"), MsgBoxStyle.OkOnly, msgboxHeadline)
		bUserdata = False
		Me.Close()
	End Sub
	
	Private Sub Text2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text2.Enter
		Text2.SelectionStart = 0
		Text2.SelectionLength = Len(Text2.Text)
	End Sub
	
	Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
		Text1.SelectionStart = 0
		Text1.SelectionLength = Len(Text1.Text)
	End Sub
	Private Sub InitForm()
		Label3.Text = lang.GetText("txt_Zugangsdaten")

		Label1.Text = lang.GetText("txt_Benutzer")
		Label2.Text = lang.GetText("txt_Passwort")
		Check1.Text = lang.GetText("txt_permanent")
		Command1.Text = lang.GetText("txt_Zugang_request")
		OKButton.Text = lang.GetText("txt_OK")
		CancelButton_Renamed.Text = lang.GetText("txt_Abbrechen")
	End Sub


End Class
