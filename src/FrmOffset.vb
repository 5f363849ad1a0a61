''' <summary>
''' Asks the cutter radius and the run-outs at start and end before a gear is cut into a selected
''' face. The values are entered in mm and stored in cm, the unit of the part. Without a cutter radius no run-out is cut. bfrmOffset is True
''' while it is open and only OK clears abbruch.
''' </summary>
Friend Class FrmOffset

	Private Sub FrmOffset_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		bfrmOffset = True
		Text = lang.GetText("txt_Offset")
		lblFraeserRadius.Text = lang.GetText("txt_FraeserRadius")
		cbAuslaufAnfang.Text = lang.GetText("txt_AuslaufAnfang")
		cbAuslaufEnde.Text = lang.GetText("txt_AuslaufEnde")
		OKButton.Text = lang.GetText("txt_OK")
		CancelButton_Renamed.Text = lang.GetText("txt_Abbrechen")
		tfFraeserRadius.Text = CStr(fraeserRadius * 10)
		tfAuslauf1.Text = CStr(auslauf1 * 10)
		tfAuslauf2.Text = CStr(auslauf2 * 10)
	End Sub

	Private Sub FrmOffset_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		bfrmOffset = False
	End Sub

	Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
		Me.Close()
	End Sub

	Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
		Dim radius As String = Testdezimal(tfFraeserRadius.Text)
		Dim laenge1 As String = Testdezimal(tfAuslauf1.Text)
		Dim laenge2 As String = Testdezimal(tfAuslauf2.Text)
		If Not (IsNumeric(radius) And IsNumeric(laenge1) And IsNumeric(laenge2)) OrElse Val(radius) < 0 Or Val(laenge1) < 0 Or Val(laenge2) < 0 Then
			MsgBox(lang.GetText("err_offset"), MsgBoxStyle.OkOnly, msgboxHeadline)
			Exit Sub
		End If
		fraeserRadius = Val(radius) / 10
		auslauf1 = Val(laenge1) / 10
		auslauf2 = Val(laenge2) / 10
		auslaufAnfang = cbAuslaufAnfang.Checked
		auslaufEnde = cbAuslaufEnde.Checked
		abbruch = False
		Me.Close()
	End Sub
End Class
