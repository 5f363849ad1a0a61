' Plane-angle helpers: a quadrant-based angle for a single point, the signed angle between two
' points about a centre, and rotation of a point about a centre.
Imports System.Math
Module PointMath
    Public Function CalcAngle(ByVal x As Double, ByVal y As Double) As Double
        'Ermittelt den Winkel eines Links oder Rechtsdrehenden Punktes zur X-Achse in Grad.
        Dim winkel As Double
        Dim zw As Double
        ' The result is not a full polar angle. In the first and third quadrants it is measured
        ' from the x axis and is positive; in the second and fourth it is measured from the y axis
        ' and is negative, so it always lies strictly between -90 and 90. For example, (1, 1)
        ' gives 45, (-1, 1) gives -45 and (-1, -1) gives 45, and any point on an axis gives 0.
        If ((y > 0) And (x > 0)) Then
            zw = Atan(y / x)
            winkel = RadianToDegree(zw)
        ElseIf ((y > 0) And (x < 0)) Then
            zw = Atan(x / y)
            winkel = RadianToDegree(zw)
        ElseIf ((y < 0) And (x < 0)) Then
            zw = Atan(y / x)
            winkel = RadianToDegree(zw)
        ElseIf ((y < 0) And (x > 0)) Then
            zw = Atan(x / y)
            winkel = RadianToDegree(zw)
        Else
            winkel = 0
        End If
        Return winkel
    End Function

    Public Function CalcAngleBetweenPoints(ByVal p1 As Drawing.PointF, ByVal p2 As Drawing.PointF, ByVal ursprung As System.Drawing.PointF, Optional ByVal inGrad As Boolean = False) As Double
        'Wenn inGrad True: Winkel in Grad, sonst: Winkel in Radiant

        Dim a1 As Double = p1.X - ursprung.X
        Dim b1 As Double = p1.Y - ursprung.Y
        Dim a2 As Double = p2.X - ursprung.X
        Dim b2 As Double = p2.Y - ursprung.Y
        Dim phi1 As Double = Math.Atan2(b1, a1)
        Dim phi2 As Double = Math.Atan2(b2, a2)
        ' Wraps the difference into -π..π so that the shorter signed turn from p1 to p2 is
        ' returned. For example, p1 at 170° and p2 at -170° first differ by -340°, which wraps to
        ' +20°.
        Dim delta_phi_1 As Double = phi2 - phi1
        Do While delta_phi_1 > Math.PI
            delta_phi_1 -= 2 * Math.PI
        Loop
        Do While delta_phi_1 < -Math.PI
            delta_phi_1 += 2 * Math.PI
        Loop
        If inGrad Then
            Return RadianToDegree(delta_phi_1)
        Else
            Return delta_phi_1
        End If
    End Function

    Public Function RotatePoint(punktX As Double, punktY As Double, ursprungX As Double, ursprungY As Double, winkel As Double) As System.Drawing.PointF
        'Punkte um einen Ursprungspunkt um einen Winkel (Bogenmaß!) drehen.
        Dim translatedX = punktX - ursprungX
        Dim translatedY = punktY - ursprungY

        Dim cosAngle = Cos(winkel)
        Dim sinAngle = Sin(winkel)

        ' This is the standard rotation matrix, so a positive angle turns counter-clockwise in a
        ' y-up frame.
        Dim rotatedX = translatedX * cosAngle - translatedY * sinAngle
        Dim rotatedY = translatedX * sinAngle + translatedY * cosAngle

        rotatedX += ursprungX
        rotatedY += ursprungY

        ' PointF stores Single, so the Double results lose precision here.
        Return New System.Drawing.PointF(rotatedX, rotatedY)
    End Function

    Private Function RadianToDegree(ByVal angle As Double) As Double
        Return angle * (180.0 / Math.PI)
    End Function

End Module
