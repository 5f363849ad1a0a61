<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmEaLoadingInfo
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEaLoadingInfo))
        Image1 = New PictureBox()
        LoadingTextLabel = New Label()
        CType(Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Image1
        ' 
        Image1.Image = CType(resources.GetObject("Image1.Image"), Image)
        Image1.Location = New Point(166, 12)
        Image1.Name = "Image1"
        Image1.Size = New Size(168, 100)
        Image1.SizeMode = PictureBoxSizeMode.Zoom
        Image1.TabIndex = 23
        Image1.TabStop = False
        ' 
        ' LoadingTextLabel
        ' 
        LoadingTextLabel.Font = New Font("Microsoft Sans Serif", 20.25F, FontStyle.Bold)
        LoadingTextLabel.Location = New Point(25, 130)
        LoadingTextLabel.Name = "LoadingTextLabel"
        LoadingTextLabel.Size = New Size(450, 31)
        LoadingTextLabel.TabIndex = 24
        LoadingTextLabel.Text = "eAssistant wird gestartet."
        LoadingTextLabel.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' FrmEaLoadingInfo
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(494, 194)
        ControlBox = False
        Controls.Add(LoadingTextLabel)
        Controls.Add(Image1)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Margin = New Padding(4, 3, 4, 3)
        MaximizeBox = False
        MinimizeBox = False
        Name = "FrmEaLoadingInfo"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        TopMost = True
        CType(Image1, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Public WithEvents Image1 As PictureBox
    Friend WithEvents LoadingTextLabel As Label
End Class
