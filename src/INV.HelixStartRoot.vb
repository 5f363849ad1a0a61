' Fills a three-column point table with a helical path sampled every 0.1 length units along one
' axis. The axial coordinate advances with the row, while the two radial coordinates turn one full
' revolution per helPitch of axial travel at the given radius. The path is an auslauf stretch
' followed by a stretch of length breite, and in the breite stretch each point is also pushed by a
' quarter-circle offset that grows from 0 towards breite. After sampling, the radial pair gets a
' quarter turn chosen by the axial column, and only then is the offset added, so this order of
' steps must be kept.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Module INV

    ''' <summary>
    ''' Only pfadArray is written: ReDim replaces it without Preserve, so earlier contents are lost
    ''' and the caller gets punkteAnzahl rows by 3 columns. richtungsArray must hold column indices
    ''' from 0 to 2: element 0 is the axial column and elements 1 and 2 are the radial ones.
    ''' richtung is compared with 1 and -1 and also multiplies the axial coordinate, so it is
    ''' expected to be ±1. The cases breite &gt; 0 with auslauf &gt; 0, breite &gt; 0 alone, and
    ''' breite &lt;= 0 each take their own branch.
    ''' </summary>
    Sub SpiralberechnungAnfangFuss(ByRef radius As Double, ByRef helPitch As Double, ByRef breite As Double, ByRef schraegungsrichtung As Boolean, ByRef pfadArray As Double(,), ByRef auslauf As Double, ByRef richtung As Double, ByRef richtungsArray() As Integer)
        Dim u As Double
        Dim v As Double
        Dim eckenAnzahl As Double
        Dim punkteAnzahl As Integer
        Dim eckenLaenge As Double
        ' The loop counter is a Short, so a path that needs more than 32767 rows overflows when
        ' the loop limit is converted.
        Dim i As Short
        Dim XKomp As Double
        Dim YKomp As Double
        Dim Schraeg As Boolean

        ' Schraeg is the turning sense actually used. With richtung = 1 it equals
        ' schraegungsrichtung, and for any other richtung it is inverted.
        If richtung = 1 Then
            Schraeg = schraegungsrichtung
        Else
            Schraeg = Not schraegungsrichtung
        End If

        If breite > 0 Then
            If auslauf > 0 Then
                ' u counts helix pitches over the full length. Because eckenAnzahl = 2u,
                ' eckenLaenge always reduces to helPitch / 2 whatever the lengths; for example,
                ' helPitch 4 gives 2.
                u = (breite + auslauf) / helPitch

                eckenAnzahl = 2 * u
                eckenLaenge = (breite + auslauf) / eckenAnzahl
                ' Rows are spaced 0.1 apart. CInt rounds halves to even, so a total length of 1.5
                ' gives 15, or 16 rows, while 2.25 gives 22.5 -> 22, or 23 rows. The Floor on the
                ' Decimal then changes nothing, since the value is already whole.
                punkteAnzahl = CInt((breite + auslauf) * 10)
                punkteAnzahl = Math.Floor(CDec(punkteAnzahl)) + 1
                ' Columns are addressed only through richtungsArray, so the same code fills any
                ' axis order.
                ReDim pfadArray(punkteAnzahl - 1, 2)

                ' This is the row index of the junction between auslauf and breite; for example,
                ' auslauf 1 gives row 10.
                Dim auslaufIndex As Integer = Math.Floor(auslauf * 10)


                ' v = (i/10) / eckenLaenge is the axial position in half pitches, and multiplying
                ' it by PI turns each half pitch into half a revolution. With helPitch 4, row 5
                ' lies at axial 0.5 and angle 0.25*PI, or 45 degrees. Schraeg only decides the
                ' sign of the first radial component.
                If Schraeg Then
                    ' neu oben
                    For i = 0 To auslaufIndex - 1
                        v = 1 / eckenLaenge * (i) / 10
                        pfadArray(i, richtungsArray(0)) = eckenLaenge * v * richtung ' auslaufLaenge
                        pfadArray(i, richtungsArray(1)) = radius * Sin(v * PI)
                        pfadArray(i, richtungsArray(2)) = radius * Cos(v * PI)
                    Next

                    ' Hoehenanteil
                    v = 1 / eckenLaenge * (auslauf)
                    ' The junction row uses the exact auslauf value rather than auslaufIndex/10.
                    ' With auslauf 1.25, row 12 therefore sits at 1.25 instead of 1.2.
                    pfadArray(auslaufIndex, richtungsArray(0)) = eckenLaenge * v * richtung ' auslaufLaenge
                    pfadArray(auslaufIndex, richtungsArray(1)) = radius * Sin(v * PI)
                    pfadArray(auslaufIndex, richtungsArray(2)) = radius * Cos(v * PI)

                    '' neu unten
                    For i = auslaufIndex + 1 To punkteAnzahl - 2
                        v = 1 / eckenLaenge * (i) / 10
                        pfadArray(i, richtungsArray(0)) = eckenLaenge * v * richtung ' auslaufLaenge
                        pfadArray(i, richtungsArray(1)) = radius * Sin(v * PI)
                        pfadArray(i, richtungsArray(2)) = radius * Cos(v * PI)
                    Next

                    ' Hoehenanteil letzte Zeile
                    v = 1 / eckenLaenge * (auslauf + breite)
                    ' The last row is placed exactly at auslauf + breite, and the loop above stops
                    ' one row short to leave room for it. With auslauf 1, breite 0.5 and helPitch
                    ' 4, rows 11 to 14 lie at 1.1 to 1.4, and row 15 lies at 1.5 with angle
                    ' 0.75*PI, or 135 degrees.
                    pfadArray(punkteAnzahl - 1, richtungsArray(0)) = eckenLaenge * v * richtung
                    pfadArray(punkteAnzahl - 1, richtungsArray(1)) = radius * Sin(v * PI)
                    pfadArray(punkteAnzahl - 1, richtungsArray(2)) = radius * Cos(v * PI)
                Else
                    ' This mirrors the branch above: the axial and second radial values are the
                    ' same, and the first radial component is negated, which gives the opposite
                    ' turning sense.
                    For i = 0 To auslaufIndex - 1
                        v = 1 / eckenLaenge * (i) / 10
                        pfadArray(i, richtungsArray(0)) = eckenLaenge * v * richtung ' auslaufLaenge
                        pfadArray(i, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                        pfadArray(i, richtungsArray(2)) = radius * Cos(v * PI)
                    Next

                    ' Hoehenanteil
                    v = 1 / eckenLaenge * (auslauf)
                    pfadArray(auslaufIndex, richtungsArray(0)) = eckenLaenge * v * richtung ' auslaufLaenge
                    pfadArray(auslaufIndex, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                    pfadArray(auslaufIndex, richtungsArray(2)) = radius * Cos(v * PI)

                    '' neu unten
                    For i = auslaufIndex + 1 To punkteAnzahl - 2
                        v = 1 / eckenLaenge * (i) / 10
                        pfadArray(i, richtungsArray(0)) = eckenLaenge * v * richtung ' auslaufLaenge
                        pfadArray(i, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                        pfadArray(i, richtungsArray(2)) = radius * Cos(v * PI)
                    Next

                    ' Hoehenanteil letzte Zeile
                    v = 1 / eckenLaenge * (auslauf + breite)
                    pfadArray(punkteAnzahl - 1, richtungsArray(0)) = eckenLaenge * v * richtung
                    pfadArray(punkteAnzahl - 1, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                    pfadArray(punkteAnzahl - 1, richtungsArray(2)) = radius * Cos(v * PI)
                End If


                ' x-Komponente Drehrichtungsdrehung
                If richtungsArray(0) = 0 Then
                    ' With the axial value in column 0, the radial pair (X, Y) is turned by PI/2,
                    ' which maps it to about (Y, -X). Cos(PI/2) is not exactly 0 in floating
                    ' point, so a tiny residue of the old component remains.
                    For i = 0 To punkteAnzahl - 1
                        XKomp = pfadArray(i, richtungsArray(1))
                        YKomp = pfadArray(i, richtungsArray(2))
                        pfadArray(i, richtungsArray(1)) = XKomp * Cos(PI / 2) + YKomp * Sin(PI / 2)
                        pfadArray(i, richtungsArray(2)) = YKomp * Cos(PI / 2) - XKomp * Sin(PI / 2)
                    Next

                ElseIf richtungsArray(0) = 1 Then

                    ' With the axial value in column 1, the turn depends on richtung. A richtung
                    ' of -1 uses PI/2 as above, and any other value uses 3*PI/2, which maps (X, Y)
                    ' to about (-Y, X). An axial column of 2 gets no turn at all.
                    For i = 0 To punkteAnzahl - 1
                        XKomp = pfadArray(i, richtungsArray(1))
                        YKomp = pfadArray(i, richtungsArray(2))
                        If richtung = -1 Then
                            pfadArray(i, richtungsArray(1)) = XKomp * Cos(PI / 2) + YKomp * Sin(PI / 2)
                            pfadArray(i, richtungsArray(2)) = YKomp * Cos(PI / 2) - XKomp * Sin(PI / 2)
                        Else
                            pfadArray(i, richtungsArray(1)) = XKomp * Cos(3 * PI / 2) + YKomp * Sin(3 * PI / 2)
                            pfadArray(i, richtungsArray(2)) = YKomp * Cos(3 * PI / 2) - XKomp * Sin(3 * PI / 2)
                        End If
                    Next
                End If


                ' Querschnittanpassung

                For i = auslaufIndex To punkteAnzahl - 1
                    ' Hoehe aktueller Wert
                    XKomp = (i - auslaufIndex) / 10
                    ' XKomp is the distance into breite on the 0.1 grid. The clamp keeps the
                    ' square root argument non-negative, since the rounded row count can place a
                    ' grid step past breite. The offset breite - Sqrt(breite^2 - XKomp^2) rises
                    ' along a quarter circle of radius breite: with breite 0.5, XKomp 0.3 gives
                    ' 0.5 - 0.4 = 0.1, and XKomp 0.5 gives the full 0.5.
                    If XKomp > breite Then XKomp = breite
                    ' YKomp = Hypotenuse Radius
                    YKomp = Sqrt(breite * breite - XKomp * XKomp)
                    ' YKomp = Abverschiebung im Querschnitt
                    YKomp = breite - YKomp

                    ' The offset is applied along the angle (360 / (helPitch*10)) * i degrees,
                    ' which equals 2*PI*i / (10*helPitch), the helix angle of grid row i, and the
                    ' angle is negated when Schraeg is false. It uses the row index even for the
                    ' junction and last rows, whose positions were set exactly. Which component
                    ' takes Cos or Sin, and with which sign, depends on the axial column.
                    If richtungsArray(0) = 0 Then
                        If Schraeg Then
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + YKomp * Cos((360 / (helPitch * 10)) * i * PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - YKomp * Sin((360 / (helPitch * 10)) * i * PI / 180)

                        Else
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + YKomp * Cos(-1 * ((360 / (helPitch * 10)) * i) * PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - YKomp * Sin(-1 * ((360 / (helPitch * 10)) * i) * PI / 180)

                        End If
                    ElseIf richtungsArray(0) = 1 Then
                        ' For axial column 1 the result depends on schraegungsrichtung itself as
                        ' well as on Schraeg. For example, with Schraeg True, schraegungsrichtung
                        ' True subtracts the Cos part from the first radial column, while False
                        ' adds it.
                        If schraegungsrichtung Then
                            If Schraeg Then
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) - YKomp * Cos((360 / (helPitch * 10)) * i * PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + YKomp * Sin((360 / (helPitch * 10)) * i * PI / 180)
                            Else
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + YKomp * Cos(-1 * ((360 / (helPitch * 10)) * i) * PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - YKomp * Sin(-1 * ((360 / (helPitch * 10)) * i) * PI / 180)
                            End If
                        Else
                            If Schraeg Then
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + YKomp * Cos((360 / (helPitch * 10)) * i * PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - YKomp * Sin((360 / (helPitch * 10)) * i * PI / 180)
                            Else
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) - YKomp * Cos(-1 * ((360 / (helPitch * 10)) * i) * PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + YKomp * Sin(-1 * ((360 / (helPitch * 10)) * i) * PI / 180)
                            End If
                        End If

                    ElseIf richtungsArray(0) = 2 Then
                        ' For axial column 2, Sin feeds the first radial column and Cos the
                        ' second, both are added, and only Schraeg sets the sign of the angle.
                        If Schraeg Then
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + YKomp * Sin((360 / (helPitch * 10)) * i * PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + YKomp * Cos((360 / (helPitch * 10)) * i * PI / 180)
                        Else
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + YKomp * Sin(-1 * ((360 / (helPitch * 10)) * i * PI / 180))
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + YKomp * Cos(-1 * ((360 / (helPitch * 10)) * i * PI / 180))
                        End If
                    End If

                Next
            Else
                'Berechnung wenn kein auslaufLaenge vorhanden ist
                u = (breite) / helPitch

                ' This is the same construction using breite alone, and eckenLaenge is again
                ' helPitch / 2. This branch is also taken when auslauf is negative.
                eckenAnzahl = 2 * u
                eckenLaenge = (breite) / eckenAnzahl
                ' Floor is used here instead of CInt. breite 0.55 gives 5 + 1 = 6 rows: rows 0 to
                ' 4 lie at 0 to 0.4 and the last row at exactly 0.55, so the final step can be
                ' longer than 0.1.
                punkteAnzahl = Math.Floor((breite) * 10) + 1
                ReDim pfadArray(punkteAnzahl - 1, 2)

                ' Sampling works as in the auslauf branch, with no junction row.
                If Schraeg Then
                    For i = 0 To punkteAnzahl - 2
                        v = 1 / eckenLaenge * (i) / 10
                        pfadArray(i, richtungsArray(0)) = eckenLaenge * v * richtung
                        pfadArray(i, richtungsArray(1)) = radius * Sin(v * PI)
                        pfadArray(i, richtungsArray(2)) = radius * Cos(v * PI)
                    Next

                    ' The last row is placed at exactly breite.
                    v = 1 / eckenLaenge * (breite)
                    pfadArray(punkteAnzahl - 1, richtungsArray(0)) = eckenLaenge * v * richtung
                    pfadArray(punkteAnzahl - 1, richtungsArray(1)) = radius * Sin(v * PI)
                    pfadArray(punkteAnzahl - 1, richtungsArray(2)) = radius * Cos(v * PI)
                Else
                    For i = 0 To punkteAnzahl - 2
                        v = 1 / eckenLaenge * (i) / 10
                        pfadArray(i, richtungsArray(0)) = eckenLaenge * v * richtung
                        pfadArray(i, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                        pfadArray(i, richtungsArray(2)) = radius * Cos(v * PI)
                    Next

                    v = 1 / eckenLaenge * (breite)
                    pfadArray(punkteAnzahl - 1, richtungsArray(0)) = eckenLaenge * v * richtung
                    pfadArray(punkteAnzahl - 1, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                    pfadArray(punkteAnzahl - 1, richtungsArray(2)) = radius * Cos(v * PI)
                End If

                ' x-Komponente Drehrichtungsdrehung

                If richtungsArray(0) = 0 Then
                    ' The radial pair gets the same quarter turn as in the auslauf branch, chosen
                    ' by the axial column and richtung.
                    For i = 0 To punkteAnzahl - 1
                        XKomp = pfadArray(i, richtungsArray(1))
                        YKomp = pfadArray(i, richtungsArray(2))
                        pfadArray(i, richtungsArray(1)) = XKomp * Cos(PI / 2) + YKomp * Sin(PI / 2)
                        pfadArray(i, richtungsArray(2)) = YKomp * Cos(PI / 2) - XKomp * Sin(PI / 2)
                    Next

                ElseIf richtungsArray(0) = 1 Then

                    For i = 0 To punkteAnzahl - 1
                        XKomp = pfadArray(i, richtungsArray(1))
                        YKomp = pfadArray(i, richtungsArray(2))
                        If richtung = -1 Then
                            pfadArray(i, richtungsArray(1)) = XKomp * Cos(PI / 2) + YKomp * Sin(PI / 2)
                            pfadArray(i, richtungsArray(2)) = YKomp * Cos(PI / 2) - XKomp * Sin(PI / 2)

                        Else
                            pfadArray(i, richtungsArray(1)) = XKomp * Cos(3 * PI / 2) + YKomp * Sin(3 * PI / 2)
                            pfadArray(i, richtungsArray(2)) = YKomp * Cos(3 * PI / 2) - XKomp * Sin(3 * PI / 2)
                        End If
                    Next
                End If


                ' Querschnittanpassung

                For i = 0 To punkteAnzahl - 1
                    ' Hoehe aktueller Wert
                    XKomp = i / 10
                    ' Here the offset starts at row 0, so the whole path follows the
                    ' quarter-circle profile. With breite 0.55, the last row has XKomp 0.5 and an
                    ' offset of 0.55 - Sqrt(0.0525), about 0.32.
                    If XKomp > breite Then XKomp = breite
                    ' YKomp = Hypotenuse Radius
                    YKomp = Sqrt(breite * breite - XKomp * XKomp)
                    ' YKomp = Abverschiebung im Querschnitt
                    YKomp = breite - YKomp

                    ' The direction angle and the sign rules per axial column are the same as in
                    ' the auslauf branch.
                    If richtungsArray(0) = 0 Then
                        If Schraeg Then
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + YKomp * Cos((360 / (helPitch * 10)) * i * PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - YKomp * Sin((360 / (helPitch * 10)) * i * PI / 180)
                        Else
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + YKomp * Cos(-1 * ((360 / (helPitch * 10)) * i) * PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - YKomp * Sin(-1 * ((360 / (helPitch * 10)) * i) * PI / 180)
                        End If
                    ElseIf richtungsArray(0) = 1 Then
                        If schraegungsrichtung Then
                            If Schraeg Then
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) - YKomp * Cos((360 / (helPitch * 10)) * i * PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + YKomp * Sin((360 / (helPitch * 10)) * i * PI / 180)
                            Else
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + YKomp * Cos(-1 * ((360 / (helPitch * 10)) * i) * PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - YKomp * Sin(-1 * ((360 / (helPitch * 10)) * i) * PI / 180)
                            End If
                        Else
                            If Schraeg Then
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + YKomp * Cos((360 / (helPitch * 10)) * i * PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - YKomp * Sin((360 / (helPitch * 10)) * i * PI / 180)
                            Else
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) - YKomp * Cos(-1 * ((360 / (helPitch * 10)) * i) * PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + YKomp * Sin(-1 * ((360 / (helPitch * 10)) * i) * PI / 180)
                            End If
                        End If

                    ElseIf richtungsArray(0) = 2 Then
                        ' Both schraegungsrichtung cases below use identical formulas, so for
                        ' axial column 2 only Schraeg decides the sign of the angle.
                        If schraegungsrichtung Then
                            If Schraeg Then
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + YKomp * Sin((360 / (helPitch * 10)) * i * PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + YKomp * Cos((360 / (helPitch * 10)) * i * PI / 180)
                            Else
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + YKomp * Sin(-1 * ((360 / (helPitch * 10)) * i * PI / 180))
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + YKomp * Cos(-1 * ((360 / (helPitch * 10)) * i * PI / 180))
                            End If
                        Else
                            If Schraeg Then
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + YKomp * Sin((360 / (helPitch * 10)) * i * PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + YKomp * Cos((360 / (helPitch * 10)) * i * PI / 180)
                            Else
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + YKomp * Sin(-1 * ((360 / (helPitch * 10)) * i * PI / 180))
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + YKomp * Cos(-1 * ((360 / (helPitch * 10)) * i * PI / 180))
                            End If
                        End If
                    End If
                Next
            End If
        Else
            ' Breite ist gleich 0
            u = auslauf / helPitch

            ' This branch is taken when breite is 0 or negative: only the auslauf stretch is
            ' sampled and no cross-section offset is added. With auslauf 0, eckenAnzahl is 0 and
            ' eckenLaenge becomes 0/0 = NaN, so the single row holds NaN values.
            eckenAnzahl = 2 * u
            eckenLaenge = (auslauf) / eckenAnzahl
            ' The row count comes from Floor, as in the breite-only branch; for example, auslauf 2
            ' gives 21 rows.
            punkteAnzahl = Math.Floor((auslauf) * 10) + 1
            ReDim pfadArray(punkteAnzahl - 1, 2)

            ' The sampling loops and the exact last row follow the same pattern as in the other
            ' branches.
            If Schraeg Then

                For i = 0 To punkteAnzahl - 2
                    v = 1 / eckenLaenge * (i) / 10
                    pfadArray(i, richtungsArray(0)) = eckenLaenge * v * richtung
                    pfadArray(i, richtungsArray(1)) = radius * Sin(v * PI)
                    pfadArray(i, richtungsArray(2)) = radius * Cos(v * PI)
                Next

                v = 1 / eckenLaenge * (auslauf)
                pfadArray(punkteAnzahl - 1, richtungsArray(0)) = eckenLaenge * v * richtung
                pfadArray(punkteAnzahl - 1, richtungsArray(1)) = radius * Sin(v * PI)
                pfadArray(punkteAnzahl - 1, richtungsArray(2)) = radius * Cos(v * PI)
            Else
                For i = 0 To punkteAnzahl - 2
                    v = 1 / eckenLaenge * (i) / 10
                    pfadArray(i, richtungsArray(0)) = eckenLaenge * v * richtung
                    pfadArray(i, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                    pfadArray(i, richtungsArray(2)) = radius * Cos(v * PI)
                Next

                v = 1 / eckenLaenge * (auslauf)
                pfadArray(punkteAnzahl - 1, richtungsArray(0)) = eckenLaenge * v * richtung
                pfadArray(punkteAnzahl - 1, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                pfadArray(punkteAnzahl - 1, richtungsArray(2)) = radius * Cos(v * PI)
            End If

            ' x-Komponente Drehrichtungsdrehung
            If richtungsArray(0) = 0 Then
                ' The radial pair gets the same quarter turn as before, and here it is the final
                ' step, because no offset follows.
                For i = 0 To punkteAnzahl - 1
                    XKomp = pfadArray(i, richtungsArray(1))
                    YKomp = pfadArray(i, richtungsArray(2))
                    pfadArray(i, richtungsArray(1)) = XKomp * Cos(PI / 2) + YKomp * Sin(PI / 2)
                    pfadArray(i, richtungsArray(2)) = YKomp * Cos(PI / 2) - XKomp * Sin(PI / 2)
                Next

            ElseIf richtungsArray(0) = 1 Then
                For i = 0 To punkteAnzahl - 1
                    XKomp = pfadArray(i, richtungsArray(1))
                    YKomp = pfadArray(i, richtungsArray(2))
                    If richtung = -1 Then
                        pfadArray(i, richtungsArray(1)) = XKomp * Cos(PI / 2) + YKomp * Sin(PI / 2)
                        pfadArray(i, richtungsArray(2)) = YKomp * Cos(PI / 2) - XKomp * Sin(PI / 2)

                    Else
                        pfadArray(i, richtungsArray(1)) = XKomp * Cos(3 * PI / 2) + YKomp * Sin(3 * PI / 2)
                        pfadArray(i, richtungsArray(2)) = YKomp * Cos(3 * PI / 2) - XKomp * Sin(3 * PI / 2)
                    End If
                Next
            End If
        End If


    End Sub

End Module
