' Tests whether two 3D polylines come within a tolerance of each other by measuring the closest
' distance between every pair of their segments. SearchIntersection walks consecutive point pairs
' of both lists, passes each pair of segments to SegmentDistance, and stops at the first pair
' closer than the tolerance. The two-argument overload uses the fixed tolerance of 1e-6.
Imports obtevan.gear_base
Module IntersectionCheck
    Const STANDARD_TOL As Double = 0.000001
    Public Function SearchIntersection(ByVal vec1 As List(Of Point3D), ByVal vec2 As List(Of Point3D), ByRef tol As Double) As Boolean
        Dim breaker As Boolean = False
        Dim isec As Boolean = False
        Dim searchTol As Double = tol
        ' A list with fewer than two points has no segments, so the loops never run and the result
        ' is False.
        For i As Integer = 0 To vec1.Count - 2
            For j As Integer = 0 To vec2.Count - 2
                Dim s1 As Point3D = vec1(i)
                Dim e1 As Point3D = vec1(i + 1)
                Dim s2 As Point3D = vec2(j)
                Dim e2 As Point3D = vec2(j + 1)
                Dim tmp = SegmentDistance(s1, e1, s2, e2)
                ' The comparison is strict, so a distance exactly equal to the tolerance does not
                ' count as an intersection.
                If tmp.Dist < searchTol Then
                    isec = True
                    breaker = True
                    Exit For
                End If
            Next
            If breaker Then Exit For
        Next
        Return isec
    End Function
    Public Function SearchIntersection(ByVal vec1 As List(Of Point3D), ByVal vec2 As List(Of Point3D)) As Boolean
        Return SearchIntersection(vec1, vec2, STANDARD_TOL)
    End Function

    Private Class SegResult
        Public ReadOnly P As Point3D
        Public ReadOnly Q As Point3D
        Public ReadOnly Dist As Double
        Public Sub New(pointP As Point3D, pointQ As Point3D, distance As Double)
            Me.P = pointP
            Me.Q = pointQ
            Me.Dist = distance
        End Sub
    End Class

    ''' <summary>
    ''' Writes the segments as P0 + t_P*U and Q0 + t_Q*V and solves for the parameters where the
    ''' distance is smallest, setting both partial derivatives of the squared distance to zero.
    ''' </summary>
    Private Function SegmentDistance(P0 As Point3D, P1 As Point3D, Q0 As Point3D, Q1 As Point3D) As SegResult
        Dim U = P1.Subtract(P0)
        Dim V = Q1.Subtract(Q0)
        Dim W = P0.Subtract(Q0)

        Dim a = U.DotProduct(U)
        Dim b = U.DotProduct(V)
        Dim c = V.DotProduct(V)
        Dim d = U.DotProduct(W)
        Dim e = V.DotProduct(W)

        ' This is the determinant of that 2x2 system. It is near zero for parallel segments or a
        ' zero-length one, so both parameters then start at 0 and only the clamping below picks
        ' the points.
        Dim abc = a * c - b * b

        Dim t_P As Double
        Dim t_Q As Double

        If Math.Abs(abc) < 0.000000000001 Then
            t_P = 0
            t_Q = 0
        Else
            t_P = (b * e - c * d) / abc
            t_Q = (a * e - b * d) / abc
        End If

        ' Clamping keeps both points on their segments; t_P = 1.4 becomes 1, which is P1. t_Q is
        ' then taken for the clamped t_P and t_P again for the clamped t_Q, so the pair stays the
        ' closest one; a zero-length segment keeps its parameter 0.
        t_P = Math.Max(0, Math.Min(1, t_P))
        If c > 0 Then t_Q = Math.Max(0, Math.Min(1, (b * t_P + e) / c))
        If a > 0 Then t_P = Math.Max(0, Math.Min(1, (b * t_Q - d) / a))

        Dim s = P0.Add(U.ScalarMultiply(t_P))
        Dim t = Q0.Add(V.ScalarMultiply(t_Q))

        ' Returns the closest points together with their distance. SearchIntersection reads only
        ' Dist.
        Dim dist = s.Distance(t)

        Return New SegResult(s, t, dist)
    End Function

End Module
