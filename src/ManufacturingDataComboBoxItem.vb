''' <summary>
''' Pairs a file name with a language key: ToString shows the text lang.GetText returns for the key,
''' and GetFileName returns the file name.
''' </summary>
Public Class ManufacturingDataComboBoxItem

    Public Sub New(ByVal text As String, ByVal tag As Object)
        Me.filename = text
        Me.langKey = tag
    End Sub
    Private langKey As String
    Private ReadOnly filename As String

    Public Overrides Function ToString() As String
        Return lang.GetText(langKey)
    End Function
    Public Function GetFileName() As String
        Return Me.filename
    End Function
End Class
