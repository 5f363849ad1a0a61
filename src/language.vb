''' <summary>
''' Looks up translated texts in an INI file whose language section maps each key to a
''' semicolon-separated value, one column per language. Init finds the requested language name in
''' the ColumnName key and counts the semicolons before it to get the column number; GetText then
''' cuts that column out of a key's value. GetProperty reads raw values through the Win32
''' GetPrivateProfileString call and splits the buffer at NUL characters with StringToList and
''' SplitString.
''' </summary>
Friend Class language
    Private languageCode As Short
    Private INIFile As String
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    '*******************************************************************************
    '* Sprachspezifische Dateien laden                                             *
    '* Funktionserfolg: Sprachdaten lesbar = 1                                     *
    '* Parameter:langName=sprachname(DEUTSCH)                                      *
    '*           description=Dateiname=Sprachname                                  *
    '*******************************************************************************
    Public Sub Init(ByRef filename As String, ByRef langName As String)

        languageCode = 0
        INIFile = filename
        Dim columnname As String

        columnname = Me.GetProperty("ColumnName")
        If columnname <> "" Then
            If InStr(columnname, langName) <> -1 Then
                Dim i As Short
                ' When langName is absent, InStr gives 0 and the column stays 0. Example:
                ' ColumnName DEUTSCH;ENGLISH with ENGLISH gives position 9, with one ';' before
                ' it, so the code is 1.
                For i = 1 To InStr(columnname, langName)
                    If Mid(columnname, i, 1) = ";" Then languageCode += 1
                Next i
            End If
        End If
    End Sub


    Public Function GetText(ByRef Text As String) As String
        Dim Value As String
        Dim index As Short
        Dim i As Short, j As Short

        Value = Me.GetProperty(Text)
        If Value <> "" Then
            index = 0
            For i = 0 To languageCode - 1
                ' After languageCode passes, index is the position of the separator before the
                ' wanted column. Example: Ja;Yes;Oui with code 1 gives index 3 and j 6, so Mid
                ' returns Yes.
                index = InStr(index + 1, Value, ";")
            Next i
            ' With code 0 no ';' is searched and the text starts at the first character.
            j = InStr(index + 1, Value, ";") - 1
            ' No later ';' means this is the last column, which runs to the end of the value.
            If j = -1 Then j = Len(Value)
            Value = Mid(Value, index + 1, j - index)
            ' An empty column or a missing key falls back to the key text itself.
            If Value = "" Then Value = Text
        Else
            Value = Text
        End If

        GetText = Value

    End Function


    '********************************************************************************
    '* Einen Text aus der INI-Datei lesen                                           *
    '********************************************************************************
    '* Parameter:KeyText: zu lesender Name                                          *
    '* Funktionserfolg: eingelesener Text                                           *
    '********************************************************************************
    '  the GetPrivateProfileString returns the number of read chars,
    '  in order to test if the Key is not defined in the INI-file

    Private Function GetProperty(ByRef keyText As String) As String
        Dim Buffersize As Integer
        Dim ReturnedLen As Integer
        Dim Buffer As String
        Dim RetString() As String = Nothing

        Buffersize = 2000
        Buffer = Space(Buffersize)
        ReturnedLen = GetPrivateProfileString("language", keyText, "", Buffer, Buffersize, INIFile)

        ' The call returns the number of characters copied, which is 0 for a missing key because
        ' the default is empty; values longer than 2000 characters are cut.
        If ReturnedLen > 0 Then
            Call StringToList(Buffer, RetString)
            GetProperty = RetString(1)
        Else
            GetProperty = ""
        End If
    End Function


    Private Sub StringToList(ByRef Buffer As String, ByRef List1() As String)
        Dim i As Short, iCount As Short
        Dim Field(0) As String

        iCount = SplitString(Buffer, Field)
        ReDim List1(iCount)
        For i = 1 To iCount
            List1(i) = Field(i)
        Next i
    End Sub
    Private Function SplitString(ByRef Text As String, ByRef Field() As String) As Short
        Dim j As Short, k As Short
        Dim value As String
        ReDim Field(0)
        j = 0

        Do
            ' Pieces run between NULs and start at index 1, with Field(0) left unused, so
            ' RetString(1) is the value before the first NUL.
            k = InStr(j + 1, Text, Chr(0))
            If k = 0 Then Exit Do           'no more strings
            value = Mid(Text, j + 1, k - (j) - 1)
            If value = "" Then Exit Do           'empty strings does finish the List
            ReDim Preserve Field(UBound(Field) + 1)
            Field(UBound(Field)) = value
            j = k
        Loop
        SplitString = UBound(Field)

    End Function

End Class
