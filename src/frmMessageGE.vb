' Message form that shows two caller-supplied texts set through SetText, with the message-box
' headline as its title. INV.bMessageGE marks whether the form is open: Load sets it, and both
' FormClosed and the OK handler clear it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class frmMessageGE
    Inherits System.Windows.Forms.Form
	
	
    Private Sub FrmMessageGE_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        INV.bMessageGE = False
    End Sub
	
	Private Sub FrmMessageGE_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        INV.bMessageGE = True
        Call InitForm()
	End Sub
	
	Private Sub InitForm()
		Me.Text = msgboxHeadline
		Me.OKButton.Text = lang.getText("txt_OK")
	End Sub
	
	Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
		Me.Close()
        ' The flag is cleared here as well, so it is False after OK regardless of when FormClosed
        ' runs.
        INV.bMessageGE = False
	End Sub
	
	
    Private Sub LinkLabelGearEngineer_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelGearEngineer.LinkClicked
        LinkLabelGearEngineer.LinkVisited = True
        System.Diagnostics.Process.Start("http://www.product-info.example")
    End Sub
	
	Public Sub SetText(ByVal text1 As String, ByVal text2 As String)
		Me.lblFertigung.Text = text1
		Me.lblGE.Text = text2
    End Sub
End Class
