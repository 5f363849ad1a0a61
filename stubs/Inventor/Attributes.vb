' Stand-in for the Inventor API (Inventor is not available here): attribute sets kept on document objects.
Namespace Inventor
    ' Item(missing name) gives Nothing.
    Public Class AttributeSets
        Inherits ObjectList(Of AttributeSet)
        Public ReadOnly Property Parent As Object
        Friend Sub New(owner As Object)
            Parent = owner
        End Sub
        Public Function NameIsUsed(AttributeSetName As String) As Boolean
            Return Item(AttributeSetName) IsNot Nothing
        End Function
        Public Function Add(AttributeSetName As String, Optional CopyWithOwner As Boolean = False) As AttributeSet
            If NameIsUsed(AttributeSetName) Then Throw New ArgumentException("Attribute set exists: " & AttributeSetName)
            Dim s As New AttributeSet(Me) With {.Name = AttributeSetName, .CopyWithOwner = CopyWithOwner}
            Items.Add(s)
            Return s
        End Function
    End Class

    Public Class AttributeSet
        Inherits ObjectList(Of Attribute)
        Friend ReadOnly Owner As AttributeSets
        Public Property Name As String
        Public Property CopyWithOwner As Boolean
        Friend Sub New(owner As AttributeSets)
            Me.Owner = owner
        End Sub
        Public ReadOnly Property Parent As Object
            Get
                Return Owner.Parent
            End Get
        End Property
        Public Function NameIsUsed(AttributeName As String) As Boolean
            Return Item(AttributeName) IsNot Nothing
        End Function
        Public Function Add(AttributeName As String, ValueType As ValueTypeEnum, Value As Object) As Attribute
            If NameIsUsed(AttributeName) Then Throw New ArgumentException("Attribute exists: " & AttributeName)
            Dim a As New Attribute(Me) With {.Name = AttributeName, .ValueType = ValueType, .Value = Value}
            Items.Add(a)
            Return a
        End Function
        Public Sub Delete()
            Owner.Items.Remove(Me)
        End Sub
        ''' <summary>
        ''' Describes the set by its name, its attribute count and its owner. A real Inventor
        ''' AttributeSet, being a COM object, gives only a type name from ToString.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "AttributeSet " & Name & " (" & Count & " attributes) on " & Document.Describe(Parent)
        End Function
    End Class

    Public Class Attribute
        Private ReadOnly owner As AttributeSet
        Public Property Name As String
        Public Property ValueType As ValueTypeEnum
        Public Property Value As Object
        Friend Sub New(owner As AttributeSet)
            Me.owner = owner
        End Sub
        Public ReadOnly Property Parent As AttributeSet
            Get
                Return owner
            End Get
        End Property
        Public Sub Delete()
            owner.Items.Remove(Me)
        End Sub
    End Class

    Public Class AttributeSetsEnumerator
        Inherits ObjectList(Of AttributeSet)
    End Class

    Public Class AttributeManager
        Private ReadOnly doc As Document
        Friend Sub New(doc As Document)
            Me.doc = doc
        End Sub
        ' Every attribute set in the document whose name matches (wildcards * and ?), on objects not deleted.
        Public Function FindAttributeSets(Optional AttributeSetName As String = "*", Optional AttributeName As String = "*", Optional AttributeValue As Object = Nothing) As AttributeSetsEnumerator
            Dim found As New AttributeSetsEnumerator
            For Each o As DocumentObject In doc.AttributeOwners
                If o.Deleted Then Continue For
                For Each s As AttributeSet In o.AttributeSets
                    If Not s.Name Like AttributeSetName Then Continue For
                    If AttributeName <> "*" AndAlso Not s.Items.Exists(Function(a) a.Name Like AttributeName AndAlso (AttributeValue Is Nothing OrElse Equals(a.Value, AttributeValue))) Then Continue For
                    found.Items.Add(s)
                Next
            Next
            Return found
        End Function
        ' Drops the attribute sets of deleted objects.
        Public Sub PurgeAttributeSets(Optional AttributeSetName As String = "*", Optional Force As Boolean = False, Optional ByRef Remaining As Object = Nothing)
            For Each o As DocumentObject In doc.AttributeOwners.ToArray()
                If Not o.Deleted Then Continue For
                For Each s As AttributeSet In o.AttributeSets
                    If s.Name Like AttributeSetName Then s.Delete()
                Next
                If o.AttributeSets.Count = 0 Then doc.AttributeOwners.Remove(o)
            Next
        End Sub
    End Class
End Namespace
