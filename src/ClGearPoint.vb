''' <summary>
''' Models a plane point and relates it to a second point. It computes the Euclidean distance, the
''' direction angle in degrees, the quadrant this point lies in as seen from the other, and the
''' perpendicular bisector of both as a ClLine. Angle builds on Distance and GetQuadrant, and
''' BisectorSide uses Distance to reject coincident points.
''' </summary>
Friend Class ClGearPoint

    Public x, y As Double
    ''' <summary>
    ''' Mirror of x and y that PointK reads; the two-argument constructor and each property setter
    ''' write it together with the fields.
    ''' </summary>
    Private ReadOnly PointKint(1) As Double


    Public Sub New()

        ' empty constructor

    End Sub
    Public Sub New(ByVal x As Double, ByVal y As Double)

        Me.x = x
        Me.y = y
        PointKint(0) = Me.x
        PointKint(1) = Me.y

    End Sub
    Public Property PointK() As Object
        Get
            Return New Object() {PointKint(0), PointKint(1)}
        End Get
        Set(ByVal Value As Object)
            x = Value(0)
            y = Value(1)
            PointKint(0) = x
            PointKint(1) = y
        End Set
    End Property
    Public Property XCoord() As Double
        Get
            Return x
        End Get
        Set(ByVal Value As Double)
            x = Value
            PointKint(0) = x
        End Set
    End Property
    Public Property YCoord() As Double
        Get
            Return y
        End Get
        Set(ByVal Value As Double)
            y = Value
            PointKint(1) = Value
        End Set
    End Property
    Public Function Distance(ByVal point As ClGearPoint) As Double
        Dim x1, y1, x2, y2 As Double

        x1 = x
        y1 = y
        x2 = point.XCoord
        y2 = point.YCoord

        ' berechnen des Abstandes

        Distance = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)

    End Function
    Public Function Angle(ByVal point As ClGearPoint) As Double
        Dim Quadrant As Integer
        Dim dy As Double
        Dim dS As Double

        ' Winkel zwischen den Punkten berechnen

        Quadrant = GetQuadrant(point)
        dy = point.YCoord - y
        dS = Distance(point)
        ' The arcsine of |dy| over the distance gives 0 to 90 degrees, and the quadrant maps it
        ' onto 0 to 360 for the direction from point to this point. Example: this (-1,1) and point
        ' (0,0) give 45 degrees and quadrant 2, so the result is 135.
        Angle = System.Math.Asin(System.Math.Abs(dy / dS)) * 180 / System.Math.PI
        If Quadrant = 2 Then
            Angle = 180 - Angle
        ElseIf Quadrant = 3 Then
            Angle = 180 + Angle
        ElseIf Quadrant = 4 Then
            Angle = 360 - Angle
        End If
    End Function

    Public Function GetQuadrant(ByVal point As ClGearPoint) As Integer
        Dim dx, dy As Double

        ' Quadrant von dem übergebenen Punkt ermitteln

        dx = x - point.XCoord
        dy = y - point.YCoord
        If dx >= 0 And dy >= 0 Then
            GetQuadrant = 1
        ElseIf dx < 0 And dy >= 0 Then
            GetQuadrant = 2
        ElseIf dx < 0 And dy < 0 Then
            GetQuadrant = 3
        ElseIf dx >= 0 And dy < 0 Then
            GetQuadrant = 4
        Else
            GetQuadrant = -1
        End If
    End Function
    Public Function BisectorSide(ByVal point As ClGearPoint) As ClLine


        ' Mittelsenkrechte ermitteln
        Dim a, b, d As Double
        Dim y1, x1 As Double
        Dim y2, x2 As Double

        If Distance(point) <> 0 Then
            a = 0
            b = 0
            d = 0

            x1 = Me.x
            y1 = Me.y
            x2 = point.XCoord
            y2 = point.YCoord


            If y1 = y2 Then
                ' The bisector is vertical: built from two points, so the one through x = 0 is not
                ' taken for the line y = 0.
                Return New ClLine(New ClGearPoint(0.5 * (x1 + x2), y1), New ClGearPoint(0.5 * (x1 + x2), y1 + 1))
            Else
                ' b and d are the slope and intercept of y = b·x + d, found by equating the
                ' squared distances to both points. Example: (0,0) and (2,2) give b = -1 and d =
                ' 2, a line through the midpoint (1,1).
                b = (x1 - x2) * -1 / (y1 - y2)
                d = (x1 ^ 2 - x2 ^ 2 + y1 ^ 2 - y2 ^ 2) / (2 * (y1 - y2))
            End If

            Return (New ClLine(a, b, d))

        Else

            ' Coincident points have no bisector, so callers get Nothing.
            Return Nothing

        End If


    End Function

End Class
