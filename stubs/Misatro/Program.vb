' Stand-in for the desktop calculation program MISATRO2014.exe: shows the module and calculation file it was
' started with (-module=..., -calculationFile=...) in a window and writes the same line to stdout.
Imports System.Drawing

Module Program

    Sub Main(args() As String)
        Dim moduleName As String = ""
        Dim calculationFile As String = ""
        For Each arg As String In args
            If arg.StartsWith("-module=") Then
                moduleName = arg.Substring("-module=".Length)
            ElseIf arg.StartsWith("-calculationFile=") Then
                calculationFile = arg.Substring("-calculationFile=".Length).Trim(""""c)
            End If
        Next
        Dim line As String = "module=" & moduleName & " calculationFile=" & calculationFile
        Console.WriteLine(line)
        Console.Out.Flush()

        Dim form As New Form With {.Text = "MISATRO2014", .ClientSize = New Size(480, 90), .StartPosition = FormStartPosition.CenterScreen}
        form.Controls.Add(New Label With {.Text = line, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
        Application.Run(form)
    End Sub

End Module
