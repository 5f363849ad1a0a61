''' <summary>
''' Holds a circular arc as a center, a start point, an end point and a direction flag, and builds
''' it from points and lines. Each constructor places the center where the line from BisectorSide of
''' two points meets a second line, either a given line or a second such bisector line. If a line or
''' the intersection is Nothing, IsArc stays False and all points stay Nothing. The angle methods
''' put start and end in counterclockwise order, so GetSweepAngle measures from GetStartAngle to
''' GetEndAngle.
''' </summary>
Class ClArc
    Private isArcOfCircle As Boolean
    Private centerP As ClGearPoint
    Private startP As ClGearPoint
    Private endP As ClGearPoint
    Private ccwDir As Boolean

    Public Sub New()
        isArcOfCircle = False
        centerP = Nothing
        startP = Nothing
        endP = Nothing
        ccwDir = True
    End Sub

    ''' <summary>
    ''' The given center is not stored; together with startPoint it only fixes the line on which the
    ''' center is recomputed.
    ''' </summary>
    Public Sub New(ByVal centerPoint As ClGearPoint, ByVal startPoint As ClGearPoint, ByVal endPoint As ClGearPoint, ByVal ccw As Boolean)
        Me.New(startPoint, endPoint, ccw, centerPoint, startPoint)
    End Sub

    ''' <summary>
    ''' Continues preArc from its end point: the new center lies on the line through that end point
    ''' and the old center, so both circles meet there with a common tangent. If the angle test
    ''' shows the new center in a different direction from the junction than the old one, the
    ''' direction flag is flipped.
    ''' </summary>
    Public Sub New(ByVal preArc As ClArc, ByVal endPoint As ClGearPoint)
        Me.New(preArc.EndPoint, endPoint, preArc.Ccw, New ClLine(preArc.EndPoint, preArc.CenterPoint))
        If Me.IsArc AndAlso Not (Math.Abs(Me.StartPoint.Angle(preArc.CenterPoint) - Me.StartPoint.Angle(Me.CenterPoint)) < 0.000001) Then
            Me.Ccw = Not Me.Ccw
        End If
    End Sub

    Public Sub New(ByVal startPoint As ClGearPoint, ByVal endPoint As ClGearPoint, ByVal ccw As Boolean, ByVal line As ClLine)
        ' Defaults are set first so that a failed construction leaves a non-arc with no points.
        isArcOfCircle = False
        centerP = Nothing
        startP = Nothing
        endP = Nothing
        ccwDir = True
        Dim side As ClLine
        side = startPoint.BisectorSide(endPoint)
        If side IsNot Nothing Then
            centerP = side.Intersection(line)
            If Me.CenterPoint IsNot Nothing Then
                isArcOfCircle = True
                startP = startPoint
                endP = endPoint
                ccwDir = ccw
            End If
        End If
    End Sub

    Public Sub New(ByVal startPoint As ClGearPoint, ByVal endPoint As ClGearPoint, ByVal ccw As Boolean, ByVal linePoint1 As ClGearPoint, ByVal linePoint2 As ClGearPoint)
        Me.New(startPoint, endPoint, ccw, New ClLine(linePoint1, linePoint2))
    End Sub

    Public Sub New(ByVal startPoint As ClGearPoint, ByVal midPoint As ClGearPoint, ByVal endPoint As ClGearPoint)
        isArcOfCircle = False
        centerP = Nothing
        startP = Nothing
        endP = Nothing
        ccwDir = True
        Dim side1, side2 As ClLine
        side1 = startPoint.BisectorSide(midPoint)
        side2 = endPoint.BisectorSide(midPoint)
        ' And evaluates both tests; both bisector lines must exist before they are intersected.
        If side1 IsNot Nothing And side2 IsNot Nothing Then
            centerP = side1.Intersection(side2)
            If centerP IsNot Nothing Then
                isArcOfCircle = True
                startP = startPoint
                endP = endPoint
                Dim startAngle As Double = startPoint.Angle(centerP)
                Dim midAngle As Double = midPoint.Angle(centerP)
                Dim endAngle As Double = endPoint.Angle(centerP)
                ' And binds tighter than Or, so this reads (s<m and m<e) or (one turn in the order
                ' and s>e); the second part catches counterclockwise arcs that pass 0. Example:
                ' angles 350, 10, 40 give True, while 10, 50, 30 give False.
                If startAngle < midAngle And midAngle < endAngle Or _
                ((startAngle < midAngle And midAngle > endAngle) Or _
                (startAngle > midAngle And midAngle < endAngle)) And _
                    startAngle > endAngle Then
                    ccwDir = True
                Else
                    ccwDir = False
                End If
            End If
        End If
    End Sub

    Public Property IsArc() As Boolean
        Get
            Return isArcOfCircle
        End Get
        Set(ByVal value As Boolean)
            isArcOfCircle = value
        End Set
    End Property

    Public Property CenterPoint() As ClGearPoint
        Get
            Return centerP
        End Get
        Set(ByVal value As ClGearPoint)
            centerP = value
        End Set
    End Property

    Public Property StartPoint() As ClGearPoint
        Get
            Return startP
        End Get
        Set(ByVal value As ClGearPoint)
            startP = value
        End Set
    End Property

    Public Property EndPoint() As ClGearPoint
        Get
            Return endP
        End Get
        Set(ByVal value As ClGearPoint)
            endP = value
        End Set
    End Property

    Public Property Ccw() As Boolean
        Get
            Return ccwDir
        End Get
        Set(ByVal value As Boolean)
            ccwDir = value
        End Set
    End Property

    ''' <summary>
    ''' Mirrors across the y axis by negating x and swaps start and end, which keeps the same
    ''' direction flag valid for the reflected arc. A non-arc yields a new ClArc with IsArc False.
    ''' </summary>
    Public Function MirrorY() As ClArc
        Dim arc As New ClArc
        MirrorY = arc
        If isArcOfCircle Then
            arc.IsArc = isArcOfCircle
            arc.CenterPoint = New ClGearPoint(-1 * CenterPoint.XCoord, CenterPoint.YCoord)
            arc.StartPoint = New ClGearPoint(-1 * EndPoint.XCoord, EndPoint.YCoord)
            arc.EndPoint = New ClGearPoint(-1 * StartPoint.XCoord, StartPoint.YCoord)
            arc.Ccw = ccwDir
            Return arc
        End If
    End Function

    ''' <summary>
    ''' Returns 0 if any point is Nothing. For a clockwise arc the end point serves as the start, so
    ''' the result is the lower bound of the counterclockwise range.
    ''' </summary>
    Public Function GetStartAngle() As Double
        If Me.CenterPoint IsNot Nothing And Me.StartPoint IsNot Nothing And Me.EndPoint IsNot Nothing Then
            If Me.Ccw Then
                Return Me.StartPoint.Angle(Me.CenterPoint)
            Else
                Return Me.EndPoint.Angle(Me.CenterPoint)
            End If
        End If
    End Function

    Public Function GetEndAngle() As Double
        If Me.CenterPoint IsNot Nothing And Me.StartPoint IsNot Nothing And Me.EndPoint IsNot Nothing Then
            If Me.Ccw Then
                Return Me.EndPoint.Angle(Me.CenterPoint)
            Else
                Return Me.StartPoint.Angle(Me.CenterPoint)
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds a full turn when the range passes 0, which treats angles as degrees: start 350 and end
    ''' 20 give 360 - 350 + 20 = 30. Equal angles give 0, and missing points give 0.
    ''' </summary>
    Public Function GetSweepAngle() As Double
        If Me.CenterPoint IsNot Nothing And Me.StartPoint IsNot Nothing And Me.EndPoint IsNot Nothing Then
            Dim startAngle As Double = Me.GetStartAngle
            Dim endAngle As Double = Me.GetEndAngle
            If startAngle <= endAngle Then
                Return endAngle - startAngle
            Else
                Return 360 - startAngle + endAngle
            End If
        End If
    End Function

    ''' <summary>
    ''' Needs IsArc True, since the center and start point are Nothing otherwise.
    ''' </summary>
    Public Function GetRadius() As Double
        Return Me.CenterPoint.Distance(Me.StartPoint)
    End Function

End Class
