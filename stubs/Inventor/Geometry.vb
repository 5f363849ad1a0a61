' Stand-in for the Inventor API (Inventor is not available here): transient geometry (points, vectors, planes, curves).
Imports System.Globalization

Namespace Inventor
    Public Class TransientGeometry
        Public Function CreatePoint2d(Optional XCoord As Double = 0, Optional YCoord As Double = 0) As Point2d
            Return New Point2d(XCoord, YCoord)
        End Function
        Public Function CreatePoint(Optional XCoord As Double = 0, Optional YCoord As Double = 0, Optional ZCoord As Double = 0) As Point
            Return New Point(XCoord, YCoord, ZCoord)
        End Function
        Public Function CreateUnitVector(Optional XCoord As Double = 1, Optional YCoord As Double = 0, Optional ZCoord As Double = 0) As UnitVector
            Return New UnitVector(XCoord, YCoord, ZCoord)
        End Function
        Public Function CreateVector2d(Optional XCoord As Double = 0, Optional YCoord As Double = 0) As Vector2d
            Return New Vector2d With {.X = XCoord, .Y = YCoord}
        End Function
    End Class

    Public Class Point2d
        Public Property X As Double
        Public Property Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
        Public Function DistanceTo(ToPoint As Point2d) As Double
            Return Math.Sqrt((ToPoint.X - X) ^ 2 + (ToPoint.Y - Y) ^ 2)
        End Function
        Public Function Copy() As Point2d
            Return New Point2d(X, Y)
        End Function
        ''' <summary>
        ''' Gives the coordinates rounded to six decimals with a point as separator, so 2.4999999999
        ''' prints as 2.5. A real Inventor Point2d is a COM object, and its ToString gives only a
        ''' type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "(" & Num(X) & ", " & Num(Y) & ")"
        End Function
        Friend Shared Function Num(v As Double) As String
            Return Math.Round(v, 6).ToString("0.######", CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class Point
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
        Public Function DistanceTo(ToPoint As Point) As Double
            Return Math.Sqrt((ToPoint.X - X) ^ 2 + (ToPoint.Y - Y) ^ 2 + (ToPoint.Z - Z) ^ 2)
        End Function
        Public Function Copy() As Point
            Return New Point(X, Y, Z)
        End Function
        Friend Function Plus(v As UnitVector, d As Double) As Point
            Return New Point(X + v.X * d, Y + v.Y * d, Z + v.Z * d)
        End Function
        Public Overrides Function ToString() As String
            Return "(" & Point2d.Num(X) & ", " & Point2d.Num(Y) & ", " & Point2d.Num(Z) & ")"
        End Function
    End Class

    Public Class UnitVector
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Dim l As Double = Math.Sqrt(x * x + y * y + z * z)
            If l = 0 Then Throw New ArgumentException("A unit vector needs a non-zero direction")
            Me.X = x / l
            Me.Y = y / l
            Me.Z = z / l
        End Sub
        Public Function DotProduct(v As UnitVector) As Double
            Return X * v.X + Y * v.Y + Z * v.Z
        End Function
        Public Function CrossProduct(v As UnitVector) As UnitVector
            Return New UnitVector(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X)
        End Function
        Public Overrides Function ToString() As String
            Return "<" & Point2d.Num(X) & ", " & Point2d.Num(Y) & ", " & Point2d.Num(Z) & ">"
        End Function
    End Class

    Public Class Vector2d
        Public Property X As Double
        Public Property Y As Double
    End Class

    ' A plane: root point and normal; U and V are the sketch axes laid on it.
    Public Class Plane
        Public ReadOnly Property RootPoint As Point
        Public ReadOnly Property Normal As UnitVector
        Friend ReadOnly U As UnitVector
        Friend ReadOnly V As UnitVector
        Friend Sub New(root As Point, u As UnitVector, v As UnitVector)
            RootPoint = root
            Me.U = u
            Me.V = v
            Normal = u.CrossProduct(v)
        End Sub
        ' A plane through root with the given normal; U is the first model axis not parallel to it.
        Friend Shared Function FromNormal(root As Point, n As UnitVector) As Plane
            Dim u As UnitVector
            If Math.Abs(n.X) < 0.9 Then
                u = New UnitVector(1, 0, 0)
            Else
                u = New UnitVector(0, 1, 0)
            End If
            u = n.CrossProduct(u).CrossProduct(n)
            Return New Plane(root, u, n.CrossProduct(u))
        End Function
        Friend Function Offset(d As Double) As Plane
            Return New Plane(RootPoint.Plus(Normal, d), U, V)
        End Function
        Friend Function ToModel(p As Point2d) As Point
            Return RootPoint.Plus(U, p.X).Plus(V, p.Y)
        End Function
        Friend Function ToSketch(p As Point) As Point2d
            Dim dx As Double = p.X - RootPoint.X, dy As Double = p.Y - RootPoint.Y, dz As Double = p.Z - RootPoint.Z
            Return New Point2d(dx * U.X + dy * U.Y + dz * U.Z, dx * V.X + dy * V.Y + dz * V.Z)
        End Function
        Public Overrides Function ToString() As String
            Return "root " & RootPoint.ToString() & " normal " & Normal.ToString()
        End Function
    End Class

    Public Class LineSegment2d
        Public ReadOnly Property StartPoint As Point2d
        Public ReadOnly Property EndPoint As Point2d
        Friend Sub New(s As Point2d, e As Point2d)
            StartPoint = s
            EndPoint = e
        End Sub
    End Class

    Public Class Arc2d
        Public ReadOnly Property Center As Point2d
        Public ReadOnly Property Radius As Double
        Public ReadOnly Property StartAngle As Double
        Public ReadOnly Property SweepAngle As Double
        Friend Sub New(c As Point2d, r As Double, a0 As Double, sweep As Double)
            Center = c
            Radius = r
            StartAngle = a0
            SweepAngle = sweep
        End Sub
    End Class

    ' A circle in model space (the geometry of a circular edge).
    Public Class Circle
        Public ReadOnly Property Center As Point
        Public ReadOnly Property Normal As UnitVector
        Public ReadOnly Property Radius As Double
        Friend Sub New(c As Point, n As UnitVector, r As Double)
            Center = c
            Normal = n
            Radius = r
        End Sub
    End Class

    Public Class LineSegment
        Public ReadOnly Property StartPoint As Point
        Public ReadOnly Property EndPoint As Point
        Friend Sub New(s As Point, e As Point)
            StartPoint = s
            EndPoint = e
        End Sub
    End Class

    ' A cylinder (the geometry of the side face of an extruded circle).
    Public Class Cylinder
        Public ReadOnly Property BasePoint As Point
        Public ReadOnly Property AxisVector As UnitVector
        Public ReadOnly Property Radius As Double
        Friend Sub New(b As Point, a As UnitVector, r As Double)
            BasePoint = b
            AxisVector = a
            Radius = r
        End Sub
        Public Overrides Function ToString() As String
            Return "axis " & BasePoint.ToString() & " " & AxisVector.ToString() & " radius " & Point2d.Num(Radius)
        End Function
    End Class

    ' An axis in model space (the geometry of a work axis).
    Public Class Line
        Public ReadOnly Property RootPoint As Point
        Public ReadOnly Property Direction As UnitVector
        Friend Sub New(r As Point, d As UnitVector)
            RootPoint = r
            Direction = d
        End Sub
    End Class
End Namespace
