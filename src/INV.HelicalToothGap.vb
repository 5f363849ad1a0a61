' Cuts one helical tooth gap into an Inventor part by removing the profile of a 2D tooth sketch
' along a spiral. The start face or work plane decides which model axis the spiral follows and its
' sense. When neither run-out flag is set, a single coil cut over gear.b / 10 is made. Otherwise
' 3D splines are fitted through the coordinate rows that the Spiralberechnung calls leave in
' XArray, and the profile is swept along a root spline with a tip spline as guide rail, once for
' an optional start run-out and once for the width part. The routine reads shared module state
' (gear, auslaufAnfang, auslaufEnde, auslauf1, auslauf2, fraeserRadius, InvApp), may set
' fraeserRadius to 0, and releases its local COM wrappers at the end.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Inventor
Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32

Partial Module INV

    ''' <summary>
    ''' All parameters are ByRef, but only objZahn is reassigned. oGearFeatures gains one or two
    ''' features, and objZahnSketch gains construction points at the root coordinates. oFace may be
    ''' a Face, a WorkPlane or Nothing; anything else keeps the z axis defaults. oaxis is used only
    ''' by the coil cut. rootX and rootY are added to the two non-axial columns of every spiral row
    ''' before splines are fitted.
    ''' </summary>
    Public Sub SchraegaufTeil(ByRef objCompDef As PartComponentDefinition, ByRef objTG As TransientGeometry, ByRef oGearFeatures As ObjectCollection, ByRef objZahnSketch As PlanarSketch, ByRef oFace As Object, ByRef objZahn As Object, ByRef oaxis As Object, ByRef rootX As Double, ByRef rootY As Double)
        ' objSketch1 and objSketch2 take the root and tip splines of the start run-out; objSketch
        ' and objSketch3 take those of the width part.
        Dim objSketch As Sketch3D = Nothing
        Dim objSketch1 As Sketch3D = Nothing
        Dim objSketch2 As Sketch3D = Nothing
        Dim objSketch3 As Sketch3D = Nothing
        Dim ProfileObj As Inventor.Profile
        Dim n As Integer
        Dim objPoints As SketchPoints
        Dim objNewPoint As Point2d = Nothing
        Dim objSketchPoint(1) As SketchPoint
        Dim objSketchPoint3D As SketchPoint3D = Nothing
        Dim col1 As ObjectCollection = Nothing
        Dim col2 As ObjectCollection = Nothing
        Dim col3 As ObjectCollection = Nothing
        Dim col4 As ObjectCollection = Nothing
        Dim NewPointArray(0) As Object
        ' In the start part, spline 1 is the root curve and spline 2 its rounded edge. In the
        ' width part the roles swap: spline 2 is the root and spline 1 the edge. Splines 3 and 4
        ' are always the tip curve and the tip edge.
        Dim objSketchSpline1 As SketchSpline3D = Nothing
        Dim objSketchSpline2 As SketchSpline3D = Nothing
        Dim objSketchSpline3 As SketchSpline3D = Nothing
        Dim objSketchSpline4 As SketchSpline3D = Nothing
        Dim objPath As Inventor.Path = Nothing
        Dim objPath1 As Inventor.Path = Nothing
        Dim ZahnSweep As Object = Nothing
        Dim pitch As Double
        Dim pocket_up_down As Boolean
        Dim rechtsdrehend As Boolean
        Dim axe As Integer() = New Integer(2) {}
        ' richtung is ±1. It is passed negated to both start spirals and unchanged to both
        ' width-part spirals.
        Dim richtung As Double
        Dim x As Double
        Dim y As Double
        ' XArray starts as a 1×1 placeholder. After each Spiralberechnung call its rows of three
        ' coordinates are read, and every loop takes the row count as XArray.Length / 3.
        Dim XArray(,) As Double = New Double(0, 0) {}
        ' length is the last spiral row of a run-out or width curve; any rows after it belong to
        ' the cutter edge, so XArray must hold at least length + 1 rows.
        Dim length As Integer
        Dim hoehe As Double
        ' blend is the index of the final point in a thinned batch, so each thinned batch has
        ' blend + 1 points.
        Dim blend As Integer
        Dim FR_relativ As Double
        Dim spiel As Double = 0

        ' axe lists world axis indices (0 = x, 1 = y, 2 = z), starting with the axis the spiral
        ' runs along and continuing cyclically, e.g. 1, 2, 0 for the y axis. The default is the z
        ' axis with richtung -1, which is kept when oFace is Nothing. axe(0) later picks the
        ' XArray column that receives the axial coordinate.
        axe(0) = 2 : axe(1) = 0 : axe(2) = 1
        richtung = -1
        ' pitch is the axial advance per turn, since the coil below turns height / pitch times.
        ' Example: gear.p_x = 9.42 and gear.z = -20 give 0.942 × 20 = 18.84. Abs keeps pitch
        ' positive for a negative gear.z.
        pitch = gear.p_x / 10 * Math.Abs(gear.z)
        ' This first solid profile of the tooth sketch is used only by the coil cut. The sweep
        ' branches take a new profile right before each sweep, after construction points have been
        ' added to the same sketch.
        ProfileObj = objZahnSketch.Profiles.AddForSolid(True, Missing.Value, Missing.Value)
        ' pocket_up_down feeds only the coil call. The sweep branches use richtung instead, so
        ' there the flag has no effect.
        pocket_up_down = True 'beschreibt die Richtung des Auszuges

        'Richtung des Auszuges
        If TypeOf oface Is Face Then
            ' Only a face whose normal lies exactly on a model axis changes axe and richtung; an oblique
            ' face keeps the Z defaults set above. A unit normal has at most one component of
            ' magnitude 1, so at most one of these three blocks takes effect.
            If Math.Abs(oface.Geometry.Normal.x) = 1 Then
                axe(0) = 0 : axe(1) = 1 : axe(2) = 2
                ' For a face, richtung ends up as the negated outward normal component in both branches.
                ' When IsParamReversed is set, the face's outward normal is opposite to the
                ' surface normal, so taking the sign unchanged gives the same result.
                ' pocket_up_down only records which case applied.
                If Math.Abs(oface.Geometry.Normal.x) = 1 And Not oface.IsParamReversed Then
                    pocket_up_down = True : richtung = oface.Geometry.Normal.x * -1
                Else
                    pocket_up_down = False : richtung = oface.Geometry.Normal.x
                End If
            End If


            If Math.Abs(oface.Geometry.Normal.y) = 1 Then
                axe(0) = 1 : axe(1) = 2 : axe(2) = 0
                If Math.Abs(oface.Geometry.Normal.y) = 1 And Not oface.IsParamReversed Then
                    pocket_up_down = True : richtung = oface.Geometry.Normal.y * -1
                Else
                    pocket_up_down = False : richtung = oface.Geometry.Normal.y
                End If
            End If

            If Math.Abs(oface.Geometry.Normal.z) = 1 Then
                axe(0) = 2 : axe(1) = 0 : axe(2) = 1
                If Math.Abs(oface.Geometry.Normal.z) = 1 And Not oface.IsParamReversed Then
                    pocket_up_down = True : richtung = oface.Geometry.Normal.z * -1
                Else
                    pocket_up_down = False : richtung = oface.Geometry.Normal.z
                End If
            End If
        ElseIf TypeOf oface Is WorkPlane Then
            ' A work plane has no material side, so the sign of its normal alone decides: +1 gives
            ' richtung = -1, and -1 gives richtung = 1.
            If Math.Abs(oface.Plane.Normal.x) = 1 Then
                axe(0) = 0 : axe(1) = 1 : axe(2) = 2
                If oface.Plane.Normal.x = 1 Then
                    pocket_up_down = True
                    richtung = -1
                ElseIf oface.Plane.Normal.x = -1 Then
                    pocket_up_down = False
                    richtung = 1
                End If
            End If

            If Math.Abs(oface.Plane.Normal.y) = 1 Then
                axe(0) = 1 : axe(1) = 2 : axe(2) = 0
                If oface.Plane.Normal.y = 1 Then
                    pocket_up_down = True
                    richtung = -1
                ElseIf oface.Plane.Normal.y = -1 Then
                    pocket_up_down = False
                    richtung = 1
                End If
            End If

            If Math.Abs(oface.Plane.Normal.z) = 1 Then
                axe(0) = 2 : axe(1) = 0 : axe(2) = 1
                If oface.Plane.Normal.z = 1 Then
                    pocket_up_down = True
                    richtung = -1
                ElseIf oface.Plane.Normal.z = -1 Then
                    pocket_up_down = False
                    richtung = 1
                End If
            End If

        End If

        If Not auslaufAnfang And Not auslaufEnde Then 'Scheibenrad im mittleren Bereich greift nur am Eingriffsstrefenabschnitt an
            ' Example: gear.b = 30 with pitch 18.84 gives 3 / 18.84 ≈ 0.159 turns over a height of
            ' 3.
            FR_relativ = gear.b / 10 / pitch
            hoehe = gear.b / 10
            ' rechtsdrehend is still False here, so the result is True exactly when
            ' gear.schraegungsrichtung differs from False.
            rechtsdrehend = rechtsdrehend <> gear.schraegungsrichtung

            ' The coil cut is handed back through objZahn and also added to oGearFeatures.
            objZahn = objCompDef.Features.CoilFeatures.AddByRevolutionAndHeight(ProfileObj, oaxis, FR_relativ, hoehe, PartFeatureOperationEnum.kCutOperation, pocket_up_down, rechtsdrehend, 0.0F)
            oGearFeatures.Add(objZahn)
        Else
            ' Construction points for the root coordinates go into the tooth sketch itself. Each
            ' is included in a 3D sketch only to read its model coordinate along the spiral axis.
            objPoints = objZahnSketch.SketchPoints

            ' The start run-out is built only when auslaufAnfang is set and there is something to
            ' build: a run-out length, a cutter radius, or both. With the flag set but both values
            ' zero, no start sweep is made and only the width part below runs.
            If auslaufAnfang And (auslauf1 > 0 Or fraeserRadius > 0) Then

                ' tool_index 2 takes the root point from StartKonstruierteEvolvente; every other
                ' value takes the middle element of FUarray. FUlength / 2 is a Double that VB
                ' rounds to an index, with half values going to even: 5 / 2 = 2.5 picks element 2,
                ' and 7 / 2 = 3.5 picks element 4. The same choice recurs before each spiral.
                If gear.tool_index = 2 Then
                    x = gear.StartKonstruierteEvolvente.x / 10
                    y = gear.StartKonstruierteEvolvente.y / 10
                Else
                    x = gear.FUarray(gear.FUlength / 2).x / 10
                    y = gear.FUarray(gear.FUlength / 2).y / 10
                End If

                ' The start spiral is computed with -richtung, while the end spiral further down uses richtung.
                ' The start run-out is therefore built in the opposite axial sense to the width
                ' part.
                Call SpiralberechnungAnfangFuss(y, pitch, fraeserRadius, gear.schraegungsrichtung, XArray, auslauf1, richtung * -1, axe)

                ' The 2D point (x, y) is added to the tooth sketch. Including it in the new 3D
                ' sketch yields its model position, whose axial coordinate is then added to the
                ' spiral rows.
                objNewPoint = objTG.CreatePoint2d(x, y)
                objSketchPoint(0) = objPoints.Add(objNewPoint, True)

                objSketch1 = objCompDef.Sketches3D.Add

                objSketchPoint3D = objSketch1.Include(objSketchPoint(0))
                objSketchPoint3D.Construction = True

                ' Shifts every spiral row into model space. The column named by axe(0) gets the
                ' included point's coordinate on that axis, and rootX and rootY are added to the
                ' other two columns in ascending order. Example with axe(0) = 1: (a, b, c) becomes
                ' (a + rootX, b + point.y, c + rootY). axe(0) is only ever assigned 0, 1 or 2, so
                ' one branch always applies.
                For i = 0 To (XArray.Length / 3) - 1 Step 1
                    If axe(0) = 0 Then
                        XArray(i, 0) = XArray(i, 0) + objSketchPoint3D.Geometry.x
                        XArray(i, 1) = XArray(i, 1) + rootX
                        XArray(i, 2) = XArray(i, 2) + rootY
                    ElseIf axe(0) = 1 Then
                        XArray(i, 0) = XArray(i, 0) + rootX
                        XArray(i, 1) = XArray(i, 1) + objSketchPoint3D.Geometry.y
                        XArray(i, 2) = XArray(i, 2) + rootY
                    ElseIf axe(0) = 2 Then
                        XArray(i, 0) = XArray(i, 0) + rootX
                        XArray(i, 1) = XArray(i, 1) + rootY
                        XArray(i, 2) = XArray(i, 2) + objSketchPoint3D.Geometry.z
                    End If
                Next

                ' With a run-out length, the root spline takes rows 0 to length one by one. The
                ' cutter edge, if any, continues from row length to the last row.
                If (auslauf1 > 0) Then
                    col1 = InvApp.TransientObjects.CreateObjectCollection()
                    ' Example: auslauf1 = 0.55 gives length 5, so six points from rows 0 to 5.
                    length = System.Convert.ToInt32(Math.Floor(auslauf1 * 10))
                    ReDim NewPointArray(length)

                    For i = 0 To length Step 1
                        NewPointArray(i) = objTG.CreatePoint(XArray(i, 0), XArray(i, 1), XArray(i, 2))
                        Call col1.Add(NewPointArray(i))
                    Next

                    ' Each spline here is created with the sweet fit and then switched to the ACAD
                    ' fit method.
                    objSketchSpline1 = objSketch1.SketchSplines3D.Add(col1, SplineFitMethodEnum.kSweetSplineFit)
                    objSketchSpline1.FitMethod = SplineFitMethodEnum.kACADSplineFit

                    If fraeserRadius > 0 Then

                        col2 = InvApp.TransientObjects.CreateObjectCollection()

                        ' The cutter radius decides how the edge rows are thinned. Up to
                        ' fraeserRadius × 10 = 100 every row from length on is used, up to 500
                        ' every second row, and above that every tenth row. Starting at row length
                        ' makes the edge begin at the run-out spline's last point.
                        If fraeserRadius * 10 <= 100 Then
                            ' The array size is the number of rows from length to the last row,
                            ' inclusive. Example: 60 rows with length 5 give indices 0 to 54,
                            ' which is 55 points.
                            ReDim NewPointArray(XArray.Length / 3 - 1 - length)
                            For i = length To XArray.Length / 3 - 1 Step 1
                                NewPointArray(i - length) = objTG.CreatePoint(XArray(i, 0), XArray(i, 1), XArray(i, 2))
                                Call col2.Add(NewPointArray(i - length))
                            Next
                        ElseIf fraeserRadius * 10 > 100 And fraeserRadius * 10 <= 500 Then

                            ' Example: fraeserRadius = 20 gives Floor(100.5) - 1 = 99. That
                            ' samples rows length, length + 2, … length + 196, plus the last row,
                            ' 100 points in all.
                            blend = System.Convert.ToInt32(Math.Floor(fraeserRadius * 10 / 2 + 0.5)) - 1

                            ReDim NewPointArray(blend)

                            n = 0
                            For j = 0 To blend - 1 Step 1

                                NewPointArray(j) = objTG.CreatePoint(XArray(n + length, 0), XArray(n + length, 1), XArray(n + length, 2))

                                Call col2.Add(NewPointArray(j))

                                n = CShort(n + 2)
                            Next

                            ' The last row is always appended, so the edge ends at the array end
                            ' whatever the stride skipped.
                            NewPointArray(blend) = objTG.CreatePoint(XArray(XArray.Length / 3 - 1, 0), XArray(XArray.Length / 3 - 1, 1), XArray(XArray.Length / 3 - 1, 2))
                            Call col2.Add(NewPointArray(blend))
                        Else
                            ' Example: fraeserRadius = 60 gives blend 59, and since 600 Mod 10 = 0
                            ' there is no extra point: rows length + 0, 10, … 580, plus the last
                            ' row. fraeserRadius = 60.5 gives 605 Mod 10 = 5, so blend becomes 60.
                            blend = System.Convert.ToInt32(Math.Floor(fraeserRadius)) - 1
                            If fraeserRadius * 10 Mod 10 <> 0 Then : blend = blend + 1 : End If

                            ReDim NewPointArray(blend)

                            n = 0
                            For j = 0 To blend - 1 Step 1

                                NewPointArray(j) = objTG.CreatePoint(XArray(n + length, 0), XArray(n + length, 1), XArray(n + length, 2))

                                Call col2.Add(NewPointArray(j))

                                n = CShort(n + 10)
                            Next

                            NewPointArray(blend) = objTG.CreatePoint(XArray(XArray.Length / 3 - 1, 0), XArray(XArray.Length / 3 - 1, 1), XArray(XArray.Length / 3 - 1, 2))
                            Call col2.Add(NewPointArray(blend))
                        End If

                        objSketchSpline2 = objSketch1.SketchSplines3D.Add(col2, SplineFitMethodEnum.kSweetSplineFit)
                        objSketchSpline2.FitMethod = SplineFitMethodEnum.kACADSplineFit

                        ' ConnectTo merges the end of the run-out spline with the start of the
                        ' edge spline, and the tangent constraint smooths the joint. Together the
                        ' two form one continuous root curve without a kink.
                        Call objSketchSpline1.EndSketchPoint.ConnectTo(objSketchSpline2.StartSketchPoint)

                        Call objSketch1.GeometricConstraints3D.AddTangent(objSketchSpline2, objSketchSpline1)

                    End If
                Else
                    ' With no run-out length, the outer condition guarantees fraeserRadius > 0.
                    ' Only the edge is built, sampled from row 0 with the same radius-based
                    ' thinning and always ending at the last row.
                    col1 = InvApp.TransientObjects.CreateObjectCollection()

                    If fraeserRadius * 10 <= 100 Then
                        ReDim NewPointArray(XArray.Length / 3 - 1)
                        For i = 0 To XArray.Length / 3 - 1 Step 1
                            NewPointArray(i) = objTG.CreatePoint(XArray(i, 0), XArray(i, 1), XArray(i, 2))
                            Call col1.Add(NewPointArray(i))
                        Next
                    ElseIf fraeserRadius * 10 > 100 And fraeserRadius * 10 <= 500 Then

                        blend = System.Convert.ToInt32(Math.Floor(fraeserRadius * 10 / 2 + 0.5)) - 1

                        ReDim NewPointArray(blend)

                        n = 0
                        For j = 0 To blend - 1 Step 1

                            NewPointArray(j) = objTG.CreatePoint(XArray(n, 0), XArray(n, 1), XArray(n, 2))

                            Call col1.Add(NewPointArray(j))

                            n = CShort(n + 2)
                        Next

                        NewPointArray(blend) = objTG.CreatePoint(XArray(XArray.Length / 3 - 1, 0), XArray(XArray.Length / 3 - 1, 1), XArray(XArray.Length / 3 - 1, 2))
                        Call col1.Add(NewPointArray(blend))
                    Else
                        blend = System.Convert.ToInt32(Math.Floor(fraeserRadius)) - 1

                        If fraeserRadius * 10 Mod 10 <> 0 Then : blend = blend + 1 : End If

                        ReDim NewPointArray(blend)

                        n = 0
                        For j = 0 To blend - 1 Step 1

                            NewPointArray(j) = objTG.CreatePoint(XArray(n, 0), XArray(n, 1), XArray(n, 2))

                            Call col1.Add(NewPointArray(j))

                            n = CShort(n + 10)
                        Next

                        NewPointArray(blend) = objTG.CreatePoint(XArray(XArray.Length / 3 - 1, 0), XArray(XArray.Length / 3 - 1, 1), XArray(XArray.Length / 3 - 1, 2))
                        Call col1.Add(NewPointArray(blend))
                    End If

                    objSketchSpline1 = objSketch1.SketchSplines3D.Add(col1, SplineFitMethodEnum.kSweetSplineFit)
                    objSketchSpline1.FitMethod = SplineFitMethodEnum.kACADSplineFit

                End If

                ' Example: gear.d_a = 100 with A_da_userDefined = 0 gives 100 / 20 = 5. The value
                ' is passed to the tip spiral in the slot where the root spiral received the root
                ' point's y.
                Dim minusAbstand As Double = Math.Abs(gear.d_a + gear.A_da_userDefined / 1000)
                minusAbstand = minusAbstand / 20

                '50% wurde hier subtrahiert, die Fräsermitte sollte aber auf der x-Achse liegen.

                If gear.z > 0 Then
                    ' spiel is fraeserRadius reduced by the gap between minusAbstand and the root
                    ' point's y. Example for gear.z > 0: fraeserRadius = 2, minusAbstand = 5 and y
                    ' = 4 give 2 - (5 - 4) = 1. It is passed where the root spiral received
                    ' fraeserRadius.
                    If gear.tool_index = 2 Then
                        spiel = fraeserRadius - (minusAbstand - gear.StartKonstruierteEvolvente.y / 10)
                    Else
                        spiel = fraeserRadius - (minusAbstand - gear.FUarray(gear.FUlength / 2).y / 10)
                    End If
                Else

                    If gear.tool_index = 2 Then
                        ' For gear.z ≤ 0 the difference is taken the other way round, using |y|.
                        ' Example: fraeserRadius = 2, |y| = 6 and minusAbstand = 5 give 2 - (6 -
                        ' 5) = 1.
                        spiel = fraeserRadius - (Math.Abs(gear.StartKonstruierteEvolvente.y / 10) - minusAbstand)
                    Else
                        spiel = fraeserRadius - (Math.Abs(gear.FUarray(gear.FUlength / 2).y / 10) - minusAbstand)
                    End If

                    ' minusAbstand is negated only after spiel is computed, so the tip spiral gets
                    ' a negative value for gear.z ≤ 0 while spiel stays as above.
                    minusAbstand = minusAbstand * -1
                End If

                ' XArray is refilled here. The root splines have already taken their points from
                ' it and are unaffected.
                Call SpiralberechnungAnfangKopf(minusAbstand, pitch, spiel, gear.schraegungsrichtung, XArray, auslauf1, richtung * -1, axe)

                If gear.tool_index = 2 Then 'Schaufelradfräser
                    x = gear.StartKonstruierteEvolvente.x / 10
                    y = gear.StartKonstruierteEvolvente.y / 10
                Else
                    x = gear.FUarray(gear.FUlength / 2).x / 10
                    y = gear.FUarray(gear.FUlength / 2).y / 10
                End If

                ' A second construction point at the same root coordinates is added to the tooth
                ' sketch and included in objSketch2, giving the same axial offset as before.
                objNewPoint = objTG.CreatePoint2d(x, y)
                objSketchPoint(0) = objPoints.Add(objNewPoint, True)

                objSketch2 = objCompDef.Sketches3D.Add

                objSketchPoint3D = objSketch2.Include(objSketchPoint(0))
                objSketchPoint3D.Construction = True

                For i = 0 To (XArray.Length / 3) - 1 Step 1
                    If axe(0) = 0 Then
                        XArray(i, 0) = XArray(i, 0) + objSketchPoint3D.Geometry.x
                        XArray(i, 1) = XArray(i, 1) + rootX
                        XArray(i, 2) = XArray(i, 2) + rootY
                    ElseIf axe(0) = 1 Then
                        XArray(i, 0) = XArray(i, 0) + rootX
                        XArray(i, 1) = XArray(i, 1) + objSketchPoint3D.Geometry.y
                        XArray(i, 2) = XArray(i, 2) + rootY
                    ElseIf axe(0) = 2 Then
                        XArray(i, 0) = XArray(i, 0) + rootX
                        XArray(i, 1) = XArray(i, 1) + rootY
                        XArray(i, 2) = XArray(i, 2) + objSketchPoint3D.Geometry.z
                    End If
                Next

                ' The tip curves mirror the root construction: rows 0 to length for the run-out,
                ' then the cutter edge from row length with the same thinning, joined
                ' tangentially.
                If auslauf1 > 0 Then

                    length = System.Convert.ToInt32(Math.Floor(auslauf1 * 10))

                    col3 = InvApp.TransientObjects.CreateObjectCollection()

                    ReDim NewPointArray(length)

                    For i = 0 To length Step 1
                        NewPointArray(i) = objTG.CreatePoint(XArray(i, 0), XArray(i, 1), XArray(i, 2))

                        Call col3.Add(NewPointArray(i))
                    Next

                    objSketchSpline3 = objSketch2.SketchSplines3D.Add(col3, SplineFitMethodEnum.kSweetSplineFit)
                    objSketchSpline3.FitMethod = SplineFitMethodEnum.kACADSplineFit


                    If fraeserRadius > 0 Then

                        col4 = InvApp.TransientObjects.CreateObjectCollection()

                        If fraeserRadius * 10 <= 100 Then
                            ReDim NewPointArray(XArray.Length / 3 - 1 - length)
                            For i = length To XArray.Length / 3 - 1 Step 1
                                NewPointArray(i - length) = objTG.CreatePoint(XArray(i, 0), XArray(i, 1), XArray(i, 2))

                                Call col4.Add(NewPointArray(i - length))
                            Next

                        ElseIf fraeserRadius * 10 > 100 And fraeserRadius * 10 <= 500 Then

                            blend = System.Convert.ToInt32(Math.Floor(fraeserRadius * 10 / 2 + 0.5)) - 1

                            ReDim NewPointArray(blend)

                            n = 0
                            For j = 0 To blend - 1 Step 1

                                NewPointArray(j) = objTG.CreatePoint(XArray(n + length, 0), XArray(n + length, 1), XArray(n + length, 2))

                                Call col4.Add(NewPointArray(j))

                                n = CShort(n + 2)
                            Next

                            NewPointArray(blend) = objTG.CreatePoint(XArray(XArray.Length / 3 - 1, 0), XArray(XArray.Length / 3 - 1, 1), XArray(XArray.Length / 3 - 1, 2))
                            Call col4.Add(NewPointArray(blend))
                        Else
                            blend = System.Convert.ToInt32(Math.Floor(fraeserRadius)) - 1
                            If fraeserRadius * 10 Mod 10 <> 0 Then : blend = blend + 1 : End If

                            ReDim NewPointArray(blend)

                            n = 0
                            For j = 0 To blend - 1 Step 1

                                NewPointArray(j) = objTG.CreatePoint(XArray(n + length, 0), XArray(n + length, 1), XArray(n + length, 2))
                                Call col4.Add(NewPointArray(j))
                                n = CShort(n + 10)
                            Next

                            NewPointArray(blend) = objTG.CreatePoint(XArray(XArray.Length / 3 - 1, 0), XArray(XArray.Length / 3 - 1, 1), XArray(XArray.Length / 3 - 1, 2))
                            Call col4.Add(NewPointArray(blend))
                        End If

                        objSketchSpline4 = objSketch2.SketchSplines3D.Add(col4, SplineFitMethodEnum.kSweetSplineFit)
                        objSketchSpline4.FitMethod = SplineFitMethodEnum.kACADSplineFit


                        ' This is the same joint as on the root side, making the tip run-out and
                        ' tip edge one smooth rail.
                        Call objSketchSpline3.EndSketchPoint.ConnectTo(objSketchSpline4.StartSketchPoint)

                        Call objSketch2.GeometricConstraints3D.AddTangent(objSketchSpline3, objSketchSpline4)
                    End If

                Else
                    ' With no run-out length, the tip curve is only the edge, sampled from row 0.
                    col3 = InvApp.TransientObjects.CreateObjectCollection()

                    If fraeserRadius * 10 <= 100 Then
                        ReDim NewPointArray(XArray.Length / 3 - 1)
                        For i = 0 To XArray.Length / 3 - 1 Step 1
                            NewPointArray(i) = objTG.CreatePoint(XArray(i, 0), XArray(i, 1), XArray(i, 2))
                            Call col3.Add(NewPointArray(i))
                        Next

                    ElseIf fraeserRadius * 10 > 100 And fraeserRadius * 10 <= 500 Then

                        blend = System.Convert.ToInt32(Math.Floor(fraeserRadius * 10 / 2 + 0.5)) - 1
                        ReDim NewPointArray(blend)

                        n = 0
                        For j = 0 To blend - 1 Step 1

                            NewPointArray(j) = objTG.CreatePoint(XArray(n, 0), XArray(n, 1), XArray(n, 2))

                            Call col3.Add(NewPointArray(j))

                            n = CShort(n + 2)
                        Next

                        NewPointArray(blend) = objTG.CreatePoint(XArray(XArray.Length / 3 - 1, 0), XArray(XArray.Length / 3 - 1, 1), XArray(XArray.Length / 3 - 1, 2))
                        Call col3.Add(NewPointArray(blend))
                    Else

                        blend = System.Convert.ToInt32(Math.Floor(fraeserRadius)) - 1
                        If fraeserRadius * 10 Mod 10 <> 0 Then : blend = blend + 1 : End If
                        ReDim NewPointArray(blend)

                        n = 0
                        For j = 0 To blend - 1 Step 1

                            NewPointArray(j) = objTG.CreatePoint(XArray(n, 0), XArray(n, 1), XArray(n, 2))

                            Call col3.Add(NewPointArray(j))

                            n = CShort(n + 10)
                        Next

                        NewPointArray(blend) = objTG.CreatePoint(XArray(XArray.Length / 3 - 1, 0), XArray(XArray.Length / 3 - 1, 1), XArray(XArray.Length / 3 - 1, 2))
                        Call col3.Add(NewPointArray(blend))
                    End If

                    objSketchSpline3 = objSketch2.SketchSplines3D.Add(col3, SplineFitMethodEnum.kSweetSplineFit)
                    objSketchSpline3.FitMethod = SplineFitMethodEnum.kACADSplineFit
                End If

                'Sweep mit Kurvendefinitionen........................
                objPath = objCompDef.Features.CreatePath(objSketchSpline1)
                ' objSketchSpline1 and objSketchSpline3 begin the root and tip curves; when
                ' auslauf1 is 0, they are the edge splines alone.
                objPath1 = objCompDef.Features.CreatePath(objSketchSpline3)

                ' The profile is taken anew now that construction points have been added to
                ' objZahnSketch.
                ProfileObj = objZahnSketch.Profiles.AddForSolid(True, Missing.Value, Missing.Value)

                ' Cuts the start run-out with the unscaled tooth profile, following the root curve
                ' as path and the tip curve as guide rail.
                ZahnSweep = objCompDef.Features.SweepFeatures.AddUsingPathAndGuideRail(ProfileObj, objPath, objPath1, PartFeatureOperationEnum.kCutOperation,
                                                                                                SweepProfileScalingEnum.kNoProfileScaling)

                ' The start sweep goes into oGearFeatures only; objZahn receives the width-part
                ' sweep further down.
                oGearFeatures.Add(ZahnSweep)

            End If

            'Ab hier wie oben

            If auslaufEnde Then
                ' The width part spans gear.b / 10, extended by auslauf2 when the end run-out is
                ' active.
                hoehe = gear.b / 10 + auslauf2
            Else
                ' Without an end run-out, the shared fraeserRadius is set to 0. This suppresses
                ' both edge splines below and stays in effect after this call returns.
                fraeserRadius = 0
                hoehe = gear.b / 10
            End If

            ' This is the same root point as chosen for the start part, held in separate
            ' variables.
            Dim X2 As Double
            Dim Y2 As Double
            If gear.tool_index = 2 Then
                X2 = gear.StartKonstruierteEvolvente.x / 10
                Y2 = gear.StartKonstruierteEvolvente.y / 10
            Else
                X2 = gear.FUarray(gear.FUlength / 2).x / 10
                Y2 = gear.FUarray(gear.FUlength / 2).y / 10
            End If
            ' Builds the root spiral of the width part, with richtung not negated and hoehe as its
            ' extent. fraeserRadius is 0 here unless auslaufEnde is set.
            Call SpiralberechnungEndeFuss(Y2, pitch, fraeserRadius, gear.schraegungsrichtung, XArray, hoehe, richtung, axe)

            objNewPoint = objTG.CreatePoint2d(X2, Y2)
            objSketchPoint(0) = objPoints.Add(objNewPoint, True)

            objSketch = objCompDef.Sketches3D.Add

            objSketchPoint3D = objSketch.Include(objSketchPoint(0))
            objSketchPoint3D.Construction = True

            ' Unlike the start part, the shift to model coordinates happens only when oFace is
            ' set. With Nothing, the spiral rows are used as the call left them.
            If Not oface Is Nothing Then
                For i = 0 To (XArray.Length / 3) - 1 Step 1
                    If axe(0) = 0 Then
                        XArray(i, 0) = XArray(i, 0) + objSketchPoint3D.Geometry.x
                        XArray(i, 1) = XArray(i, 1) + rootX
                        XArray(i, 2) = XArray(i, 2) + rootY
                    ElseIf axe(0) = 1 Then
                        XArray(i, 0) = XArray(i, 0) + rootX
                        XArray(i, 1) = XArray(i, 1) + objSketchPoint3D.Geometry.y
                        XArray(i, 2) = XArray(i, 2) + rootY
                    ElseIf axe(0) = 2 Then
                        XArray(i, 0) = XArray(i, 0) + rootX
                        XArray(i, 1) = XArray(i, 1) + rootY
                        XArray(i, 2) = XArray(i, 2) + objSketchPoint3D.Geometry.z
                    End If
                Next
            End If

            col1 = InvApp.TransientObjects.CreateObjectCollection()

            ' Example: gear.b = 30 and auslauf2 = 0.5 give hoehe 3.5 and length 35. The sampling
            ' step is chosen from gear.b, while the row count comes from hoehe, so an end run-out
            ' adds points without changing the step.
            length = System.Convert.ToInt32(Math.Floor(hoehe * 10))

            ' Up to b = 50 every row up to length is used, up to 100 every second row, and above
            ' that every fifth row. The thinned variants also end at row length, where the edge spline
            ' starts.
            If gear.b <= 50.0# Then

                ReDim NewPointArray(length)

                For i = 0 To length Step 1

                    NewPointArray(i) = objTG.CreatePoint(XArray(i, 0), XArray(i, 1), XArray(i, 2))

                    Call col1.Add(NewPointArray(i))
                Next

            ElseIf gear.b > 50.0# And gear.b <= 100.0# Then

                ' Example: b = 80 and hoehe = 8 give blend = Floor(40.5) - 1 = 39. That samples
                ' rows 0 … 76 plus row length, 40 points in all.
                blend = System.Convert.ToInt32(Math.Floor(hoehe * 10 / 2 + 0.5)) - 1

                ReDim NewPointArray(blend)

                n = 0
                For j As Short = 0 To blend - 1 Step 1

                    NewPointArray(j) = objTG.CreatePoint(XArray(n, 0), XArray(n, 1), XArray(n, 2))

                    Call col1.Add(NewPointArray(j))

                    n = CShort(n + 2)
                Next

                NewPointArray(blend) = objTG.CreatePoint(XArray(length, 0), XArray(length, 1), XArray(length, 2))
                Call col1.Add(NewPointArray(blend))

            Else
                ' Example: b = 120 and hoehe = 12 give blend 23, unchanged since 120 Mod 5 = 0.
                ' That samples rows 0 … 110 in steps of 5 plus row length, 24 points in all. A
                ' width not divisible by 5 gets one more sample.
                blend = System.Convert.ToInt32(Math.Floor(hoehe * 10 / 5)) - 1

                ' Example with an end run-out: gear.b = 120 and auslauf2 = 1 give hoehe 13 and
                ' blend 25. That samples rows 0 … 120 in steps of 5 plus row 130. gear.b = 102 has
                ' Mod 5 = 2 and so gets one sample more.
                If gear.b Mod 5 <> 0 Then : blend = blend + 1 : End If

                ReDim NewPointArray(blend)

                n = 0
                For j = 0 To blend - 1 Step 1

                    NewPointArray(j) = objTG.CreatePoint(XArray(n, 0), XArray(n, 1), XArray(n, 2))

                    Call col1.Add(NewPointArray(j))

                    n = CShort(n + 5)
                Next

                NewPointArray(blend) = objTG.CreatePoint(XArray(length, 0), XArray(length, 1), XArray(length, 2))
                Call col1.Add(NewPointArray(blend))
            End If

            ' This is the root curve of the width part. When an edge follows, its last point is
            ' row length, where the edge spline starts.
            objSketchSpline2 = objSketch.SketchSplines3D.Add(col1, SplineFitMethodEnum.kSweetSplineFit)
            objSketchSpline2.FitMethod = SplineFitMethodEnum.kACADSplineFit
            'Runde Kante am Zahnfuß
            If fraeserRadius > 0 Then

                ' The root edge of the width part exists only when the end run-out has kept
                ' fraeserRadius above 0. It is sampled from row length to the last row with the
                ' same radius thinning as in the start part.
                col2 = InvApp.TransientObjects.CreateObjectCollection()

                If fraeserRadius * 10 <= 100 Then
                    ReDim NewPointArray(XArray.Length / 3 - 1 - length)
                    For i = length To XArray.Length / 3 - 1 Step 1
                        NewPointArray(i - length) = objTG.CreatePoint(XArray(i, 0), XArray(i, 1), XArray(i, 2))

                        Call col2.Add(NewPointArray(i - length))
                    Next

                ElseIf fraeserRadius * 10 > 100 And fraeserRadius * 10 <= 500 Then

                    ' The same stride rules as in the start part apply, offset by length, so the
                    ' first edge point coincides with the root curve's last point.
                    blend = System.Convert.ToInt32(Math.Floor(fraeserRadius * 10 / 2 + 0.5)) - 1
                    ReDim NewPointArray(blend)

                    n = 0
                    For j = 0 To blend - 1 Step 1

                        NewPointArray(j) = objTG.CreatePoint(XArray(n + length, 0), XArray(n + length, 1), XArray(n + length, 2))

                        Call col2.Add(NewPointArray(j))

                        n = CShort(n + 2)
                    Next


                    NewPointArray(blend) = objTG.CreatePoint(XArray(XArray.Length / 3 - 1, 0), XArray(XArray.Length / 3 - 1, 1), XArray(XArray.Length / 3 - 1, 2))
                    Call col2.Add(NewPointArray(blend))
                Else
                    blend = System.Convert.ToInt32(Math.Floor(fraeserRadius)) - 1
                    If fraeserRadius * 10 Mod 10 <> 0 Then : blend = blend + 1 : End If
                    ReDim NewPointArray(blend)

                    n = 0
                    For j = 0 To blend - 1 Step 1

                        NewPointArray(j) = objTG.CreatePoint(XArray(n + length, 0), XArray(n + length, 1), XArray(n + length, 2))

                        Call col2.Add(NewPointArray(j))

                        n = CShort(n + 10)
                    Next

                    NewPointArray(blend) = objTG.CreatePoint(XArray(XArray.Length / 3 - 1, 0), XArray(XArray.Length / 3 - 1, 1), XArray(XArray.Length / 3 - 1, 2))
                    Call col2.Add(NewPointArray(blend))
                End If

                objSketchSpline1 = objSketch.SketchSplines3D.Add(col2, SplineFitMethodEnum.kSweetSplineFit)
                objSketchSpline1.FitMethod = SplineFitMethodEnum.kACADSplineFit

                ' Joins the root curve and its edge into one smooth curve, as in the start part.
                Call objSketchSpline2.EndSketchPoint.ConnectTo(objSketchSpline1.StartSketchPoint)

                Call objSketch.GeometricConstraints3D.AddTangent(objSketchSpline2, objSketchSpline1)

            End If

            ' This is the same tip spiral value as in the start part, taken from gear.d_a and
            ' A_da_userDefined.
            Dim minusAbstand1 As Double = Math.Abs(gear.d_a + gear.A_da_userDefined / 1000)
            minusAbstand1 = minusAbstand1 / 20

            ' spiel uses the start part's formulas only with an end run-out. Without one it is 0,
            ' matching the fraeserRadius of 0 set above.
            If auslaufEnde Then
                If gear.z > 0 Then
                    If gear.tool_index = 2 Then
                        spiel = fraeserRadius - (minusAbstand1 - gear.StartKonstruierteEvolvente.y / 10)
                    Else
                        spiel = fraeserRadius - (minusAbstand1 - gear.FUarray(gear.FUlength / 2).y / 10)
                    End If
                Else
                    If gear.tool_index = 2 Then 'Schaufelradfräser
                        spiel = fraeserRadius - (Math.Abs(gear.StartKonstruierteEvolvente.y / 10) - minusAbstand1)
                    Else
                        spiel = fraeserRadius - (Math.Abs(gear.FUarray(gear.FUlength / 2).y / 10) - minusAbstand1)
                    End If
                End If
            Else
                spiel = 0
            End If

            ' minusAbstand1 is negated after spiel, as in the start part. Here the test is gear.z
            ' < 0, so gear.z = 0 keeps a positive value, whereas the start part negates it for
            ' gear.z ≤ 0.
            If gear.z < 0 Then : minusAbstand1 = minusAbstand1 * -1 : End If

            ' The tip spiral uses richtung, matching the root spiral of this part.
            Call SpiralberechnungEndeKopf(minusAbstand1, pitch, spiel, gear.schraegungsrichtung, XArray, hoehe, richtung, axe)

            ' The same root point is used again for the tip sketch's construction point.
            If (gear.tool_index = 2) Then
                x = gear.StartKonstruierteEvolvente.x / 10
                y = gear.StartKonstruierteEvolvente.y / 10
            Else
                x = gear.FUarray(gear.FUlength / 2).x / 10
                y = gear.FUarray(gear.FUlength / 2).y / 10
            End If

            objNewPoint = objTG.CreatePoint2d(x, y)
            objSketchPoint(0) = objPoints.Add(objNewPoint, True)

            objSketch3 = objCompDef.Sketches3D.Add

            objSketchPoint3D = objSketch3.Include(objSketchPoint(0))
            objSketchPoint3D.Construction = True

            ' This is the same conditional shift as for the root curve of the width part.
            If Not oface Is Nothing Then
                For i = 0 To (XArray.Length / 3) - 1 Step 1
                    If axe(0) = 0 Then
                        XArray(i, 0) = XArray(i, 0) + objSketchPoint3D.Geometry.x
                        XArray(i, 1) = XArray(i, 1) + rootX
                        XArray(i, 2) = XArray(i, 2) + rootY
                    ElseIf axe(0) = 1 Then
                        XArray(i, 0) = XArray(i, 0) + rootX
                        XArray(i, 1) = XArray(i, 1) + objSketchPoint3D.Geometry.y
                        XArray(i, 2) = XArray(i, 2) + rootY
                    ElseIf axe(0) = 2 Then
                        XArray(i, 0) = XArray(i, 0) + rootX
                        XArray(i, 1) = XArray(i, 1) + rootY
                        XArray(i, 2) = XArray(i, 2) + objSketchPoint3D.Geometry.z
                    End If
                Next
            End If

            col3 = InvApp.TransientObjects.CreateObjectCollection()

            ' length is recomputed from the unchanged hoehe. The tip curve therefore ends on the
            ' same row index as the root curve, and since the thinning again depends on gear.b,
            ' both curves are sampled alike.
            length = System.Convert.ToInt32(Math.Floor(hoehe * 10))
            If (gear.b <= 50.0#) Then
                ReDim NewPointArray(length)

                For i = 0 To length Step 1
                    NewPointArray(i) = objTG.CreatePoint(XArray(i, 0), XArray(i, 1), XArray(i, 2))

                    Call col3.Add(NewPointArray(i))
                Next
            ElseIf (gear.b > 50.0# And gear.b <= 100.0#) Then


                blend = System.Convert.ToInt32(Math.Floor(hoehe * 10 / 2 + 0.5)) - 1

                ReDim NewPointArray(blend)

                n = 0
                For j As Short = 0 To blend - 1 Step 1

                    NewPointArray(j) = objTG.CreatePoint(XArray(n, 0), XArray(n, 1), XArray(n, 2))

                    Call col3.Add(NewPointArray(j))

                    n = CShort(n + 2)
                Next

                NewPointArray(blend) = objTG.CreatePoint(XArray(length, 0), XArray(length, 1), XArray(length, 2))
                Call col3.Add(NewPointArray(blend))
            Else
                blend = System.Convert.ToInt32(Math.Floor(hoehe * 10 / 5)) - 1

                If gear.b Mod 5 <> 0 Then
                    blend = blend + 1
                End If
                ReDim NewPointArray(blend)

                n = 0
                For j = 0 To blend - 1 Step 1

                    NewPointArray(j) = objTG.CreatePoint(XArray(n, 0), XArray(n, 1), XArray(n, 2))

                    Call col3.Add(NewPointArray(j))

                    n = CShort(n + 5)
                Next

                NewPointArray(blend) = objTG.CreatePoint(XArray(length, 0), XArray(length, 1), XArray(length, 2))
                Call col3.Add(NewPointArray(blend))

            End If

            ' This is the tip curve of the width part, used as the sweep's guide rail.
            objSketchSpline3 = objSketch3.SketchSplines3D.Add(col3, SplineFitMethodEnum.kSweetSplineFit)
            objSketchSpline3.FitMethod = SplineFitMethodEnum.kACADSplineFit
            'Runde Kante am Kopf
            If fraeserRadius > 0 Then
                ' The tip edge is built only while fraeserRadius is above 0, which requires an end
                ' run-out.
                col4 = InvApp.TransientObjects.CreateObjectCollection()
                If fraeserRadius * 10 <= 100 Then

                    ReDim NewPointArray(XArray.Length / 3 - 1 - length)
                    For i = length To XArray.Length / 3 - 1 Step 1
                        NewPointArray(i - length) = objTG.CreatePoint(XArray(i, 0), XArray(i, 1), XArray(i, 2))
                        Call col4.Add(NewPointArray(i - length))
                    Next

                ElseIf fraeserRadius * 10 > 100 And fraeserRadius * 10 <= 500 Then
                    blend = System.Convert.ToInt32(Math.Floor(fraeserRadius * 10 / 2 + 0.5)) - 1
                    ReDim NewPointArray(blend)

                    n = 0
                    For j = 0 To blend - 1 Step 1
                        NewPointArray(j) = objTG.CreatePoint(XArray(n + length, 0), XArray(n + length, 1), XArray(n + length, 2))
                        Call col4.Add(NewPointArray(j))
                        n = CShort(n + 2)
                    Next

                    NewPointArray(blend) = objTG.CreatePoint(XArray(XArray.Length / 3 - 1, 0), XArray(XArray.Length / 3 - 1, 1), XArray(XArray.Length / 3 - 1, 2))
                    Call col4.Add(NewPointArray(blend))
                Else
                    blend = System.Convert.ToInt32(Math.Floor(fraeserRadius)) - 1
                    If fraeserRadius * 10 Mod 10 <> 0 Then : blend = blend + 1 : End If
                    ReDim NewPointArray(blend)

                    n = 0
                    For j = 0 To blend - 1 Step 1
                        NewPointArray(j) = objTG.CreatePoint(XArray(n + length, 0), XArray(n + length, 1), XArray(n + length, 2))
                        Call col4.Add(NewPointArray(j))
                        n = CShort(n + 10)
                    Next

                    NewPointArray(blend) = objTG.CreatePoint(XArray(XArray.Length / 3 - 1, 0), XArray(XArray.Length / 3 - 1, 1), XArray(XArray.Length / 3 - 1, 2))
                    Call col4.Add(NewPointArray(blend))
                End If

                objSketchSpline4 = objSketch3.SketchSplines3D.Add(col4, SplineFitMethodEnum.kSweetSplineFit)
                objSketchSpline4.FitMethod = SplineFitMethodEnum.kACADSplineFit

                ' Joins the tip curve and tip edge tangentially, like the root pair.
                Call objSketchSpline3.EndSketchPoint.ConnectTo(objSketchSpline4.StartSketchPoint)
                Call objSketch3.GeometricConstraints3D.AddTangent(objSketchSpline3, objSketchSpline4)

            End If

            'Sweep mit Kurvendefinitionen........................
            objPath = objCompDef.Features.CreatePath(objSketchSpline2)
            ' The path is the root curve objSketchSpline2 and the guide rail is the tip curve
            ' objSketchSpline3, matching the spline roles of the width part.
            objPath1 = objCompDef.Features.CreatePath(objSketchSpline3)

            ' A fresh profile is needed again, since more construction points have been added to
            ' objZahnSketch since the last one.
            ProfileObj = objZahnSketch.Profiles.AddForSolid(True, Missing.Value, Missing.Value)

            ' This sweep is handed back through objZahn and added to oGearFeatures; unlike
            ' ZahnSweep, it is not released below.
            objZahn = objCompDef.Features.SweepFeatures.AddUsingPathAndGuideRail(ProfileObj, objPath, objPath1, PartFeatureOperationEnum.kCutOperation, SweepProfileScalingEnum.kNoProfileScaling)
            oGearFeatures.Add(objZahn)
        End If


        ' Releases the runtime wrapper of each COM object still referenced here, once all features
        ' exist. Sketches, splines, paths and profiles must stay reachable until the last sweep is
        ' created. Each reference is set to Nothing after its release.
        If Not IsNothing(objNewPoint) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objNewPoint)
            objNewPoint = Nothing
        End If
        If Not IsNothing(objSketch) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketch)
            objSketch = Nothing
        End If
        If Not IsNothing(objSketch1) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketch1)
            objSketch1 = Nothing
        End If
        If Not IsNothing(objSketch2) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketch2)
            objSketch2 = Nothing
        End If
        If Not IsNothing(objSketch3) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketch3)
            objSketch3 = Nothing
        End If
        If Not IsNothing(objSketchPoint3D) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchPoint3D)
            objSketchPoint3D = Nothing
        End If
        If Not IsNothing(objSketchSpline1) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchSpline1)
            objSketchSpline1 = Nothing
        End If
        If Not IsNothing(objSketchSpline2) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchSpline2)
            objSketchSpline2 = Nothing
        End If
        If Not IsNothing(objSketchSpline3) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchSpline3)
            objSketchSpline3 = Nothing
        End If
        If Not IsNothing(objSketchSpline4) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchSpline4)
            objSketchSpline4 = Nothing
        End If
        If Not IsNothing(objPath) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objPath)
            objPath = Nothing
        End If
        If Not IsNothing(objPath1) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objPath1)
            objPath1 = Nothing
        End If
        ' ZahnSweep is released here even though it sits in oGearFeatures; objZahn is left to the
        ' caller.
        If Not IsNothing(ZahnSweep) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(ZahnSweep)
            ZahnSweep = Nothing
        End If
        If Not IsNothing(ProfileObj) Then
            ' Inventor collections are 1-based, so the loops over ProfileObj and the
            ' ObjectCollections run from 1 to Count, while the .NET arrays run from 0.
            For Index As Integer = 1 To ProfileObj.Count
                If Not IsNothing(ProfileObj(Index)) Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(ProfileObj(Index))
                End If
            Next
            ProfileObj = Nothing
        End If
        If Not IsNothing(objSketchPoint) Then
            For Index As Integer = 0 To objSketchPoint.Length - 1 Step 1
                If Not IsNothing(objSketchPoint(Index)) Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketchPoint(Index))
                    objSketchPoint(Index) = Nothing
                End If
            Next
            objSketchPoint = Nothing
        End If
        If Not IsNothing(col1) Then
            For Index As Integer = 1 To col1.Count
                If Not IsNothing(col1(Index)) Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(col1(Index))
                End If
            Next
            col1 = Nothing
        End If
        If Not IsNothing(col2) Then
            For Index As Integer = 1 To col2.Count
                If Not IsNothing(col2(Index)) Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(col2(Index))
                End If
            Next
            col2 = Nothing
        End If
        If Not IsNothing(col3) Then
            For Index As Integer = 1 To col3.Count
                If Not IsNothing(col3(Index)) Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(col3(Index))
                End If
            Next
            col3 = Nothing
        End If
        If Not IsNothing(col4) Then
            For Index As Integer = 1 To col4.Count
                If Not IsNothing(col4(Index)) Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(col4(Index))
                End If
            Next
            col4 = Nothing
        End If
        ' NewPointArray holds only the points of the last batch built, since every ReDim replaces
        ' it. Points from earlier batches are reached only through the collections that still hold
        ' them.
        If Not IsNothing(NewPointArray) Then
            For Index As Integer = 0 To NewPointArray.Length - 1 Step 1
                If Not IsNothing(NewPointArray(Index)) Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(NewPointArray(Index))
                    NewPointArray(Index) = Nothing
                End If
            Next
            NewPointArray = Nothing
        End If
    End Sub

End Module
