' Builds the start of a helical milling path as a table of points, one row per 0.1 of axial
' travel, with three coordinate columns that richtungsArray maps to the axial axis and two cross
' axes. The method picks one of three shapes: breite and auslauf both positive, breite positive
' with no run-out, or no breite. Each shape first lays points on a helix of the given radius,
' turning once per helPitch of axial travel, with the axial sign taken from richtung. For axis
' columns 0 and 1 it then turns the cross-section by a quarter turn. When breite is positive, a
' further pass widens the radius along a circular arc and pulls the axial coordinate back row by
' row. The result is returned by replacing pfadArray, and fraeserRadius is read from the module.
Imports System.io
Imports System.Math


Partial Module INV

    ''' <summary>
    ''' Every argument is ByRef, but only pfadArray is reassigned: ReDim replaces the caller's
    ''' array, so any old contents are lost. richtung acts as a sign (1 or −1) that scales the axial
    ''' column. richtungsArray must hold column indices in 0 to 2, and its element 0 names the axial
    ''' column.
    ''' </summary>
    Public Sub SpiralberechnungAnfangKopf(ByRef radius As Double, ByRef helPitch As Double, ByRef breite As Double, ByRef schraegungsrichtung As Boolean, ByRef pfadArray As Double(,), ByRef auslauf As Double, ByRef richtung As Double, ByRef richtungsArray As Integer())


        'EP: Anzahl der Durchläufe
        'z: momentane aktuelle Zeile von Pfadarray
        Dim radiusVerhaeltnis As Double
        Dim EP As Integer
        ' Rows are counted in a Short, so every loop needs EP − 1 to stay at or below 32767.
        Dim z As Short
        Dim linksschraeg As Boolean
        Dim hJ, hDelta, gJ As Double


        ' For richtung 1 the winding follows schraegungsrichtung; for any other richtung it is
        ' inverted. False winds with the sine column negated, so the helix turns the other way.
        If richtung = 1 Then
            linksschraeg = schraegungsrichtung
        Else
            linksschraeg = Not schraegungsrichtung
        End If

        Dim u As Double
        Dim v As Double
        Dim eckenAnzahl As Double
        Dim eckenLaenge As Double


        ' breite ≤ 0 skips both widening branches and goes to the plain run-out helix at the end.
        ' Positive breite with auslauf ≤ 0 uses the second branch, which spans fraeserRadius only.
        If breite > 0 Then
            If auslauf > 0 Then
                '--------------------------------------------------------------------------
                'Breite vorhanden  Fünfeck
                '--------------------------------------------------------------------------

                'Schraegungswinkel

                u = (fraeserRadius + auslauf) / helPitch
                ' eckenLaenge reduces to helPitch/2 for any nonzero fraeserRadius + auslauf. So v
                ' = z/(5·helPitch), and the axis value eckenLaenge·v·richtung is richtung·z/10.
                ' Each row therefore advances 0.1 along column richtungsArray(0) and turns by
                ' 2π·0.1/helPitch. Example: with helPitch 4, row 20 sits at 2.0 on the axis, half
                ' a turn in.
                eckenAnzahl = 2 * u
                eckenLaenge = (fraeserRadius + auslauf) / eckenAnzahl

                'Schrägung
                EP = CInt((fraeserRadius + auslauf) * 10)
                ' CInt has already rounded (to even on .5), so Floor changes nothing and EP is
                ' that rounded count of tenths plus one. Example: fraeserRadius 3 and auslauf 0.25
                ' give 32.5, rounded to 32, so EP is 33 rows, indexed 0 to 32.
                EP = Convert.ToInt32(Floor(EP) + 1)

                'Ausgabearray erstellen. Größe = Anzahl der Punkte machen*3 (3D)
                ReDim pfadArray(0 To (EP - 1), 2)

                'nach schrägung zeitl. Fräsrichtungsobergrenze
                Dim zaehler As Double
                ' zaehler is the number of whole tenths in auslauf and marks the row where the
                ' run-out ends and widening starts. With auslauf 0.25 it is 2. With auslauf below
                ' 0.1 it is 0, the first loop is skipped and row 0 takes the run-out point.
                zaehler = Convert.ToInt32(Floor(auslauf * 10))


                '---------------------------------------------------------------
                'Schräge zeichnen
                '---------------------------------------------------------------


                'Schrägungsrichtung beachten!!!
                If linksschraeg = True Then


                    ' Rows 0 to zaehler − 1 sit at z/10 along the axis on the unwidened helix.
                    For z = 0 To zaehler - 1
                        'Orginalradius/(Laenge/2) * 0.5 => Verlaengerungsfaktor * 0,5 (Mittelpunkt)
                        v = 1 / eckenLaenge * (z) / 10
                        pfadArray(z, richtungsArray(0)) = (eckenLaenge * v) * richtung 'X/Y Ebene Winkel * PI/180 = Winkelmass und x*PI/180/PI*180 = 180 
                        pfadArray(z, richtungsArray(1)) = radius * Sin(v * PI)
                        pfadArray(z, richtungsArray(2)) = radius * Cos(v * PI)
                    Next

                    'Auslaufanteil hinzufügen
                    v = (1 / eckenLaenge) * auslauf
                    ' Row zaehler is placed at exactly auslauf rather than zaehler/10, so the
                    ' run-out end is hit precisely: with auslauf 0.25, row 2 lies at 0.25 and row
                    ' 3 continues at 0.3.
                    pfadArray(zaehler, richtungsArray(0)) = (eckenLaenge * v) * richtung
                    pfadArray(zaehler, richtungsArray(1)) = radius * Sin(v * PI)
                    pfadArray(zaehler, richtungsArray(2)) = radius * Cos(v * PI)


                    ' The body resumes the tenth grid after the run-out row and stops one row
                    ' short of the end.
                    For z = zaehler + 1 To EP - 2
                        'Orginalradius/(Laenge/2) * 0.5 => Verlaengerungsfaktor * 0,5 (Mittelpunkt)
                        v = 1 / eckenLaenge * (z) / 10
                        pfadArray(z, richtungsArray(0)) = (eckenLaenge * v) * richtung 'X/Y Ebene Winkel * PI/180 = Winkelmass und x*PI/180/PI*180 = 180 
                        pfadArray(z, richtungsArray(1)) = radius * Sin(v * PI)
                        pfadArray(z, richtungsArray(2)) = radius * Cos(v * PI)
                    Next

                    'Auslaufanteil hinzufügen
                    v = 1 / eckenLaenge * (auslauf + fraeserRadius)
                    ' The last row lands exactly at auslauf + fraeserRadius, e.g. 3.25 for row 32,
                    ' where the grid would give 3.2.
                    pfadArray(EP - 1, richtungsArray(0)) = (eckenLaenge * v) * richtung
                    pfadArray(EP - 1, richtungsArray(1)) = radius * Sin(v * PI)
                    pfadArray(EP - 1, richtungsArray(2)) = radius * Cos(v * PI)

                Else

                    ' Same layout as the branch above, except that the sine column is negated, so
                    ' the helix winds the other way.
                    For z = 0 To zaehler - 1
                        'Orginalradius/(Laenge/2) * 0.5 => Verlaengerungsfaktor * 0,5 (Mittelpunkt)
                        v = 1 / eckenLaenge * (z) / 10
                        pfadArray(z, richtungsArray(0)) = (eckenLaenge * v) * richtung 'X/Y Ebene Winkel * PI/180 = Winkelmass und x*PI/180/PI*180 = 180 
                        pfadArray(z, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                        pfadArray(z, richtungsArray(2)) = radius * Cos(v * PI)
                    Next

                    'Auslaufanteil hinzufügen
                    v = 1 / eckenLaenge * auslauf
                    pfadArray(zaehler, richtungsArray(0)) = (eckenLaenge * v) * richtung
                    pfadArray(zaehler, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                    pfadArray(zaehler, richtungsArray(2)) = radius * Cos(v * PI)


                    For z = zaehler + 1 To EP - 2
                        'Orginalradius/(Laenge/2) * 0.5 => Verlaengerungsfaktor * 0,5 (Mittelpunkt)
                        v = 1 / eckenLaenge * (z) / 10
                        pfadArray(z, richtungsArray(0)) = (eckenLaenge * v) * richtung 'X/Y Ebene Winkel * PI/180 = Winkelmass und x*PI/180/PI*180 = 180 
                        pfadArray(z, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                        pfadArray(z, richtungsArray(2)) = radius * Cos(v * PI)
                    Next

                    'Auslaufanteil hinzufügen
                    v = 1 / eckenLaenge * (auslauf + fraeserRadius)
                    pfadArray(EP - 1, richtungsArray(0)) = (eckenLaenge * v) * richtung
                    pfadArray(EP - 1, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                    pfadArray(EP - 1, richtungsArray(2)) = radius * Cos(v * PI)

                End If


                '-----------------------------------------------------------------------------------------------------------------------
                ' In Richtung der Fräserbewegung 90° drehen
                '-----------------------------------------------------------------------------------------------------------------------

                If richtungsArray(0) = 0 Then
                    ' For axis column 0, each point (g, h) in the two cross columns becomes (h,
                    ' −g), a quarter turn. Cos(PI / 2) is a tiny nonzero double, so results carry
                    ' a residue near 1e-16 times the radius instead of exact zeros.
                    For z = 0 To EP - 1
                        gJ = pfadArray(z, richtungsArray(1)): hJ = pfadArray(z, richtungsArray(2))
                        pfadArray(z, richtungsArray(1)) = gJ * Cos(PI / 2) + hJ * Sin(PI / 2)
                        pfadArray(z, richtungsArray(2)) = hJ * Cos(PI / 2) - gJ * Sin(PI / 2)
                    Next
                ElseIf richtungsArray(0) = 1 Then
                    ' For axis column 1 the turn depends on richtung: −1 gives (h, −g) as above.
                    ' Any other value uses 3π/2 and gives (−h, g). Axis column 2 gets no turn at
                    ' all.
                    For z = 0 To EP - 1
                        gJ = pfadArray(z, richtungsArray(1)): hJ = pfadArray(z, richtungsArray(2))
                        If richtung = -1 Then
                            pfadArray(z, richtungsArray(1)) = gJ * Cos(PI / 2) + hJ * Sin(PI / 2)
                            pfadArray(z, richtungsArray(2)) = hJ * Cos(PI / 2) - gJ * Sin(PI / 2)
                        Else
                            ' With 3π/2 the sine is −1, so (g, h) becomes (−h, g): the opposite
                            ' quarter turn to the −1 case.
                            pfadArray(z, richtungsArray(1)) = gJ * Cos(3 * PI / 2) + hJ * Sin(3 * PI / 2)
                            pfadArray(z, richtungsArray(2)) = hJ * Cos(3 * PI / 2) - gJ * Sin(3 * PI / 2)
                        End If
                    Next

                End If


                '----------------------------------------------------------------
                'Schraegung in Fraeserbewegung  
                '----------------------------------------------------------------

                'Kreisumfang / Schraegung -> Kreisschleifen
                Dim schraegeAnzahl1 As Double
                Dim ParallelfahrtJ1 As Double
                Dim HorizontalverschiebeJ1 As Double

                ' radiusVerhaeltnis scales row travel so that the arc parameter hJ reaches breite
                ' after fraeserRadius of travel past the run-out row. It divides by breite, which
                ' this branch has already checked to be positive.
                radiusVerhaeltnis = fraeserRadius / breite
                schraegeAnzahl1 = EP - zaehler
                ' The *10 and /10 cancel, leaving (fraeserRadius − breite) divided by the number
                ' of widened rows. When breite exceeds fraeserRadius the step is negative and the
                ' axial shift flips sign.
                ParallelfahrtJ1 = ((fraeserRadius - breite) * 10 / schraegeAnzahl1) / 10
                ' HorizontalverschiebeJ1 is applied before it grows, so row zaehler gets no shift and the last
                ' row gets (schraegeAnzahl1 − 1) steps. For richtung 1 or −1 every branch below
                ' moves the axial coordinate against richtung, shortening the travel along the
                ' axis. Example: fraeserRadius 3, breite 1 and auslauf 0.25 give EP 33, zaehler 2
                ' and 31 rows. The step is 2/31 ≈ 0.065, and the last row is pulled back by 30
                ' steps ≈ 1.94.
                HorizontalverschiebeJ1 = 0


                '---------------------------------------------------------------
                'Z-Faehrt & Schraegungsrichtung & Schraegeungswinkel beachten!
                '---------------------------------------------------------------

                For z = zaehler To EP - 1

                    ' Travel since the run-out row, in axis units: row zaehler starts at 0 and
                    ' each later row adds 0.1.
                    hJ = (z - zaehler) / 10 'Fahrtanteil während der Schraeung
                    hJ = hJ / radiusVerhaeltnis
                    ' The clamp keeps the square root below from going negative. With
                    ' fraeserRadius 3, breite 1 and auslauf 0.29, EP is 34 and zaehler 2, and the
                    ' last row's hJ would be 3.1/3 ≈ 1.03 without it.
                    If hJ > breite Then
                        hJ = breite 'Cornerradius ganz durchfahren
                    End If

                    ' hDelta follows a quarter circle of radius breite: 0 at hJ 0 and breite at hJ
                    ' breite. Example: breite 1 and hJ 0.5 give 1 − √0.75 ≈ 0.134.
                    hDelta = Sqrt((breite * breite) - (hJ * hJ))
                    hDelta = breite - hDelta 'WICHTIG!!!

                    ' The branches differ only by axis column and winding. Each applies the
                    ' current shift, then grows it, then adds hDelta using the row's helix angle
                    ' with the same sign the helix was drawn with.
                    If richtungsArray(0) = 0 Then
                        If linksschraeg = True Then
                            If schraegungsrichtung = True Then
                                pfadArray(z, richtungsArray(0)) -= HorizontalverschiebeJ1
                            Else
                                pfadArray(z, richtungsArray(0)) += HorizontalverschiebeJ1
                            End If
                            'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                            HorizontalverschiebeJ1 += ParallelfahrtJ1
                            ' This angle equals the helix angle v·PI of the same row,
                            ' 2π·(z/10)/helPitch (9° per row for helPitch 4), and it is taken from
                            ' z, not z − zaehler. With the rotation above, every branch adds
                            ' hDelta along the point's own radial direction, so the radius grows
                            ' from radius to radius + hDelta. This holds for richtung 1 or −1.
                            pfadArray(z, richtungsArray(1)) += hDelta * Cos(((360 / (helPitch * 10)) * z) * PI / 180)
                            pfadArray(z, richtungsArray(2)) -= hDelta * Sin(((360 / (helPitch * 10)) * z) * PI / 180)
                        Else
                            If schraegungsrichtung = True Then
                                pfadArray(z, richtungsArray(0)) += HorizontalverschiebeJ1
                            Else
                                pfadArray(z, richtungsArray(0)) -= HorizontalverschiebeJ1
                            End If
                            'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                            HorizontalverschiebeJ1 += ParallelfahrtJ1
                            ' For the opposite winding the angle is negated, matching the negated
                            ' sine used when the row was laid.
                            pfadArray(z, richtungsArray(1)) += hDelta * Cos(((-1) * ((360 / (helPitch * 10)) * z)) * PI / 180)
                            pfadArray(z, richtungsArray(2)) -= hDelta * Sin(((-1) * ((360 / (helPitch * 10)) * z)) * PI / 180)
                        End If

                    ElseIf richtungsArray(0) = 1 Then
                        ' The rotation for axis column 1 depended on richtung, and the pair
                        ' schraegungsrichtung/linksschraeg encodes it. Equal values mean richtung
                        ' 1 and the 3π/2 turn; differing values mean the π/2 turn. So the signs
                        ' here follow that rotation.
                        If schraegungsrichtung = True Then
                            If linksschraeg = True Then
                                pfadArray(z, richtungsArray(0)) -= HorizontalverschiebeJ1
                                'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                                HorizontalverschiebeJ1 += ParallelfahrtJ1
                                pfadArray(z, richtungsArray(1)) -= hDelta * Cos(((360 / (helPitch * 10)) * z) * PI / 180)
                                pfadArray(z, richtungsArray(2)) += hDelta * Sin(((360 / (helPitch * 10)) * z) * PI / 180)

                            Else
                                pfadArray(z, richtungsArray(0)) += HorizontalverschiebeJ1
                                'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                                HorizontalverschiebeJ1 += ParallelfahrtJ1
                                pfadArray(z, richtungsArray(1)) += hDelta * Cos(((-1) * ((360 / (helPitch * 10)) * z)) * PI / 180)
                                pfadArray(z, richtungsArray(2)) -= hDelta * Sin(((-1) * ((360 / (helPitch * 10)) * z)) * PI / 180)

                            End If
                        Else
                            If linksschraeg = True Then
                                pfadArray(z, richtungsArray(0)) += HorizontalverschiebeJ1
                                'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                                HorizontalverschiebeJ1 += ParallelfahrtJ1
                                pfadArray(z, richtungsArray(1)) += hDelta * Cos(((360 / (helPitch * 10)) * z) * PI / 180)
                                pfadArray(z, richtungsArray(2)) -= hDelta * Sin(((360 / (helPitch * 10)) * z) * PI / 180)

                            Else
                                pfadArray(z, richtungsArray(0)) -= HorizontalverschiebeJ1
                                'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                                HorizontalverschiebeJ1 += ParallelfahrtJ1
                                pfadArray(z, richtungsArray(1)) -= hDelta * Cos(((-1) * ((360 / (helPitch * 10)) * z)) * PI / 180)
                                pfadArray(z, richtungsArray(2)) += hDelta * Sin(((-1) * ((360 / (helPitch * 10)) * z)) * PI / 180)

                            End If
                        End If


                    ElseIf richtungsArray(0) = 2 Then
                        ' Axis column 2 had no quarter turn, so hDelta is added with sine on
                        ' column 1 and cosine on column 2, the same order the helix was laid in.
                        If linksschraeg = True Then
                            If schraegungsrichtung = True Then
                                pfadArray(z, richtungsArray(0)) -= HorizontalverschiebeJ1
                            Else
                                pfadArray(z, richtungsArray(0)) += HorizontalverschiebeJ1
                            End If
                            'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                            HorizontalverschiebeJ1 += ParallelfahrtJ1
                            ' Both columns are increased, pushing the point outward along its own
                            ' radius by hDelta.
                            pfadArray(z, richtungsArray(1)) += hDelta * Sin(((360 / (helPitch * 10)) * z) * PI / 180)
                            pfadArray(z, richtungsArray(2)) += hDelta * Cos(((360 / (helPitch * 10)) * z) * PI / 180)
                        Else
                            If schraegungsrichtung = True Then
                                pfadArray(z, richtungsArray(0)) += HorizontalverschiebeJ1
                            Else
                                pfadArray(z, richtungsArray(0)) -= HorizontalverschiebeJ1
                            End If
                            'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                            HorizontalverschiebeJ1 += ParallelfahrtJ1
                            pfadArray(z, richtungsArray(1)) += hDelta * Sin((-1) * ((360 / (helPitch * 10)) * z * PI / 180))
                            pfadArray(z, richtungsArray(2)) += hDelta * Cos((-1) * ((360 / (helPitch * 10)) * z * PI / 180))

                        End If
                    End If

                Next


            Else
                '--------------------------------------------------------------------------
                'Breite vorhanden  Fünfeck
                '--------------------------------------------------------------------------

                'Schraegungswinkel

                u = (fraeserRadius) / helPitch
                ' eckenLaenge again reduces to helPitch/2. Here the path ends at exactly fraeserRadius
                ' in row EP − 1, and auslauf plays no part.
                eckenAnzahl = 2 * u
                eckenLaenge = (fraeserRadius) / eckenAnzahl

                'Schrägung
                EP = Convert.ToInt32(Floor(fraeserRadius * 10) + 1)

                'Ausgabearray erstellen. Größe = Anzahl der Punkte machen*3 (3D)
                ReDim pfadArray(0 To (EP - 1), 2)

                'nach schrägung zeitl. Fräsrichtungsobergrenze
                Dim zaehler As Double

                'Schrägungsrichtung beachten!!!
                If linksschraeg = True Then


                    ' With no run-out there is no intermediate exact row. EP is
                    ' Floor(fraeserRadius·10) + 1, so fraeserRadius 3 gives 31 rows, and rows 0 to
                    ' EP − 2 follow the tenth grid.
                    For z = 0 To EP - 2
                        'Orginalradius/(Laenge/2) * 0.5 => Verlaengerungsfaktor * 0,5 (Mittelpunkt)
                        v = 1 / eckenLaenge * (z) / 10
                        pfadArray(z, richtungsArray(0)) = (eckenLaenge * v) * richtung 'X/Y Ebene Winkel * PI/180 = Winkelmass und x*PI/180/PI*180 = 180 
                        pfadArray(z, richtungsArray(1)) = radius * Sin(v * PI)
                        pfadArray(z, richtungsArray(2)) = radius * Cos(v * PI)
                    Next

                    'Auslaufanteil hinzufügen
                    v = 1 / eckenLaenge * fraeserRadius
                    ' The last row lands at exactly fraeserRadius: for fraeserRadius 3.05 that is
                    ' 3.05, where the grid would give 3.0.
                    pfadArray(EP - 1, richtungsArray(0)) = (eckenLaenge * v) * richtung
                    pfadArray(EP - 1, richtungsArray(1)) = radius * Sin(v * PI)
                    pfadArray(EP - 1, richtungsArray(2)) = radius * Cos(v * PI)


                Else

                    ' Opposite winding: the sine column is negated, with the same row layout as
                    ' above.
                    For z = 0 To EP - 2
                        'Orginalradius/(Laenge/2) * 0.5 => Verlaengerungsfaktor * 0,5 (Mittelpunkt)
                        v = 1 / eckenLaenge * (z) / 10
                        pfadArray(z, richtungsArray(0)) = (eckenLaenge * v) * richtung 'X/Y Ebene Winkel * PI/180 = Winkelmass und x*PI/180/PI*180 = 180 
                        pfadArray(z, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                        pfadArray(z, richtungsArray(2)) = radius * Cos(v * PI)
                    Next

                    'Auslaufanteil hinzufügen
                    v = 1 / eckenLaenge * fraeserRadius
                    pfadArray(EP - 1, richtungsArray(0)) = (eckenLaenge * v) * richtung
                    pfadArray(EP - 1, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                    pfadArray(EP - 1, richtungsArray(2)) = radius * Cos(v * PI)

                End If


                '-----------------------------------------------------------------------------------------------------------------------
                ' In Richtung der Fräserbewegung 90° drehen
                '-----------------------------------------------------------------------------------------------------------------------

                If richtungsArray(0) = 0 Then
                    ' Same quarter turn as in the run-out branch, applied to every row including
                    ' the last.
                    For z = 0 To EP - 1
                        gJ = pfadArray(z, richtungsArray(1)): hJ = pfadArray(z, richtungsArray(2))
                        pfadArray(z, richtungsArray(1)) = gJ * Cos(PI / 2) + hJ * Sin(PI / 2)
                        pfadArray(z, richtungsArray(2)) = hJ * Cos(PI / 2) - gJ * Sin(PI / 2)
                    Next
                ElseIf richtungsArray(0) = 1 Then
                    For z = 0 To EP - 1
                        gJ = pfadArray(z, richtungsArray(1)): hJ = pfadArray(z, richtungsArray(2))
                        If richtung = -1 Then
                            pfadArray(z, richtungsArray(1)) = gJ * Cos(PI / 2) + hJ * Sin(PI / 2)
                            pfadArray(z, richtungsArray(2)) = hJ * Cos(PI / 2) - gJ * Sin(PI / 2)
                        Else
                            pfadArray(z, richtungsArray(1)) = gJ * Cos(3 * PI / 2) + hJ * Sin(3 * PI / 2)
                            pfadArray(z, richtungsArray(2)) = hJ * Cos(3 * PI / 2) - gJ * Sin(3 * PI / 2)
                        End If
                    Next


                End If
                '----------------------------------------------------------------
                'Schraegung in Fraeserbewegung  
                '----------------------------------------------------------------

                'Kreisumfang / Schraegung -> Kreisschleifen
                Dim schraegeAnzahl1 As Double
                Dim ParallelfahrtJ1 As Double
                Dim HorizontalverschiebeJ1 As Double


                ' Same ratio as in the run-out branch: hJ reaches breite after fraeserRadius of
                ' travel, here counted from row 0.
                radiusVerhaeltnis = fraeserRadius / breite

                ' zaehler is declared in this branch and never assigned, so it stays 0.
                ' schraegeAnzahl1 is therefore EP, and the shift step spreads fraeserRadius −
                ' breite over all rows.
                schraegeAnzahl1 = EP - zaehler
                ParallelfahrtJ1 = ((fraeserRadius - breite) * 10 / schraegeAnzahl1) / 10
                HorizontalverschiebeJ1 = 0

                ' Every row is widened, starting at row 0 with hDelta 0 and no shift.
                For z = 0 To EP - 1

                    ' The last row's travel is Floor(fraeserRadius·10)/10, which never exceeds
                    ' fraeserRadius, so hJ stays at or below breite here.
                    hJ = (z / 10)   'Fahrtanteil während der Schraeung
                    hJ = hJ / radiusVerhaeltnis
                    If hJ > breite Then
                        hJ = breite 'Cornerradius ganz durchfahren
                    End If

                    hDelta = Sqrt((breite * breite) - (hJ * hJ))
                    hDelta = breite - hDelta 'WICHTIG!!!

                    ' Branch layout and signs match the run-out branch. The angle term is again
                    ' the row's own helix angle, since z is the row index.
                    If richtungsArray(0) = 0 Then
                        If linksschraeg = True Then
                            If schraegungsrichtung = True Then
                                pfadArray(z, richtungsArray(0)) -= HorizontalverschiebeJ1
                            Else
                                pfadArray(z, richtungsArray(0)) += HorizontalverschiebeJ1
                            End If
                            'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                            HorizontalverschiebeJ1 += ParallelfahrtJ1
                            pfadArray(z, richtungsArray(1)) += hDelta * Cos(((360 / (helPitch * 10)) * z) * PI / 180)
                            pfadArray(z, richtungsArray(2)) -= hDelta * Sin(((360 / (helPitch * 10)) * z) * PI / 180)
                        Else
                            If schraegungsrichtung = True Then
                                pfadArray(z, richtungsArray(0)) += HorizontalverschiebeJ1
                            Else
                                pfadArray(z, richtungsArray(0)) -= HorizontalverschiebeJ1
                            End If
                            'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                            HorizontalverschiebeJ1 += ParallelfahrtJ1
                            pfadArray(z, richtungsArray(1)) += hDelta * Cos(((-1) * ((360 / (helPitch * 10)) * z)) * PI / 180)
                            pfadArray(z, richtungsArray(2)) -= hDelta * Sin(((-1) * ((360 / (helPitch * 10)) * z)) * PI / 180)
                        End If

                    ElseIf richtungsArray(0) = 1 Then
                        If schraegungsrichtung = True Then
                            If linksschraeg = True Then
                                pfadArray(z, richtungsArray(0)) -= HorizontalverschiebeJ1
                                'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                                HorizontalverschiebeJ1 += ParallelfahrtJ1
                                pfadArray(z, richtungsArray(1)) -= hDelta * Cos(((360 / (helPitch * 10)) * z) * PI / 180)
                                pfadArray(z, richtungsArray(2)) += hDelta * Sin(((360 / (helPitch * 10)) * z) * PI / 180)

                            Else
                                pfadArray(z, richtungsArray(0)) += HorizontalverschiebeJ1
                                'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                                HorizontalverschiebeJ1 += ParallelfahrtJ1
                                pfadArray(z, richtungsArray(1)) += hDelta * Cos(((-1) * ((360 / (helPitch * 10)) * z)) * PI / 180)
                                pfadArray(z, richtungsArray(2)) -= hDelta * Sin(((-1) * ((360 / (helPitch * 10)) * z)) * PI / 180)

                            End If
                        Else
                            If linksschraeg = True Then
                                pfadArray(z, richtungsArray(0)) += HorizontalverschiebeJ1
                                'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                                HorizontalverschiebeJ1 += ParallelfahrtJ1
                                pfadArray(z, richtungsArray(1)) += hDelta * Cos(((360 / (helPitch * 10)) * z) * PI / 180)
                                pfadArray(z, richtungsArray(2)) -= hDelta * Sin(((360 / (helPitch * 10)) * z) * PI / 180)

                            Else
                                pfadArray(z, richtungsArray(0)) -= HorizontalverschiebeJ1
                                'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                                HorizontalverschiebeJ1 += ParallelfahrtJ1
                                pfadArray(z, richtungsArray(1)) -= hDelta * Cos(((-1) * ((360 / (helPitch * 10)) * z)) * PI / 180)
                                pfadArray(z, richtungsArray(2)) += hDelta * Sin(((-1) * ((360 / (helPitch * 10)) * z)) * PI / 180)

                            End If
                        End If


                    ElseIf richtungsArray(0) = 2 Then
                        If linksschraeg = True Then
                            If schraegungsrichtung = True Then
                                pfadArray(z, richtungsArray(0)) -= HorizontalverschiebeJ1
                            Else
                                pfadArray(z, richtungsArray(0)) += HorizontalverschiebeJ1
                            End If
                            'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                            HorizontalverschiebeJ1 += ParallelfahrtJ1
                            pfadArray(z, richtungsArray(1)) += hDelta * Sin(((360 / (helPitch * 10)) * z) * PI / 180)
                            pfadArray(z, richtungsArray(2)) += hDelta * Cos(((360 / (helPitch * 10)) * z) * PI / 180)
                        Else
                            If schraegungsrichtung = True Then
                                pfadArray(z, richtungsArray(0)) += HorizontalverschiebeJ1
                            Else
                                pfadArray(z, richtungsArray(0)) -= HorizontalverschiebeJ1
                            End If
                            'HorizontalverschiebeJ1 immt ständig um den Wert der Horinzontalverschiebung zu!! WICHTIG!!!
                            HorizontalverschiebeJ1 += ParallelfahrtJ1
                            pfadArray(z, richtungsArray(1)) += hDelta * Sin((-1) * ((360 / (helPitch * 10)) * z * PI / 180))
                            pfadArray(z, richtungsArray(2)) += hDelta * Cos((-1) * ((360 / (helPitch * 10)) * z * PI / 180))

                        End If
                    End If

                Next

            End If
        Else

            ' As in the other branches, eckenLaenge reduces to helPitch/2 when auslauf is nonzero,
            ' keeping one turn per helPitch of axial travel.
            u = auslauf / helPitch
            eckenAnzahl = 2 * u
            eckenLaenge = auslauf / eckenAnzahl

            ' Without breite only the run-out is drawn, with no widening or axial pull-back
            ' afterwards. Example: auslauf 0.25 gives 3 rows, at 0, 0.1 and 0.25.
            EP = Convert.ToInt32(Floor(auslauf * 10) + 1)

            ' The array is resized to EP rows of three columns, replacing whatever the caller
            ' passed in.
            ReDim pfadArray(0 To (EP - 1), 2)
            'Schrägungsrichtung beachten!!!
            If linksschraeg = True Then


                ' Rows 0 to EP − 2 use the tenth grid; the last row is set separately below.
                For z = 0 To EP - 2
                    'Orginalradius/(Laenge/2) * 0.5 => Verlaengerungsfaktor * 0,5 (Mittelpunkt)
                    v = 1 / eckenLaenge * (z) / 10
                    pfadArray(z, richtungsArray(0)) = (eckenLaenge * v) * richtung 'X/Y Ebene Winkel * PI/180 = Winkelmass und x*PI/180/PI*180 = 180 
                    pfadArray(z, richtungsArray(1)) = radius * Sin(v * PI)
                    pfadArray(z, richtungsArray(2)) = radius * Cos(v * PI)
                Next

                'Auslaufanteil hinzufügen
                v = 1 / eckenLaenge * auslauf
                ' The last row lands at exactly auslauf, regardless of the grid step.
                pfadArray(EP - 1, richtungsArray(0)) = (eckenLaenge * v) * richtung
                pfadArray(EP - 1, richtungsArray(1)) = radius * Sin(v * PI)
                pfadArray(EP - 1, richtungsArray(2)) = radius * Cos(v * PI)


            Else

                ' This loop also fills row EP − 1 from the grid. The lines after it overwrite that
                ' row with the exact auslauf point, so both windings end at the same axial place.
                For z = 0 To EP - 1
                    'Orginalradius/(Laenge/2) * 0.5 => Verlaengerungsfaktor * 0,5 (Mittelpunkt)
                    v = 1 / eckenLaenge * (z) / 10
                    pfadArray(z, richtungsArray(0)) = (eckenLaenge * v) * richtung 'X/Y Ebene Winkel * PI/180 = Winkelmass und x*PI/180/PI*180 = 180 
                    pfadArray(z, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                    pfadArray(z, richtungsArray(2)) = radius * Cos(v * PI)
                Next

                'Auslaufanteil hinzufügen
                v = 1 / eckenLaenge * auslauf
                ' Overwrites the grid value of the last row with the exact run-out point, sine
                ' negated for this winding.
                pfadArray(EP - 1, richtungsArray(0)) = (eckenLaenge * v) * richtung
                pfadArray(EP - 1, richtungsArray(1)) = radius * Sin(v * PI) * (-1)
                pfadArray(EP - 1, richtungsArray(2)) = radius * Cos(v * PI)

            End If
            '-----------------------------------------------------------------------------------------------------------------------
            ' In Richtung der Fräserbewegung 90° drehen
            '-----------------------------------------------------------------------------------------------------------------------
            If richtungsArray(0) = 0 Then
                ' Same quarter turn as in the width branches: (g, h) becomes (h, −g) for axis
                ' column 0.
                For z = 0 To EP - 1
                    gJ = pfadArray(z, richtungsArray(1)): hJ = pfadArray(z, richtungsArray(2))
                    pfadArray(z, richtungsArray(1)) = gJ * Cos(PI / 2) + hJ * Sin(PI / 2)
                    pfadArray(z, richtungsArray(2)) = hJ * Cos(PI / 2) - gJ * Sin(PI / 2)
                Next
            ElseIf richtungsArray(0) = 1 Then
                ' Axis column 1 again turns by π/2 for richtung −1 and by 3π/2 otherwise. Axis
                ' column 2 is left unturned.
                For z = 0 To EP - 1
                    gJ = pfadArray(z, richtungsArray(1)): hJ = pfadArray(z, richtungsArray(2))
                    If richtung = -1 Then
                        pfadArray(z, richtungsArray(1)) = gJ * Cos(PI / 2) + hJ * Sin(PI / 2)
                        pfadArray(z, richtungsArray(2)) = hJ * Cos(PI / 2) - gJ * Sin(PI / 2)
                    Else
                        pfadArray(z, richtungsArray(1)) = gJ * Cos(3 * PI / 2) + hJ * Sin(3 * PI / 2)
                        pfadArray(z, richtungsArray(2)) = hJ * Cos(3 * PI / 2) - gJ * Sin(3 * PI / 2)
                    End If
                Next


            End If

        End If


    End Sub

End Module
