' Reads key=value lines from a text stream into a dictionary and serves lookups, either strict or
' with a default value.
Imports System.IO

Public Class Properties
    Private ReadOnly m_Properties As New Dictionary(Of String, String)
    Private Sub Add(ByVal key As String, ByVal value As String)
        m_Properties.Add(key, value)
    End Sub
    Public Sub Load(ByRef sr As StreamReader)
        While sr.Peek <> -1
            Dim line As String = sr.ReadLine
            ' Skips empty lines, comment lines starting with # and lines without =.
            If (line = Nothing) OrElse (line.Length = 0) OrElse _
               (line.StartsWith("#"c)) OrElse (Not line.Contains("="c)) Then Continue While
            Dim key As String = line.Split("=")(0)
            ' Only the text between the first and second = becomes the value, so "a=b=c" stores
            ' "b".
            Dim value As String = line.Split("=")(1)
            ' Dictionary.Add throws on a duplicate key, so a repeated key aborts the load.
            Me.Add(key, value)
        End While
    End Sub
    Public Function GetProperty(ByVal key As String) As String
        ' A missing key throws KeyNotFoundException; use the overload with defValue to avoid that.
        Return m_Properties.Item(key)
    End Function
    Public Function GetProperty(ByVal key As String, ByVal defValue As String) As String
        Dim theValue As String = Nothing
        m_Properties.TryGetValue(key, theValue)
        If theValue = Nothing Then theValue = defValue
        Return theValue
    End Function
End Class
