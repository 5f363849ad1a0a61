''' <summary>
''' Builds a chain of arcs from an array whose rows hold x and y. Rows 0 to 2 define the first arc
''' through three points, and each further row ends a new arc that continues the previous one with a
''' common tangent. If any arc cannot be built the list ends up empty, and so does an array with
''' fewer than three rows.
''' </summary>
Class ClArcs
    Inherits List(Of ClArc)

    Public Sub New(ByVal pointArray(,) As Double)
        Me.Clear()
        Dim startPoint As ClGearPoint
        Dim midPoint As ClGearPoint
        Dim endPoint As ClGearPoint
        Dim arc As ClArc
        Dim lastArc As ClArc
        Dim n As Integer
        ' The upper bound is the last row index, so n = 4 means five rows and three arcs.
        n = pointArray.GetUpperBound(0)
        If n >= 2 Then
            startPoint = New ClGearPoint(pointArray(0, 0), pointArray(0, 1))
            midPoint = New ClGearPoint(pointArray(1, 0), pointArray(1, 1))
            endPoint = New ClGearPoint(pointArray(2, 0), pointArray(2, 1))
            arc = New ClArc(startPoint, midPoint, endPoint)
            If arc.IsArc Then
                Me.Add(arc)
                If n > 2 Then
                    lastArc = arc
                    Dim i As Integer
                    For i = 3 To n
                        endPoint = New ClGearPoint(pointArray(i, 0), pointArray(i, 1))
                        arc = New ClArc(lastArc, endPoint)
                        If arc.IsArc Then
                            Me.Add(arc)
                            lastArc = arc
                        Else
                            Me.Clear()
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Sub

End Class
