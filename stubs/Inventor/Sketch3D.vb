' Stand-in for the Inventor API (Inventor is not available here): 3D sketches and their entities (model coordinates).
Imports System.Text

Namespace Inventor
    Public Class Sketches3D
        Inherits ObjectList(Of Sketch3D)
        Private ReadOnly def As ComponentDefinition
        Friend Sub New(def As ComponentDefinition)
            Me.def = def
        End Sub
        Public Function Add() As Sketch3D
            Dim s As New Sketch3D(def.Doc, def.NextName("3D Sketch"))
            Items.Add(s)
            Return s
        End Function
    End Class

    Public Class Sketch3D
        Inherits DocumentObject
        Public Property Name As String
        Public Property Visible As Boolean = True
        Public ReadOnly Property SketchPoints3D As New ObjectList(Of SketchPoint3D)
        Public ReadOnly Property SketchLines3D As SketchLines3D
        Public ReadOnly Property SketchArcs3D As SketchArcs3D
        Public ReadOnly Property SketchSplines3D As SketchSplines3D
        Public ReadOnly Property GeometricConstraints3D As New GeometricConstraints3D
        Public ReadOnly Property Profiles3D As Profiles3D

        Friend Sub New(doc As Document, name As String)
            Me.Doc = doc
            Me.Name = name
            SketchLines3D = New SketchLines3D(Me)
            SketchArcs3D = New SketchArcs3D(Me)
            SketchSplines3D = New SketchSplines3D(Me)
            Profiles3D = New Profiles3D(Me)
        End Sub

        ' A 2D sketch point brought in at its model position.
        Public Function Include(Entity As Object) As SketchPoint3D
            Dim p As SketchPoint3D = NewPoint(ModelPoint(Entity), False)
            p.IncludedFrom = Entity
            Return p
        End Function

        ' A point of this sketch as it is; any other point (Point, 2D or 3D sketch point) as a new point at its model position.
        Friend Function PointAt(p As Object) As SketchPoint3D
            If TypeOf p Is SketchPoint3D AndAlso DirectCast(p, SketchPoint3D).Parent Is Me Then Return DirectCast(p, SketchPoint3D)
            Return NewPoint(ModelPoint(p), True)
        End Function

        Friend Function NewPoint(pos As Point, implicit As Boolean) As SketchPoint3D
            Dim p As New SketchPoint3D With {.Parent = Me, .Doc = Doc, .Pos = pos, .Implicit = implicit}
            SketchPoints3D.Items.Add(p)
            Return p
        End Function

        Friend Function Curves() As List(Of SketchEntity3D)
            Dim l As New List(Of SketchEntity3D)
            l.AddRange(SketchLines3D.Items)
            l.AddRange(SketchArcs3D.Items)
            l.AddRange(SketchSplines3D.Items)
            Return l
        End Function

        Friend Sub AppendText(sb As StringBuilder, indent As String)
            sb.AppendLine(indent & Name & If(Visible, "", " (hidden)"))
            For Each p As SketchPoint3D In SketchPoints3D
                If Not p.Implicit Then sb.AppendLine(indent & "  " & p.Line())
            Next
            For Each c As SketchEntity3D In Curves()
                sb.AppendLine(indent & "  " & c.Line())
            Next
            If GeometricConstraints3D.Count > 0 Then sb.AppendLine(indent & "  constraints: tangent " & GeometricConstraints3D.Count)
        End Sub

        Public Overrides Function ToString() As String
            Return "Sketch3D " & Name
        End Function
    End Class

    Public MustInherit Class SketchEntity3D
        Inherits DocumentObject
        Friend Pts As SketchPoint3D() = {}
        Public Property Parent As Sketch3D
        Public Property Construction As Boolean
        Public Overridable ReadOnly Property StartSketchPoint As SketchPoint3D
            Get
                Return Pts(0)
            End Get
        End Property
        Public Overridable ReadOnly Property EndSketchPoint As SketchPoint3D
            Get
                Return Pts(Pts.Length - 1)
            End Get
        End Property
        Friend MustOverride Function Coordinates() As String
        Friend Function Line() As String
            Return [GetType]().Name.Replace("Sketch", "").ToLowerInvariant() & " " & Coordinates() & If(Construction, " (construction)", "")
        End Function
        Public Overrides Function ToString() As String
            Return [GetType]().Name & " " & Coordinates() & " in " & Parent.Name
        End Function
    End Class

    Public Class SketchPoint3D
        Inherits SketchEntity3D
        Friend Pos As Point
        Friend Implicit As Boolean
        Public Property IncludedFrom As Object
        Public ReadOnly Property ConnectedTo As New List(Of SketchPoint3D)
        Public ReadOnly Property Geometry As Point
            Get
                Return Pos.Copy()
            End Get
        End Property
        Public Sub ConnectTo(Point As SketchPoint3D)
            ConnectedTo.Add(Point)
            Point.ConnectedTo.Add(Me)
        End Sub
        Public Overrides ReadOnly Property StartSketchPoint As SketchPoint3D
            Get
                Return Me
            End Get
        End Property
        Public Overrides ReadOnly Property EndSketchPoint As SketchPoint3D
            Get
                Return Me
            End Get
        End Property
        Friend Overrides Function Coordinates() As String
            Return Pos.ToString()
        End Function
    End Class

    Public Class SketchLines3D
        Inherits ObjectList(Of SketchLine3D)
        Private ReadOnly sketch As Sketch3D
        Friend Sub New(sketch As Sketch3D)
            Me.sketch = sketch
        End Sub
        ''' <summary>
        ''' CreateBend is ignored in this stub, unlike Inventor, which can add a bend at the start
        ''' point where the line meets another line.
        ''' </summary>
        Public Function AddByTwoPoints(StartPoint As Object, EndPoint As Object, Optional CreateBend As Boolean = False) As SketchLine3D
            Dim l As New SketchLine3D With {.Parent = sketch, .Doc = sketch.Doc}
            l.Pts = {sketch.PointAt(StartPoint), sketch.PointAt(EndPoint)}
            Items.Add(l)
            Return l
        End Function
    End Class

    Public Class SketchLine3D
        Inherits SketchEntity3D
        Friend Overrides Function Coordinates() As String
            Return Pts(0).Pos.ToString() & " - " & Pts(1).Pos.ToString()
        End Function
    End Class

    Public Class SketchArcs3D
        Inherits ObjectList(Of SketchArc3D)
        Private ReadOnly sketch As Sketch3D
        Friend Sub New(sketch As Sketch3D)
            Me.sketch = sketch
        End Sub
        ''' <summary>
        ''' Normal is ignored here, whereas Inventor uses it to orient the arc; only the three
        ''' points are kept and no arc geometry is computed.
        ''' </summary>
        Public Function AddByCenterStartEndPoint(CenterPoint As Object, StartPoint As Object, EndPoint As Object, Optional Normal As Object = Nothing) As SketchArc3D
            Dim a As New SketchArc3D With {.Parent = sketch, .Doc = sketch.Doc}
            a.Pts = {sketch.PointAt(CenterPoint), sketch.PointAt(StartPoint), sketch.PointAt(EndPoint)}
            Items.Add(a)
            Return a
        End Function
    End Class

    Public Class SketchArc3D
        Inherits SketchEntity3D
        Public ReadOnly Property CenterSketchPoint As SketchPoint3D
            Get
                Return Pts(0)
            End Get
        End Property
        Public Overrides ReadOnly Property StartSketchPoint As SketchPoint3D
            Get
                Return Pts(1)
            End Get
        End Property
        Public Overrides ReadOnly Property EndSketchPoint As SketchPoint3D
            Get
                Return Pts(2)
            End Get
        End Property
        Friend Overrides Function Coordinates() As String
            Return "center " & Pts(0).Pos.ToString() & " start " & Pts(1).Pos.ToString() & " end " & Pts(2).Pos.ToString()
        End Function
    End Class

    Public Class SketchSplines3D
        Inherits ObjectList(Of SketchSpline3D)
        Private ReadOnly sketch As Sketch3D
        Friend Sub New(sketch As Sketch3D)
            Me.sketch = sketch
        End Sub
        ' Fit points may be Points, 2D sketch points (at their model position) or 3D sketch points.
        Public Function Add(FitPoints As ObjectCollection, Optional FitMethod As SplineFitMethodEnum = SplineFitMethodEnum.kSweetSplineFit) As SketchSpline3D
            If FitPoints.Count < 2 Then Throw New ArgumentException("A spline needs two fit points or more")
            Dim s As New SketchSpline3D With {.Parent = sketch, .Doc = sketch.Doc, .FitMethod = FitMethod}
            Dim pts As New List(Of SketchPoint3D)
            For Each p As Object In FitPoints
                pts.Add(sketch.PointAt(p))
            Next
            s.Pts = pts.ToArray()
            Items.Add(s)
            Return s
        End Function
    End Class

    Public Class SketchSpline3D
        Inherits SketchEntity3D
        Public Property FitMethod As SplineFitMethodEnum
        Public ReadOnly Property FitPointCount As Integer
            Get
                Return Pts.Length
            End Get
        End Property
        ' The fit point number Index (1-based).
        Default Public ReadOnly Property Item(Index As Integer) As SketchPoint3D
            Get
                Return Pts(Index - 1)
            End Get
        End Property
        Public ReadOnly Property FitPoints As SketchPoint3D()
            Get
                Return CType(Pts.Clone(), SketchPoint3D())
            End Get
        End Property
        Friend Overrides Function Coordinates() As String
            Return Pts.Length & " fit points " & String.Join(" ", Array.ConvertAll(Pts, Function(p) p.Pos.ToString()))
        End Function
    End Class

    Public Class GeometricConstraints3D
        Inherits ObjectList(Of Object())
        ''' <summary>
        ''' Gives back only the pair of entities, unlike Inventor, which returns a constraint
        ''' object; nothing is solved, so the curves keep their points.
        ''' </summary>
        Public Function AddTangent(EntityOne As Object, EntityTwo As Object) As Object()
            Dim c As Object() = {EntityOne, EntityTwo}
            Items.Add(c)
            Return c
        End Function
    End Class

    Public Class Profiles3D
        Inherits ObjectList(Of Profile3D)
        Private ReadOnly sketch As Sketch3D
        Friend Sub New(sketch As Sketch3D)
            Me.sketch = sketch
        End Sub
        ' An open profile of the sketch's curves.
        Public Function AddOpen(Optional Path As Object = Nothing) As Profile3D
            Dim p As New Profile3D With {.Parent = sketch}
            p.Items.AddRange(sketch.Curves())
            Items.Add(p)
            Return p
        End Function
    End Class

    Public Class Profile3D
        Inherits ObjectList(Of SketchEntity3D)
        Public Property Parent As Sketch3D
        Public Overrides Function ToString() As String
            Return "Profile3D of " & Parent.Name & " (" & Count & " curves)"
        End Function
    End Class
End Namespace
