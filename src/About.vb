''' <summary>
''' Shows the add-in's version, release and copyright; bAbout is True while it is open.
''' </summary>
Friend Class About

	Private Sub About_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		bAbout = True
		If misatroVersion Then
			Text = lang.GetText("Mnu_About_MISATRO")
		Else
			Text = lang.GetText("Mnu_About")
		End If
		lblHeadline.Text = msgboxHeadline
		lblVersion.Text = version & " (" & release & ")"
		lblCopyright.Text = "© " & copyright
		OKButton.Text = lang.GetText("txt_OK")
	End Sub

	Private Sub About_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		bAbout = False
	End Sub

	Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
		Me.Close()
	End Sub
End Class
