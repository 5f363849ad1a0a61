''' <summary>
''' On load, fills the loading label with localized text from lang.
''' </summary>
Public Class FrmEaLoadingInfo

    Private Sub FrmEaLoadingInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadingTextLabel.Text = lang.GetText("txt_eaLoading")
    End Sub

End Class
