' Draws one closed tooth outline into an Inventor planar sketch from point lists held in
' Allgemeines.gear. The outline runs from a start-side tip segment, down the first flank, across
' the region between the flanks, up the second flank, through an end-side tip segment, and is
' closed above the tip by an arc, a line or a cutter outline. With connectionType 1 each curved
' segment becomes a chain of circular arcs fitted by ClArcs; otherwise it becomes one fitted
' spline. Adjacent segments are tied together by merging their sketch points, guided by the index
' counters tmpiFU, tmpiFL and tmpiOT and by the recorded direction of each chain's first and last
' arc. At the end the routine releases COM references to the sketch's points and lines and to the
' temporary geometry it created.
Option Strict Off
Option Explicit On

Imports System.Math
Imports Inventor
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Partial Module INV
    ''' <summary>
    ''' Builds the whole outline in a fixed order: tip start, first flank, region between the
    ''' flanks, second flank, tip end and closure, then the joins. The arrays are passed ByRef, so
    ''' when ReDim Preserve grows objArcArray the caller receives the larger array. The caller must
    ''' supply objLineArray with slot 8, objSplineArray with slot 5 and objArcArray with at least
    ''' slot 4, all still empty, because several branches use Is Nothing to test whether a line was
    ''' drawn. All other input comes from Allgemeines, fraeserRadius and InvApp.
    ''' </summary>
    Public Sub Profilerzeugen(ByRef objTG As Inventor.TransientGeometry, ByRef sketch As Inventor.PlanarSketch, ByRef objLineArray() As Inventor.SketchLine, ByRef objSplineArray() As Inventor.SketchSpline, ByRef objArcArray() As Inventor.SketchArc)
        ' points and points_Gerade are reused as two-slot holders for the endpoints of each
        ' straight line. Only the last pair assigned to each is still referenced when the release
        ' code at the end runs.
        Dim points(1) As Inventor.SketchPoint
        Dim points_Gerade(1) As Inventor.SketchPoint
        Dim Punkte As Inventor.SketchPoints
        Dim Linien As Inventor.SketchLines

        ' These collections gather Point2d objects for the spline variant of each segment. They
        ' stay Nothing in arc mode, and the release code skips any that are still Nothing.
        Dim oSketchPoints As Inventor.ObjectCollection = Nothing
        Dim oSketchPoints_KKE2 As Inventor.ObjectCollection = Nothing
        Dim oSketchPoints_FL1 As Inventor.ObjectCollection = Nothing
        Dim oSketchPoints_UT As Inventor.ObjectCollection = Nothing
        Dim oSketchPoints_OT As Inventor.ObjectCollection = Nothing

        Dim oGearPoint As ClGearPoint
        Dim oArcs As ClArcs

        Dim BasePoint As Inventor.Point2d = Nothing

        Punkte = sketch.SketchPoints
        Linien = sketch.SketchLines

        Dim fraeserPunkt1 As Inventor.SketchPoint
        Dim fraeserPunkt2 As Inventor.SketchPoint
        Dim txmin As Double
        Dim txmax As Double
        Dim tmpiFU As Integer
        ' arctmp is the next free slot of objArcArray. Slots 0 to 4 are fixed: 0 is the closing
        ' arc, 1 and 2 are the bottom arcs for tool_index 2, and 3 and 4 are the tip rounding
        ' arcs. Every appended arc chain therefore begins at slot 5.
        Dim arctmp As Integer = 5
        Dim tmpiOTKE As Integer
        ' Each chain records whether its first and last arcs were drawn counterclockwise. The
        ' merges treat a counterclockwise arc as running from StartSketchPoint to EndSketchPoint
        ' and a clockwise arc as running the other way. These flags therefore decide which
        ' physical end is a chain's entry point or exit point.
        Dim firstArcCCW As Boolean
        Dim LastArcCCW_OTKE As Boolean
        Dim firstarcccwFL As Boolean
        Dim firstarcccwOT As Boolean
        Dim firstarcccwZF As Boolean
        Dim lastarcccwFL As Boolean
        Dim lastarcccwOT As Boolean
        Dim LastArcCCWKE As Boolean
        Dim LastArcCCWKE2 As Boolean
        Dim lastarcccwZF As Boolean

        ' Straight tip segment. The slope m1 comes from unscaled coordinates, which is valid
        ' because dividing both axes by 10 leaves a slope unchanged. The intercept b1 and txmin
        ' are in scaled units, and the line is extended 0.05·m in x beyond KK1array(0). Example:
        ' points (100,50) and (80,40) with m = 2 give m1 = 0.5, b1 = 5 − 5 = 0, txmin = 10 − 0.1 =
        ' 9.9 and tymin = 4.95.
        If Allgemeines.gear.KK = True Then
            Dim m1 As Double = (Allgemeines.gear.KK1array(0).y - Allgemeines.gear.KK1array(1).y) / (Allgemeines.gear.KK1array(0).x - Allgemeines.gear.KK1array(1).x)
            Dim b1 As Double = Allgemeines.gear.KK1array(0).y / 10 - m1 * Allgemeines.gear.KK1array(0).x / 10
            txmin = Allgemeines.gear.KK1array(0).x / 10 - 0.05 * Allgemeines.gear.m
            Dim tymin As Double = txmin * m1 + b1

            points(0) = Punkte.Add(objTG.CreatePoint2d(Allgemeines.gear.KK1array(1).x / 10, Allgemeines.gear.KK1array(1).y / 10), False)
            points(1) = Punkte.Add(objTG.CreatePoint2d(txmin, tymin), False)

            ' objLineArray(0) starts at KK1array(1) and ends at the extended point. Its start is
            ' later merged with the first flank arc or the flank spline, and its end feeds the
            ' closing curve.
            objLineArray(0) = sketch.SketchLines.AddByTwoPoints(points(0), points(1))
        Else
            If Allgemeines.gear.hasKopfkantenrundung Then
                ' objArcArray(3) is drawn clockwise (False) from KR1array(1) to KR1array(2). The
                ' later merges use its StartSketchPoint as the point at KR1array(2), where the
                ' first flank continues, and its EndSketchPoint as the end that meets the closing
                ' curve.
                objArcArray(3) = sketch.SketchArcs.AddByCenterStartEndPoint(objTG.CreatePoint2d(Allgemeines.gear.KR1array(0).x / 10, Allgemeines.gear.KR1array(0).y / 10), objTG.CreatePoint2d(Allgemeines.gear.KR1array(1).x / 10, Allgemeines.gear.KR1array(1).y / 10), objTG.CreatePoint2d(Allgemeines.gear.KR1array(2).x / 10, Allgemeines.gear.KR1array(2).y / 10), False)
            Else
                If Allgemeines.gear.hasKopfkantenerzeuger Then
                    If Allgemeines.connectionType = 1 Then
                        ' The copy loop assumes KKE1length is at least the number of entries in
                        ' KKE1array. Each point is scaled by 1/10 into an N×2 table, which ClArcs
                        ' turns into a sequence of arcs with centre, start, end and direction.
                        Dim point_KE(Allgemeines.gear.KKE1length - 1, 1) As Double
                        Dim pointKEcounter As Int16 = 0

                        For Each valueKE As Object In Allgemeines.gear.KKE1array
                            point_KE(pointKEcounter, 0) = valueKE.x / 10
                            point_KE(pointKEcounter, 1) = valueKE.y / 10
                            pointKEcounter += 1
                        Next

                        oArcs = New ClArcs(point_KE)

                        For Each arc As ClArc In oArcs
                            ' objArcArray grows one slot per arc while keeping the earlier arcs.
                            ' Because the parameter is ByRef, the grown array reaches the caller.
                            ReDim Preserve objArcArray(arctmp)
                            objArcArray(arctmp) = sketch.SketchArcs.AddByCenterStartEndPoint(objTG.CreatePoint2d(arc.CenterPoint.x, arc.CenterPoint.y), objTG.CreatePoint2d(arc.StartPoint.x, arc.StartPoint.y), objTG.CreatePoint2d(arc.EndPoint.x, arc.EndPoint.y), arc.Ccw)
                            ' The arc in slot 5 has no predecessor, so only its direction is
                            ' stored in firstArcCCW for the later join with the closing curve.
                            ' Every later arc's entry point is merged with the previous arc's exit
                            ' point. Example: a counterclockwise predecessor followed by a
                            ' clockwise arc merges previous End with current End.
                            If arctmp > 5 Then
                                If LastArcCCWKE = True Then
                                    If arc.Ccw = True Then
                                        objArcArray(arctmp - 1).EndSketchPoint.Merge(objArcArray(arctmp).StartSketchPoint)
                                    Else
                                        objArcArray(arctmp - 1).EndSketchPoint.Merge(objArcArray(arctmp).EndSketchPoint)
                                    End If
                                Else
                                    If arc.Ccw = True Then
                                        objArcArray(arctmp - 1).StartSketchPoint.Merge(objArcArray(arctmp).StartSketchPoint)
                                    Else
                                        objArcArray(arctmp - 1).StartSketchPoint.Merge(objArcArray(arctmp).EndSketchPoint)
                                    End If
                                End If
                            Else
                                firstArcCCW = arc.Ccw
                            End If
                            LastArcCCWKE = arc.Ccw

                            arctmp += 1
                        Next
                    Else
                        ' Spline variant of the start-side tip segment. Scaled points are
                        ' collected, a spline is created with sweet fit, and its FitMethod is then
                        ' switched so the stored spline uses ACAD fit.
                        Dim point(Allgemeines.gear.KKE1length - 1) As Object
                        Dim pointcounter As Int16 = 0

                        oSketchPoints = InvApp.TransientObjects.CreateObjectCollection

                        For Each Wert As Object In Allgemeines.gear.KKE1array
                            point(pointcounter) = objTG.CreatePoint2d(Wert.x / 10, Wert.y / 10)
                            oSketchPoints.Add(point(pointcounter))
                            pointcounter += 1
                        Next
                        objSplineArray(4) = sketch.SketchSplines.Add(oSketchPoints, SplineFitMethodEnum.kSweetSplineFit)
                        objSplineArray(4).FitMethod = SplineFitMethodEnum.kACADSplineFit
                    End If
                End If
            End If

        End If

        If Allgemeines.connectionType = 1 Then
            ' tmpiFU begins at the first slot after any start-side tip arcs, which is 5 when none
            ' were appended. After the loop it points one past the last first-flank arc.
            tmpiFU = arctmp
            Dim pointcounter As Int16 = 0
            ' The copy loop assumes FL1length covers every entry of FL1array.
            Dim point(Allgemeines.gear.FL1length - 1, 1) As Double

            For Each Wert As Object In Allgemeines.gear.FL1array
                point(pointcounter, 0) = Wert.x / 10
                point(pointcounter, 1) = Wert.y / 10
                pointcounter += 1
            Next

            ' The first flank point is replaced by the end of the tip segment: KR1array(2) or the
            ' last KKE1 point. This makes the fitted flank arcs begin exactly where the tip
            ' segment stops. With a straight tip segment or no tip segment, FL1array(0) is kept.
            If Allgemeines.gear.hasKopfkantenrundung Then
                point(0, 0) = Allgemeines.gear.KR1array(2).x / 10
                point(0, 1) = Allgemeines.gear.KR1array(2).y / 10
            Else
                If Allgemeines.gear.hasKopfkantenerzeuger Then
                    point(0, 0) = Allgemeines.gear.KKE1array(UBound(Allgemeines.gear.KKE1array)).x / 10
                    point(0, 1) = Allgemeines.gear.KKE1array(UBound(Allgemeines.gear.KKE1array)).y / 10
                End If
            End If

            oArcs = New ClArcs(point)

            For Each arc As ClArc In oArcs
                ReDim Preserve objArcArray(tmpiFU)
                objArcArray(tmpiFU) = sketch.SketchArcs.AddByCenterStartEndPoint(objTG.CreatePoint2d(arc.CenterPoint.x, arc.CenterPoint.y), objTG.CreatePoint2d(arc.StartPoint.x, arc.StartPoint.y), objTG.CreatePoint2d(arc.EndPoint.x, arc.EndPoint.y), arc.Ccw)
                ' Arcs after the first are chained in the same way as the tip arcs. The first
                ' flank arc is joined here only to the last KKE1 arc, in slot tmpiFU − 1. A
                ' rounding arc or straight tip line is joined later in the tip-end section, using
                ' firstarcccwFL.
                If tmpiFU > arctmp Then
                    If lastarcccwFL Then
                        If arc.Ccw = True Then
                            objArcArray(tmpiFU - 1).EndSketchPoint.Merge(objArcArray(tmpiFU).StartSketchPoint)
                        Else
                            objArcArray(tmpiFU - 1).EndSketchPoint.Merge(objArcArray(tmpiFU).EndSketchPoint)
                        End If
                    Else
                        If arc.Ccw = True Then
                            objArcArray(tmpiFU - 1).StartSketchPoint.Merge(objArcArray(tmpiFU).StartSketchPoint)
                        Else
                            objArcArray(tmpiFU - 1).StartSketchPoint.Merge(objArcArray(tmpiFU).EndSketchPoint)
                        End If
                    End If
                Else
                    If Allgemeines.gear.hasKopfkantenerzeuger Then
                        If LastArcCCWKE = True Then
                            If arc.Ccw = True Then
                                objArcArray(tmpiFU - 1).EndSketchPoint.Merge(objArcArray(tmpiFU).StartSketchPoint)
                            Else
                                objArcArray(tmpiFU - 1).EndSketchPoint.Merge(objArcArray(tmpiFU).EndSketchPoint)
                            End If
                        Else
                            If arc.Ccw = True Then
                                objArcArray(tmpiFU - 1).StartSketchPoint.Merge(objArcArray(tmpiFU).StartSketchPoint)
                            Else
                                objArcArray(tmpiFU - 1).StartSketchPoint.Merge(objArcArray(tmpiFU).EndSketchPoint)
                            End If
                        End If
                    End If
                    firstarcccwFL = arc.Ccw
                End If

                lastarcccwFL = arc.Ccw
                tmpiFU += 1
            Next
        Else
            ' Spline variant of the first flank. point(0) is preset to the tip segment's end, and
            ' the loop skips overwriting index 0 whenever a rounding or KKE segment exists. The
            ' spline therefore starts on the tip geometry instead of at FL1array(0).
            Dim pointcounter As Int16 = 0
            Dim point(Allgemeines.gear.FL1length - 1) As Object
            oSketchPoints_FL1 = InvApp.TransientObjects.CreateObjectCollection

            If Allgemeines.gear.hasKopfkantenrundung Then
                point(0) = objTG.CreatePoint2d(Allgemeines.gear.KR1array(2).x / 10, Allgemeines.gear.KR1array(2).y / 10)
            ElseIf Allgemeines.gear.hasKopfkantenerzeuger Then
                point(0) = objTG.CreatePoint2d(Allgemeines.gear.KKE1array(UBound(Allgemeines.gear.KKE1array)).x / 10, Allgemeines.gear.KKE1array(UBound(Allgemeines.gear.KKE1array)).y / 10)
            End If

            For Each Wert As Object In Allgemeines.gear.FL1array
                If pointcounter > 0 Or (Not Allgemeines.gear.hasKopfkantenrundung And Not Allgemeines.gear.hasKopfkantenerzeuger) Then
                    point(pointcounter) = objTG.CreatePoint2d(Wert.x / 10, Wert.y / 10)
                End If
                oSketchPoints_FL1.Add(point(pointcounter))
                pointcounter += 1
            Next
            objSplineArray(0) = sketch.SketchSplines.Add(oSketchPoints_FL1, SplineFitMethodEnum.kSweetSplineFit)
            objSplineArray(0).FitMethod = SplineFitMethodEnum.kACADSplineFit
        End If

        ' tmpiFL starts where the first flank ended. With tool_index 2 no arcs are appended
        ' between the flanks, so tmpiFL, and later the start of tmpiOT, equal tmpiFU.
        Dim tmpiFL As Integer = tmpiFU

        If Allgemeines.gear.tool_index = 2 Then
            ' With hasZPKA, objLineArray(6) bridges from the last FL1 point to
            ' EndeKonstruierteEvolvente. Its start is merged with the first flank's exit: End or
            ' Start of the last flank arc according to lastarcccwFL, or the end of spline 0.
            If Allgemeines.gear.hasZPKA Then
                oGearPoint = Allgemeines.gear.FL1array(Allgemeines.gear.FL1length - 1)
                points(0) = Punkte.Add(objTG.CreatePoint2d(oGearPoint.x / 10, oGearPoint.y / 10), False)
                points(1) = Punkte.Add(objTG.CreatePoint2d(Allgemeines.gear.EndeKonstruierteEvolvente.x / 10, Allgemeines.gear.EndeKonstruierteEvolvente.y / 10), False)
                objLineArray(6) = sketch.SketchLines.AddByTwoPoints(points(0), points(1))
                If Allgemeines.connectionType = 1 Then
                    If lastarcccwFL Then
                        objArcArray(tmpiFU - 1).EndSketchPoint.Merge(objLineArray(6).StartSketchPoint)
                    Else
                        objArcArray(tmpiFU - 1).StartSketchPoint.Merge(objLineArray(6).StartSketchPoint)
                    End If
                Else
                    objSplineArray(0).EndSketchPoint.Merge(objLineArray(6).StartSketchPoint)
                End If
            End If

            ' GetMittelpunkt receives the two-element array. The x and y it leaves there become
            ' the centre of objArcArray(2), and the negated x becomes the centre of
            ' objArcArray(1).
            Dim Mittelpunkt(1) As Double
            GetMittelpunkt(Mittelpunkt)

            ' objArcArray(1) runs counterclockwise from EndeKonstruierteEvolvente to
            ' StartKonstruierteEvolvente around the mirrored centre.
            objArcArray(1) = sketch.SketchArcs.AddByCenterStartEndPoint(objTG.CreatePoint2d(Mittelpunkt(0) * -1 / 10, Mittelpunkt(1) / 10), objTG.CreatePoint2d(Allgemeines.gear.EndeKonstruierteEvolvente.x / 10, Allgemeines.gear.EndeKonstruierteEvolvente.y / 10), objTG.CreatePoint2d(Allgemeines.gear.StartKonstruierteEvolvente.x / 10, Allgemeines.gear.StartKonstruierteEvolvente.y / 10), True)
            If objLineArray(6) Is Nothing Then
                If Allgemeines.connectionType = 1 Then
                    If lastarcccwFL Then
                        objArcArray(tmpiFU - 1).EndSketchPoint.Merge(objArcArray(1).StartSketchPoint)
                    Else
                        objArcArray(tmpiFU - 1).StartSketchPoint.Merge(objArcArray(1).StartSketchPoint)
                    End If
                Else
                    objSplineArray(0).EndSketchPoint.Merge(objArcArray(1).StartSketchPoint)
                End If
            Else
                objLineArray(6).EndSketchPoint.Merge(objArcArray(1).StartSketchPoint)
            End If

            If Not Allgemeines.gear.StartKonstruierteEvolvente.x = 0 Then
                points(0) = Punkte.Add(objTG.CreatePoint2d(Allgemeines.gear.StartKonstruierteEvolvente.x / 10, Allgemeines.gear.StartKonstruierteEvolvente.y / 10), False)
                points(1) = Punkte.Add(objTG.CreatePoint2d(Allgemeines.gear.StartKonstruierteEvolvente.x * -1 / 10, Allgemeines.gear.StartKonstruierteEvolvente.y / 10), False)
                objLineArray(8) = sketch.SketchLines.AddByTwoPoints(points(0), points(1))
                objArcArray(1).EndSketchPoint.Merge(objLineArray(8).StartSketchPoint)
            End If

            ' objArcArray(2) mirrors arc 1 across the y-axis. Mirroring flips the direction, so
            ' its start and end are swapped (mirrored Start to mirrored Ende) to keep it
            ' counterclockwise like arc 1.
            objArcArray(2) = sketch.SketchArcs.AddByCenterStartEndPoint(objTG.CreatePoint2d(Mittelpunkt(0) / 10, Mittelpunkt(1) / 10), objTG.CreatePoint2d(Allgemeines.gear.StartKonstruierteEvolvente.x * -1 / 10, Allgemeines.gear.StartKonstruierteEvolvente.y / 10), objTG.CreatePoint2d(Allgemeines.gear.EndeKonstruierteEvolvente.x * -1 / 10, Allgemeines.gear.EndeKonstruierteEvolvente.y / 10), True)
            If objLineArray(8) Is Nothing Then
                objArcArray(1).EndSketchPoint.Merge(objArcArray(2).StartSketchPoint)
            Else
                objLineArray(8).EndSketchPoint.Merge(objArcArray(2).StartSketchPoint)
            End If

            If Allgemeines.gear.hasZPKA Then
                oGearPoint = Allgemeines.gear.FL2array(0)
                points(0) = Punkte.Add(objTG.CreatePoint2d(Allgemeines.gear.EndeKonstruierteEvolvente.x * -1 / 10, Allgemeines.gear.EndeKonstruierteEvolvente.y / 10), False)
                points(1) = Punkte.Add(objTG.CreatePoint2d(oGearPoint.x / 10, oGearPoint.y / 10), False)
                objLineArray(7) = sketch.SketchLines.AddByTwoPoints(points(0), points(1))
                objArcArray(2).EndSketchPoint.Merge(objLineArray(7).StartSketchPoint)
            End If
        Else
            ' Arc variant of the region between the flanks, taken when tool_index is not 2. The
            ' arcs start at slot tmpiFL and are chained only among themselves. firstarcccwZF and
            ' lastarcccwZF are kept so both ends can be joined to the flanks after the second
            ' flank is drawn.
            If Allgemeines.connectionType = 1 Then
                Dim pointcounter As Int16 = 0
                Dim point(Allgemeines.gear.FUlength - 1, 1) As Double

                For Each Wert As Object In Allgemeines.gear.FUarray
                    point(pointcounter, 0) = Wert.x / 10
                    point(pointcounter, 1) = Wert.y / 10
                    pointcounter += 1
                Next

                oArcs = New ClArcs(point)

                For Each arc As ClArc In oArcs
                    ReDim Preserve objArcArray(tmpiFL)
                    objArcArray(tmpiFL) = sketch.SketchArcs.AddByCenterStartEndPoint(objTG.CreatePoint2d(arc.CenterPoint.x, arc.CenterPoint.y), objTG.CreatePoint2d(arc.StartPoint.x, arc.StartPoint.y), objTG.CreatePoint2d(arc.EndPoint.x, arc.EndPoint.y), arc.Ccw)
                    If tmpiFL > tmpiFU Then
                        If lastarcccwZF Then
                            If arc.Ccw = True Then
                                objArcArray(tmpiFL - 1).EndSketchPoint.Merge(objArcArray(tmpiFL).StartSketchPoint)
                            Else
                                objArcArray(tmpiFL - 1).EndSketchPoint.Merge(objArcArray(tmpiFL).EndSketchPoint)
                            End If
                        Else
                            If arc.Ccw = True Then
                                objArcArray(tmpiFL - 1).StartSketchPoint.Merge(objArcArray(tmpiFL).StartSketchPoint)
                            Else
                                objArcArray(tmpiFL - 1).StartSketchPoint.Merge(objArcArray(tmpiFL).EndSketchPoint)
                            End If
                        End If
                    Else
                        firstarcccwZF = arc.Ccw
                    End If

                    lastarcccwZF = arc.Ccw
                    tmpiFL += 1
                Next
            Else
                ' Spline variant of the region between the flanks. Spline 1 is joined to splines 0
                ' and 2 near the end of the routine.
                Dim pointcounter As Int16 = 0
                Dim point(Allgemeines.gear.FUlength - 1) As Object
                oSketchPoints_UT = InvApp.TransientObjects.CreateObjectCollection

                For Each Wert As Object In Allgemeines.gear.FUarray
                    point(pointcounter) = objTG.CreatePoint2d(Wert.x / 10, Wert.y / 10)
                    oSketchPoints_UT.Add(point(pointcounter))
                    pointcounter += 1
                Next
                objSplineArray(1) = sketch.SketchSplines.Add(oSketchPoints_UT, SplineFitMethodEnum.kSweetSplineFit)
                objSplineArray(1).FitMethod = SplineFitMethodEnum.kACADSplineFit

            End If
        End If

        ' tmpiOT marks the first slot of the second-flank arcs. After the loop it points one past
        ' the last of them.
        Dim tmpiOT As Integer = tmpiFL

        If Allgemeines.connectionType = 1 Then
            Dim pointcounter As Int16 = 0
            Dim point(Allgemeines.gear.FL2length - 1, 1) As Double

            For Each Wert As Object In Allgemeines.gear.FL2array
                point(pointcounter, 0) = Wert.x / 10
                point(pointcounter, 1) = Wert.y / 10
                pointcounter += 1
            Next

            ' After the copy loop, pointcounter − 1 is the last row. That row is replaced by
            ' KR2array(1) or the first KKE2 point, so the second flank ends exactly where the
            ' end-side tip segment begins.
            If Allgemeines.gear.hasKopfkantenrundung Then
                point(pointcounter - 1, 0) = Allgemeines.gear.KR2array(1).x / 10
                point(pointcounter - 1, 1) = Allgemeines.gear.KR2array(1).y / 10
            Else
                If Allgemeines.gear.hasKopfkantenerzeuger Then
                    point(pointcounter - 1, 0) = Allgemeines.gear.KKE2array(0).x / 10
                    point(pointcounter - 1, 1) = Allgemeines.gear.KKE2array(0).y / 10
                End If
            End If

            oArcs = New ClArcs(point)

            For Each arc As ClArc In oArcs
                ReDim Preserve objArcArray(tmpiOT)
                objArcArray(tmpiOT) = sketch.SketchArcs.AddByCenterStartEndPoint(objTG.CreatePoint2d(arc.CenterPoint.x, arc.CenterPoint.y), objTG.CreatePoint2d(arc.StartPoint.x, arc.StartPoint.y), objTG.CreatePoint2d(arc.EndPoint.x, arc.EndPoint.y), arc.Ccw)
                If tmpiOT > tmpiFL Then
                    If lastarcccwOT Then
                        If arc.Ccw = True Then
                            objArcArray(tmpiOT - 1).EndSketchPoint.Merge(objArcArray(tmpiOT).StartSketchPoint)
                        Else
                            objArcArray(tmpiOT - 1).EndSketchPoint.Merge(objArcArray(tmpiOT).EndSketchPoint)
                        End If
                    Else
                        If arc.Ccw = True Then
                            objArcArray(tmpiOT - 1).StartSketchPoint.Merge(objArcArray(tmpiOT).StartSketchPoint)
                        Else
                            objArcArray(tmpiOT - 1).StartSketchPoint.Merge(objArcArray(tmpiOT).EndSketchPoint)
                        End If
                    End If
                Else
                    firstarcccwOT = arc.Ccw
                End If

                lastarcccwOT = arc.Ccw
                tmpiOT += 1
            Next

            If Allgemeines.gear.tool_index = 2 Then
                If objLineArray(7) Is Nothing Then
                    If firstarcccwOT Then
                        objArcArray(2).EndSketchPoint.Merge(objArcArray(tmpiFU).StartSketchPoint)
                    Else
                        objArcArray(2).EndSketchPoint.Merge(objArcArray(tmpiFU).EndSketchPoint)
                    End If
                Else
                    If firstarcccwOT Then
                        objLineArray(7).EndSketchPoint.Merge(objArcArray(tmpiFU).StartSketchPoint)
                    Else
                        objLineArray(7).EndSketchPoint.Merge(objArcArray(tmpiFU).EndSketchPoint)
                    End If
                End If
            End If

        Else
            Dim pointcounter As Int16 = 0
            Dim point(Allgemeines.gear.FL2length - 1) As Object
            oSketchPoints_OT = InvApp.TransientObjects.CreateObjectCollection

            For Each Wert As Object In Allgemeines.gear.FL2array
                ' When a rounding or KKE tip segment exists, the last FL2array point is skipped
                ' and replaced by KR2array(1) or KKE2array(0). Example: FL2length 4 with rounding
                ' takes indices 0 to 2 from FL2array and index 3 from KR2array(1).
                If pointcounter < Allgemeines.gear.FL2length - 1 Or (Not Allgemeines.gear.hasKopfkantenrundung And Not Allgemeines.gear.hasKopfkantenerzeuger) Then
                    point(pointcounter) = objTG.CreatePoint2d(Wert.x / 10, Wert.y / 10)
                    oSketchPoints_OT.Add(point(pointcounter))
                End If
                pointcounter += 1
            Next

            If Allgemeines.gear.hasKopfkantenrundung Then
                point(pointcounter - 1) = objTG.CreatePoint2d(Allgemeines.gear.KR2array(1).x / 10, Allgemeines.gear.KR2array(1).y / 10)
                oSketchPoints_OT.Add(point(pointcounter - 1))
            ElseIf Allgemeines.gear.hasKopfkantenerzeuger Then
                point(pointcounter - 1) = objTG.CreatePoint2d(Allgemeines.gear.KKE2array(0).x / 10, Allgemeines.gear.KKE2array(0).y / 10)
                oSketchPoints_OT.Add(point(pointcounter - 1))
            End If

            objSplineArray(2) = sketch.SketchSplines.Add(oSketchPoints_OT, SplineFitMethodEnum.kSweetSplineFit)
            objSplineArray(2).FitMethod = SplineFitMethodEnum.kACADSplineFit
            If Allgemeines.gear.tool_index = 2 Then
                If objLineArray(7) Is Nothing Then
                    objArcArray(2).EndSketchPoint.Merge(objSplineArray(2).StartSketchPoint)
                Else
                    objLineArray(7).EndSketchPoint.Merge(objSplineArray(2).StartSketchPoint)
                End If
            End If
        End If

        ' Straight end-side tip segment, built like the start side but extended 0.05·m in +x past
        ' KK2array(1). objLineArray(1) runs from the extended point to KK2array(0). Its start
        ' feeds the closure, and its end is joined to the second flank's exit.
        If Allgemeines.gear.KK = True Then
            Dim m2 As Double = (Allgemeines.gear.KK2array(0).y - Allgemeines.gear.KK2array(1).y) / (Allgemeines.gear.KK2array(0).x - Allgemeines.gear.KK2array(1).x)
            Dim b2 As Double = Allgemeines.gear.KK2array(0).y / 10 - m2 * Allgemeines.gear.KK2array(0).x / 10
            txmax = Allgemeines.gear.KK2array(1).x / 10 + 0.05 * Allgemeines.gear.m
            Dim tymax As Double = txmax * m2 + b2

            points_Gerade(1) = Punkte.Add(objTG.CreatePoint2d(Allgemeines.gear.KK2array(0).x / 10, Allgemeines.gear.KK2array(0).y / 10), False)
            points_Gerade(0) = Punkte.Add(objTG.CreatePoint2d(txmax, tymax), False)

            objLineArray(1) = sketch.SketchLines.AddByTwoPoints(points_Gerade(0), points_Gerade(1))

            ' A closing curve is drawn when fraeserRadius is 0 or beta is not 0. For z > 0 with
            ' d_a_Zahnstange 0, it is a three-point arc through a point on the y-axis at 1.1 times
            ' d_a/20, which is the tip radius scaled by 1/10. Example: d_a 60 gives 3 × 1.1 = 3.3.
            ' Otherwise a straight line closes the outline.
            If fraeserRadius = 0 Or Not Allgemeines.gear.beta = 0 Then
                If Allgemeines.gear.z > 0 And Allgemeines.gear.d_a_Zahnstange = 0 Then
                    BasePoint = objTG.CreatePoint2d(0, Allgemeines.gear.d_a / 20 * 1.1)

                    objArcArray(0) = sketch.SketchArcs.AddByThreePoints(objLineArray(1).StartSketchPoint, BasePoint, objLineArray(0).EndSketchPoint)
                Else
                    objLineArray(2) = sketch.SketchLines.AddByTwoPoints(objLineArray(1).StartSketchPoint, objLineArray(0).EndSketchPoint)
                End If
            Else
                Dim y_fraeser As Double

                If Allgemeines.gear.tool_index = 2 Then
                    ' y_fraeser is the start point's scaled y, or the middle FUarray point's
                    ' scaled y, plus fraeserRadius. FUlength / 2 yields a Double that is rounded
                    ' half-to-even when used as an index: 6 gives 3, 7 gives 3.5 → 4, and 5 gives
                    ' 2.5 → 2.
                    y_fraeser = Allgemeines.gear.StartKonstruierteEvolvente.y / 10 + fraeserRadius
                Else
                    y_fraeser = Allgemeines.gear.FUarray(Allgemeines.gear.FUlength / 2).y / 10 + fraeserRadius
                End If

                fraeserPunkt1 = Punkte.Add(objTG.CreatePoint2d(txmax, y_fraeser), False)
                objLineArray(2) = sketch.SketchLines.AddByTwoPoints(fraeserPunkt1, objLineArray(1).StartSketchPoint)

                fraeserPunkt2 = Punkte.Add(objTG.CreatePoint2d(txmin, y_fraeser), False)
                objLineArray(3) = sketch.SketchLines.AddByTwoPoints(objLineArray(0).EndSketchPoint, fraeserPunkt2)

                objLineArray(4) = sketch.SketchLines.AddByTwoPoints(fraeserPunkt2, fraeserPunkt1)

            End If

            If Allgemeines.connectionType = 1 Then
                If firstarcccwFL Then
                    objLineArray(0).StartSketchPoint.Merge(objArcArray(5).StartSketchPoint)
                Else
                    objLineArray(0).StartSketchPoint.Merge(objArcArray(5).EndSketchPoint)
                End If

                If lastarcccwOT Then
                    objLineArray(1).EndSketchPoint.Merge(objArcArray(tmpiOT - 1).EndSketchPoint)
                Else
                    objLineArray(1).EndSketchPoint.Merge(objArcArray(tmpiOT - 1).StartSketchPoint)
                End If
            Else
                objLineArray(0).StartSketchPoint.Merge(objSplineArray(0).StartSketchPoint)
                objLineArray(1).EndSketchPoint.Merge(objSplineArray(2).EndSketchPoint)
            End If

        Else
            If Allgemeines.gear.hasKopfkantenrundung Then
                ' objArcArray(4) is drawn clockwise from KR2array(1) to KR2array(2). The merges
                ' below use its EndSketchPoint as the point at KR2array(1), where the second flank
                ' ends, and its StartSketchPoint as the end that meets the closure.
                objArcArray(4) = sketch.SketchArcs.AddByCenterStartEndPoint(objTG.CreatePoint2d(Allgemeines.gear.KR2array(0).x / 10, Allgemeines.gear.KR2array(0).y / 10), objTG.CreatePoint2d(Allgemeines.gear.KR2array(1).x / 10, Allgemeines.gear.KR2array(1).y / 10), objTG.CreatePoint2d(Allgemeines.gear.KR2array(2).x / 10, Allgemeines.gear.KR2array(2).y / 10), False)
                If fraeserRadius = 0 Or Not Allgemeines.gear.beta = 0 Then
                    If Allgemeines.gear.z > 0 And Allgemeines.gear.d_a_Zahnstange = 0 Then
                        BasePoint = objTG.CreatePoint2d(0, Allgemeines.gear.d_a / 20 * 1.1)
                        objArcArray(0) = sketch.SketchArcs.AddByThreePoints(objArcArray(3).EndSketchPoint, BasePoint, objArcArray(4).StartSketchPoint)
                    Else
                        objLineArray(2) = sketch.SketchLines.AddByTwoPoints(objArcArray(3).EndSketchPoint, objArcArray(4).StartSketchPoint)
                    End If
                Else
                    Dim y_fraeser As Double

                    If Allgemeines.gear.tool_index = 2 Then
                        y_fraeser = Allgemeines.gear.StartKonstruierteEvolvente.y / 10 + fraeserRadius
                    Else
                        y_fraeser = Allgemeines.gear.FUarray(Allgemeines.gear.FUlength / 2).y / 10 + fraeserRadius
                    End If

                    ' The cutter outline's corners lie below the outer ends of the two rounding
                    ' arcs, at x of KR1array(1) and KR2array(2). The connecting lines attach
                    ' directly to those arc endpoints.
                    fraeserPunkt1 = Punkte.Add(objTG.CreatePoint2d(Allgemeines.gear.KR1array(1).x / 10, y_fraeser), False)
                    objLineArray(2) = sketch.SketchLines.AddByTwoPoints(fraeserPunkt1, objArcArray(3).EndSketchPoint)

                    fraeserPunkt2 = Punkte.Add(objTG.CreatePoint2d(Allgemeines.gear.KR2array(2).x / 10, y_fraeser), False)
                    objLineArray(3) = sketch.SketchLines.AddByTwoPoints(objArcArray(4).StartSketchPoint, fraeserPunkt2)

                    objLineArray(4) = sketch.SketchLines.AddByTwoPoints(fraeserPunkt2, fraeserPunkt1)
                End If

                ' The rounding arcs are tied to the flanks: arc 3's start to the first flank arc's
                ' entry in slot 5, and arc 4's end to the exit of the last second-flank arc.
                If Allgemeines.connectionType = 1 Then
                    If firstarcccwFL Then
                        objArcArray(3).StartSketchPoint.Merge(objArcArray(5).StartSketchPoint)
                    Else
                        objArcArray(3).StartSketchPoint.Merge(objArcArray(5).EndSketchPoint)
                    End If

                    If lastarcccwOT Then
                        objArcArray(4).EndSketchPoint.Merge(objArcArray(tmpiOT - 1).EndSketchPoint)
                    Else
                        objArcArray(4).EndSketchPoint.Merge(objArcArray(tmpiOT - 1).StartSketchPoint)
                    End If
                Else
                    objArcArray(3).StartSketchPoint.Merge(objSplineArray(0).StartSketchPoint)
                    objArcArray(4).EndSketchPoint.Merge(objSplineArray(2).EndSketchPoint)
                End If

            Else
                If Allgemeines.gear.hasKopfkantenerzeuger Then
                    If Allgemeines.connectionType = 1 Then
                        ' End-side tip arcs are appended right after the second flank. The first
                        ' of them is joined to the last second-flank arc's exit, chosen by
                        ' lastarcccwOT, and later ones chain by LastArcCCWKE2. After the loop,
                        ' tmpiOTKE − 1 is the last arc of the whole chain.
                        tmpiOTKE = tmpiOT
                        Dim pointcounter As Int16 = 0
                        Dim point(Allgemeines.gear.KKE2length - 1, 1) As Double

                        For Each Wert As Object In Allgemeines.gear.KKE2array
                            point(pointcounter, 0) = Wert.x / 10
                            point(pointcounter, 1) = Wert.y / 10
                            pointcounter += 1
                        Next

                        oArcs = New ClArcs(point)

                        For Each arc As ClArc In oArcs
                            ReDim Preserve objArcArray(tmpiOTKE)
                            objArcArray(tmpiOTKE) = sketch.SketchArcs.AddByCenterStartEndPoint(objTG.CreatePoint2d(arc.CenterPoint.x, arc.CenterPoint.y), objTG.CreatePoint2d(arc.StartPoint.x, arc.StartPoint.y), objTG.CreatePoint2d(arc.EndPoint.x, arc.EndPoint.y), arc.Ccw)
                            If tmpiOTKE > tmpiOT Then
                                If LastArcCCWKE2 Then
                                    If arc.Ccw = True Then
                                        objArcArray(tmpiOTKE - 1).EndSketchPoint.Merge(objArcArray(tmpiOTKE).StartSketchPoint)
                                    Else
                                        objArcArray(tmpiOTKE - 1).EndSketchPoint.Merge(objArcArray(tmpiOTKE).EndSketchPoint)
                                    End If
                                Else
                                    If arc.Ccw = True Then
                                        objArcArray(tmpiOTKE - 1).StartSketchPoint.Merge(objArcArray(tmpiOTKE).StartSketchPoint)
                                    Else
                                        objArcArray(tmpiOTKE - 1).StartSketchPoint.Merge(objArcArray(tmpiOTKE).EndSketchPoint)
                                    End If
                                End If
                            Else
                                If lastarcccwOT Then
                                    If arc.Ccw = True Then
                                        objArcArray(tmpiOTKE - 1).EndSketchPoint.Merge(objArcArray(tmpiOTKE).StartSketchPoint)
                                    Else
                                        objArcArray(tmpiOTKE - 1).EndSketchPoint.Merge(objArcArray(tmpiOTKE).EndSketchPoint)
                                    End If
                                Else
                                    If arc.Ccw = True Then
                                        objArcArray(tmpiOTKE - 1).StartSketchPoint.Merge(objArcArray(tmpiOTKE).StartSketchPoint)
                                    Else
                                        objArcArray(tmpiOTKE - 1).StartSketchPoint.Merge(objArcArray(tmpiOTKE).EndSketchPoint)
                                    End If
                                End If
                                LastArcCCW_OTKE = arc.Ccw
                            End If

                            LastArcCCWKE2 = arc.Ccw
                            tmpiOTKE += 1
                        Next
                    Else
                        Dim pointcounter As Int16 = 0
                        Dim point(Allgemeines.gear.KKE2length - 1) As Object
                        oSketchPoints_KKE2 = InvApp.TransientObjects.CreateObjectCollection

                        For Each Wert As Object In Allgemeines.gear.KKE2array
                            point(pointcounter) = objTG.CreatePoint2d(Wert.x / 10, Wert.y / 10)
                            oSketchPoints_KKE2.Add(point(pointcounter))
                            pointcounter += 1
                        Next
                        objSplineArray(5) = sketch.SketchSplines.Add(oSketchPoints_KKE2, SplineFitMethodEnum.kSweetSplineFit)
                        objSplineArray(5).FitMethod = SplineFitMethodEnum.kACADSplineFit
                    End If

                    ' KEx and KEy give the first KKE1 point, and KEendx and KEendy the last KKE2
                    ' point: the two open outer ends of the tip segments. New sketch points are
                    ' placed there for the closing arc or line, which is then merged onto the
                    ' actual chain ends.
                    Dim KEx As Double = Allgemeines.gear.KKE1array(0).x / 10
                    Dim KEy As Double = Allgemeines.gear.KKE1array(0).y / 10
                    Dim KEendx As Double = Allgemeines.gear.KKE2array(Allgemeines.gear.KKE2length - 1).x / 10
                    Dim KEendy As Double = Allgemeines.gear.KKE2array(Allgemeines.gear.KKE2length - 1).y / 10

                    points_Gerade(0) = Punkte.Add(objTG.CreatePoint2d(KEendx, KEendy), False)
                    points_Gerade(1) = Punkte.Add(objTG.CreatePoint2d(KEx, KEy), False)

                    If fraeserRadius = 0 Or Not Allgemeines.gear.beta = 0 Then
                        If Allgemeines.gear.z > 0 And Allgemeines.gear.d_a_Zahnstange = 0 Then

                            BasePoint = objTG.CreatePoint2d(0, Allgemeines.gear.d_a / 20 * 1.1)
                            objArcArray(0) = sketch.SketchArcs.AddByThreePoints(points_Gerade(1), BasePoint, points_Gerade(0))


                            ' Arc 0's end is merged with the KKE1 chain's entry in slot 5
                            ' (direction from firstArcCCW). Arc 0's start is merged with the KKE2
                            ' chain's exit in slot tmpiOTKE − 1. In spline mode the closure joins
                            ' spline 5's end and spline 4's start instead.
                            If Allgemeines.connectionType = 1 Then
                                If firstArcCCW Then
                                    objArcArray(0).EndSketchPoint.Merge(objArcArray(5).StartSketchPoint)
                                Else
                                    objArcArray(0).EndSketchPoint.Merge(objArcArray(5).EndSketchPoint)
                                End If

                                If LastArcCCWKE2 Then
                                    objArcArray(0).StartSketchPoint.Merge(objArcArray(tmpiOTKE - 1).EndSketchPoint)
                                Else
                                    objArcArray(0).StartSketchPoint.Merge(objArcArray(tmpiOTKE - 1).StartSketchPoint)
                                End If
                            Else
                                objArcArray(0).StartSketchPoint.Merge(objSplineArray(5).EndSketchPoint)
                                objArcArray(0).EndSketchPoint.Merge(objSplineArray(4).StartSketchPoint)
                            End If
                        Else
                            objLineArray(2) = sketch.SketchLines.AddByTwoPoints(points_Gerade(1), points_Gerade(0))

                            If Allgemeines.connectionType = 1 Then
                                If firstArcCCW Then
                                    objLineArray(2).StartSketchPoint.Merge(objArcArray(5).StartSketchPoint)
                                Else
                                    objLineArray(2).StartSketchPoint.Merge(objArcArray(5).EndSketchPoint)
                                End If

                                If LastArcCCWKE2 Then
                                    objLineArray(2).EndSketchPoint.Merge(objArcArray(tmpiOTKE - 1).EndSketchPoint)
                                Else
                                    objLineArray(2).EndSketchPoint.Merge(objArcArray(tmpiOTKE - 1).StartSketchPoint)
                                End If
                            Else
                                objLineArray(2).StartSketchPoint.Merge(objSplineArray(5).EndSketchPoint)
                                objLineArray(2).EndSketchPoint.Merge(objSplineArray(4).StartSketchPoint)
                            End If
                        End If
                    Else
                        Dim y_fraeser As Double

                        If Allgemeines.gear.tool_index = 2 Then
                            y_fraeser = Allgemeines.gear.StartKonstruierteEvolvente.y / 10 + fraeserRadius
                        Else
                            y_fraeser = Allgemeines.gear.FUarray(Allgemeines.gear.FUlength / 2).y / 10 + fraeserRadius
                        End If

                        fraeserPunkt1 = Punkte.Add(objTG.CreatePoint2d(KEx, y_fraeser), False)
                        fraeserPunkt2 = Punkte.Add(objTG.CreatePoint2d(KEendx, y_fraeser), False)

                        If Allgemeines.connectionType = 1 Then
                            If firstArcCCW Then
                                objLineArray(2) = sketch.SketchLines.AddByTwoPoints(fraeserPunkt1, objArcArray(5).StartSketchPoint)
                            Else
                                objLineArray(2) = sketch.SketchLines.AddByTwoPoints(fraeserPunkt1, objArcArray(5).EndSketchPoint)
                            End If

                            If LastArcCCWKE2 Then
                                objLineArray(3) = sketch.SketchLines.AddByTwoPoints(objArcArray(tmpiOTKE - 1).EndSketchPoint, fraeserPunkt2)
                            Else
                                objLineArray(3) = sketch.SketchLines.AddByTwoPoints(objArcArray(tmpiOTKE - 1).StartSketchPoint, fraeserPunkt2)
                            End If
                        Else

                            objLineArray(2) = sketch.SketchLines.AddByTwoPoints(fraeserPunkt1, objSplineArray(4).StartSketchPoint)
                            objLineArray(3) = sketch.SketchLines.AddByTwoPoints(objSplineArray(5).EndSketchPoint, fraeserPunkt2)
                        End If

                        objLineArray(4) = sketch.SketchLines.AddByTwoPoints(fraeserPunkt2, fraeserPunkt1)

                    End If

                    ' In spline mode the tip splines are joined to the flank splines here. In arc
                    ' mode those joins already happened inside the chain loops.
                    If Not Allgemeines.connectionType = 1 Then
                        objSplineArray(4).EndSketchPoint.Merge(objSplineArray(0).StartSketchPoint)
                        objSplineArray(5).StartSketchPoint.Merge(objSplineArray(2).EndSketchPoint)
                    End If

                Else
                    ' No tip segment: the outer ends are FL1array(0) and the last FL2array point.
                    ' The closure choices match the KKE case, but the chain ends are slot 5, the
                    ' first flank's first arc because arctmp stayed 5, and tmpiOT − 1. In spline
                    ' mode they are spline 0's start and spline 2's end.
                    Dim KEx As Double = Allgemeines.gear.FL1array(0).x / 10
                    Dim KEy As Double = Allgemeines.gear.FL1array(0).y / 10
                    Dim KEendx As Double = Allgemeines.gear.FL2array(Allgemeines.gear.FL2length - 1).x / 10
                    Dim KEendy As Double = Allgemeines.gear.FL2array(Allgemeines.gear.FL2length - 1).y / 10

                    points_Gerade(0) = Punkte.Add(objTG.CreatePoint2d(KEendx, KEendy), False)
                    points_Gerade(1) = Punkte.Add(objTG.CreatePoint2d(KEx, KEy), False)

                    If fraeserRadius = 0 Or Not Allgemeines.gear.beta = 0 Then
                        If Allgemeines.gear.z > 0 And Allgemeines.gear.d_a_Zahnstange = 0 Then

                            BasePoint = objTG.CreatePoint2d(0, Allgemeines.gear.d_a / 20 * 1.1)
                            objArcArray(0) = sketch.SketchArcs.AddByThreePoints(points_Gerade(1), BasePoint, points_Gerade(0))


                            If Allgemeines.connectionType = 1 Then
                                If firstarcccwFL Then
                                    objArcArray(0).EndSketchPoint.Merge(objArcArray(5).StartSketchPoint)
                                Else
                                    objArcArray(0).EndSketchPoint.Merge(objArcArray(5).EndSketchPoint)
                                End If

                                If lastarcccwOT Then
                                    objArcArray(0).StartSketchPoint.Merge(objArcArray(tmpiOT - 1).EndSketchPoint)
                                Else
                                    objArcArray(0).StartSketchPoint.Merge(objArcArray(tmpiOT - 1).StartSketchPoint)
                                End If
                            Else
                                objArcArray(0).StartSketchPoint.Merge(objSplineArray(2).EndSketchPoint)
                                objArcArray(0).EndSketchPoint.Merge(objSplineArray(0).StartSketchPoint)
                            End If
                        Else
                            objLineArray(2) = sketch.SketchLines.AddByTwoPoints(points_Gerade(1), points_Gerade(0))

                            If Allgemeines.connectionType = 1 Then
                                If firstarcccwFL Then
                                    objLineArray(2).StartSketchPoint.Merge(objArcArray(5).StartSketchPoint)
                                Else
                                    objLineArray(2).StartSketchPoint.Merge(objArcArray(5).EndSketchPoint)
                                End If

                                If lastarcccwOT Then
                                    objLineArray(2).EndSketchPoint.Merge(objArcArray(tmpiOT - 1).EndSketchPoint)
                                Else
                                    objLineArray(2).EndSketchPoint.Merge(objArcArray(tmpiOT - 1).StartSketchPoint)
                                End If
                            Else
                                objLineArray(2).StartSketchPoint.Merge(objSplineArray(2).EndSketchPoint)
                                objLineArray(2).EndSketchPoint.Merge(objSplineArray(0).StartSketchPoint)
                            End If
                        End If
                    Else
                        Dim y_fraeser As Double

                        If Allgemeines.gear.tool_index = 2 Then
                            y_fraeser = Allgemeines.gear.StartKonstruierteEvolvente.y / 10 + fraeserRadius
                        Else
                            y_fraeser = Allgemeines.gear.FUarray(Allgemeines.gear.FUlength / 2).y / 10 + fraeserRadius
                        End If

                        fraeserPunkt1 = Punkte.Add(objTG.CreatePoint2d(KEx, y_fraeser), False)
                        fraeserPunkt2 = Punkte.Add(objTG.CreatePoint2d(KEendx, y_fraeser), False)

                        If Allgemeines.connectionType = 1 Then
                            If firstarcccwFL Then
                                objLineArray(2) = sketch.SketchLines.AddByTwoPoints(fraeserPunkt1, objArcArray(5).StartSketchPoint)
                            Else
                                objLineArray(2) = sketch.SketchLines.AddByTwoPoints(fraeserPunkt1, objArcArray(5).EndSketchPoint)
                            End If

                            If lastarcccwOT Then
                                objLineArray(3) = sketch.SketchLines.AddByTwoPoints(objArcArray(tmpiOT - 1).EndSketchPoint, fraeserPunkt2)
                            Else
                                objLineArray(3) = sketch.SketchLines.AddByTwoPoints(objArcArray(tmpiOT - 1).StartSketchPoint, fraeserPunkt2)
                            End If
                        Else
                            objLineArray(2) = sketch.SketchLines.AddByTwoPoints(fraeserPunkt1, objSplineArray(0).StartSketchPoint)
                            objLineArray(3) = sketch.SketchLines.AddByTwoPoints(objSplineArray(2).EndSketchPoint, fraeserPunkt2)
                        End If

                        objLineArray(4) = sketch.SketchLines.AddByTwoPoints(fraeserPunkt2, fraeserPunkt1)

                    End If

                End If
            End If
        End If

        ' With tool_index other than 2, the region between the flanks is joined on both sides only
        ' now. tmpiFU − 1 is the last first-flank arc and tmpiFU the first bottom arc. tmpiFL − 1
        ' is the last bottom arc and tmpiFL the first second-flank arc.
        If Not Allgemeines.gear.tool_index = 2 Then
            If Allgemeines.connectionType = 1 Then
                If lastarcccwFL Then
                    If firstarcccwZF Then
                        objArcArray(tmpiFU - 1).EndSketchPoint.Merge(objArcArray(tmpiFU).StartSketchPoint)
                    Else
                        objArcArray(tmpiFU - 1).EndSketchPoint.Merge(objArcArray(tmpiFU).EndSketchPoint)
                    End If
                Else
                    If firstarcccwZF Then
                        objArcArray(tmpiFU - 1).StartSketchPoint.Merge(objArcArray(tmpiFU).StartSketchPoint)
                    Else
                        objArcArray(tmpiFU - 1).StartSketchPoint.Merge(objArcArray(tmpiFU).EndSketchPoint)
                    End If
                End If

                ' The exit of the last bottom arc is chosen by lastarcccwZF, and the entry of the
                ' first second-flank arc by firstarcccwOT. Example: both true merges End with
                ' Start, and true/false merges End with End.
                If firstarcccwOT Then
                    If lastarcccwZF Then
                        objArcArray(tmpiFL - 1).EndSketchPoint.Merge(objArcArray(tmpiFL).StartSketchPoint)
                    Else
                        objArcArray(tmpiFL - 1).StartSketchPoint.Merge(objArcArray(tmpiFL).StartSketchPoint)
                    End If
                Else
                    If lastarcccwZF Then
                        objArcArray(tmpiFL - 1).EndSketchPoint.Merge(objArcArray(tmpiFL).EndSketchPoint)
                    Else
                        objArcArray(tmpiFL - 1).StartSketchPoint.Merge(objArcArray(tmpiFL).EndSketchPoint)
                    End If
                End If
            Else
                objSplineArray(0).EndSketchPoint.Merge(objSplineArray(1).StartSketchPoint)
                objSplineArray(1).EndSketchPoint.Merge(objSplineArray(2).StartSketchPoint)
            End If
        End If

        ' Marshal.ReleaseComObject decrements the runtime wrapper's reference count. BasePoint
        ' exists only if a three-point closing arc was drawn.
        If Not BasePoint Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(BasePoint)
            BasePoint = Nothing
        End If


        ' ObjectCollection items are indexed from 1, so each loop runs 1 to Count. The collection
        ' variable is then set to Nothing.
        If Not oSketchPoints Is Nothing Then
            For j = 1 To oSketchPoints.Count
                If Not oSketchPoints.Item(j) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchPoints.Item(j))
                End If
            Next
            oSketchPoints = Nothing
        End If

        If Not oSketchPoints_KKE2 Is Nothing Then
            For j = 1 To oSketchPoints_KKE2.Count
                If Not oSketchPoints_KKE2.Item(j) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchPoints_KKE2.Item(j))
                End If
            Next
            oSketchPoints_KKE2 = Nothing
        End If

        If Not oSketchPoints_FL1 Is Nothing Then
            For j = 1 To oSketchPoints_FL1.Count
                If Not oSketchPoints_FL1.Item(j) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchPoints_FL1.Item(j))
                End If
            Next
            oSketchPoints_FL1 = Nothing
        End If

        If Not oSketchPoints_UT Is Nothing Then
            For j = 1 To oSketchPoints_UT.Count
                If Not oSketchPoints_UT.Item(j) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchPoints_UT.Item(j))
                End If
            Next
            oSketchPoints_UT = Nothing
        End If

        If Not oSketchPoints_OT Is Nothing Then
            For j = 1 To oSketchPoints_OT.Count
                If Not oSketchPoints_OT.Item(j) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchPoints_OT.Item(j))
                End If
            Next
            oSketchPoints_OT = Nothing
        End If

        ' Punkte and Linien are the sketch's own SketchPoints and SketchLines. These loops
        ' therefore visit every point and line the sketch holds, not only the ones created in this
        ' routine.
        If Not Punkte Is Nothing Then
            For k = 1 To Punkte.Count
                If Not Punkte.Item(k) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Punkte.Item(k))
                End If
            Next
            Punkte = Nothing
        End If
        If Not Linien Is Nothing Then
            For k = 1 To Linien.Count
                If Not Linien.Item(k) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Linien.Item(k))
                End If
            Next
            Linien = Nothing
        End If


        ' points and points_Gerade still reference only the last pair of sketch points assigned to
        ' them. Each slot is released and cleared before the array itself is dropped.
        If Not points Is Nothing Then
            For j = 0 To points.Length - 1
                If Not points(j) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(points(j))
                    points(j) = Nothing
                End If
            Next
            points = Nothing
        End If
        If Not points_Gerade Is Nothing Then
            For k = 0 To points_Gerade.Length - 1
                If Not points_Gerade(k) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(points_Gerade(k))
                    points_Gerade(k) = Nothing
                End If
            Next
            points_Gerade = Nothing
        End If

    End Sub

End Module
