' Stand-in for the Inventor API (Inventor is not available here): part documents, work planes/axes, parameters.
Imports System.Globalization
Imports System.Text

Namespace Inventor
    Public Class PartDocument
        Inherits Document
        Private ReadOnly def As PartComponentDefinition
        Friend Sub New(app As Application, name As String)
            MyBase.New(app, name)
            def = New PartComponentDefinition(Me)
        End Sub
        Public Overrides ReadOnly Property DocumentType As DocumentTypeEnum
            Get
                Return DocumentTypeEnum.kPartDocumentObject
            End Get
        End Property
        Public Overrides ReadOnly Property ComponentDefinition As PartComponentDefinition
            Get
                Return def
            End Get
        End Property

        ' The features, the work planes and the planar faces of the features.
        Public Overrides Function SelectableObjects() As List(Of Object)
            Dim l As New List(Of Object)
            l.AddRange(def.Features.Items)
            l.AddRange(def.WorkPlanes.Items)
            For Each f As PartFeature In def.Features
                For Each fc As Face In f.Faces
                    If fc.SurfaceType = SurfaceTypeEnum.kPlaneSurface Then l.Add(fc)
                Next
            Next
            Return l
        End Function

        Public Overrides Function ToText() As String
            Dim sb As New StringBuilder
            sb.AppendLine("Part " & DisplayName)
            AppendParameters(sb)
            sb.AppendLine("Work planes:")
            For Each w As WorkPlane In def.WorkPlanes
                sb.AppendLine("  " & w.ToString())
            Next
            sb.AppendLine("Work axes:")
            For Each a As WorkAxis In def.WorkAxes
                sb.AppendLine("  " & a.ToString())
            Next
            sb.AppendLine("Sketches:")
            For Each s As PlanarSketch In def.Sketches
                s.AppendText(sb, "  ")
            Next
            For Each s As Sketch3D In def.Sketches3D
                s.AppendText(sb, "  ")
            Next
            sb.AppendLine("Features:")
            For Each f As PartFeature In def.Features
                sb.AppendLine("  " & f.ToString())
                For Each fd As FeatureDimension In f.FeatureDimensions
                    sb.AppendLine("    dimension " & fd.Parameter.Name & " = " & fd.Parameter.Expression)
                Next
            Next
            AppendAttributes(sb)
            Return sb.ToString()
        End Function
    End Class

    Public Class ComponentDefinition
        Friend ReadOnly Doc As Document
        Private ReadOnly counters As New Dictionary(Of String, Integer)
        Public ReadOnly Property Features As PartFeatures
        Public ReadOnly Property Sketches As PlanarSketches
        Public ReadOnly Property Sketches3D As Sketches3D
        Public ReadOnly Property WorkPlanes As WorkPlanes
        Public ReadOnly Property WorkAxes As WorkAxes

        Friend Sub New(doc As Document)
            Me.Doc = doc
            Features = New PartFeatures(Me)
            Sketches = New PlanarSketches(Me)
            Sketches3D = New Sketches3D(Me)
            WorkPlanes = New WorkPlanes(Me)
            WorkAxes = New WorkAxes(Me)
        End Sub

        Public ReadOnly Property Document As Document
            Get
                Return Doc
            End Get
        End Property

        Public ReadOnly Property Parameters As Parameters
            Get
                Return Doc.Parameters
            End Get
        End Property

        ' "Sketch" gives Sketch1, Sketch2, ...
        Friend Function NextName(baseName As String) As String
            Dim n As Integer
            counters.TryGetValue(baseName, n)
            counters(baseName) = n + 1
            Return baseName & (n + 1)
        End Function
    End Class

    Public Class PartComponentDefinition
        Inherits ComponentDefinition
        Friend Sub New(doc As Document)
            MyBase.New(doc)
        End Sub
    End Class

    ' Model-space helpers for the objects the code passes as planes and points.
    Friend Module Geo
        Friend Function PlaneOf(entity As Object) As Plane
            If TypeOf entity Is WorkPlane Then Return DirectCast(entity, WorkPlane).Plane
            If TypeOf entity Is Face AndAlso TypeOf DirectCast(entity, Face).Geometry Is Plane Then Return DirectCast(DirectCast(entity, Face).Geometry, Plane)
            If TypeOf entity Is Sketch Then Return DirectCast(entity, Sketch).Plane
            Throw New ArgumentException("Not a planar entity: " & Document.Describe(entity))
        End Function

        Friend Function ModelPoint(p As Object) As Point
            If TypeOf p Is Point Then Return DirectCast(p, Point).Copy()
            If TypeOf p Is SketchPoint3D Then Return DirectCast(p, SketchPoint3D).Geometry
            If TypeOf p Is SketchPoint Then
                Dim sp As SketchPoint = DirectCast(p, SketchPoint)
                Return sp.Parent.Plane.ToModel(sp.Pos)
            End If
            Throw New ArgumentException("Not a point: " & Document.Describe(p))
        End Function

        Friend Function Minus(a As Point, b As Point) As UnitVector
            Return New UnitVector(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Function
    End Module

    Public Class WorkPlanes
        Inherits ObjectList(Of WorkPlane)
        Private ReadOnly def As ComponentDefinition
        Friend Sub New(def As ComponentDefinition)
            Me.def = def
            Dim o As New Point(0, 0, 0)
            Create("YZ Plane", New Plane(o, New UnitVector(0, 1, 0), New UnitVector(0, 0, 1)), False)
            Create("XZ Plane", New Plane(o, New UnitVector(1, 0, 0), New UnitVector(0, 0, -1)), False)
            Create("XY Plane", New Plane(o, New UnitVector(1, 0, 0), New UnitVector(0, 1, 0)), False)
        End Sub
        Private Function Create(name As String, p As Plane, visible As Boolean) As WorkPlane
            Dim w As New WorkPlane With {.Doc = def.Doc, .Name = name, .Plane = p, .Visible = visible}
            Items.Add(w)
            Return w
        End Function
        Public Function AddByPlaneAndOffset(Plane As Object, Offset As Object, Optional Construction As Boolean = False) As WorkPlane
            ' Construction is ignored and the plane is always visible, whereas in Inventor True
            ' makes a construction plane. Offset goes through CDbl, so only a number in
            ' centimetres works here. Inventor also takes a string such as "10 mm" and makes a
            ' model parameter for the offset, which this stub does not.
            Return Create(def.NextName("Work Plane"), PlaneOf(Plane).Offset(CDbl(Offset)), True)
        End Function
        ' The plane through three points; its sketch x axis runs from the first point to the second.
        Public Function AddByThreePoints(Point1 As Object, Point2 As Object, Point3 As Object, Optional Construction As Boolean = False) As WorkPlane
            ' Construction is ignored here too, and the new plane is always visible.
            Dim a As Point = ModelPoint(Point1), b As Point = ModelPoint(Point2), c As Point = ModelPoint(Point3)
            Dim u As UnitVector = Minus(b, a)
            Dim n As UnitVector = u.CrossProduct(Minus(c, a))
            Return Create(def.NextName("Work Plane"), New Plane(a, u, n.CrossProduct(u)), True)
        End Function
    End Class

    Public Class WorkPlane
        Inherits DocumentObject
        Public Property Name As String
        Public Property Visible As Boolean
        Public Property Plane As Plane
        Public Overrides Function ToString() As String
            Return "WorkPlane " & Name & ": " & Plane.ToString() & If(Visible, "", " (hidden)")
        End Function
    End Class

    Public Class WorkAxes
        Inherits ObjectList(Of WorkAxis)
        Private ReadOnly def As ComponentDefinition
        Friend Sub New(def As ComponentDefinition)
            Me.def = def
            Dim o As New Point(0, 0, 0)
            Items.Add(New WorkAxis With {.Doc = def.Doc, .Name = "X Axis", .Line = New Line(o, New UnitVector(1, 0, 0))})
            Items.Add(New WorkAxis With {.Doc = def.Doc, .Name = "Y Axis", .Line = New Line(o, New UnitVector(0, 1, 0))})
            Items.Add(New WorkAxis With {.Doc = def.Doc, .Name = "Z Axis", .Line = New Line(o, New UnitVector(0, 0, 1))})
        End Sub
        Public Function AddFixed(Point As Point, Direction As Object, Optional Construction As Boolean = False) As WorkAxis
            ' Construction is ignored and the axis is always visible, unlike Inventor, where True
            ' makes a construction axis.
            Dim a As New WorkAxis With {.Doc = def.Doc, .Name = def.NextName("Work Axis"), .Visible = True,
                .Line = New Line(Point.Copy(), New UnitVector(CDbl(Direction.X), CDbl(Direction.Y), CDbl(Direction.Z)))}
            Items.Add(a)
            Return a
        End Function
    End Class

    Public Class WorkAxis
        Inherits DocumentObject
        Public Property Name As String
        Public Property Visible As Boolean
        Public Property Line As Line
        Public Overrides Function ToString() As String
            Return "WorkAxis " & Name & ": root " & Line.RootPoint.ToString() & " direction " & Line.Direction.ToString()
        End Function
    End Class

    Public Class Parameters
        Inherits ObjectList(Of Parameter)
        Private counter As Integer
        ' A new model parameter d0, d1, ...; units "cm", "rad" or "ul".
        Friend Function Create(value As Double, units As String) As Parameter
            Dim p As New Parameter(Me) With {.Units = units}
            p.Name = "d" & counter
            counter += 1
            p.Value = value
            Items.Add(p)
            Return p
        End Function
    End Class

    Public Class Parameter
        Private ReadOnly owner As Parameters
        Private mName As String
        Private mValue As Double
        ' What the parameter drives (e.g. the radius of a dimensioned circle).
        Friend Changed As Action(Of Double)
        Public Property Units As String
        Friend Sub New(owner As Parameters)
            Me.owner = owner
        End Sub

        Public Property Name As String
            Get
                Return mName
            End Get
            Set(v As String)
                Dim other As Parameter = owner.Item(v)
                If other IsNot Nothing AndAlso other IsNot Me Then Throw New ArgumentException("Parameter name is used: " & v)
                mName = v
            End Set
        End Property

        Public Property Value As Double
            Get
                Return mValue
            End Get
            Set(v As Double)
                mValue = v
                If Changed IsNot Nothing Then Changed(v)
            End Set
        End Property

        ' The value in display units: mm, deg or ul.
        Public Property Expression As String
            Get
                ' The text is rebuilt from the stored value instead of keeping what was assigned.
                ' For example, "1 m" is stored as 100 cm and reads back as "1000 mm", while
                ' Inventor's Expression keeps the text that was entered.
                Select Case Units
                    Case "cm" : Return Point2d.Num(mValue * 10) & " mm"
                    Case "rad" : Return Point2d.Num(mValue * 180 / Math.PI) & " deg"
                    Case Else : Return Point2d.Num(mValue) & " ul"
                End Select
            End Get
            Set(v As String)
                ' Only one number with an optional unit is accepted. Anything else throws from
                ' Double.Parse or from the unit check, while Inventor also accepts formulas that
                ' refer to other parameters, such as "d0 * 2".
                Dim parts As String() = v.Trim().Split({" "c}, 2, StringSplitOptions.RemoveEmptyEntries)
                Dim x As Double = Double.Parse(parts(0), CultureInfo.InvariantCulture)
                Dim u As String = If(parts.Length > 1, parts(1).Trim(), If(Units = "cm", "mm", If(Units = "rad", "deg", "ul")))
                Select Case u
                    Case "mm" : x /= 10
                    Case "m" : x *= 100
                    Case "deg" : x = x * Math.PI / 180
                    Case "cm", "rad", "ul"
                    Case Else : Throw New ArgumentException("Unknown unit: " & u)
                End Select
                Value = x
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return "Parameter " & Name & " = " & Expression
        End Function
    End Class
End Namespace
