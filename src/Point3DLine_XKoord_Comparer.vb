''' <summary>
''' Orders segments given as Point3D arrays by the smaller x of their first two points, so a sort
''' runs left to right. A Nothing array, or a Nothing among those two points, makes the pair compare
''' equal.
''' </summary>
Public Class Point3DLine_XKoord_Comparer
    Implements IComparer(Of Point3D())

    Public Function Compare(ByVal line1 As Point3D(), ByVal line2 As Point3D()) As Integer Implements IComparer(Of Point3D()).Compare

        If line1 Is Nothing Or line2 Is Nothing Then

            Return (0)

        Else

            If line1(0) IsNot Nothing And line1(1) IsNot Nothing And line2(0) IsNot Nothing And line2(1) IsNot Nothing Then

                Dim minX1, minX2 As Double

                minX1 = Math.Min(line1(0).x, line1(1).x)
                minX2 = Math.Min(line2(0).x, line2(1).x)

                Return (minX1.CompareTo(minX2))

            Else

                Return (0)

            End If

        End If

    End Function

End Class
