' Shared constants, global settings and Win32 helpers that the add-in uses to open calculation
' modules, help documents and files. OpenModul first looks up a saved calculation file and then
' either starts the desktop executable under misatroPath with command-line arguments or hands a
' URL to OpenURL. OpenURL can enumerate top-level windows, and EnumWindowsProc records matching
' handles and flags in module fields that OpenURL resets before each enumeration and reads
' afterwards. Pause waits while pumping window messages, and the other helpers read environment
' variables, turn a decimal comma into a dot and load the language table.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Xml.XPath
Imports System.Reflection


Module Allgemeines
    Public Const INIFile As String = "eAssistantXML.xml"
    Public Const TABLEFile As String = "Manufacturingdata"
    Public Const TABLEFileZW As String = "ManufacturingdataZW"
    Public Const TABLEFileBG As String = "ManufacturingdataBG"
    Public Const TABLEFileSpiralBG As String = "ManufacturingdataSpiralBG"
    Public Const TABLEFileSG As String = "ManufacturingdataEinzelrad"
    Public Const TABLEFileZahnstange As String = "ManufacturingdataZahnstange"
    Public Const TABLEFileZahnstangeRitzel As String = "ManufacturingdataZahnstangeRitzel"
    Public Const TABLEFileGearTrain As String = "ManufacturingdataGearTrain"
    Public Const TABLEFileHirth As String = "ManufacturingdataHirth"
    Public Const LANGFile As String = "language.csv"
    Public Const version As String = "Version 9.6"
    Public Const release As String = "10/2023"
    Public Const copyright As String = "1998 - 2023"
    Public Const CADtypeSW As String = "SolidWorks"
    Public Const CADTypeSE As String = "Solid Edge"
    Public Const CADTypeIN As String = "Inventor"

    ''' <summary>
    ''' Consecutive integer codes 0 to 8, one per constant, so each name maps to a distinct value.
    ''' </summary>
    Public Const GEARS As Integer = 0
    Public Const ZAHNWELLEN As Integer = 1
    Public Const BEVELGEARS As Integer = 2
    Public Const SINGLEGEAR As Integer = 3
    Public Const GEARRACK As Integer = 4
    Public Const GEARRACKPINION As Integer = 5
    Public Const GEARTRAIN As Integer = 6
    Public Const HIRTHCONNECTION As Integer = 7
    Public Const PLANETARYGEARTRAIN As Integer = 8

    Public Const CADName As String = "IN"
    Public Const TestCadNummer As Integer = 7777
    Public Const Cadnummer As Integer = 337

    Public Const PlugInVers As Short = 19
    Public Const TestVer As Short = 1


    Public msgboxHeadline As String
    Public readErrorText As String

    Public lang As language
    Public langtype As String
    Public activeLang As String
    Public domain As String
    Public languagePath As String
    Public basePath As String
    Public objINIXML As XmlDocument
    Public user As String
    Public password As String
    Public register As String
    Public eassistanthelp As String

    Public nodecimalplaces As Short

    Public gear As ClGear
    Public bevelgear As ClBevelgear
    Public shaft As ClShaft
    Public profil As ClProfil
    Public hirth As ClHirth
    Public xPathNavigator As XPathNavigator

    ''' <summary>
    ''' ANSI entry point; a return value of 32 or less means failure, which OpenFile tests.
    ''' </summary>
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Public Declare Function GetDesktopWindow Lib "user32" () As Integer

    Public Declare Function EnumWindows Lib "user32" (ByVal lpEnumFunc As EnumWindowsProcDelegate, ByVal lParam As Integer) As Boolean

    ''' <summary>
    ''' OpenURL sets this to True and clears it only when the user declines to close an already open
    ''' module; the address is opened only while it is True.
    ''' </summary>
    Public start As Boolean
    ''' <summary>
    ''' Handle of the last window whose title contains Project Manager; 0 means the latest
    ''' enumeration found none.
    ''' </summary>
    Public ProjectMWindow As Integer
    ''' <summary>
    ''' Win32 close message; it is posted, so the target window closes through its own message loop
    ''' and not before PostMessage returns.
    ''' </summary>
    Private Const WM_CLOSE As Integer = 16

    Public Delegate Function EnumWindowsProcDelegate(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean


    Public Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Public Declare Function GetWindowTextLength Lib "user32" Alias "GetWindowTextLengthA" (ByVal hwnd As Integer) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" Alias "SetForegroundWindow" (ByVal hwnd As Integer) As Integer
    Public Declare Function PostMessage Lib "user32.dll" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Declare Function GetForegroundWindow Lib "user32" () As Integer
    Public Declare Function GetEnvironmentVariable Lib "kernel32" Alias "GetEnvironmentVariableA" (ByVal lpName As String, ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

    Public earegistered As Boolean
    ''' <summary>
    ''' Handles captured by EnumWindowsProc; foundOpenModul tells whether eAWindow was set during
    ''' the latest enumeration.
    ''' </summary>
    Public InventorWindow As Integer
    Public eAWindow As Integer
    Public foundOpenModul As Boolean
    Public calcfile As String
    Public fileError As Boolean

    Public accuracy As Double
    Public connectionType As Integer
    Public useToothCount As Boolean
    Public toothCount As Integer
    Public showSurface As Boolean
    Public misatroVersion As Boolean
    Public misatroPath As String
    Public tempDir As String
    Public projectObjectsAsConstructionGeometry As Boolean
    Public showManufactoringdataDialog As Boolean

    ''' <summary>
    ''' Fills a 255-character buffer with null characters and cuts it at the first null; the API
    ''' return value is ignored, so the result depends only on where that first null lies.
    ''' </summary>
    Public Function GetEnvironmentVar(ByRef sName As String) As String
        Dim buffer As String = New String(Chr(0), 255)
        GetEnvironmentVariable(sName, buffer, Len(buffer))
        If InStr(1, buffer, vbNullChar) > 0 Then buffer = Left(buffer, InStr(1, buffer, vbNullChar) - 1)
        Return buffer
    End Function

    ''' <summary>
    ''' Replaces the shared lang object and loads the language table from language.csv beside the
    ''' application executable.
    ''' </summary>
    Public Function InitLang(ByRef langtype As String) As Boolean
        lang = New language()
        lang.Init(My.Application.Info.DirectoryPath & "\language.csv", langtype)
    End Function

    Public Function Pi() As Double
        ' atan(1) equals π/4, so this yields π to double precision.
        Return 4 * Math.Atan(1)
    End Function

    ''' <summary>
    ''' Opens a calculation module, in the desktop tool when misatroVersion is set and as a web page
    ''' otherwise. A saved calculation file is looked up only when calcType is given.
    ''' </summary>
    Public Sub OpenModul(ByRef moduleName As String, ByRef free As Boolean, Optional ByVal calcType As String = "", Optional ByRef data As String = "", Optional ByRef hstype As Short = 0)
        'Obtain saved calculation file
        Dim calculationFile As String
        ' Without a calcType no saved file is looked up, so both launch paths below run without a
        ' calculation file.
        If calcType <> "" Then
            calculationFile = XML.SavedData(data, calcType, hstype)
        Else
            calculationFile = ""
        End If

        If misatroVersion Then
            Dim moduleinternalName As String
            ' A nonzero hstype is appended to the internal name as text, so hstype 2 turns an
            ' internal name X into X2.
            If hstype = 0 Then
                moduleinternalName = XML.GetInternalModulName(moduleName)
            Else
                moduleinternalName = XML.GetInternalModulName(moduleName) & hstype
            End If
            Dim p As Process = New Process()

            p.StartInfo.WorkingDirectory = misatroPath
            p.StartInfo.FileName = "MISATRO2014.exe"
            If calculationFile = "" Then
                p.StartInfo.Arguments = "-module=" & moduleinternalName
            Else
                ' The file path is wrapped in double quotes so a path with spaces stays one
                ' argument.
                p.StartInfo.Arguments = "-module=" & moduleinternalName & " -calculationFile=""" & calculationFile & """"
            End If

            p.Start()
            ' Dispose only frees this Process object; the started program keeps running and is not
            ' waited for.
            p.Dispose()
        Else

            Dim target As String
            ' Free modules open without the open-window check; the others pass check True so
            ' OpenURL first looks for an already running module.
            If free Then
                target = XML.GetCallPathFree(moduleName)
                OpenURL(target)
            Else
                ' Both branches call GetCallPathModul; with no saved file it receives an empty
                ' file name.
                If calculationFile = "" Then
                    target = XML.GetCallPathModul(moduleName, "")
                    OpenURL(target, True)
                Else
                    target = XML.GetCallPathModul(moduleName, calculationFile)
                    OpenURL(target, True)
                End If
            End If
        End If
    End Sub
    Public Sub OpenHelp()
        If misatroVersion Then
            ' typ 1 lets OpenFile show the PDF-specific message when no program is associated with
            ' the file.
            OpenFile(misatroPath & "\help\" & langtype & "\MISATROHandbuch.pdf", 1)

        Else
            OpenURL(eassistanthelp)
        End If
    End Sub

    Public Sub OpenFile(ByRef adr As String, Optional ByVal typ As Integer = 0)

        Dim shellResult As Integer
        Dim desk As Integer
        desk = GetDesktopWindow()
        shellResult = ShellExecute(desk, "open", adr, "", "", 1)
        ' ShellExecute returns a value above 32 on success, and 31 means no application is
        ' associated with the file type. Example: a result of 2 with typ 1 fails the first test
        ' and shows the generic message.
        If shellResult = 31 And typ = 1 Then
            MsgBox(lang.GetText("err_HelpPDFOpen"), , msgboxHeadline)
        ElseIf shellResult <= 32 Then
            MsgBox(lang.GetText("err_HelpOpen"), , msgboxHeadline)
        End If
    End Sub

    Public Sub OpenURL(ByRef adr As String, Optional ByRef check As Boolean = False)
        Dim shellResult As Integer
        Dim desk As Integer
        ' Any runtime error jumps to the label at the end, so the sub returns without a message.
        On Error GoTo schluss
        ' These fields are outputs of EnumWindowsProc and must be reset before enumerating, or
        ' handles from an earlier call would be reused.
        ProjectMWindow = 0
        start = True
        foundOpenModul = False
        If check Then EnumWindows(AddressOf EnumWindowsProc, 0)


        ' After the reset above only the enumeration can set foundOpenModul, so this prompt
        ' appears only when check was True; the window matched by CADTypeIN is brought forward so
        ' the question shows over it.
        If earegistered Then
            If foundOpenModul Then
                SetForegroundWindow(InventorWindow)
                If MsgBox(lang.GetText("msg_open_modul") & vbNewLine & lang.GetText("msg_close_or_not"), MsgBoxStyle.OkCancel, lang.GetText("msg_close_modul")) = vbOK Then
                    ' The close message goes to the found module window, and the one-second pause
                    ' gives it time to close before the new address opens.
                    PostMessage(eAWindow, WM_CLOSE, 0, 0)
                    Pause(1)
                Else
                    start = False
                End If
            End If
        End If
        If start = True Then
            Dim j As Short
            ' Turns every backslash into a slash; one character replaces one, so the length stays
            ' the same and j keeps indexing correctly. Because adr is ByRef, the caller's variable
            ' also gets the slashes, and since j is a Short, an address longer than 32767
            ' characters overflows and ends the sub through the error handler.
            For j = 1 To Len(adr)
                If Mid(adr, j, 1) = "\" Then
                    adr = Left(adr, j - 1) + "/" + Microsoft.VisualBasic.Right(adr, Len(adr) - j)
                End If
            Next j
            ' Without a found Project Manager window, or when no check ran, the desktop is the
            ' parent; otherwise the current foreground window is used and the found window is
            ' brought to the front first.
            If ProjectMWindow = 0 Or Not check Then
                desk = GetDesktopWindow()
            Else
                desk = GetForegroundWindow()
                SetForegroundWindow(ProjectMWindow) ' Auswahl von Project Editor
                Pause(1)
            End If
            shellResult = ShellExecute(desk, "open", adr, "", "", 1)
            Pause(1)
        End If
schluss:
    End Sub
    ''' <summary>
    ''' EnumWindows calls this once per top-level window. The length plus one passed to
    ''' GetWindowText counts the terminating null, so the whole title fits the space-filled buffer.
    ''' A later match overwrites an earlier one, so each handle holds the last matching window, and
    ''' returning True keeps the enumeration going over all windows.
    ''' </summary>
    Public Function EnumWindowsProc(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean
        Dim winLength As Integer
        Dim winBuffer As String
        winLength = GetWindowTextLength(hwnd)
        winBuffer = Space(winLength)
        GetWindowText(hwnd, winBuffer, winLength + 1)
        If InStr(winBuffer, Allgemeines.CADTypeIN) > 0 Then
            InventorWindow = hwnd
        End If
        ' The title is lowercased and compared without case, so any capitalization of the fixed
        ' title text matches.
        If InStr(winBuffer.ToLower, "eassistant - galbedor technology gmbh", CompareMethod.Text) > 0 Then
            foundOpenModul = True
            eAWindow = hwnd
        End If
        If InStr(winBuffer, "Project Manager") > 0 Then ' Finden des Project Editors
            ProjectMWindow = hwnd
        End If

        EnumWindowsProc = True
    End Function
    ''' <summary>
    ''' Waits the given number of seconds while processing window messages, so the form stays
    ''' responsive; it busy-loops and returns no value. Example: starting at 86399.5 with Timer now
    ''' at 0.3 gives (0.3 - 86399.5 + 86400) Mod 86400 = 0.8 seconds elapsed.
    ''' </summary>
    Public Function Pause(ByRef Pausenlänge As Double)
        Dim Pausenstart As Double
        Pausenstart = Microsoft.VisualBasic.DateAndTime.Timer
        ' Timer starts again at 0 at midnight, so the elapsed time is taken modulo one day.
        Do While (Microsoft.VisualBasic.DateAndTime.Timer - Pausenstart + 86400) Mod 86400 < Pausenlänge
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Function
    ''' <summary>
    ''' Replaces only the first comma with a dot, so 12,5 becomes 12.5 and 1,2,3 becomes 1.2,3. The
    ''' Mid statement writes into the ByRef argument, so the caller's string changes as well.
    ''' </summary>
    Public Function Testdezimal(ByRef Zeichen As String) As String
        Dim Komma As Short
        Const Punkt As String = "."
        Dim Strich As String = ","

        Komma = CShort(InStr(1, Zeichen, Strich))
        If Komma > 0 Then Mid(Zeichen, Komma, 1) = Punkt
        Return Zeichen
    End Function
End Module
