' Builds sampled 3D point paths for a helical tool path over a tooth width, optionally followed by
' a run-out whose radius grows along a circular arc, and adds a revolve cut to an Inventor part.
' The two Spiralberechnung routines overwrite the caller's pfadArray with one row per point,
' spaced 0.1 length units along the axis, and use richtungsArray to choose which column is axial
' and which two carry the circular motion. Both share the same helix stage and the same plane
' rotation. They differ only in the run-out: SpiralberechnungEndeKopf stretches the arc over
' fraeserRadius, a value it reads rather than takes as a parameter, and pulls the run-out points
' back along the axis. GeradeAuslaufRotation uses none of the path data and only turns a profile
' about a sketch line into a cut feature, returned through its feature argument.
Imports Inventor
Imports System.Runtime.InteropServices


Partial Module INV
    
    ''' <summary>
    ''' Overwrites pfadArray with a helix of the given radius. Row i lies i/10 along the axial
    ''' column richtungsArray(0), signed by richtung, and is turned i/10/helPitch revolutions in the
    ''' other two columns, so helPitch is the axial travel per turn and must be nonzero. With breite
    ''' &gt; 0 the path runs breite past ZahnBreite, and the points after the tooth end are pushed
    ''' outward along a circular arc of radius breite. Otherwise it stops at ZahnBreite.
    ''' richtungsArray must hold three distinct indices from 0 to 2, because pfadArray is sized with
    ''' three columns.
    ''' </summary>
    Sub SpiralberechnungEndeFuss(ByRef radius As Double, ByRef helPitch As Double, ByRef breite As Double, ByRef schraegungsrichtung As Boolean, _
                          ByRef pfadArray(,) As Double, ByRef ZahnBreite As Double, ByRef richtung As Double, ByRef richtungsArray() As Integer)

        'richtung = 1 --> linke richtung
        'richtung = -1 --> rechte richtung
        Dim polWinkelBogen As Double
        Dim polWinkelBogenHelfte As Double
        Dim polWinkelGZ As Double
        Dim arrayGrnd As Integer
        ' i is a Short, so the index loops overflow beyond 32767 rows, about 3276 length units at
        ' 0.1 per row.
        Dim i As Short, j As Double, y As Double, yHilf As Double
        Dim schrRichtung As Boolean

        ' schrRichtung sets the sign of the sine column and so the turning sense. Flipping it when
        ' richtung is 1 reverses the turn together with the axis, which keeps the helix handedness
        ' for richtung 1 and -1 alike. For example, schraegungsrichtung True with richtung 1 gives
        ' schrRichtung False.
        If richtung = 1 Then
            schrRichtung = Not (schraegungsrichtung)
        Else
            schrRichtung = schraegungsrichtung
        End If



        If breite > 0 Then ' ---> Fuss oder Kopfausrundungsfraeser

            ' The length cancels, so polWinkelGZ is always helPitch / 2. j = axial distance /
            ' polWinkelGZ is then the angle in units of π, and a full turn (j = 2) is reached
            ' after helPitch. Example: with helPitch 4, row 20 lies 2.0 along the axis and gets j
            ' = 1, which is half a turn.
            polWinkelBogen = (breite + ZahnBreite) / helPitch
            polWinkelBogenHelfte = polWinkelBogen * 2
            polWinkelGZ = ((breite + ZahnBreite) / polWinkelBogenHelfte)

            ' Assigning the Double to the Integer rounds to the nearest whole number (ties to
            ' even), so Math.Floor then sees a whole number. Example: breite 2 and ZahnBreite 10
            ' give 120, so there are 121 rows with indices 0 to 120.
            arrayGrnd = (breite + ZahnBreite) * 10
            arrayGrnd = Math.Floor(arrayGrnd) + 1
            ' ReDim discards whatever array the caller passed in. The upper bound 2 gives the
            ' three coordinate columns.
            ReDim pfadArray(arrayGrnd - 1, 2)

            'Generischer Spiralwinkel
            Dim Übergangspunkt As Integer
            Übergangspunkt = Math.Floor(ZahnBreite * 10)

            ' Rows below Übergangspunkt, which is the floor of ZahnBreite*10 (100 for ZahnBreite
            ' 10), sit on the regular 0.1 grid. Row Übergangspunkt itself is computed from
            ' ZahnBreite so the tooth end is hit exactly even off the grid; ZahnBreite 10.05 puts
            ' row 100 at 10.05 rather than 10.0. Both branches are identical except for the sign
            ' of the sine column.
            If schrRichtung Then

                For i = 0 To Übergangspunkt - 1

                    j = ((1 / polWinkelGZ) * i) / 10

                    pfadArray(i, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                    ' The negated sine makes this path turn the opposite way from the Else branch.
                    ' Both start at angle 0, with column richtungsArray(2) equal to radius.
                    pfadArray(i, richtungsArray(1)) = radius * Math.Sin(j * Math.PI) * -1
                    pfadArray(i, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)
                Next

                ' The loop above stops at Übergangspunkt - 1, so only this step writes the
                ' tooth-end row.
                j = ((1 / polWinkelGZ) * ZahnBreite)

                pfadArray(Übergangspunkt, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                pfadArray(Übergangspunkt, richtungsArray(1)) = radius * Math.Sin(j * Math.PI) * -1
                pfadArray(Übergangspunkt, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)

                ' Rows after the tooth end return to the i/10 grid. The last row is left to the
                ' step below so the path ends exactly at ZahnBreite + breite.
                For i = Übergangspunkt + 1 To arrayGrnd - 2

                    j = ((1 / polWinkelGZ) * i) / 10

                    pfadArray(i, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                    pfadArray(i, richtungsArray(1)) = radius * Math.Sin(j * Math.PI) * -1
                    pfadArray(i, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)
                Next

                ' Pins the final row to the total length, 12 for breite 2 and ZahnBreite 10,
                ' however the row count was rounded.
                j = ((1 / polWinkelGZ) * (ZahnBreite + breite))

                pfadArray(arrayGrnd - 1, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                pfadArray(arrayGrnd - 1, richtungsArray(1)) = radius * Math.Sin(j * Math.PI) * -1
                pfadArray(arrayGrnd - 1, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)
            Else
                ' Same sequence with a positive sine, which turns the path the other way.
                For i = 0 To Übergangspunkt - 1

                    j = ((1 / polWinkelGZ) * i) / 10

                    pfadArray(i, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                    pfadArray(i, richtungsArray(1)) = radius * Math.Sin(j * Math.PI)
                    pfadArray(i, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)
                Next

                j = ((1 / polWinkelGZ) * ZahnBreite)

                pfadArray(Übergangspunkt, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                pfadArray(Übergangspunkt, richtungsArray(1)) = radius * Math.Sin(j * Math.PI)
                pfadArray(Übergangspunkt, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)

                For i = Übergangspunkt + 1 To arrayGrnd - 2

                    j = ((1 / polWinkelGZ) * i) / 10

                    pfadArray(i, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                    pfadArray(i, richtungsArray(1)) = radius * Math.Sin(j * Math.PI)
                    pfadArray(i, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)
                Next

                j = ((1 / polWinkelGZ) * (ZahnBreite + breite))

                pfadArray(arrayGrnd - 1, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                pfadArray(arrayGrnd - 1, richtungsArray(1)) = radius * Math.Sin(j * Math.PI)
                pfadArray(arrayGrnd - 1, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)
            End If


            ' Rotates every point a quarter turn in the plane of columns richtungsArray(1) and
            ' richtungsArray(2): (a, b) becomes (b, -a), so the start point (0, radius) moves to
            ' (radius, 0). Math.Cos(Math.PI / 2) is about 6e-17, not 0, so tiny residues remain.
            ' When richtungsArray(0) is 2, no rotation is applied and the start stays at (0,
            ' radius).
            If richtungsArray(0) = 0 Then       'Nullpunkt muss Z abhängig sein richtung x
                For i = 0 To arrayGrnd - 1
                    yHilf = pfadArray(i, richtungsArray(1))
                    y = pfadArray(i, richtungsArray(2))
                    pfadArray(i, richtungsArray(1)) = yHilf * Math.Cos(Math.PI / 2) + y * Math.Sin(Math.PI / 2)
                    pfadArray(i, richtungsArray(2)) = y * Math.Cos(Math.PI / 2) - yHilf * Math.Sin(Math.PI / 2)

                Next
            ElseIf richtungsArray(0) = 1 Then       'Nullpunkt muss X abhängig sein richtung y
                ' For the y axis the turn is a quarter when richtung is 1, which moves the start
                ' to (radius, 0). Otherwise it is three quarters, (a, b) becoming (-b, a), which
                ' moves the start to (-radius, 0).
                For i = 0 To arrayGrnd - 1
                    yHilf = pfadArray(i, richtungsArray(1))
                    y = pfadArray(i, richtungsArray(2))
                    If richtung = 1 Then
                        pfadArray(i, richtungsArray(1)) = yHilf * Math.Cos(Math.PI / 2) + y * Math.Sin(Math.PI / 2)
                        pfadArray(i, richtungsArray(2)) = y * Math.Cos(Math.PI / 2) - yHilf * Math.Sin(Math.PI / 2)
                    Else
                        pfadArray(i, richtungsArray(1)) = yHilf * Math.Cos(3 * Math.PI / 2) + y * Math.Sin(3 * Math.PI / 2)
                        pfadArray(i, richtungsArray(2)) = y * Math.Cos(3 * Math.PI / 2) - yHilf * Math.Sin(3 * Math.PI / 2)
                    End If
                Next
            End If


            ' Run-out: y = breite - sqrt(breite² - j²) is the depth of a circle of radius breite
            ' at axial distance j past the tooth end. It is 0 at the tooth end and breite at the
            ' path end. Example with breite 2: at j = 1, y = 2 - 1.732 = 0.268.
            For i = Übergangspunkt To arrayGrnd - 1
                ' Linear
                j = (i - Übergangspunkt) / 10
                ' Keeps breite² - j² from going negative, where Math.Sqrt would return NaN.
                ' Because the row count is rounded rather than floored, the last index can lie
                ' past breite: ZahnBreite 10.09 with breite 2 gives 122 rows and j up to 2.1.
                If j > breite Then j = breite
                y = Math.Sqrt(breite * breite - j * j)
                y = breite - y

                ' Each branch adds y along the direction of the row's angle, 360/(helPitch*10)*i
                ' degrees, which is i/10/helPitch turns. The signs are matched to the plane
                ' rotation and the turning sense above. For richtung 1 or -1, every branch moves
                ' the point radially outward by y, so the path radius grows from radius to radius
                ' + breite.
                If richtungsArray(0) = 0 Then 'x
                    If schrRichtung Then 'Schraegungsrichtung links
                        pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + y * Math.Cos(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                        pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - y * Math.Sin(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                    Else
                        pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + y * Math.Cos((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                        pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - y * Math.Sin((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                    End If
                ElseIf richtungsArray(0) = 1 Then 'y
                    ' For the y axis the sign depends on both flags, because the plane rotation
                    ' above depended on richtung, and richtung is what makes schrRichtung differ
                    ' from schraegungsrichtung.
                    If schraegungsrichtung Then 'Schraegungsrichtung links
                        If schrRichtung Then
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) - y * Math.Cos(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + y * Math.Sin(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                        Else
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + y * Math.Cos((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - y * Math.Sin((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                        End If
                    Else
                        If schrRichtung Then
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + y * Math.Cos(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - y * Math.Sin(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                        Else
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) - y * Math.Cos((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + y * Math.Sin((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                        End If
                    End If
                ElseIf richtungsArray(0) = 2 Then   'z
                    ' No plane rotation was applied for the z axis, so the offset uses sine and
                    ' cosine in the unrotated column order.
                    If schrRichtung Then 'Schraegungsrichtung links
                        pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + y * Math.Sin(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                        pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + y * Math.Cos(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                    Else
                        pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + y * Math.Sin((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                        pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + y * Math.Cos((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                    End If
                End If
            Next

        Else

            ' Without a run-out the path covers only ZahnBreite. polWinkelGZ is again helPitch /
            ' 2, but ZahnBreite must be nonzero, or it becomes 0/0, which is NaN.
            polWinkelBogen = (ZahnBreite) / helPitch
            polWinkelBogenHelfte = polWinkelBogen * 2
            polWinkelGZ = (ZahnBreite / polWinkelBogenHelfte)
            ' Math.Floor runs before the Integer assignment here, so ZahnBreite 10.05 gives 101
            ' rows, with the last one pinned to 10.05 below.
            arrayGrnd = (Math.Floor(ZahnBreite * 10) + 1)
            ReDim pfadArray(arrayGrnd - 1, 2)


            If schrRichtung Then

                ' Regular rows stop one short of the end; the last row is set from ZahnBreite
                ' exactly.
                For i = 0 To arrayGrnd - 2
                    j = ((1 / polWinkelGZ) * i) / 10

                    pfadArray(i, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                    pfadArray(i, richtungsArray(1)) = radius * Math.Sin(j * Math.PI) * -1
                    pfadArray(i, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)

                Next

                j = ((1 / polWinkelGZ) * ZahnBreite)

                pfadArray(arrayGrnd - 1, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                pfadArray(arrayGrnd - 1, richtungsArray(1)) = radius * Math.Sin(j * Math.PI) * -1
                pfadArray(arrayGrnd - 1, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)

            Else

                For i = 0 To arrayGrnd - 2
                    j = ((1 / polWinkelGZ) * i) / 10

                    pfadArray(i, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                    pfadArray(i, richtungsArray(1)) = radius * Math.Sin(j * Math.PI)
                    pfadArray(i, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)

                Next

                j = ((1 / polWinkelGZ) * ZahnBreite)

                pfadArray(arrayGrnd - 1, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                pfadArray(arrayGrnd - 1, richtungsArray(1)) = radius * Math.Sin(j * Math.PI)
                pfadArray(arrayGrnd - 1, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)

            End If

            ' Same quarter turn as in the run-out branch when the axis is column 0.
            If richtungsArray(0) = 0 Then       'Nullpunkt muss Z abhängig sein richtung x
                For i = 0 To arrayGrnd - 1
                    yHilf = pfadArray(i, richtungsArray(1))
                    y = pfadArray(i, richtungsArray(2))
                    pfadArray(i, richtungsArray(1)) = yHilf * Math.Cos(Math.PI / 2) + y * Math.Sin(Math.PI / 2)
                    pfadArray(i, richtungsArray(2)) = y * Math.Cos(Math.PI / 2) - yHilf * Math.Sin(Math.PI / 2)

                Next
            ElseIf richtungsArray(0) = 1 Then       'Nullpunkt muss X abhängig sein richtung y
                For i = 0 To arrayGrnd - 1
                    yHilf = pfadArray(i, richtungsArray(1))
                    y = pfadArray(i, richtungsArray(2))
                    ' This branch tests richtung = -1, the reverse of the run-out branch. For the
                    ' y axis, the two branches therefore place the start point on opposite sides
                    ' for the same richtung.
                    If richtung = -1 Then
                        pfadArray(i, richtungsArray(1)) = yHilf * Math.Cos(Math.PI / 2) + y * Math.Sin(Math.PI / 2)
                        pfadArray(i, richtungsArray(2)) = y * Math.Cos(Math.PI / 2) - yHilf * Math.Sin(Math.PI / 2)
                    Else
                        pfadArray(i, richtungsArray(1)) = yHilf * Math.Cos(3 * Math.PI / 2) + y * Math.Sin(3 * Math.PI / 2)
                        pfadArray(i, richtungsArray(2)) = y * Math.Cos(3 * Math.PI / 2) - yHilf * Math.Sin(3 * Math.PI / 2)
                    End If
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds the same helix as SpiralberechnungEndeFuss. When breite &gt; 0, though, the part
    ''' after the tooth end is fraeserRadius long, and breite is only the radius of the arc used for
    ''' the outward offset. The run-out points are also pulled back along the axis step by step.
    ''' This branch needs helPitch and fraeserRadius nonzero, since fraeserRadius 0 makes
    ''' radiusVerhaeltnis zero and j becomes 0/0.
    ''' </summary>
    Sub SpiralberechnungEndeKopf(ByRef radius As Double, ByRef helPitch As Double, ByRef breite As Double, _
                                 ByRef schraegungsrichtung As Boolean, ByRef pfadArray(,) As Double, _
                                 ByRef ZahnBreite As Double, ByRef richtung As Double, ByRef richtungsArray() As Integer)

        'richtung = 1 --> linke richtung
        'richtung = -1 --> rechte richtung
        Dim polWinkelBogen As Double
        Dim polWinkelBogenHelfte As Double
        Dim polWinkelGZ As Double
        Dim arrayGrnd As Integer
        Dim i As Short, j As Double, y As Double, yHilf As Double
        Dim ParallelfahrtJ1 As Double
        Dim HorizontalverschiebeJ1 As Double
        Dim radiusVerhaeltnis As Double
        Dim schraegeAnzahl1 As Double
        Dim schrRichtung As Boolean

        ' Same flip as in SpiralberechnungEndeFuss, keeping the handedness for richtung 1 and -1.
        If richtung = 1 Then
            schrRichtung = Not (schraegungsrichtung)
        Else
            schrRichtung = schraegungsrichtung
        End If

        If breite > 0 Then ' ---> Fuss oder Kopfausrundungsfraeser

            ' Here the path length is ZahnBreite plus fraeserRadius, while breite only shapes the
            ' arc. polWinkelGZ still reduces to helPitch / 2.
            polWinkelBogen = (fraeserRadius + ZahnBreite) / helPitch
            polWinkelBogenHelfte = polWinkelBogen * 2
            polWinkelGZ = ((fraeserRadius + ZahnBreite) / polWinkelBogenHelfte)

            ' Example: fraeserRadius 3 and ZahnBreite 10 give 130 after rounding to Integer, so
            ' there are 131 rows and Übergangspunkt is 100.
            arrayGrnd = (fraeserRadius + ZahnBreite) * 10
            arrayGrnd = Math.Floor(arrayGrnd) + 1
            ReDim pfadArray(arrayGrnd - 1, 2)

            'Generischer Spiralwinkel
            Dim Übergangspunkt As Integer
            Übergangspunkt = Math.Floor(ZahnBreite * 10)

            If schrRichtung Then

                For i = 0 To Übergangspunkt - 1

                    j = ((1 / polWinkelGZ) * i) / 10

                    pfadArray(i, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                    pfadArray(i, richtungsArray(1)) = radius * Math.Sin(j * Math.PI) * -1
                    pfadArray(i, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)

                Next

                j = ((1 / polWinkelGZ) * ZahnBreite)

                pfadArray(Übergangspunkt, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                pfadArray(Übergangspunkt, richtungsArray(1)) = radius * Math.Sin(j * Math.PI) * -1
                pfadArray(Übergangspunkt, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)

                For i = Übergangspunkt + 1 To arrayGrnd - 2

                    j = ((1 / polWinkelGZ) * i) / 10

                    pfadArray(i, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                    pfadArray(i, richtungsArray(1)) = radius * Math.Sin(j * Math.PI) * -1
                    pfadArray(i, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)
                Next

                ' Pins the last row to ZahnBreite + fraeserRadius, 13 for the example values.
                j = ((1 / polWinkelGZ) * (ZahnBreite + fraeserRadius))

                pfadArray(arrayGrnd - 1, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                pfadArray(arrayGrnd - 1, richtungsArray(1)) = radius * Math.Sin(j * Math.PI) * -1
                pfadArray(arrayGrnd - 1, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)

            Else

                For i = 0 To Übergangspunkt - 1

                    j = ((1 / polWinkelGZ) * i) / 10

                    pfadArray(i, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                    pfadArray(i, richtungsArray(1)) = radius * Math.Sin(j * Math.PI)
                    pfadArray(i, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)

                Next

                j = ((1 / polWinkelGZ) * ZahnBreite)

                pfadArray(Übergangspunkt, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                pfadArray(Übergangspunkt, richtungsArray(1)) = radius * Math.Sin(j * Math.PI)
                pfadArray(Übergangspunkt, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)

                ' This loop runs to arrayGrnd - 1, one row further than its counterpart in the
                ' other branch, but that row is written again just below.
                For i = Übergangspunkt + 1 To arrayGrnd - 1
                    j = ((1 / polWinkelGZ) * i) / 10

                    pfadArray(i, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                    pfadArray(i, richtungsArray(1)) = radius * Math.Sin(j * Math.PI)
                    pfadArray(i, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)
                Next

                j = ((1 / polWinkelGZ) * (ZahnBreite + fraeserRadius))

                pfadArray(arrayGrnd - 1, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                pfadArray(arrayGrnd - 1, richtungsArray(1)) = radius * Math.Sin(j * Math.PI)
                pfadArray(arrayGrnd - 1, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)
            End If


            ' Same quarter-turn plane rotation as in SpiralberechnungEndeFuss.
            If richtungsArray(0) = 0 Then       'Nullpunkt muss Z abhängig sein richtung x
                For i = 0 To arrayGrnd - 1
                    yHilf = pfadArray(i, richtungsArray(1))
                    y = pfadArray(i, richtungsArray(2))
                    pfadArray(i, richtungsArray(1)) = yHilf * Math.Cos(Math.PI / 2) + y * Math.Sin(Math.PI / 2)
                    pfadArray(i, richtungsArray(2)) = y * Math.Cos(Math.PI / 2) - yHilf * Math.Sin(Math.PI / 2)

                Next
            ElseIf richtungsArray(0) = 1 Then       'Nullpunkt muss X abhängig sein richtung y
                For i = 0 To arrayGrnd - 1
                    yHilf = pfadArray(i, richtungsArray(1))
                    y = pfadArray(i, richtungsArray(2))
                    If richtung = 1 Then
                        pfadArray(i, richtungsArray(1)) = yHilf * Math.Cos(Math.PI / 2) + y * Math.Sin(Math.PI / 2)
                        pfadArray(i, richtungsArray(2)) = y * Math.Cos(Math.PI / 2) - yHilf * Math.Sin(Math.PI / 2)
                    Else
                        pfadArray(i, richtungsArray(1)) = yHilf * Math.Cos(3 * Math.PI / 2) + y * Math.Sin(3 * Math.PI / 2)
                        pfadArray(i, richtungsArray(2)) = y * Math.Cos(3 * Math.PI / 2) - yHilf * Math.Sin(3 * Math.PI / 2)
                    End If
                Next
            End If

            ' Dividing the axial distance by fraeserRadius / breite maps the run-out length
            ' fraeserRadius onto the arc range 0 to breite. With fraeserRadius 3 and breite 2 the
            ' ratio is 1.5.
            radiusVerhaeltnis = (fraeserRadius) / breite
            schraegeAnzahl1 = ((arrayGrnd - Übergangspunkt))
            ' This is the axial shift per run-out point, (fraeserRadius - breite) / (arrayGrnd -
            ' Übergangspunkt); the ·10 and /10 cancel. schraegeAnzahl1 counts the run-out points
            ' including the tooth-end point. With fraeserRadius 3, breite 2 and ZahnBreite 10
            ' there are 31 points, so the step is 1/31 ≈ 0.032.
            ParallelfahrtJ1 = (((fraeserRadius - breite) * 10) / schraegeAnzahl1) / 10
            ' The pull-back starts at 0, so the tooth-end row keeps its position.
            HorizontalverschiebeJ1 = 0

            For i = Übergangspunkt To arrayGrnd - 1
                ' Linear
                j = (i - Übergangspunkt) / 10
                ' Example with fraeserRadius 3 and breite 2: at 1.5 past the tooth end, j becomes
                ' 1 and y = 0.268, the depth the other routine reaches at 1.0.
                j = j / radiusVerhaeltnis
                ' Keeps the square root real if rounding of the row count pushes the last rows
                ' past breite.
                If j > breite Then j = breite
                y = Math.Sqrt(breite * breite - j * j)
                y = breite - y

                ' The pull-back is added when schrRichtung equals schraegungsrichtung, which
                ' happens when richtung is not 1, and subtracted when richtung is 1. Since the
                ' axial column carries the sign of richtung, the shift works against the direction
                ' of travel for richtung 1 or -1. For the example values the last of the 31
                ' run-out rows is pulled back 30/31 ≈ 0.97, so it ends about 2.03 past the tooth
                ' end instead of 3.
                If richtungsArray(0) = 0 Then 'x
                    If schrRichtung Then 'Schraegungsrichtung links
                        If schraegungsrichtung Then
                            pfadArray(i, richtungsArray(0)) = pfadArray(i, richtungsArray(0)) + HorizontalverschiebeJ1
                        Else
                            pfadArray(i, richtungsArray(0)) = pfadArray(i, richtungsArray(0)) - HorizontalverschiebeJ1
                        End If
                        ' The accumulator grows after it is applied, so row Übergangspunkt + k is
                        ' shifted by k steps.
                        HorizontalverschiebeJ1 = HorizontalverschiebeJ1 + ParallelfahrtJ1
                        pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + y * Math.Cos(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                        pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - y * Math.Sin(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                    Else
                        If schraegungsrichtung Then
                            pfadArray(i, richtungsArray(0)) = pfadArray(i, richtungsArray(0)) - HorizontalverschiebeJ1
                        Else
                            pfadArray(i, richtungsArray(0)) = pfadArray(i, richtungsArray(0)) + HorizontalverschiebeJ1
                        End If
                        HorizontalverschiebeJ1 = HorizontalverschiebeJ1 + ParallelfahrtJ1
                        pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + y * Math.Cos((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                        pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - y * Math.Sin((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                    End If

                ElseIf richtungsArray(0) = 1 Then 'y
                    ' The y-axis signs follow the same rule: + when the two flags agree, - when
                    ' they differ. The radial offset signs match the richtung-dependent plane
                    ' rotation.
                    If schraegungsrichtung Then 'Schraegungsrichtung links
                        If schrRichtung Then
                            pfadArray(i, richtungsArray(0)) = pfadArray(i, richtungsArray(0)) + HorizontalverschiebeJ1
                            HorizontalverschiebeJ1 = HorizontalverschiebeJ1 + ParallelfahrtJ1
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) - y * Math.Cos(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + y * Math.Sin(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                        Else
                            pfadArray(i, richtungsArray(0)) = pfadArray(i, richtungsArray(0)) - HorizontalverschiebeJ1
                            HorizontalverschiebeJ1 = HorizontalverschiebeJ1 + ParallelfahrtJ1
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + y * Math.Cos((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - y * Math.Sin((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                        End If
                    Else
                        If schrRichtung Then
                            pfadArray(i, richtungsArray(0)) = pfadArray(i, richtungsArray(0)) - HorizontalverschiebeJ1
                            HorizontalverschiebeJ1 = HorizontalverschiebeJ1 + ParallelfahrtJ1
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + y * Math.Cos(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - y * Math.Sin(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                        Else
                            pfadArray(i, richtungsArray(0)) = pfadArray(i, richtungsArray(0)) + HorizontalverschiebeJ1
                            HorizontalverschiebeJ1 = HorizontalverschiebeJ1 + ParallelfahrtJ1
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) - y * Math.Cos((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + y * Math.Sin((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                        End If
                    End If
                ElseIf richtungsArray(0) = 2 Then   'z
                    ' For the z axis no plane rotation was applied, so the offset uses sine and
                    ' cosine in the unrotated column order. The pull-back sign follows the same
                    ' flag rule as the other axes.
                    If schrRichtung Then 'Schraegungsrichtung links
                        If schraegungsrichtung Then
                            pfadArray(i, richtungsArray(0)) = pfadArray(i, richtungsArray(0)) + HorizontalverschiebeJ1
                        Else
                            pfadArray(i, richtungsArray(0)) = pfadArray(i, richtungsArray(0)) - HorizontalverschiebeJ1
                        End If
                        HorizontalverschiebeJ1 = HorizontalverschiebeJ1 + ParallelfahrtJ1
                        pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + y * Math.Sin(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                        pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + y * Math.Cos(((360 / (helPitch * 10) * (i)) * -1) * Math.PI / 180)
                    Else
                        If schraegungsrichtung Then
                            pfadArray(i, richtungsArray(0)) = pfadArray(i, richtungsArray(0)) - HorizontalverschiebeJ1
                        Else
                            pfadArray(i, richtungsArray(0)) = pfadArray(i, richtungsArray(0)) + HorizontalverschiebeJ1
                        End If
                        HorizontalverschiebeJ1 = HorizontalverschiebeJ1 + ParallelfahrtJ1
                        pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + y * Math.Sin((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                        pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + y * Math.Cos((360 / (helPitch * 10) * (i)) * Math.PI / 180)
                    End If
                End If
            Next


        Else

            ' The path without a run-out is built exactly as in SpiralberechnungEndeFuss;
            ' fraeserRadius plays no part here, and ZahnBreite must be nonzero.
            polWinkelBogen = (ZahnBreite) / helPitch
            polWinkelBogenHelfte = polWinkelBogen * 2
            polWinkelGZ = (ZahnBreite / polWinkelBogenHelfte)
            arrayGrnd = (Math.Floor(ZahnBreite * 10) + 1)
            ReDim pfadArray(arrayGrnd - 1, 2)


            If schrRichtung Then

                For i = 0 To arrayGrnd - 2
                    j = ((1 / polWinkelGZ) * i) / 10

                    pfadArray(i, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                    pfadArray(i, richtungsArray(1)) = radius * Math.Sin(j * Math.PI) * -1
                    pfadArray(i, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)

                Next

                j = ((1 / polWinkelGZ) * ZahnBreite)

                pfadArray(arrayGrnd - 1, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                pfadArray(arrayGrnd - 1, richtungsArray(1)) = radius * Math.Sin(j * Math.PI) * -1
                pfadArray(arrayGrnd - 1, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)

            Else

                For i = 0 To arrayGrnd - 2
                    j = ((1 / polWinkelGZ) * i) / 10

                    pfadArray(i, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                    pfadArray(i, richtungsArray(1)) = radius * Math.Sin(j * Math.PI)
                    pfadArray(i, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)

                Next

                j = ((1 / polWinkelGZ) * ZahnBreite)

                pfadArray(arrayGrnd - 1, richtungsArray(0)) = (polWinkelGZ * j) * richtung
                pfadArray(arrayGrnd - 1, richtungsArray(1)) = radius * Math.Sin(j * Math.PI)
                pfadArray(arrayGrnd - 1, richtungsArray(2)) = radius * Math.Cos(j * Math.PI)

            End If

            If richtungsArray(0) = 0 Then       'Nullpunkt muss Z abhängig sein richtung x
                For i = 0 To arrayGrnd - 1
                    yHilf = pfadArray(i, richtungsArray(1))
                    y = pfadArray(i, richtungsArray(2))
                    pfadArray(i, richtungsArray(1)) = yHilf * Math.Cos(Math.PI / 2) + y * Math.Sin(Math.PI / 2)
                    pfadArray(i, richtungsArray(2)) = y * Math.Cos(Math.PI / 2) - yHilf * Math.Sin(Math.PI / 2)

                Next
            ElseIf richtungsArray(0) = 1 Then       'Nullpunkt muss X abhängig sein richtung y
                For i = 0 To arrayGrnd - 1
                    yHilf = pfadArray(i, richtungsArray(1))
                    y = pfadArray(i, richtungsArray(2))
                    ' As in the other routine's branch without a run-out, the y-axis quarter turn
                    ' is chosen for richtung = -1 rather than 1.
                    If richtung = -1 Then
                        pfadArray(i, richtungsArray(1)) = yHilf * Math.Cos(Math.PI / 2) + y * Math.Sin(Math.PI / 2)
                        pfadArray(i, richtungsArray(2)) = y * Math.Cos(Math.PI / 2) - yHilf * Math.Sin(Math.PI / 2)
                    Else
                        pfadArray(i, richtungsArray(1)) = yHilf * Math.Cos(3 * Math.PI / 2) + y * Math.Sin(3 * Math.PI / 2)
                        pfadArray(i, richtungsArray(2)) = y * Math.Cos(3 * Math.PI / 2) - yHilf * Math.Sin(3 * Math.PI / 2)
                    End If
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Adds a revolve cut of profil about achse, through the angle returned by Allgemeines.Pi(), to
    ''' the part's features and hands the new feature back through feature. anfang selects the
    ''' positive extent direction and otherwise the negative one, so the two calls sweep the cut in
    ''' opposite senses.
    ''' </summary>
    Public Sub GeradeAuslaufRotation(ByRef objCompDef As Inventor.PartComponentDefinition, ByRef profil As Inventor.Profile, _
                                     ByRef achse As Inventor.SketchLine, ByRef anfang As Boolean, ByRef feature As Object)

        If anfang Then

            feature = objCompDef.Features.RevolveFeatures.AddByAngle(profil, achse, Allgemeines.Pi(), Inventor.PartFeatureExtentDirectionEnum.kPositiveExtentDirection,
                                                                                        Inventor.PartFeatureOperationEnum.kCutOperation)
        Else

            feature = objCompDef.Features.RevolveFeatures.AddByAngle(profil, achse, Allgemeines.Pi(), Inventor.PartFeatureExtentDirectionEnum.kNegativeExtentDirection,
                                                                                        Inventor.PartFeatureOperationEnum.kCutOperation)
        End If

    End Sub

End Module
