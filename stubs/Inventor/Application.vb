' Stand-in for the Inventor API (Inventor is not available here): the application, add-in interface, transient objects.
Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace Inventor
    Public Interface ApplicationAddInServer
        Sub Activate(AddInSiteObject As ApplicationAddInSite, FirstTime As Boolean)
        Sub Deactivate()
        Sub ExecuteCommand(CommandID As Integer)
        ReadOnly Property Automation As Object
    End Interface

    Public Class ApplicationAddInSite
        Public ReadOnly Property Application As Application
        Public Sub New(app As Application)
            Application = app
        End Sub
    End Class

    Public Class Application
        Private Shared patched As Boolean
        ''' <summary>
        ''' Major starts at a fixed 28 here, unless Program sets it. Inventor reports the release
        ''' that is actually running.
        ''' </summary>
        Public ReadOnly Property SoftwareVersion As New SoftwareVersion
        Public ReadOnly Property SketchOptions As New SketchOptions
        Public ReadOnly Property UserInterfaceManager As New UserInterfaceManager
        Public ReadOnly Property CommandManager As CommandManager
        Public ReadOnly Property TransientObjects As New TransientObjects
        Public ReadOnly Property TransientGeometry As New TransientGeometry
        Public ReadOnly Property Documents As Documents
        Public Property Visible As Boolean = True
        ''' <summary>
        ''' This property is settable here, so the form assigns it directly. In Inventor it is
        ''' read-only, and a document becomes active through its Activate method.
        ''' </summary>
        Public Property ActiveDocument As Document

        Public Sub New()
            CommandManager = New CommandManager(Me)
            Documents = New Documents(Me)
            PatchReleaseComObject()
        End Sub

        Public ReadOnly Property ActiveDocumentType As DocumentTypeEnum
            Get
                If ActiveDocument Is Nothing Then Return DocumentTypeEnum.kUnknownDocumentObject
                Return ActiveDocument.DocumentType
            End Get
        End Property

        ' The sketch in edit, else the active document.
        Public ReadOnly Property ActiveEditObject As Object
            Get
                If ActiveDocument Is Nothing Then Return Nothing
                If ActiveDocument.EditObject IsNot Nothing Then Return ActiveDocument.EditObject
                Return ActiveDocument
            End Get
        End Property

        Public ReadOnly Property ActiveView As View
            Get
                If ActiveDocument Is Nothing Then Return Nothing
                Return ActiveDocument.View
            End Get
        End Property

        ' A template path naming the document type; Documents.Add reads the type from its extension.
        Public Function GetTemplateFile(DocumentType As DocumentTypeEnum, Optional SystemOfMeasure As SystemOfMeasureEnum = SystemOfMeasureEnum.kDefaultSystemOfMeasure, Optional DraftingStandard As DraftingStandardEnum = DraftingStandardEnum.kDefault_DraftingStandard, Optional DocumentSubType As Object = Nothing) As String
            ' This returns fixed relative paths and ignores the measure, standard and subtype
            ' arguments. Inventor returns full paths of installed templates and also covers types
            ' such as assemblies, which throw here.
            Select Case DocumentType
                Case DocumentTypeEnum.kPartDocumentObject : Return "Templates\Standard.ipt"
                Case DocumentTypeEnum.kDrawingDocumentObject : Return "Templates\Standard.idw"
            End Select
            Throw New ArgumentException("No template for " & DocumentType.ToString())
        End Function

        ' Marshal.ReleaseComObject refuses plain .NET objects; for this assembly's objects it returns 0.
        Private Shared Sub PatchReleaseComObject()
            If patched Then Return
            patched = True
            Dim harmony As New HarmonyLib.Harmony("Inventor.StandIn.ReleaseComObject")
            Dim prefix As New HarmonyLib.HarmonyMethod(GetType(Application).GetMethod(NameOf(ReleasePrefix), BindingFlags.NonPublic Or BindingFlags.Static))
            harmony.Patch(GetType(Marshal).GetMethod(NameOf(Marshal.ReleaseComObject), {GetType(Object)}), prefix)
        End Sub

        Private Shared Function ReleasePrefix(__args As Object(), ByRef __result As Integer) As Boolean
            Dim o As Object = __args(0)
            ' Objects of this assembly get 0 and skip the real method by returning False. Any
            ' other object runs the real method, which throws for objects that are not COM
            ' objects.
            If o IsNot Nothing AndAlso o.GetType().Assembly Is GetType(Application).Assembly Then
                __result = 0
                Return False
            End If
            Return True
        End Function
    End Class

    Public Class SoftwareVersion
        Public Property Major As Integer = 28
        Public Property Minor As Integer = 0
    End Class

    Public Class SketchOptions
        Public Property ProjectObjectsAsConstructionGeometry As Boolean = True
    End Class

    Public Class NameValueMap
        Private ReadOnly values As New Dictionary(Of String, Object)
        ''' <summary>
        ''' Values are kept only through this property. Inventor's NameValueMap also has Add(Name,
        ''' Value).
        ''' </summary>
        Public Property Value(Name As String) As Object
            Get
                Dim v As Object = Nothing
                values.TryGetValue(Name, v)
                Return v
            End Get
            Set(v As Object)
                values(Name) = v
            End Set
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return values.Count
            End Get
        End Property
    End Class

    ' Base of the stand-in's 1-based collections: Item by number, or by name where the items have one.
    ' Enumeration walks a snapshot, so items may be deleted inside For Each.
    Public Class ObjectList(Of T)
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As T
            Get
                If TypeOf Index Is String Then
                    For Each x As T In Items
                        If String.Equals(KeyOf(x), CStr(Index), StringComparison.Ordinal) Then Return x
                    Next
                    ' A name that no item carries gives Nothing here, where Inventor's collections
                    ' raise an error instead.
                    Return Nothing
                End If
                Dim i As Integer = CInt(Index)
                If i < 1 OrElse i > Items.Count Then Throw New ArgumentException("Index " & i & " is out of range 1.." & Items.Count)
                Return Items(i - 1)
            End Get
        End Property

        Friend Overridable Function KeyOf(x As T) As String
            Return CStr(CObj(x).Name)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class ObjectCollection
        Inherits ObjectList(Of Object)
        Public Sub Add(Obj As Object)
            Items.Add(Obj)
        End Sub
        Public Sub Clear()
            Items.Clear()
        End Sub
        Public Sub Remove(Index As Integer)
            Items.RemoveAt(Index - 1)
        End Sub
    End Class

    Public Class EdgeCollection
        Inherits ObjectCollection
    End Class

    Public Class Color
        Public Property Red As Integer
        Public Property Green As Integer
        Public Property Blue As Integer
        Public Property Opacity As Double = 1
        Public Overrides Function ToString() As String
            Return String.Format("RGB({0},{1},{2})", Red, Green, Blue)
        End Function
    End Class

    Public Class TransientObjects
        Public Function CreateObjectCollection(Optional ObjectsToAdd As Object = Nothing) As ObjectCollection
            Dim c As New ObjectCollection
            If ObjectsToAdd IsNot Nothing Then
                For Each o As Object In ObjectsToAdd
                    c.Add(o)
                Next
            End If
            Return c
        End Function
        Public Function CreateEdgeCollection(Optional ObjectsToAdd As Object = Nothing) As EdgeCollection
            Dim c As New EdgeCollection
            If ObjectsToAdd IsNot Nothing Then
                For Each o As Object In ObjectsToAdd
                    c.Add(o)
                Next
            End If
            Return c
        End Function
        Public Function CreateColor(Red As Integer, Green As Integer, Blue As Integer, Optional Opacity As Object = Nothing) As Color
            Return New Color With {.Red = Red, .Green = Green, .Blue = Blue, .Opacity = If(Opacity Is Nothing, 1.0, CDbl(Opacity))}
        End Function
        Public Function CreateNameValueMap() As NameValueMap
            Return New NameValueMap
        End Function
    End Class
End Namespace
