' Test helpers: the add-in activated in the Inventor stand-in as the stand-in host does it, and the
' answering of the windows a job opens.
Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh settings file (copied again from the shipped one by IniXML), a new stand-in application and
''' the add-in activated in it, its buttons run by their internal names.
''' </summary>
Friend NotInheritable Class AddIn
    Implements IDisposable

    Public ReadOnly App As New Inventor.Application
    Private ReadOnly server As Inventor.ApplicationAddInServer = New Global.obtevan.obtevan.obtevan

    Public Shared ReadOnly Property SettingsFile As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "eAssistant", "eAssistantXML.xml")
        End Get
    End Property

    Public Sub New(Optional version As Integer = 28, Optional keepSettings As Boolean = False)
        If Not keepSettings AndAlso File.Exists(SettingsFile) Then File.Delete(SettingsFile)
        If File.Exists(StartedFile) Then File.Delete(StartedFile)
        App.SoftwareVersion.Major = version
        server.Activate(New Inventor.ApplicationAddInSite(App), True)
    End Sub

    Public Sub Run(internalName As String)
        App.CommandManager.ControlDefinitions.Item(internalName).Execute()
    End Sub

    ''' <summary>
    ''' Puts a calculation file from tests/data where the buttons read it.
    ''' </summary>
    Public Shared Sub UseCalculation(name As String)
        File.Copy(Path.Combine(AppContext.BaseDirectory, "data", name), calcfile.Replace("\", "/"), True)
    End Sub

    Private Shared ReadOnly StartedFile As String = Path.Combine(System.Environment.GetEnvironmentVariable("HOME"), "started.txt")

    ''' <summary>
    ''' What the fake xdg-open or MISATRO2014.exe of tests/run.sh was started with, waited for up to
    ''' 3 s as they run detached; Nothing if it was not started.
    ''' </summary>
    Public Shared Function Started(program As String) As String
        For i = 1 To 30
            If File.Exists(StartedFile) Then
                Dim line = File.ReadAllLines(StartedFile).FirstOrDefault(Function(l) l.StartsWith(program & " "))
                If line IsNot Nothing Then Return line.Substring(program.Length + 1)
            End If
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    Public Shared Function ReadCalculation(name As String) As String
        Return File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "data", name))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Deactivate()
    End Sub
End Class

''' <summary>
''' Answers the modal windows that open while it lives: a message box is recorded with its text and
''' answered with the button named by the next answer (else its first button); another modal form is
''' recorded by its name and handed to the next answer if that is an Action(Of Form), else closed.
''' </summary>
Friend NotInheritable Class Dialogs
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly answers As Queue(Of Object)
    Private ReadOnly seen As New HashSet(Of Form)
    Private WithEvents timer As New Timer With {.Interval = 100}

    Public Sub New(ParamArray answers() As Object)
        Me.answers = New Queue(Of Object)(answers)
        timer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible OrElse Not f.Modal OrElse seen.Contains(f) Then Continue For
            seen.Add(f)
            Dim reply As Object = If(answers.Count > 0, answers.Dequeue(), Nothing)
            Dim text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim form As Form = f
            If text IsNot Nothing Then
                Texts.Add(CStr(text.GetValue(f)))
                Dim button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = CStr(reply))
                If button Is Nothing Then button = f.Controls.OfType(Of Button)().First()
                f.BeginInvoke(New MethodInvoker(AddressOf button.PerformClick))
            Else
                Texts.Add(f.Name)
                Dim act = TryCast(reply, Action(Of Form))
                If act Is Nothing Then act = Sub(x) x.Close()
                f.BeginInvoke(New MethodInvoker(Sub() act(form)))
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
        timer.Dispose()
    End Sub
End Class
