' Stand-in for the Inventor API (Inventor is not available here): 2D sketches, their entities, profiles and constraints.
' Entities keep the coordinates they were given; constraints are recorded, not solved (a diameter dimension drives its circle).
Imports System.Text

Namespace Inventor
    ''' <summary>
    ''' Holds sketches as in-memory lists: each sketch owns its own collections of points, curves,
    ''' profiles and constraints, and each curve keeps an array of SketchPoints, so curves can share
    ''' points. A Point2d given to a curve becomes a new implicit point of that sketch. Deleting an
    ''' entity or merging two points walks these lists so that no curve or constraint is left
    ''' pointing at a removed point. Geometric constraints are kept as a kind string plus their
    ''' entities. Each dimension creates a document parameter from the current geometry, and
    ''' AppendText prints the whole sketch as indented text.
    ''' </summary>
    Public Class PlanarSketches
        Inherits ObjectList(Of PlanarSketch)
        Private ReadOnly def As ComponentDefinition
        Friend Sub New(def As ComponentDefinition)
            Me.def = def
        End Sub
        ''' <summary>
        ''' UseFaceEdges is ignored here; in Inventor, True also projects the edges of the chosen
        ''' face into the new sketch.
        ''' </summary>
        Public Function Add(PlanarEntity As Object, Optional UseFaceEdges As Boolean = False) As PlanarSketch
            Dim s As New PlanarSketch(def.Doc, def.NextName("Sketch"), PlaneOf(PlanarEntity), PlanarEntity)
            Items.Add(s)
            Return s
        End Function
    End Class

    Public Class Sketch
        Inherits DocumentObject
        Friend Plane As Plane
        Friend PlanarEntity As Object
        Public Property Name As String
        Public Property Visible As Boolean = True
        Public ReadOnly Property SketchPoints As SketchPoints
        Public ReadOnly Property SketchLines As SketchLines
        Public ReadOnly Property SketchCircles As SketchCircles
        Public ReadOnly Property SketchArcs As SketchArcs
        Public ReadOnly Property SketchSplines As SketchSplines
        Public ReadOnly Property Profiles As Profiles
        Public ReadOnly Property GeometricConstraints As GeometricConstraints
        Public ReadOnly Property DimensionConstraints As DimensionConstraints

        Friend Sub New(doc As Document, name As String, plane As Plane, entity As Object)
            Me.Doc = doc
            Me.Name = name
            Me.Plane = plane
            PlanarEntity = entity
            SketchPoints = New SketchPoints(Me)
            SketchLines = New SketchLines(Me)
            SketchCircles = New SketchCircles(Me)
            SketchArcs = New SketchArcs(Me)
            SketchSplines = New SketchSplines(Me)
            Profiles = New Profiles(Me)
            GeometricConstraints = New GeometricConstraints(Me)
            DimensionConstraints = New DimensionConstraints(Me)
        End Sub

        Public Sub Edit()
            Doc.EditObject = Me
        End Sub
        Public Sub ExitEdit()
            If Doc.EditObject Is Me Then Doc.EditObject = Nothing
        End Sub

        ' A copy of a 2D or 3D entity laid onto this sketch's plane.
        Public Function AddByProjectingEntity(Entity As Object) As SketchEntity
            Dim e As SketchEntity
            If TypeOf Entity Is SketchPoint OrElse TypeOf Entity Is SketchPoint3D OrElse TypeOf Entity Is Point Then
                e = NewPoint(Project(Entity), False)
            ElseIf TypeOf Entity Is SketchLine OrElse TypeOf Entity Is SketchLine3D Then
                e = SketchLines.AddByTwoPoints(Project(Entity.StartSketchPoint), Project(Entity.EndSketchPoint))
            ElseIf TypeOf Entity Is SketchCircle Then
                e = SketchCircles.AddByCenterRadius(Project(Entity.CenterSketchPoint), Entity.Radius)
            ElseIf TypeOf Entity Is SketchArc Then
                e = SketchArcs.AddByCenterStartEndPoint(Project(Entity.CenterSketchPoint), Project(Entity.StartSketchPoint), Project(Entity.EndSketchPoint), DirectCast(Entity, SketchArc).Parent.Plane.Normal.DotProduct(Plane.Normal) >= 0)
            ElseIf TypeOf Entity Is SketchArc3D Then
                e = SketchArcs.AddByCenterStartEndPoint(Project(Entity.CenterSketchPoint), Project(Entity.StartSketchPoint), Project(Entity.EndSketchPoint))
            ElseIf TypeOf Entity Is SketchSpline OrElse TypeOf Entity Is SketchSpline3D Then
                Dim pts As New ObjectCollection
                For Each p As Object In Entity.FitPoints
                    pts.Add(Project(p))
                Next
                e = SketchSplines.Add(pts)
            Else
                Throw New ArgumentException("Cannot project " & Document.Describe(Entity))
            End If
            e.Reference = True
            e.Construction = Doc.App.SketchOptions.ProjectObjectsAsConstructionGeometry
            Return e
        End Function

        Private Function Project(p As Object) As Point2d
            Return Plane.ToSketch(ModelPoint(p))
        End Function

        ' A SketchPoint of this sketch as it is, a Point2d as a new point.
        Friend Function PointAt(p As Object) As SketchPoint
            If TypeOf p Is SketchPoint Then
                If DirectCast(p, SketchPoint).Parent IsNot Me Then Throw New ArgumentException("The point belongs to another sketch")
                Return DirectCast(p, SketchPoint)
            End If
            If TypeOf p Is Point2d Then Return NewPoint(DirectCast(p, Point2d).Copy(), True)
            Throw New ArgumentException("Not a 2D point: " & Document.Describe(p))
        End Function

        Friend Function NewPoint(pos As Point2d, implicit As Boolean) As SketchPoint
            Dim p As New SketchPoint With {.Pos = pos, .Implicit = implicit}
            Return SketchPoints.Register(p)
        End Function

        Friend Function Curves() As List(Of SketchEntity)
            Dim l As New List(Of SketchEntity)
            l.AddRange(SketchLines.Items)
            l.AddRange(SketchArcs.Items)
            l.AddRange(SketchCircles.Items)
            l.AddRange(SketchSplines.Items)
            Return l
        End Function

        ' Deleting an entity deletes its dimensions and constraints, and the points made with it that nothing else uses.
        Friend Sub RemoveEntity(e As SketchEntity)
            If e.Deleted Then Return
            e.Deleted = True
            SketchPoints.Items.Remove(TryCast(e, SketchPoint))
            SketchLines.Items.Remove(TryCast(e, SketchLine))
            SketchCircles.Items.Remove(TryCast(e, SketchCircle))
            SketchArcs.Items.Remove(TryCast(e, SketchArc))
            SketchSplines.Items.Remove(TryCast(e, SketchSpline))
            For Each d As DimensionConstraint In DimensionConstraints.Items.ToArray()
                If d.Entities.Contains(e) Then
                    DimensionConstraints.Items.Remove(d)
                    Doc.Parameters.Items.Remove(d.Parameter)
                End If
            Next
            GeometricConstraints.Items.RemoveAll(Function(c) c.Entities.Contains(e))
            Dim rest As List(Of SketchEntity) = Curves()
            For Each p As SketchPoint In e.Pts
                If p.Implicit AndAlso Not rest.Exists(Function(c) Array.IndexOf(c.Pts, p) >= 0) Then RemoveEntity(p)
            Next
        End Sub

        Friend Sub AppendText(sb As StringBuilder, indent As String)
            sb.AppendLine(indent & Name & " on " & Document.Describe(PlanarEntity) & If(Visible, "", " (hidden)"))
            Dim used As New HashSet(Of SketchPoint)
            For Each c As SketchEntity In Curves()
                used.UnionWith(c.Pts)
            Next
            For Each p As SketchPoint In SketchPoints
                If Not used.Contains(p) Then sb.AppendLine(indent & "  " & p.Line())
            Next
            For Each c As SketchEntity In Curves()
                sb.AppendLine(indent & "  " & c.Line())
            Next
            For Each d As DimensionConstraint In DimensionConstraints
                sb.AppendLine(indent & "  " & d.ToString())
            Next
            If GeometricConstraints.Count > 0 Then
                Dim kinds As New SortedDictionary(Of String, Integer)
                For Each g As GeometricConstraint In GeometricConstraints
                    kinds(g.Kind) = If(kinds.ContainsKey(g.Kind), kinds(g.Kind), 0) + 1
                Next
                Dim parts As New List(Of String)
                For Each k In kinds
                    parts.Add(k.Key & " " & k.Value)
                Next
                sb.AppendLine(indent & "  constraints: " & String.Join(", ", parts))
            End If
        End Sub

        Public Overrides Function ToString() As String
            Return "Sketch " & Name
        End Function
    End Class

    Public Class PlanarSketch
        Inherits Sketch
        Friend Sub New(doc As Document, name As String, plane As Plane, entity As Object)
            MyBase.New(doc, name, plane, entity)
        End Sub
    End Class

    Public MustInherit Class SketchEntity
        Inherits DocumentObject
        Friend Pts As SketchPoint() = {}
        Public Property Parent As Sketch
        Public Property Construction As Boolean
        Public Property Reference As Boolean
        Public Overridable ReadOnly Property StartSketchPoint As SketchPoint
            Get
                Return Nothing
            End Get
        End Property
        Public Overridable ReadOnly Property EndSketchPoint As SketchPoint
            Get
                Return Nothing
            End Get
        End Property
        Public Sub Delete()
            Parent.RemoveEntity(Me)
        End Sub
        Friend MustOverride Function Coordinates() As String
        Friend Function Line() As String
            Return [GetType]().Name.Replace("Sketch", "").ToLowerInvariant() & " " & Coordinates() & If(Construction, " (construction)", "") & If(Reference, " (projected)", "")
        End Function
        Public Overrides Function ToString() As String
            Return [GetType]().Name & " " & Coordinates() & " in " & Parent.Name
        End Function
    End Class

    Public Class SketchPoints
        Inherits ObjectList(Of SketchPoint)
        Private ReadOnly sketch As Sketch
        Friend Sub New(sketch As Sketch)
            Me.sketch = sketch
        End Sub
        ''' <summary>
        ''' HoleCenter is ignored here, so the point never becomes a hole centre; in Inventor, True
        ''' marks it as one.
        ''' </summary>
        Public Function Add(Point As Point2d, Optional HoleCenter As Boolean = False) As SketchPoint
            Return sketch.NewPoint(Point.Copy(), False)
        End Function
        Friend Function Register(p As SketchPoint) As SketchPoint
            p.Parent = sketch
            p.Doc = sketch.Doc
            Items.Add(p)
            Return p
        End Function
    End Class

    Public Class SketchPoint
        Inherits SketchEntity
        Friend Pos As Point2d
        ' Made by a curve from a Point2d; goes when no curve uses it.
        Friend Implicit As Boolean
        Public ReadOnly Property Geometry As Point2d
            Get
                Return Pos.Copy()
            End Get
        End Property
        ' The given point is merged into this one, which keeps its position.
        Public Sub Merge(Point As SketchPoint)
            If Point Is Me Then Return
            If Point.Parent IsNot Parent Then Throw New ArgumentException("The point belongs to another sketch")
            For Each c As SketchEntity In Parent.Curves()
                For i As Integer = 0 To c.Pts.Length - 1
                    If c.Pts(i) Is Point Then c.Pts(i) = Me
                Next
            Next
            For Each g As GeometricConstraint In Parent.GeometricConstraints
                For i As Integer = 0 To g.Entities.Count - 1
                    If g.Entities(i) Is Point Then g.Entities(i) = Me
                Next
            Next
            For Each d As DimensionConstraint In Parent.DimensionConstraints
                For i As Integer = 0 To d.Entities.Count - 1
                    If d.Entities(i) Is Point Then d.Entities(i) = Me
                Next
            Next
            Implicit = Implicit AndAlso Point.Implicit
            Parent.SketchPoints.Items.Remove(Point)
            Point.Deleted = True
        End Sub
        Friend Overrides Function Coordinates() As String
            Return Pos.ToString()
        End Function
    End Class

    Public Class SketchLines
        Inherits ObjectList(Of SketchLine)
        Private ReadOnly sketch As Sketch
        Friend Sub New(sketch As Sketch)
            Me.sketch = sketch
        End Sub
        Public Function AddByTwoPoints(StartPoint As Object, EndPoint As Object) As SketchLine
            Dim l As New SketchLine With {.Parent = sketch, .Doc = sketch.Doc}
            l.Pts = {sketch.PointAt(StartPoint), sketch.PointAt(EndPoint)}
            Items.Add(l)
            Return l
        End Function
    End Class

    Public Class SketchLine
        Inherits SketchEntity
        Public Overrides ReadOnly Property StartSketchPoint As SketchPoint
            Get
                Return Pts(0)
            End Get
        End Property
        Public Overrides ReadOnly Property EndSketchPoint As SketchPoint
            Get
                Return Pts(1)
            End Get
        End Property
        Public ReadOnly Property Geometry As LineSegment2d
            Get
                Return New LineSegment2d(Pts(0).Geometry, Pts(1).Geometry)
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Pts(0).Pos.DistanceTo(Pts(1).Pos)
            End Get
        End Property
        Friend Overrides Function Coordinates() As String
            Return Pts(0).Pos.ToString() & " - " & Pts(1).Pos.ToString()
        End Function
    End Class

    Public Class SketchCircles
        Inherits ObjectList(Of SketchCircle)
        Private ReadOnly sketch As Sketch
        Friend Sub New(sketch As Sketch)
            Me.sketch = sketch
        End Sub
        Public Function AddByCenterRadius(CenterPoint As Object, Radius As Double) As SketchCircle
            Dim c As New SketchCircle With {.Parent = sketch, .Doc = sketch.Doc, .Radius = Radius}
            c.Pts = {sketch.PointAt(CenterPoint)}
            Items.Add(c)
            Return c
        End Function
    End Class

    Public Class SketchCircle
        Inherits SketchEntity
        Public Property Radius As Double
        Public ReadOnly Property CenterSketchPoint As SketchPoint
            Get
                Return Pts(0)
            End Get
        End Property
        Friend Overrides Function Coordinates() As String
            Return "center " & Pts(0).Pos.ToString() & " radius " & Point2d.Num(Radius)
        End Function
    End Class

    Public Class SketchArcs
        Inherits ObjectList(Of SketchArc)
        Private ReadOnly sketch As Sketch
        Friend Sub New(sketch As Sketch)
            Me.sketch = sketch
        End Sub
        Public Function AddByCenterStartEndPoint(CenterPoint As Object, StartPoint As Object, EndPoint As Object, Optional CounterClockwise As Boolean = True) As SketchArc
            Dim a As New SketchArc With {.Parent = sketch, .Doc = sketch.Doc}
            a.Pts = {sketch.PointAt(CenterPoint), sketch.PointAt(StartPoint), sketch.PointAt(EndPoint)}
            If Not CounterClockwise Then a.Pts = {a.Pts(0), a.Pts(2), a.Pts(1)}
            Items.Add(a)
            Return a
        End Function
        ' The arc through three points; its centre is the centre of their circle.
        Public Function AddByThreePoints(StartPoint As Object, PointOnArc As Object, EndPoint As Object) As SketchArc
            Dim s As Point2d = PosOf(StartPoint), m As Point2d = PosOf(PointOnArc), e As Point2d = PosOf(EndPoint)
            Dim d As Double = 2 * (s.X * (m.Y - e.Y) + m.X * (e.Y - s.Y) + e.X * (s.Y - m.Y))
            If d = 0 Then Throw New ArgumentException("The three points lie on a line")
            Dim s2 As Double = s.X ^ 2 + s.Y ^ 2, m2 As Double = m.X ^ 2 + m.Y ^ 2, e2 As Double = e.X ^ 2 + e.Y ^ 2
            Dim c As New Point2d((s2 * (m.Y - e.Y) + m2 * (e.Y - s.Y) + e2 * (s.Y - m.Y)) / d, (s2 * (e.X - m.X) + m2 * (s.X - e.X) + e2 * (m.X - s.X)) / d)
            Dim a As New SketchArc With {.Parent = sketch, .Doc = sketch.Doc}
            a.Pts = {sketch.NewPoint(c, True), sketch.PointAt(StartPoint), sketch.PointAt(EndPoint)}
            If d < 0 Then a.Pts = {a.Pts(0), a.Pts(2), a.Pts(1)}
            Items.Add(a)
            Return a
        End Function
        Private Shared Function PosOf(p As Object) As Point2d
            If TypeOf p Is SketchPoint Then Return DirectCast(p, SketchPoint).Pos
            Return DirectCast(p, Point2d)
        End Function
    End Class

    ' Always counterclockwise from StartSketchPoint to EndSketchPoint: a clockwise arc is stored from its end to its start.
    Public Class SketchArc
        Inherits SketchEntity
        Public ReadOnly Property CenterSketchPoint As SketchPoint
            Get
                Return Pts(0)
            End Get
        End Property
        Public Overrides ReadOnly Property StartSketchPoint As SketchPoint
            Get
                Return Pts(1)
            End Get
        End Property
        Public Overrides ReadOnly Property EndSketchPoint As SketchPoint
            Get
                Return Pts(2)
            End Get
        End Property
        Public ReadOnly Property Radius As Double
            Get
                Return Pts(0).Pos.DistanceTo(Pts(1).Pos)
            End Get
        End Property
        Public ReadOnly Property Geometry As Arc2d
            Get
                Dim c As Point2d = Pts(0).Pos
                Dim a0 As Double = Math.Atan2(Pts(1).Pos.Y - c.Y, Pts(1).Pos.X - c.X)
                Dim sweep As Double = Math.Atan2(Pts(2).Pos.Y - c.Y, Pts(2).Pos.X - c.X) - a0
                If sweep <= 0 Then sweep += 2 * Math.PI
                Return New Arc2d(c.Copy(), Radius, a0, sweep)
            End Get
        End Property
        Friend Overrides Function Coordinates() As String
            Return "center " & Pts(0).Pos.ToString() & " start " & Pts(1).Pos.ToString() & " end " & Pts(2).Pos.ToString()
        End Function
    End Class

    Public Class SketchSplines
        Inherits ObjectList(Of SketchSpline)
        Private ReadOnly sketch As Sketch
        Friend Sub New(sketch As Sketch)
            Me.sketch = sketch
        End Sub
        Public Function Add(FitPoints As ObjectCollection, Optional FitMethod As SplineFitMethodEnum = SplineFitMethodEnum.kSweetSplineFit) As SketchSpline
            If FitPoints.Count < 2 Then Throw New ArgumentException("A spline needs two fit points or more")
            Dim s As New SketchSpline With {.Parent = sketch, .Doc = sketch.Doc, .FitMethod = FitMethod}
            Dim pts As New List(Of SketchPoint)
            For Each p As Object In FitPoints
                pts.Add(sketch.PointAt(p))
            Next
            s.Pts = pts.ToArray()
            Items.Add(s)
            Return s
        End Function
    End Class

    Public Class SketchSpline
        Inherits SketchEntity
        Public Property FitMethod As SplineFitMethodEnum
        Public Overrides ReadOnly Property StartSketchPoint As SketchPoint
            Get
                Return Pts(0)
            End Get
        End Property
        Public Overrides ReadOnly Property EndSketchPoint As SketchPoint
            Get
                Return Pts(Pts.Length - 1)
            End Get
        End Property
        Public ReadOnly Property FitPointCount As Integer
            Get
                Return Pts.Length
            End Get
        End Property
        Public ReadOnly Property FitPoints As SketchPoint()
            Get
                Return CType(Pts.Clone(), SketchPoint())
            End Get
        End Property
        Friend Overrides Function Coordinates() As String
            Return Pts.Length & " fit points " & String.Join(" ", Array.ConvertAll(Pts, Function(p) p.Pos.ToString()))
        End Function
    End Class

    Public Class Profiles
        Inherits ObjectList(Of Profile)
        Private ReadOnly sketch As Sketch
        Friend Sub New(sketch As Sketch)
            Me.sketch = sketch
        End Sub
        ' All non-construction curves of the sketch, or the curves in Path when it is a collection.
        Public Function AddForSolid(Optional Combine As Boolean = True, Optional Path As Object = Nothing, Optional Reserved As Object = Nothing) As Profile
            Return Create(Path, False)
        End Function
        Public Function AddForSurface(Optional Path As Object = Nothing) As Profile
            Return Create(Path, True)
        End Function
        Private Function Create(path As Object, surface As Boolean) As Profile
            Dim chosen As List(Of SketchEntity) = Nothing
            If TypeOf path Is ObjectCollection Then
                chosen = New List(Of SketchEntity)
                For Each o As Object In DirectCast(path, ObjectCollection)
                    If TypeOf o Is SketchEntity Then chosen.Add(DirectCast(o, SketchEntity))
                Next
            End If
            Dim p As New Profile(sketch, chosen, surface)
            If p.Entities.Count = 0 Then Throw New ArgumentException("No curves for a profile in " & sketch.Name)
            Items.Add(p)
            Return p
        End Function
    End Class

    ' Its paths: each circle alone, the other curves together.
    Public Class Profile
        Implements IEnumerable
        Private ReadOnly chosen As List(Of SketchEntity)
        Public ReadOnly Property Parent As Sketch
        Public ReadOnly Property ForSurface As Boolean
        Friend Sub New(parent As Sketch, chosen As List(Of SketchEntity), surface As Boolean)
            Me.Parent = parent
            Me.chosen = chosen
            ForSurface = surface
        End Sub
        Friend ReadOnly Property Entities As List(Of SketchEntity)
            Get
                If chosen Is Nothing Then Return Parent.Curves().FindAll(Function(e) Not e.Construction)
                Return chosen.FindAll(Function(e) Not e.Deleted)
            End Get
        End Property
        Private Function Paths() As List(Of ProfilePath)
            Dim l As New List(Of ProfilePath)
            Dim rest As New ProfilePath
            For Each e As SketchEntity In Entities
                If TypeOf e Is SketchCircle Then
                    Dim p As New ProfilePath
                    p.Items.Add(e)
                    l.Add(p)
                Else
                    rest.Items.Add(e)
                End If
            Next
            If rest.Count > 0 Then l.Add(rest)
            Return l
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Paths().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Integer) As ProfilePath
            Get
                Return Paths()(Index - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Paths().GetEnumerator()
        End Function
        Public Overrides Function ToString() As String
            Return "Profile of " & Parent.Name & " (" & Entities.Count & " curves)"
        End Function
    End Class

    Public Class ProfilePath
        Inherits ObjectList(Of SketchEntity)
    End Class

    Public Class GeometricConstraints
        Inherits ObjectList(Of GeometricConstraint)
        Private ReadOnly sketch As Sketch
        Friend Sub New(sketch As Sketch)
            Me.sketch = sketch
        End Sub
        ''' <summary>
        ''' Every Add method below returns this plain GeometricConstraint tagged with a kind string,
        ''' while Inventor returns a specific type such as HorizontalConstraint. The fixed-entity
        ''' flags, ProjectToPlane and ProximityPoint are all ignored here.
        ''' </summary>
        Private Function Record(kind As String, ParamArray entities As Object()) As GeometricConstraint
            Dim g As New GeometricConstraint With {.Kind = kind}
            g.Entities.AddRange(entities)
            Items.Add(g)
            Return g
        End Function
        Public Function AddGround(Entity As Object) As GeometricConstraint
            Return Record("ground", Entity)
        End Function
        Public Function AddHorizontal(Line As Object, Optional ProjectToPlane As Boolean = False) As GeometricConstraint
            Return Record("horizontal", Line)
        End Function
        Public Function AddVertical(Line As Object, Optional ProjectToPlane As Boolean = False) As GeometricConstraint
            Return Record("vertical", Line)
        End Function
        Public Function AddPerpendicular(EntityOne As Object, EntityTwo As Object, Optional EntityOneFixed As Boolean = False, Optional EntityTwoFixed As Boolean = False) As GeometricConstraint
            Return Record("perpendicular", EntityOne, EntityTwo)
        End Function
        Public Function AddCoincident(EntityOne As Object, EntityTwo As Object) As GeometricConstraint
            Return Record("coincident", EntityOne, EntityTwo)
        End Function
        Public Function AddSymmetry(EntityOne As Object, EntityTwo As Object, SymmetryLine As Object) As GeometricConstraint
            Return Record("symmetry", EntityOne, EntityTwo, SymmetryLine)
        End Function
        Public Function AddEqualLength(LineOne As Object, LineTwo As Object) As GeometricConstraint
            Return Record("equal length", LineOne, LineTwo)
        End Function
        Public Function AddTangent(EntityOne As Object, EntityTwo As Object, Optional ProximityPoint As Object = Nothing) As GeometricConstraint
            Return Record("tangent", EntityOne, EntityTwo)
        End Function
        Public Function AddCollinear(LineOne As Object, LineTwo As Object, Optional LineOneFixed As Boolean = False, Optional LineTwoFixed As Boolean = False) As GeometricConstraint
            Return Record("collinear", LineOne, LineTwo)
        End Function
    End Class

    Public Class GeometricConstraint
        Public Property Kind As String
        Public ReadOnly Property Entities As New List(Of Object)
    End Class

    Public Class DimensionConstraints
        Inherits ObjectList(Of DimensionConstraint)
        Private ReadOnly sketch As Sketch
        Friend Sub New(sketch As Sketch)
            Me.sketch = sketch
        End Sub
        Private Function Register(Of T As DimensionConstraint)(d As T, value As Double, textPoint As Point2d, driven As Boolean, ParamArray entities As Object()) As T
            d.Parameter = sketch.Doc.Parameters.Create(value, "cm")
            d.TextPoint = textPoint
            d.Driven = driven
            d.Entities.AddRange(entities)
            Items.Add(d)
            Return d
        End Function
        ' The diameter drives the circle's radius.
        Public Function AddDiameter(Entity As Object, TextPoint As Point2d, Optional Driven As Boolean = False) As DiameterDimConstraint
            Dim c As SketchCircle = DirectCast(Entity, SketchCircle)
            Dim d = Register(New DiameterDimConstraint, 2 * c.Radius, TextPoint, Driven, c)
            d.Parameter.Changed = Sub(v) c.Radius = v / 2
            Return d
        End Function
        Public Function AddTwoPointDistance(PointOne As Object, PointTwo As Object, Orientation As DimensionOrientationEnum, TextPoint As Point2d, Optional Driven As Boolean = False) As TwoPointDistanceDimConstraint
            Dim a As Point2d = DirectCast(PointOne, SketchPoint).Pos, b As Point2d = DirectCast(PointTwo, SketchPoint).Pos
            Dim v As Double = a.DistanceTo(b)
            If Orientation = DimensionOrientationEnum.kHorizontalDim Then v = Math.Abs(b.X - a.X)
            If Orientation = DimensionOrientationEnum.kVerticalDim Then v = Math.Abs(b.Y - a.Y)
            Return Register(New TwoPointDistanceDimConstraint With {.Orientation = Orientation}, v, TextPoint, Driven, PointOne, PointTwo)
        End Function
        ' The distance of the point from the line.
        Public Function AddOffset(Line As Object, Point As Object, TextPoint As Point2d, Optional Driven As Boolean = False, Optional ReversedDirection As Boolean = False) As DimensionConstraint
            Dim l As SketchLine = DirectCast(Line, SketchLine)
            Dim a As Point2d = l.StartSketchPoint.Pos, b As Point2d = l.EndSketchPoint.Pos, p As Point2d = DirectCast(Point, SketchPoint).Pos
            Dim len As Double = a.DistanceTo(b)
            Dim v As Double = If(len = 0, a.DistanceTo(p), Math.Abs((b.X - a.X) * (a.Y - p.Y) - (a.X - p.X) * (b.Y - a.Y)) / len)
            Return Register(New OffsetDimConstraint, v, TextPoint, Driven, Line, Point)
        End Function
    End Class

    Public Class DimensionConstraint
        Public Property Parameter As Parameter
        Public Property TextPoint As Point2d
        Public Property Driven As Boolean
        Friend ReadOnly Entities As New List(Of Object)
        Public Overrides Function ToString() As String
            Return "dimension " & [GetType]().Name.Replace("DimConstraint", "").ToLowerInvariant() & " " & Parameter.Name & " = " & Parameter.Expression
        End Function
    End Class

    Public Class DiameterDimConstraint
        Inherits DimensionConstraint
    End Class

    Public Class TwoPointDistanceDimConstraint
        Inherits DimensionConstraint
        Public Property Orientation As DimensionOrientationEnum
    End Class

    Public Class OffsetDimConstraint
        Inherits DimensionConstraint
    End Class
End Namespace
