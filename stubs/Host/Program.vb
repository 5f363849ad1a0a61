' Stand-in host: does Inventor's part for the add-in (Inventor is not available here): reads the settings, loads and activates the add-in.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

Module Program
	Public Const AddInProgId As String = "obtevan.obtevan"

	<STAThread>
	Sub Main(args As String())
		' A setting gives it another Inventor version: INVENTOR_VERSION or --version=NN, default 28.
		Dim version As Integer = 28
		Dim addinPath As String = Nothing, savePath As String = Nothing, exitAfter As Boolean = False
		Dim macro As New List(Of String)
		If Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("INVENTOR_VERSION")) Then version = CInt(Environment.GetEnvironmentVariable("INVENTOR_VERSION"))
		For Each a As String In args
			If a.StartsWith("--version=") Then
				version = CInt(a.Substring(10))
			ElseIf a.StartsWith("--addin=") Then
				addinPath = a.Substring(8)
			ElseIf a.StartsWith("--save=") Then
				savePath = a.Substring(7)
			ElseIf a = "--exit" Then
				exitAfter = True
			ElseIf Not a.StartsWith("--") Then
				macro.Add(a)
			End If
		Next

		Application.EnableVisualStyles()
		AddHandler Application.ThreadException, Sub(s, e) Fail("ui", e.Exception)
		Dim app As New Inventor.Application()
		app.SoftwareVersion.Major = version

		Dim addInType As Type = Nothing
		If addinPath IsNot Nothing Then
			addInType = FindAddInType(Path.GetFullPath(addinPath))
		Else
			' obtevan.dll beside the host, else any DLL of that folder whose class carries the ProgId
			Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
			Dim files As New List(Of String) From {Path.Combine(dir, "obtevan.dll")}
			files.AddRange(Directory.GetFiles(dir, "*.dll"))
			For Each f As String In files
				If addInType Is Nothing AndAlso File.Exists(f) Then
					Try
						addInType = FindAddInType(f)
					Catch ex As Exception
					End Try
				End If
			Next
		End If
		If addInType Is Nothing Then
			Console.Error.WriteLine("no class with ProgId " & AddInProgId & " found")
			Environment.Exit(2)
		End If

		Dim addIn As Inventor.ApplicationAddInServer = CType(Activator.CreateInstance(addInType), Inventor.ApplicationAddInServer)
		Try
			addIn.Activate(New Inventor.ApplicationAddInSite(app), True)
			Say("activated")
		Catch ex As Exception
			Fail("activate", ex)
		End Try
		Application.Run(New HostForm(app, addIn, macro, savePath, exitAfter))
	End Sub

	Private Function FindAddInType(file As String) As Type
		For Each t As Type In Assembly.LoadFrom(file).GetExportedTypes()
			Dim p As ProgIdAttribute = CType(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)
			If p IsNot Nothing AndAlso p.Value = AddInProgId Then Return t
		Next
		Return Nothing
	End Function

	''' <summary>One line per step on stdout, so that tries can be scripted.</summary>
	Public Sub Say(line As String)
		Console.WriteLine(line)
		Console.Out.Flush()
	End Sub

	Public Sub Fail([step] As String, ex As Exception)
		If TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing Then ex = ex.InnerException
		Say("error " & [step] & ": " & ex.GetType().Name & ": " & ex.Message)
		Console.Error.WriteLine(ex.ToString())
		Environment.ExitCode = 1
	End Sub
End Module
