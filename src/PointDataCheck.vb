' Validates generated tooth point data for spur and bevel gears and collects a localized message
' for each problem found. CheckSpurGearPointData and CheckBevelGearPointData are the entry points:
' they append to the caller's list and return True when a check failed. The spur checks compare
' CalcAngle values of tip and flank points taken from the shared gear object. The bevel checks
' build left and right edge polylines from the shared bevelgear arrays at indices 0 to 4 and hand
' them to SearchIntersection.
Imports obtevan.gear_base
Module PointDataCheck
    ''' <summary>
    ''' Returns True for invalid data, not for passing data. The tip and root checks run only when
    ''' the flank array has points; otherwise only the no-flank-points message is added.
    ''' </summary>
    Public Function CheckSpurGearPointData(ByRef MessageList As List(Of String)) As Boolean
        Dim isInvalid As Boolean = False
        If gear.FL1length > 0 Then
            ' Both checks run independently, so both messages can be added in one call.
            If CheckSpurGearSpitzerZahn() Then
                MessageList.Add(lang.GetText("msg_DataCheck_SpurGearTipCone"))
                isInvalid = True
            End If
            If CheckSpurGearUeberscheidungFuss() Then
                MessageList.Add(lang.GetText("msg_DataCheck_SpurGearKollisionZahnfuss"))
                isInvalid = True
            End If
        Else
            MessageList.Add(lang.GetText("msg_DataCheck_SpurGearNoFlankPoints"))
            isInvalid = True
        End If

        Return isInvalid
    End Function

    Public Function CheckBevelGearPointData(ByRef MessageList As List(Of String)) As Boolean
        Dim isInvalid As Boolean = False
        ' The root intersection check always runs; the pointed-tooth check is skipped when
        ' kopfkuerzung is set.
        If CheckBevelGearUeberscheidungFuss() = True Then
            MessageList.Add(lang.GetText("msg_DataCheck_BevelGearIntersectionFoot"))
            isInvalid = True
        End If
        If bevelgear.kopfkuerzung = True Then
        Else
            If CheckBevelGearSpitzerZahn() = True Then
                MessageList.Add(lang.GetText("msg_DataCheck_BevelGearIntersectionTipCone"))
                isInvalid = True
            End If
        End If

        Return isInvalid
    End Function

    ''' <summary>
    ''' Compares the CalcAngle values of the first and last nodes from GetKopfgeradeXML to decide
    ''' whether the root line crosses over. An empty node list gives False.
    ''' </summary>
    Private Function CheckSpurGearUeberscheidungFuss() As Boolean
        Dim isInvalid As Boolean = False

        Dim nodelist As System.Xml.XmlNodeList = gear.GetKopfgeradeXML
        Dim firstNode As System.Xml.XmlNode
        Dim lastNode As System.Xml.XmlNode
        Dim winkel0 As Double
        Dim winkel1 As Double
        Dim winkel As Double
        If nodelist.Count > 0 Then
            firstNode = nodelist.Item(0)
            lastNode = nodelist.Item(nodelist.Count - 1)
            winkel0 = CalcAngle(XML.GetAttrValuedbl(firstNode, "x"), XML.GetAttrValuedbl(firstNode, "y"))
            winkel1 = CalcAngle(XML.GetAttrValuedbl(lastNode, "x"), XML.GetAttrValuedbl(lastNode, "y"))
            ' When both angles have the same nonzero sign, the result depends on the sign of z.
            ' For positive z the data is invalid if the last magnitude is smaller than the first;
            ' for zero or negative z it is invalid if the last magnitude is larger.
            If ((winkel0 < 0) And (winkel1 < 0)) Or ((winkel0 > 0) And (winkel1 > 0)) Then
                If gear.z > 0 Then
                    If Math.Abs(winkel1) < Math.Abs(winkel0) Then
                        isInvalid = True
                    End If
                Else
                    If Math.Abs(winkel1) > Math.Abs(winkel0) Then
                        isInvalid = True
                    End If
                End If
            Else
                ' Takes the angle of the first flank point after index 0 whose angle is nonzero as
                ' a side reference. If every such angle is 0, or there is no such point, winkel
                ' ends as 0.
                For i As Integer = 1 To gear.FL1length - 1
                    winkel = CalcAngle(gear.FL1array(i).x, gear.FL1array(i).y)
                    If winkel <> 0 Then
                        Exit For
                    End If
                Next
                ' If the first node lies on an axis, the data is invalid when the reference and
                ' the last node have opposite signs. If the last node lies on an axis, it is
                ' invalid when the reference and the first node share a sign. Otherwise it is
                ' invalid when the reference and the first node are both ≤0 or both ≥0, so a zero
                ' reference always counts as invalid.
                If winkel0 = 0 Then
                    If ((winkel < 0) And (winkel1 > 0)) Or ((winkel > 0) And (winkel1 < 0)) Then
                        isInvalid = True
                    End If
                ElseIf winkel1 = 0 Then
                    If ((winkel < 0) And (winkel0 < 0)) Or ((winkel > 0) And (winkel0 > 0)) Then
                        isInvalid = True
                    End If
                Else
                    If ((winkel <= 0) And (winkel0 <= 0)) Or ((winkel >= 0) And (winkel0 >= 0)) Then
                        isInvalid = True
                    End If
                End If
            End If
        End If

        Return isInvalid
    End Function

    ''' <summary>
    ''' Decides whether the tooth comes to a point by measuring the angular width between two
    ''' tip-circle points and comparing it with the pitch 360/|z|. It returns False when no source
    ''' of a tip point is available.
    ''' </summary>
    Private Function CheckSpurGearSpitzerZahn() As Boolean
        Dim xnode As System.Xml.XmlNode
        ' XmlNodeList.Item(0) returns Nothing on an empty list, which sends control to the gear.KK
        ' and tip-rounding fallbacks.
        xnode = gear.GetPunktAmKopfkreisXML.Item(0)
        Dim KopfkreisPunkt1 As Point3D
        Dim KopfkreisPunkt2 As Point3D
        Dim winkel1 As Double
        Dim winkel2 As Double
        Dim deltawinkel As Double
        Dim zahnteilung As Double
        If xnode IsNot Nothing Then
            KopfkreisPunkt1 = New Point3D(XML.GetAttrValuedbl(xnode, "x"), XML.GetAttrValuedbl(xnode, "y"), 0)
            ' The second point is the first one mirrored in x. The tip-rounding fallback instead
            ' takes one point from each rounding array.
            KopfkreisPunkt2 = New Point3D(XML.GetAttrValuedbl(xnode, "x") * -1, XML.GetAttrValuedbl(xnode, "y"), 0)
        ElseIf gear.KK Then
            KopfkreisPunkt1 = New Point3D(gear.KK1array(0).x, gear.KK1array(0).y, 0)
            KopfkreisPunkt2 = New Point3D(KopfkreisPunkt1.x * -1, KopfkreisPunkt1.y, 0)
        ElseIf gear.hasKopfkantenrundung Then
            KopfkreisPunkt1 = New Point3D(gear.KR1array(1).x, gear.KR1array(1).y, 0)
            KopfkreisPunkt2 = New Point3D(gear.KR2array(2).x, gear.KR2array(2).y, 0)
        Else
            KopfkreisPunkt1 = Nothing
            KopfkreisPunkt2 = Nothing
        End If
        If (KopfkreisPunkt1 IsNot Nothing) And (KopfkreisPunkt2 IsNot Nothing) Then
            winkel1 = CalcAngle(KopfkreisPunkt1.x, KopfkreisPunkt1.y)
            winkel2 = CalcAngle(KopfkreisPunkt2.x, KopfkreisPunkt2.y)
            ' For a node at (1, 1) the mirrored point is (-1, 1), which gives angles 45 and -45.
            ' With positive z this takes the else branch: 45 + (90 - 45) = 90. With z = 4 the
            ' pitch is also 90, so 90 < 90 fails and the tooth counts as pointed.
            If ((winkel1 <= 0) And (winkel2 <= 0)) Or ((winkel1 >= 0) And (winkel2 >= 0)) Then
                If gear.z > 0 Then
                    deltawinkel = Math.Abs(winkel1) - Math.Abs(winkel2)
                Else
                    deltawinkel = Math.Abs(winkel2) - Math.Abs(winkel1)
                End If
            Else
                If gear.z > 0 Then
                    deltawinkel = Math.Abs(winkel1) + (90 - Math.Abs(winkel2))
                Else
                    deltawinkel = (90 - Math.Abs(winkel1)) + Math.Abs(winkel2)
                End If
            End If
            ' Dividing by zero in VB yields Infinity here, so z = 0 makes every width smaller than
            ' the pitch and returns False.
            zahnteilung = Math.Abs(360 / gear.z)
            If deltawinkel < zahnteilung Then
                Return False
            Else
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds cumulative left and right polylines from the tip-rounding, optional protuberance and
    ''' main cutting-edge points of indices 0 to 4, and tests them with a 0.1 tolerance after each
    ''' index is added. The lists keep growing, so later tests also cover segments that join the
    ''' last point of one index to the first point of the next.
    ''' </summary>
    Public Function CheckBevelGearUeberscheidungFuss() As Boolean
        Dim gesamtlistLeft As New List(Of Point3D)
        Dim gesamtlistRight As New List(Of Point3D)
        Dim pnts As Point3D()
        Dim IsInvalid As Boolean = False

        For i As Integer = 0 To 4
            pnts = bevelgear.kopfabrundungLeftPunkteArray(i)
            For j As Integer = 0 To pnts.Length - 1
                gesamtlistLeft.Add(pnts(j))
            Next
            pnts = bevelgear.protuberanzgeradeLeftPunkteArray(i)
            ' Protuberance arrays may be Nothing and are then skipped; the other arrays are read
            ' directly.
            If pnts IsNot Nothing Then
                For j As Integer = 0 To pnts.Length - 1
                    gesamtlistLeft.Add(pnts(j))
                Next
            End If
            pnts = bevelgear.hauptschneideLeftPunkteArray(i)
            For j As Integer = 0 To pnts.Length - 1
                gesamtlistLeft.Add(pnts(j))
            Next

            pnts = bevelgear.kopfabrundungRightPunkteArray(i)
            For j As Integer = 0 To pnts.Length - 1
                gesamtlistRight.Add(pnts(j))
            Next
            pnts = bevelgear.protuberanzgeradeRightPunkteArray(i)
            If pnts IsNot Nothing Then
                For j As Integer = 0 To pnts.Length - 1
                    gesamtlistRight.Add(pnts(j))
                Next
            End If
            pnts = bevelgear.hauptschneideRightPunkteArray(i)
            For j As Integer = 0 To pnts.Length - 1
                gesamtlistRight.Add(pnts(j))
            Next

            ' The first hit ends the loop, so the remaining indices are neither added nor tested.
            If SearchIntersection(gesamtlistLeft, gesamtlistRight, tol:=0.1) = True Then
                IsInvalid = True
                Exit For
            End If
        Next

        Return IsInvalid

    End Function

    ''' <summary>
    ''' Rotates each left main-edge point about the y axis by one pitch angle and tests it against
    ''' the unrotated right edge with the default 1e-6 tolerance. This compares the left edge at the
    ''' neighbouring tooth position with the right edge of this tooth.
    ''' </summary>
    Private Function CheckBevelGearSpitzerZahn() As Boolean
        'Bool needed, when Tip and Cone does not intersect
        Dim gesamtlistLeft As New List(Of Point3D)
        Dim gesamtlistRight As New List(Of Point3D)
        Dim pnts As Point3D()
        Dim IsInvalid As Boolean = False

        For i As Integer = 0 To 4

            pnts = bevelgear.hauptschneideLeftPunkteArray(i)
            Dim zahnAnzahl As Double
            If bevelgear.isRitzel Then
                zahnAnzahl = bevelgear.teethCount_ritzel
            Else
                zahnAnzahl = bevelgear.teethCount_rad
            End If
            ' One pitch in radians; for example, 20 teeth give 2π/20 ≈ 0.314, which is 18 degrees.
            Dim winkel As Double = 2 * Math.PI / zahnAnzahl
            Dim cosA As Double = Math.Cos(winkel)
            Dim sinA As Double = Math.Sin(winkel)
            Dim x As Double
            Dim y As Double
            Dim z As Double
            For Each pnt In pnts
                ' Rotation about the y axis: y is kept, while x and z turn in the x-z plane.
                x = pnt.x * cosA + (pnt.z * sinA)
                y = pnt.y
                z = (-pnt.x * sinA) + (pnt.z * cosA)
                gesamtlistLeft.Add(New Point3D(x, y, z))
            Next
            pnts = bevelgear.hauptschneideRightPunkteArray(i)
            For j As Integer = 0 To pnts.Length - 1
                gesamtlistRight.Add(pnts(j))
            Next

            If SearchIntersection(gesamtlistLeft, gesamtlistRight) = True Then
                IsInvalid = True
                Exit For
            End If
        Next

        Return IsInvalid
    End Function
End Module
