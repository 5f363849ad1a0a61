' Stand-in for the Inventor API (Inventor is not available here): documents, selection, reference keys, properties.
Imports System.Text

Namespace Inventor
    ' Base of the objects that live in a document: attribute sets and reference keys.
    Public MustInherit Class DocumentObject
        Friend Doc As Document
        Friend Deleted As Boolean
        Private sets As AttributeSets

        Public ReadOnly Property AttributeSets As AttributeSets
            Get
                If sets Is Nothing Then
                    sets = New AttributeSets(Me)
                    If Doc IsNot Nothing Then Doc.AttributeOwners.Add(Me)
                End If
                Return sets
            End Get
        End Property

        Friend ReadOnly Property HasAttributes As Boolean
            Get
                Return sets IsNot Nothing AndAlso sets.Count > 0
            End Get
        End Property

        ' Replaces the caller's array with this object's key.
        Public Sub GetReferenceKey(ByRef ReferenceKey As Byte(), Optional KeyContext As Integer = 0)
            ' KeyContext is ignored here, so every context yields the same key: the object's place
            ' in the document's registry as four bytes. Inventor uses the key context for the keys
            ' of transient entities such as faces and edges.
            ReferenceKey = Doc.ReferenceKeyManager.KeyFor(Me)
        End Sub
    End Class

    Public Class Documents
        Inherits ObjectList(Of Document)
        Private ReadOnly app As Application
        Private parts, drawings As Integer
        Friend Sub New(app As Application)
            Me.app = app
        End Sub

        ' The template's extension (.ipt/.idw/.dwg) decides the type, else DocumentType does. A visible document becomes active.
        Public Function Add(DocumentType As DocumentTypeEnum, Optional TemplateFileName As String = "", Optional CreateVisible As Boolean = True) As Document
            ' The template file is never opened here; only its extension is read and its name is
            ' stored. Inventor builds the new document from the template's contents.
            Dim ext As String = IO.Path.GetExtension(If(TemplateFileName, "")).ToLowerInvariant()
            If ext = ".idw" OrElse ext = ".dwg" Then DocumentType = DocumentTypeEnum.kDrawingDocumentObject
            If ext = ".ipt" Then DocumentType = DocumentTypeEnum.kPartDocumentObject
            Dim d As Document
            If DocumentType = DocumentTypeEnum.kPartDocumentObject Then
                parts += 1
                d = New PartDocument(app, "Part" & parts)
            ElseIf DocumentType = DocumentTypeEnum.kDrawingDocumentObject Then
                drawings += 1
                d = New DrawingDocument(app, "Drawing" & drawings)
            Else
                Throw New ArgumentException("Cannot create a document of type " & DocumentType.ToString())
            End If
            d.TemplateFileName = TemplateFileName
            Items.Add(d)
            If CreateVisible Then app.ActiveDocument = d
            Return d
        End Function

        Friend Overrides Function KeyOf(x As Document) As String
            Return x.DisplayName
        End Function
    End Class

    Public MustInherit Class Document
        Friend ReadOnly App As Application
        Friend ReadOnly AttributeOwners As New List(Of DocumentObject)
        Friend ReadOnly Parameters As New Parameters
        Friend EditObject As Object
        Public Property DisplayName As String
        Public Property FullFileName As String = ""
        Public Property TemplateFileName As String
        Public ReadOnly Property SelectSet As New SelectSet
        Public ReadOnly Property View As New View
        Public ReadOnly Property ReferenceKeyManager As New ReferenceKeyManager
        Public ReadOnly Property PropertySets As New PropertySets
        Public ReadOnly Property AttributeManager As AttributeManager

        Friend Sub New(app As Application, name As String)
            Me.App = app
            DisplayName = name
            AttributeManager = New AttributeManager(Me)
        End Sub

        Public MustOverride ReadOnly Property DocumentType As DocumentTypeEnum

        Public Overridable ReadOnly Property ComponentDefinition As PartComponentDefinition
            Get
                Return Nothing
            End Get
        End Property

        Public Overridable ReadOnly Property StylesManager As DrawingStylesManager
            Get
                Return Nothing
            End Get
        End Property

        ' What the user may select in this document.
        Public MustOverride Function SelectableObjects() As List(Of Object)

        ' The whole document as readable text.
        Public MustOverride Function ToText() As String

        ' One line naming an object.
        Public Shared Function Describe(obj As Object) As String
            If obj Is Nothing Then Return "(nothing)"
            Return obj.ToString()
        End Function

        Public Overrides Function ToString() As String
            Return DocumentType.ToString().Replace("k", "").Replace("DocumentObject", "") & " " & DisplayName
        End Function

        Friend Sub AppendAttributes(sb As StringBuilder)
            Dim owners = AttributeOwners.FindAll(Function(o) o.HasAttributes AndAlso Not o.Deleted)
            If owners.Count = 0 Then Return
            sb.AppendLine("Attribute sets:")
            For Each o As DocumentObject In owners
                For Each s As AttributeSet In o.AttributeSets
                    sb.AppendLine("  " & Describe(o) & " / " & s.Name & ":")
                    For Each a As Attribute In s
                        Dim v As String = CStr(a.Value)
                        If v IsNot Nothing AndAlso v.Length > 200 Then v = v.Substring(0, 200) & "... (" & v.Length & " chars)"
                        sb.AppendLine("    " & a.Name & " = " & If(v, "").Replace(vbCr, " ").Replace(vbLf, " "))
                    Next
                Next
            Next
        End Sub

        Friend Sub AppendParameters(sb As StringBuilder)
            If Parameters.Count = 0 Then Return
            sb.AppendLine("Parameters:")
            For Each p As Parameter In Parameters
                sb.AppendLine("  " & p.Name & " = " & p.Expression)
            Next
        End Sub
    End Class

    Public Class SelectSet
        Inherits ObjectList(Of Object)
        Public Sub [Select](Entity As Object)
            If Not Items.Contains(Entity) Then Items.Add(Entity)
        End Sub
        Public Sub Clear()
            Items.Clear()
        End Sub
        Public Sub Remove(Entity As Object)
            Items.Remove(Entity)
        End Sub
    End Class

    ' Keys are the object's number in this document's registry.
    Public Class ReferenceKeyManager
        Private ReadOnly objects As New List(Of Object)
        Private contexts As Integer
        Public Function CreateKeyContext() As Integer
            contexts += 1
            Return contexts
        End Function
        Friend Function KeyFor(obj As Object) As Byte()
            Dim i As Integer = objects.IndexOf(obj)
            If i < 0 Then
                objects.Add(obj)
                i = objects.Count - 1
            End If
            Return BitConverter.GetBytes(i + 1)
        End Function
        Public Function KeyToString(ReferenceKey As Byte()) As String
            Return "RK" & Convert.ToBase64String(ReferenceKey)
        End Function
        Public Sub StringToKey(ReferenceKeyString As String, ByRef ReferenceKey As Byte())
            If ReferenceKeyString Is Nothing OrElse Not ReferenceKeyString.StartsWith("RK") Then Throw New ArgumentException("Not a reference key: " & ReferenceKeyString)
            ReferenceKey = Convert.FromBase64String(ReferenceKeyString.Substring(2))
        End Sub
        Public Function BindKeyToObject(ReferenceKey As Byte(), Optional KeyContext As Integer = 0, Optional ByRef SolutionNature As Object = Nothing) As Object
            ' KeyContext is ignored here and SolutionNature is never set, unlike Inventor, where
            ' SolutionNature is an output of the bind.
            Dim i As Integer = BitConverter.ToInt32(ReferenceKey, 0)
            If i < 1 OrElse i > objects.Count Then Throw New ArgumentException("Unknown reference key")
            Return objects(i - 1)
        End Function
    End Class

    Public Class PropertySets
        Inherits ObjectList(Of PropertySet)
        Friend Sub New()
            ' Only the user-defined property set exists here. An Inventor document also has its
            ' built-in sets, such as Summary Information and Design Tracking Properties, and this
            ' stub cannot return them.
            Items.Add(New PropertySet With {.Name = "Inventor User Defined Properties", .InternalName = "{D5CDD505-2E9C-101B-9397-08002B2CF9AE}"})
        End Sub
        Friend Overrides Function KeyOf(x As PropertySet) As String
            Return x.InternalName
        End Function
    End Class

    Public Class PropertySet
        Inherits ObjectList(Of DocumentProperty)
        Public Property Name As String
        Public Property InternalName As String
        Public Function Add(PropValue As Object, Optional Name As String = Nothing, Optional PropId As Object = Nothing) As DocumentProperty
            If Item(Name) IsNot Nothing Then Throw New ArgumentException("Property exists: " & Name)
            Dim p As New DocumentProperty With {.Name = Name, .Value = PropValue}
            Items.Add(p)
            Return p
        End Function
    End Class

    Public Class DocumentProperty
        Public Property Name As String
        Public Property Value As Object
    End Class
End Namespace
