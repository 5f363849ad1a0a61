' Stand-in for the Inventor API (Inventor is not available here): part features (no solid modelling;
' each feature keeps its profile, extent and dimensions; an extrusion gives faces laid out from its profile).
Namespace Inventor
    Public Class PartFeatures
        Inherits ObjectList(Of PartFeature)
        Private ReadOnly def As ComponentDefinition
        Public ReadOnly Property ExtrudeFeatures As ExtrudeFeatures
        Public ReadOnly Property RevolveFeatures As RevolveFeatures
        Public ReadOnly Property CircularPatternFeatures As CircularPatternFeatures
        Public ReadOnly Property RectangularPatternFeatures As RectangularPatternFeatures
        Public ReadOnly Property CoilFeatures As CoilFeatures
        Public ReadOnly Property SweepFeatures As SweepFeatures
        Public ReadOnly Property LoftFeatures As LoftFeatures

        Friend Sub New(def As ComponentDefinition)
            Me.def = def
            ExtrudeFeatures = New ExtrudeFeatures(Me)
            RevolveFeatures = New RevolveFeatures(Me)
            CircularPatternFeatures = New CircularPatternFeatures(Me)
            RectangularPatternFeatures = New RectangularPatternFeatures(Me)
            CoilFeatures = New CoilFeatures(Me)
            SweepFeatures = New SweepFeatures(Me)
            LoftFeatures = New LoftFeatures(Me)
        End Sub

        Friend Function Register(Of T As PartFeature)(f As T, baseName As String, list As ObjectList(Of T)) As T
            f.Doc = def.Doc
            f.Params = def.Doc.Parameters
            f.Name = def.NextName(baseName)
            Items.Add(f)
            list.Items.Add(f)
            Return f
        End Function

        Public Function CreatePath(Entity As Object) As Path
            Dim p As New Path
            ' Only the given entity goes into the path, whereas Inventor's CreatePath also gathers
            ' the sketch curves connected to it into one path.
            p.Items.Add(Entity)
            Return p
        End Function
    End Class

    Public MustInherit Class PartFeature
        Inherits DocumentObject
        Friend Params As Parameters
        Public Property Name As String
        Public Property Suppressed As Boolean
        Public Property Operation As PartFeatureOperationEnum
        Public Overridable Property Profile As Profile
        Public ReadOnly Property FeatureDimensions As New FeatureDimensions
        Public Overridable ReadOnly Property Faces As Faces
            Get
                ' Every feature kind without an override, which is all of them here except
                ' extrusions, reports no faces. In Inventor, Faces gives the actual faces of the
                ' body the feature made.
                Return New Faces
            End Get
        End Property
        Friend MustOverride ReadOnly Property Kind As String
        Friend MustOverride Function Details() As String

        Friend Function AddDimension(value As Double, units As String) As Parameter
            Dim p As Parameter = Params.Create(value, units)
            FeatureDimensions.Items.Add(New FeatureDimension With {.Parameter = p})
            Return p
        End Function

        Friend Function ProfileText() As String
            If Profile Is Nothing Then Return "no profile"
            Return "profile of " & Profile.Parent.Name & " (" & Profile.Entities.Count & " curves)"
        End Function

        Public Overrides Function ToString() As String
            Return Kind & " " & Name & ": " & Details() & If(Operation = 0, "", ", " & Operation.ToString().Replace("Operation", "").Substring(1).ToLowerInvariant()) & If(Suppressed, " (suppressed)", "")
        End Function
    End Class

    Public Class FeatureDimensions
        Inherits ObjectList(Of FeatureDimension)
    End Class

    Public Class FeatureDimension
        Public Property Parameter As Parameter
    End Class

    Public Class Faces
        Inherits ObjectList(Of Face)
    End Class

    Public Class Face
        Inherits DocumentObject
        Public Property Parent As PartFeature
        Public Property SurfaceType As SurfaceTypeEnum
        Public Property Geometry As Object
        Public ReadOnly Property Edges As New Edges
        ''' <summary>
        ''' Nothing in this stub sets this, so it stays False, while Inventor works it out from the
        ''' model.
        ''' </summary>
        Public Property IsParamReversed As Boolean
        Public Overrides Function ToString() As String
            Return "Face (" & SurfaceType.ToString().Substring(1).Replace("Surface", "").ToLowerInvariant() & ", " & Edges.Count & " edges) of " & Parent.Name & ": " & Document.Describe(Geometry)
        End Function
    End Class

    Public Class Edges
        Inherits ObjectList(Of Edge)
    End Class

    Public Class Edge
        Public Property CurveType As CurveTypeEnum
        Public Property Geometry As Object
    End Class

    Public Class ExtrudeFeatures
        Inherits ObjectList(Of ExtrudeFeature)
        Private ReadOnly features As PartFeatures
        Friend Sub New(features As PartFeatures)
            Me.features = features
        End Sub
        Public Function AddByDistanceExtent(Profile As Profile, Distance As Object, ExtentDirection As PartFeatureExtentDirectionEnum, Operation As PartFeatureOperationEnum, Optional TaperAngle As Object = 0) As ExtrudeFeature
            Dim f = features.Register(New ExtrudeFeature With {.Profile = Profile, .Direction = ExtentDirection, .Operation = Operation}, "Extrusion", Me)
            ' TaperAngle is ignored, and Distance goes through CDbl, so only a number in
            ' centimetres works. Inventor applies the taper and also takes a string such as "5
            ' mm".
            f.Distance = f.AddDimension(CDbl(Distance), "cm")
            Return f
        End Function
        Public Function AddByThroughAllExtent(Profile As Profile, ExtentDirection As PartFeatureExtentDirectionEnum, Operation As PartFeatureOperationEnum, Optional TaperAngle As Object = 0) As ExtrudeFeature
            ' TaperAngle is ignored. With no Distance, the Faces property returns an empty list,
            ' while Inventor reports the real faces of a through-all extrusion.
            Return features.Register(New ExtrudeFeature With {.Profile = Profile, .Direction = ExtentDirection, .Operation = Operation}, "Extrusion", Me)
        End Function
    End Class

    Public Class ExtrudeFeature
        Inherits PartFeature
        Private faceList As Faces
        Private faceKey As String
        Public Property Direction As PartFeatureExtentDirectionEnum
        ' Nothing for a through-all extent.
        Public Property Distance As Parameter

        Friend Overrides ReadOnly Property Kind As String
            Get
                Return "Extrude"
            End Get
        End Property
        Friend Overrides Function Details() As String
            Return ProfileText() & ", " & If(Distance Is Nothing, "through all", "distance " & Distance.Expression) & " " & Direction.ToString().Replace("ExtentDirection", "").Substring(1).ToLowerInvariant()
        End Function

        ' Two caps (one edge per profile curve; none for a surface) and one side face per profile curve.
        Public Overrides ReadOnly Property Faces As Faces
            Get
                Dim key As String = If(Profile Is Nothing OrElse Distance Is Nothing, "", Profile.GetHashCode() & "|" & Distance.Value & "|" & Direction & "|" & Operation)
                If faceList Is Nothing OrElse key <> faceKey Then
                    faceKey = key
                    faceList = New Faces
                    If key <> "" Then BuildFaces()
                End If
                Return faceList
            End Get
        End Property

        Private Sub BuildFaces()
            Dim pl As Plane = Profile.Parent.Plane
            Dim d As Double = Distance.Value, s0 As Double = 0, s1 As Double = d
            If Direction = PartFeatureExtentDirectionEnum.kNegativeExtentDirection Then s1 = -d
            If Direction = PartFeatureExtentDirectionEnum.kSymmetricExtentDirection Then s0 = -d / 2 : s1 = d / 2
            Dim bottom As Plane = pl.Offset(s0), top As Plane = pl.Offset(s1)
            Dim caps As Boolean = Operation <> PartFeatureOperationEnum.kSurfaceOperation
            Dim capBottom As New Face With {.Doc = Doc, .Parent = Me, .SurfaceType = SurfaceTypeEnum.kPlaneSurface, .Geometry = If(s1 > s0, New Plane(bottom.RootPoint, bottom.V, bottom.U), bottom)}
            Dim capTop As New Face With {.Doc = Doc, .Parent = Me, .SurfaceType = SurfaceTypeEnum.kPlaneSurface, .Geometry = If(s1 > s0, top, New Plane(top.RootPoint, top.V, top.U))}
            Dim sides As New List(Of Face)
            For Each e As SketchEntity In Profile.Entities
                Dim eb As Edge = EdgeOf(e, bottom), et As Edge = EdgeOf(e, top)
                capBottom.Edges.Items.Add(eb)
                capTop.Edges.Items.Add(et)
                Dim side As New Face With {.Doc = Doc, .Parent = Me}
                side.Edges.Items.Add(eb)
                side.Edges.Items.Add(et)
                If TypeOf e Is SketchCircle OrElse TypeOf e Is SketchArc Then
                    side.SurfaceType = SurfaceTypeEnum.kCylinderSurface
                    side.Geometry = New Cylinder(DirectCast(eb.Geometry, Circle).Center, pl.Normal, DirectCast(eb.Geometry, Circle).Radius)
                ElseIf TypeOf e Is SketchLine Then
                    Dim ln As SketchLine = DirectCast(e, SketchLine)
                    side.SurfaceType = SurfaceTypeEnum.kPlaneSurface
                    Dim a As Point = bottom.ToModel(ln.StartSketchPoint.Pos), b As Point = bottom.ToModel(ln.EndSketchPoint.Pos)
                    side.Geometry = If(a.DistanceTo(b) > 0, New Plane(a, Minus(b, a), pl.Normal), Nothing)
                Else
                    side.SurfaceType = SurfaceTypeEnum.kUnknownSurface
                End If
                If Not TypeOf e Is SketchCircle Then
                    side.Edges.Items.Add(New Edge With {.CurveType = CurveTypeEnum.kLineSegmentCurve, .Geometry = New LineSegment(bottom.ToModel(e.StartSketchPoint.Pos), top.ToModel(e.StartSketchPoint.Pos))})
                    side.Edges.Items.Add(New Edge With {.CurveType = CurveTypeEnum.kLineSegmentCurve, .Geometry = New LineSegment(bottom.ToModel(e.EndSketchPoint.Pos), top.ToModel(e.EndSketchPoint.Pos))})
                End If
                sides.Add(side)
            Next
            If caps Then faceList.Items.Add(capBottom)
            If caps Then faceList.Items.Add(capTop)
            faceList.Items.AddRange(sides)
        End Sub

        Private Shared Function EdgeOf(e As SketchEntity, pl As Plane) As Edge
            If TypeOf e Is SketchCircle Then
                Dim c As SketchCircle = DirectCast(e, SketchCircle)
                ' The circle lies on the given cap plane, so the bottom and top edges of one
                ' profile circle differ only by the extrusion offset.
                Return New Edge With {.CurveType = CurveTypeEnum.kCircleCurve, .Geometry = New Circle(pl.ToModel(c.CenterSketchPoint.Pos), pl.Normal, c.Radius)}
            ElseIf TypeOf e Is SketchArc Then
                Dim a As SketchArc = DirectCast(e, SketchArc)
                ' An arc edge gets a full Circle as its geometry with no start or sweep angle,
                ' where Inventor gives an arc (Arc3d).
                Return New Edge With {.CurveType = CurveTypeEnum.kCircularArcCurve, .Geometry = New Circle(pl.ToModel(a.CenterSketchPoint.Pos), pl.Normal, a.Radius)}
            End If
            Dim t As CurveTypeEnum = If(TypeOf e Is SketchLine, CurveTypeEnum.kLineSegmentCurve, CurveTypeEnum.kBSplineCurve)
            ' A spline or any other curve type becomes a straight segment between its end points,
            ' even though its type says B-spline. Inventor gives the curve's true geometry, such
            ' as a BSplineCurve for a spline.
            Return New Edge With {.CurveType = t, .Geometry = New LineSegment(pl.ToModel(e.StartSketchPoint.Pos), pl.ToModel(e.EndSketchPoint.Pos))}
        End Function
    End Class

    Public Class RevolveFeatures
        Inherits ObjectList(Of RevolveFeature)
        Private ReadOnly features As PartFeatures
        Friend Sub New(features As PartFeatures)
            Me.features = features
        End Sub
        Public Function AddByAngle(Profile As Profile, AxisEntity As Object, Angle As Object, ExtentDirection As PartFeatureExtentDirectionEnum, Operation As PartFeatureOperationEnum) As RevolveFeature
            Dim f = features.Register(New RevolveFeature With {.Profile = Profile, .AxisEntity = AxisEntity, .Direction = ExtentDirection, .Operation = Operation}, "Revolution", Me)
            ' Angle goes through CDbl, so only a number in radians works here, while Inventor also
            ' takes a string such as "90 deg".
            f.Angle = f.AddDimension(CDbl(Angle), "rad")
            Return f
        End Function
        Public Function AddFull(Profile As Profile, AxisEntity As Object, Operation As PartFeatureOperationEnum) As RevolveFeature
            Return features.Register(New RevolveFeature With {.Profile = Profile, .AxisEntity = AxisEntity, .Operation = Operation}, "Revolution", Me)
        End Function
    End Class

    Public Class RevolveFeature
        Inherits PartFeature
        Public Property AxisEntity As Object
        Public Property Direction As PartFeatureExtentDirectionEnum
        ' Nothing for a full revolution.
        Public Property Angle As Parameter
        Friend Overrides ReadOnly Property Kind As String
            Get
                Return "Revolve"
            End Get
        End Property
        Friend Overrides Function Details() As String
            Return ProfileText() & ", axis " & Document.Describe(AxisEntity) & ", " & If(Angle Is Nothing, "full", "angle " & Angle.Expression)
        End Function
    End Class

    Public Class CoilFeatures
        Inherits ObjectList(Of CoilFeature)
        Private ReadOnly features As PartFeatures
        Friend Sub New(features As PartFeatures)
            Me.features = features
        End Sub
        Public Function AddByRevolutionAndHeight(Profile As Profile, AxisEntity As Object, Revolutions As Object, Height As Object, Operation As PartFeatureOperationEnum, Optional AxisDirectionReversed As Boolean = False, Optional ClockwiseRotation As Boolean = False, Optional TaperAngle As Object = 0) As CoilFeature
            ' Revolutions and Height go through CDbl, so only plain numbers work, and Height is
            ' taken in centimetres. TaperAngle is only stored as a number and gets no parameter.
            Dim f = features.Register(New CoilFeature With {.Profile = Profile, .AxisEntity = AxisEntity, .Operation = Operation, .AxisDirectionReversed = AxisDirectionReversed, .ClockwiseRotation = ClockwiseRotation, .TaperAngle = CDbl(TaperAngle)}, "Coil", Me)
            f.Revolutions = f.AddDimension(CDbl(Revolutions), "ul")
            f.Height = f.AddDimension(CDbl(Height), "cm")
            Return f
        End Function
    End Class

    Public Class CoilFeature
        Inherits PartFeature
        Public Property AxisEntity As Object
        Public Property AxisDirectionReversed As Boolean
        Public Property ClockwiseRotation As Boolean
        Public Property TaperAngle As Double
        Public Property Revolutions As Parameter
        Public Property Height As Parameter
        Public Sub SetRevolutionAndHeightExtent(Revolutions As Object, Height As Object)
            Me.Revolutions.Value = CDbl(Revolutions)
            Me.Height.Value = CDbl(Height)
        End Sub
        Friend Overrides ReadOnly Property Kind As String
            Get
                Return "Coil"
            End Get
        End Property
        Friend Overrides Function Details() As String
            Return ProfileText() & ", axis " & Document.Describe(AxisEntity) & ", revolutions " & Revolutions.Expression & ", height " & Height.Expression & If(ClockwiseRotation, ", clockwise", ", counterclockwise") & If(AxisDirectionReversed, ", reversed", "")
        End Function
    End Class

    Public Class SweepFeatures
        Inherits ObjectList(Of SweepFeature)
        Private ReadOnly features As PartFeatures
        Friend Sub New(features As PartFeatures)
            Me.features = features
        End Sub
        Public Function AddUsingPath(Profile As Profile, Path As Path, Operation As PartFeatureOperationEnum, Optional ProfileOrientation As SweepProfileOrientationEnum = SweepProfileOrientationEnum.kNormalToPath, Optional TaperAngle As Object = 0) As SweepFeature
            ' ProfileOrientation and TaperAngle are ignored, whereas Inventor uses them to orient
            ' the profile along the path and to taper the sweep.
            Return features.Register(New SweepFeature With {.Profile = Profile, .Path = Path, .Operation = Operation}, "Sweep", Me)
        End Function
        Public Function AddUsingPathAndGuideRail(Profile As Profile, Path As Path, GuideRail As Path, Operation As PartFeatureOperationEnum, ProfileScaling As SweepProfileScalingEnum) As SweepFeature
            ' ProfileScaling is ignored here, while Inventor uses it to scale the profile as it
            ' follows the guide rail.
            Return features.Register(New SweepFeature With {.Profile = Profile, .Path = Path, .GuideRail = GuideRail, .Operation = Operation}, "Sweep", Me)
        End Function
    End Class

    Public Class SweepFeature
        Inherits PartFeature
        Public Property Path As Path
        Public Property GuideRail As Path
        Friend Overrides ReadOnly Property Kind As String
            Get
                Return "Sweep"
            End Get
        End Property
        Friend Overrides Function Details() As String
            Return ProfileText() & ", path " & Document.Describe(Path) & If(GuideRail Is Nothing, "", ", guide rail " & Document.Describe(GuideRail))
        End Function
    End Class

    Public Class Path
        Inherits ObjectList(Of Object)
        Public Overrides Function ToString() As String
            Dim parts As New List(Of String)
            For Each e As Object In Items
                parts.Add(Document.Describe(e))
            Next
            Return "Path [" & String.Join("; ", parts) & "]"
        End Function
    End Class

    Public Class LoftFeatures
        Inherits ObjectList(Of LoftFeature)
        Private ReadOnly features As PartFeatures
        Friend Sub New(features As PartFeatures)
            Me.features = features
        End Sub
        Public Function CreateLoftDefinition(Sections As ObjectCollection, Operation As PartFeatureOperationEnum) As LoftDefinition
            Dim d As New LoftDefinition With {.Operation = Operation}
            d.Sections.AddRange(Sections.Items)
            Return d
        End Function
        Public Function Add(Definition As LoftDefinition) As LoftFeature
            Return features.Register(New LoftFeature With {.Definition = Definition, .Operation = Definition.Operation}, "Loft", Me)
        End Function
    End Class

    Public Class LoftDefinition
        Public ReadOnly Property Sections As New List(Of Object)
        Public ReadOnly Property LoftRails As New LoftRails
        Public Property Operation As PartFeatureOperationEnum
    End Class

    Public Class LoftRails
        Inherits ObjectList(Of Object)
        Public Sub Add(Entity As Object)
            Items.Add(Entity)
        End Sub
    End Class

    Public Class LoftFeature
        Inherits PartFeature
        Public Property Definition As LoftDefinition
        Friend Overrides ReadOnly Property Kind As String
            Get
                Return "Loft"
            End Get
        End Property
        Friend Overrides Function Details() As String
            Dim names As New List(Of String)
            For Each s As Object In Definition.Sections
                names.Add(If(TypeOf s Is Profile, "profile of " & DirectCast(s, Profile).Parent.Name, Document.Describe(s)))
            Next
            Return Definition.Sections.Count & " sections [" & String.Join("; ", names) & "], " & Definition.LoftRails.Count & " rails"
        End Function
    End Class

    Public Class CircularPatternFeatures
        Inherits ObjectList(Of CircularPatternFeature)
        Private ReadOnly features As PartFeatures
        Friend Sub New(features As PartFeatures)
            Me.features = features
        End Sub
        ' Dimension 1 is the angle, dimension 2 the count.
        Public Function Add(ParentFeatures As ObjectCollection, AxisEntity As Object, NaturalAxisDirection As Boolean, Count As Object, Angle As Object, Optional FitWithinAngle As Boolean = True, Optional ComputeType As PatternComputeTypeEnum = PatternComputeTypeEnum.kIdenticalCompute) As CircularPatternFeature
            ' FitWithinAngle and ComputeType are only stored and change nothing. Count and Angle
            ' go through CDbl, so strings with units, which Inventor accepts, throw here.
            Dim f = features.Register(New CircularPatternFeature With {.AxisEntity = AxisEntity, .NaturalAxisDirection = NaturalAxisDirection, .FitWithinAngle = FitWithinAngle, .ComputeType = ComputeType}, "Circular Pattern", Me)
            f.ParentFeatures.AddRange(ParentFeatures.Items)
            f.Angle = f.AddDimension(CDbl(Angle), "rad")
            f.Count = f.AddDimension(CDbl(Count), "ul")
            Return f
        End Function
    End Class

    Public Class CircularPatternFeature
        Inherits PartFeature
        Public ReadOnly Property ParentFeatures As New List(Of Object)
        Public Property AxisEntity As Object
        Public Property NaturalAxisDirection As Boolean
        Public Property FitWithinAngle As Boolean
        Public Property ComputeType As PatternComputeTypeEnum
        Public Property Count As Parameter
        Public Property Angle As Parameter
        Friend Overrides ReadOnly Property Kind As String
            Get
                Return "CircularPattern"
            End Get
        End Property
        Friend Overrides Function Details() As String
            Return "of " & NamesOf(ParentFeatures) & ", axis " & Document.Describe(AxisEntity) & ", count " & Count.Expression & ", angle " & Angle.Expression
        End Function
        Friend Shared Function NamesOf(list As List(Of Object)) As String
            Dim names As New List(Of String)
            For Each o As Object In list
                names.Add(If(TypeOf o Is PartFeature, DirectCast(o, PartFeature).Name, Document.Describe(o)))
            Next
            Return "[" & String.Join(", ", names) & "]"
        End Function
    End Class

    Public Class RectangularPatternFeatures
        Inherits ObjectList(Of RectangularPatternFeature)
        Private ReadOnly features As PartFeatures
        Friend Sub New(features As PartFeatures)
            Me.features = features
        End Sub
        Public Function Add(ParentFeatures As ObjectCollection, XDirectionEntity As Object, NaturalXDirection As Boolean, XCount As Object, XSpacing As Object) As RectangularPatternFeature
            ' XCount and XSpacing go through CDbl, so only plain numbers work, and the spacing is
            ' taken in centimetres.
            Dim f = features.Register(New RectangularPatternFeature With {.XDirectionEntity = XDirectionEntity, .NaturalXDirection = NaturalXDirection}, "Rectangular Pattern", Me)
            f.ParentFeatures.AddRange(ParentFeatures.Items)
            f.XCount = f.AddDimension(CDbl(XCount), "ul")
            f.XSpacing = f.AddDimension(CDbl(XSpacing), "cm")
            Return f
        End Function
    End Class

    Public Class RectangularPatternFeature
        Inherits PartFeature
        Public ReadOnly Property ParentFeatures As New List(Of Object)
        Public Property XDirectionEntity As Object
        Public Property NaturalXDirection As Boolean
        Public Property XCount As Parameter
        Public Property XSpacing As Parameter
        Friend Overrides ReadOnly Property Kind As String
            Get
                Return "RectangularPattern"
            End Get
        End Property
        Friend Overrides Function Details() As String
            Return "of " & CircularPatternFeature.NamesOf(ParentFeatures) & ", direction " & Document.Describe(XDirectionEntity) & ", count " & XCount.Expression & ", spacing " & XSpacing.Expression
        End Function
    End Class
End Namespace
