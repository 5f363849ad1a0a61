' Two Autodesk Inventor routines share the module-level InvApp, gear, bevelgear and Allgemeines
' state. ProfilerzeugenBevelgear turns the bevel-gear tool point arrays stored under index i into
' 3D splines and lays a work plane through three of their points. It projects the splines into a
' 2D sketch on that plane, appends the end points of four of the projected curves to the caller's
' collections, and returns that sketch. SwGearRack builds a gear rack: it sizes a blank, draws the
' tooth gap with Profilerzeugen, and cuts it straight or along an inclined sweep path. It then
' repeats the cut in a rectangular pattern, sets up the view, and releases every COM reference it
' collected.
Imports Inventor
Imports System.Runtime.InteropServices
Imports System.ComponentModel


Partial Module INV


    ''' <summary>
    ''' erzeugt Profile basierend auf dem Verzahnungswerkzeug, welches unter der übergebenen Positionsnummer
    ''' abgelegt ist. Die Endpunkte der projizierten Splines werden in die übergebene Spline3DCollection eingetragen.
    ''' Die Funktion gibt die Skizze zurück, in welche die Splines projiziert wurden.
    ''' </summary>
    Public Function ProfilerzeugenBevelgear(ByRef i As Integer, _
                            ByRef objCompDef As Inventor.PartComponentDefinition, _
                            ByRef objTG As Inventor.TransientGeometry, _
                            ByRef Spline3DCollection() As ObjectCollection) As Inventor.Sketch

        ' Each of the eight slots holds one fixed curve type. Slots 1 and 5 stay Nothing when the
        ' protuberance arrays are absent, and the projection loop below skips them.
        Dim sketchSpline(7) As Inventor.SketchSpline3D
        Dim objSketch3D As Inventor.Sketch3D
        Dim dataArray() As Point3D
        Dim pointColl As ObjectCollection

        ' All eight splines go into this one 3D sketch. It is hidden at the end but not deleted.
        objSketch3D = objCompDef.Sketches3D.Add
        ' The tip-rounding, main-edge, patch and tip-patch arrays are used without a Nothing
        ' check, so they must exist for index i. Only the two protuberance arrays are optional.
        dataArray = bevelgear.kopfabrundungLeftPunkteArray(i)
        'Sketch erstellen
        'kopfabrundungLeftPunkteArray
        pointColl = InvApp.TransientObjects.CreateObjectCollection
        ' Each coordinate is divided by 10 before it reaches the Inventor API, which works in
        ' centimetres. A stored x of 25 is placed at 2.5.
        For j As Integer = 0 To dataArray.Length - 1
            pointColl.Add(objTG.CreatePoint( _
                    dataArray(j).x / 10, dataArray(j).y / 10, dataArray(j).z / 10))
        Next
        ' The spline is created with the sweet fit and then switched to the ACAD fit method, so
        ' Inventor re-fits the curve through the same points.
        sketchSpline(0) = objSketch3D.SketchSplines3D.Add(pointColl, SplineFitMethodEnum.kSweetSplineFit)
        sketchSpline(0).FitMethod = Inventor.SplineFitMethodEnum.kACADSplineFit

        dataArray = bevelgear.protuberanzgeradeLeftPunkteArray(i)
        ' Without protuberance data no spline is made, and sketchSpline(1) keeps its Nothing
        ' value.
        If Not dataArray Is Nothing Then
            pointColl = InvApp.TransientObjects.CreateObjectCollection
            For j As Integer = 0 To dataArray.Length - 1
                pointColl.Add(objTG.CreatePoint( _
                        dataArray(j).x / 10, dataArray(j).y / 10, dataArray(j).z / 10))
            Next
            sketchSpline(1) = objSketch3D.SketchSplines3D.Add(pointColl, SplineFitMethodEnum.kSweetSplineFit)
            sketchSpline(1).FitMethod = Inventor.SplineFitMethodEnum.kACADSplineFit
        End If

        ' The end point of this left main cutting edge spline is the first of the three points
        ' that define the profile plane.
        dataArray = bevelgear.hauptschneideLeftPunkteArray(i)
        'Sketch erstellen
        'hauptschneideLeftPunkteArray
        pointColl = InvApp.TransientObjects.CreateObjectCollection
        For j As Integer = 0 To dataArray.Length - 1
            pointColl.Add(objTG.CreatePoint( _
                    dataArray(j).x / 10, dataArray(j).y / 10, dataArray(j).z / 10))
        Next
        sketchSpline(2) = objSketch3D.SketchSplines3D.Add(pointColl, SplineFitMethodEnum.kSweetSplineFit)
        sketchSpline(2).FitMethod = Inventor.SplineFitMethodEnum.kACADSplineFit

        ' This tip-patch spline is projected like the others, but none of its points are reported
        ' back to the caller.
        dataArray = bevelgear.tipPatchPunkteArray(i)
        pointColl = InvApp.TransientObjects.CreateObjectCollection
        For j As Integer = 0 To dataArray.Length - 1
            pointColl.Add(objTG.CreatePoint( _
                    dataArray(j).x / 10, dataArray(j).y / 10, dataArray(j).z / 10))
        Next
        sketchSpline(3) = objSketch3D.SketchSplines3D.Add(pointColl, SplineFitMethodEnum.kSweetSplineFit)
        sketchSpline(3).FitMethod = Inventor.SplineFitMethodEnum.kACADSplineFit

        ' The end point of this right main cutting edge spline is the second plane point.
        dataArray = bevelgear.hauptschneideRightPunkteArray(i)
        'Sketch erstellen
        'hauptschneideRightPunkteArray
        pointColl = InvApp.TransientObjects.CreateObjectCollection
        For j As Integer = 0 To dataArray.Length - 1
            pointColl.Add(objTG.CreatePoint( _
                    dataArray(j).x / 10, dataArray(j).y / 10, dataArray(j).z / 10))
        Next
        sketchSpline(4) = objSketch3D.SketchSplines3D.Add(pointColl, SplineFitMethodEnum.kSweetSplineFit)
        sketchSpline(4).FitMethod = Inventor.SplineFitMethodEnum.kACADSplineFit

        dataArray = bevelgear.protuberanzgeradeRightPunkteArray(i)
        ' This is the same optional handling as on the left side: sketchSpline(5) stays Nothing
        ' when there is no right protuberance data.
        If Not dataArray Is Nothing Then
            pointColl = InvApp.TransientObjects.CreateObjectCollection
            For j As Integer = 0 To dataArray.Length - 1
                pointColl.Add(objTG.CreatePoint( _
                        dataArray(j).x / 10, dataArray(j).y / 10, dataArray(j).z / 10))
            Next
            sketchSpline(5) = objSketch3D.SketchSplines3D.Add(pointColl, Inventor.SplineFitMethodEnum.kSweetSplineFit)
            sketchSpline(5).FitMethod = Inventor.SplineFitMethodEnum.kACADSplineFit
        End If

        dataArray = bevelgear.kopfabrundungRightPunkteArray(i)
        'Sketch erstellen
        'kopfabrundungRightPunkteArray
        pointColl = InvApp.TransientObjects.CreateObjectCollection
        For j As Integer = 0 To dataArray.Length - 1
            pointColl.Add(objTG.CreatePoint( _
                    dataArray(j).x / 10, dataArray(j).y / 10, dataArray(j).z / 10))
        Next
        sketchSpline(6) = objSketch3D.SketchSplines3D.Add(pointColl, SplineFitMethodEnum.kSweetSplineFit)
        sketchSpline(6).FitMethod = Inventor.SplineFitMethodEnum.kACADSplineFit

        ' A middle fit point of this patch spline supplies the third plane point.
        dataArray = bevelgear.patchPunkteArray(i)
        'Sketch erstellen
        'patchPunkteArray
        pointColl = InvApp.TransientObjects.CreateObjectCollection
        For j As Integer = 0 To dataArray.Length - 1
            pointColl.Add(objTG.CreatePoint( _
                    dataArray(j).x / 10, dataArray(j).y / 10, dataArray(j).z / 10))
        Next
        sketchSpline(7) = objSketch3D.SketchSplines3D.Add(pointColl, SplineFitMethodEnum.kSweetSplineFit)
        sketchSpline(7).FitMethod = Inventor.SplineFitMethodEnum.kACADSplineFit

        'Referenzebene erstellen
        'Profil2D erstellen
        Dim planeRef As WorkPlane, profileSketch As Sketch, sketchEntity_projected As SketchEntity
        ' The plane passes through both main-edge end points and the middle patch fit point, so
        ' these three must not lie on one line. FitPointCount / 2 is a floating division that
        ' becomes the Integer index with banker's rounding. For 7 fit points, 3.5 becomes 4. For 5
        ' fit points, 2.5 becomes 2.
        planeRef = objCompDef.WorkPlanes.AddByThreePoints( _
                        sketchSpline(2).EndSketchPoint, _
                        sketchSpline(4).EndSketchPoint, _
                        sketchSpline(7)(sketchSpline(7).FitPointCount / 2), False)
        ' The 2D sketch on this plane receives the projections and is what the function returns.
        profileSketch = objCompDef.Sketches.Add(planeRef, False)

        'Relevante Skizzenelemente projizieren, um Profil auszumachen
        For j As Integer = 0 To 7
            ' Skipping Nothing slots avoids projecting the missing protuberance curves.
            If (Not (sketchSpline(j) Is Nothing)) Then
                sketchEntity_projected = profileSketch.AddByProjectingEntity(sketchSpline(j))

                ' Only the even slots report end points, mapped to collection j / 2: slot 0 goes
                ' to collection 0, 2 to 1, 4 to 2 and 6 to 3. The caller must pass at least four
                ' initialised collections. Each call appends one point per collection, so calls
                ' for successive i build per-curve lists.
                Select Case j
                    Case Is = 0 'kopfabrundungLeftPunkteArray
                        Spline3DCollection(0).Add(sketchEntity_projected.EndSketchPoint)
                    Case Is = 2 'hauptschneideLeftPunkteArray
                        Spline3DCollection(1).Add(sketchEntity_projected.EndSketchPoint)
                    Case Is = 4 'hauptschneideRightPunkteArray
                        Spline3DCollection(2).Add(sketchEntity_projected.EndSketchPoint)
                    Case Is = 6 'kopfabrundungRightPunkteArray
                        Spline3DCollection(3).Add(sketchEntity_projected.EndSketchPoint)
                End Select
            End If
        Next
        ' The helper 3D sketch and work plane stay in the part but are hidden, leaving only the
        ' profile sketch visible.
        objSketch3D.Visible = False
        planeRef.Visible = False

        Return profileSketch

    End Function


    ''' <summary>
    ''' Builds a gear rack part from the module-level gear data. The steps run in this order: clamp
    ''' the tooth count, shift the profile points, get an empty part, make the blank, draw the tooth
    ''' profile, and cut. The cut is a straight extrusion when beta is 0 and a sweep otherwise. It
    ''' is then patterned along work axis 1 with pocount instances spaced gear.stirnteilung / 10
    ''' apart. Afterwards the data is saved and the view is set. All COM references are released
    ''' after the Try block, whether or not it failed.
    ''' </summary>
    Public Sub SwGearRack()
        Dim objPartDoc As Inventor.PartDocument = Nothing
        Dim objCompDef As Inventor.PartComponentDefinition = Nothing
        Dim objTG As Inventor.TransientGeometry = Nothing
        Dim objSketch As Inventor.PlanarSketch = Nothing
        Dim objCircles As Inventor.SketchCircles = Nothing
        Dim objLines As Inventor.SketchLines = Nothing
        Dim objPoints As Inventor.SketchPoints = Nothing
        Dim objPoint(1) As Inventor.SketchPoint
        Dim objLine As Inventor.SketchLine = Nothing
        Dim objLine2 As Inventor.SketchLine = Nothing
        Dim objProfile As Inventor.Profile = Nothing
        Dim objextrude As Object = Nothing


        Dim profilSkizze As PlanarSketch = Nothing
        ' These arrays are passed to Profilerzeugen and released at the end, so their sizes must
        ' cover whatever that routine stores in them.
        Dim lines(8) As SketchLine
        Dim splines(5) As SketchSpline
        Dim arcs(4) As SketchArc
        Dim VectorCircle As Vector2d = Nothing
        Dim circleCollection As ObjectCollection = Nothing
        Dim PatternObjects As ObjectCollection = Nothing
        Dim Profil_2d As Profile = Nothing
        Dim objSchneideOne As Object = Nothing
        Dim skizze3d As Sketch3D = Nothing
        Dim l3D As SketchLine3D = Nothing
        Dim objPath As Path = Nothing
        Dim XAchse As Object = Nothing
        Dim ActiveView As Object = Nothing
        Dim Camera_Object As Object = Nothing


        Try

            ' pocount is the number of pattern instances: one more than the requested tooth count.
            ' It is kept between 2 and |z| + 1. For example, toothCount 5 with z 20 gives 6.
            ' toothCount 0 gives 1, which is raised to 2. toothCount 30 with z -20 gives 31, which
            ' is capped at 21.
            Dim pocount As Integer
            If Allgemeines.useToothCount Then
                pocount = Allgemeines.toothCount + 1
                If pocount < 2 Then
                    pocount = 2
                ElseIf pocount > Math.Abs(gear.z) + 1 Then
                    pocount = Math.Abs(gear.z) + 1
                End If
            Else
                ' Without a user tooth count, the rack gets |z| + 1 instances. Math.Abs allows a
                ' negative z.
                pocount = Math.Abs(gear.z) + 1
            End If

            Dim x As Double = 0
            ' This is the vertical offset handed to gear.MovePoints. With d_a 40 and
            ' d_a_Zahnstange 30, y is 20 + 30 = 50. For the round rack it becomes 50 - 15 = 35.
            Dim y As Double = Math.Abs(gear.d_a / 2) + gear.d_a_Zahnstange
            If gear.radiusOrHoehe = True Then 'Radius
                y -= (gear.d_a_Zahnstange / 2)
            End If
            ' The points are shifted before Inventor is checked, so the shift also happens when
            ' the routine exits early below.
            gear.MovePoints(x, y)


            ' Without a running Inventor instance, the method shows a message and returns before
            ' any COM object exists, so there is nothing to release.
            If Not InvApp Is Nothing Then
                InvApp.Visible = True
            Else
                MsgBox(lang.GetText("msg_swnotfound"), , msgboxHeadline)
                Exit Sub
            End If

            ' The active part is reused only if it has no features. Any other active document, or
            ' a part that already has features, leads to a new part from the default template.
            If InvApp.ActiveDocumentType = DocumentTypeEnum.kPartDocumentObject Then
                objPartDoc = CType(InvApp.ActiveDocument, PartDocument)
                objCompDef = objPartDoc.ComponentDefinition
                If Not objCompDef Is Nothing Then
                    If objCompDef.Features.Count <> 0 Then
                        objPartDoc = CType(InvApp.Documents.Add( _
                                DocumentTypeEnum.kPartDocumentObject, _
                                InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject), True), PartDocument)
                    End If
                Else
                    objPartDoc = CType(InvApp.Documents.Add( _
                            DocumentTypeEnum.kPartDocumentObject, _
                            InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject), True), PartDocument)
                End If
            Else
                objPartDoc = CType(InvApp.Documents.Add( _
                            DocumentTypeEnum.kPartDocumentObject, _
                            InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject), True), PartDocument)
            End If


            ' This is paired with ResetProjectObjectsAsConstructionGeometry at the end of the Try
            ' block.
            DeactivateProjectObjectsAsConstructionGeometry()


            objTG = InvApp.TransientGeometry

            ' The component definition is read again because objPartDoc may now be a newly added
            ' document.
            objCompDef = objPartDoc.ComponentDefinition

            ' An open sketch edit is ended first so the following sketches and features are added
            ' at part level.
            If TypeOf (InvApp.ActiveEditObject) Is Inventor.Sketch Then
                InvApp.ActiveEditObject.ExitEdit()
            End If


            If gear.radiusOrHoehe = True Then 'Radius
                'Erstellen der Zahnstange
                objSketch = objCompDef.Sketches.Add(objCompDef.WorkPlanes(1), False)
                ' Round rack: a circle on work plane 1 with radius d_a_Zahnstange / 20, so its
                ' diameter equals d_a_Zahnstange in API units. It is extruded laengeZahnstange /
                ' 10 in the positive direction.
                objCircles = objSketch.SketchCircles
                objCircles.AddByCenterRadius(objTG.CreatePoint2d(0, 0), gear.d_a_Zahnstange / 20)

                objProfile = objSketch.Profiles.AddForSolid(True)

                objextrude = objCompDef.Features.ExtrudeFeatures.AddByDistanceExtent( _
                    objProfile, _
                    gear.laengeZahnstange / 10, _
                    PartFeatureExtentDirectionEnum.kPositiveExtentDirection, _
                    PartFeatureOperationEnum.kJoinOperation)
            Else 'Höhe
                'Erstellen der Zahnstange
                objSketch = objCompDef.Sketches.Add(objCompDef.WorkPlanes(3), False)
                ' Rectangular rack on work plane 3. Each line starts at the previous line's end
                ' sketch point, and the last line returns to the first line's start point, so the
                ' four lines share their corners and close the loop. With laengeZahnstange 100 and
                ' d_a_Zahnstange 20, the corners are (0,0), (0,2), (10,2) and (10,0).
                objLines = objSketch.SketchLines
                objPoints = objSketch.SketchPoints
                objPoint(0) = objPoints.Add(objTG.CreatePoint2d(0, 0))
                objPoint(1) = objPoints.Add(objTG.CreatePoint2d(0, gear.d_a_Zahnstange / 10))
                objLine = objLines.AddByTwoPoints(objPoint(0), objPoint(1))
                objPoint(0) = objLine.EndSketchPoint
                objPoint(1) = objPoints.Add(objTG.CreatePoint2d(gear.laengeZahnstange / 10, gear.d_a_Zahnstange / 10))
                objLine2 = objLines.AddByTwoPoints(objPoint(0), objPoint(1))
                objPoint(0) = objLine2.EndSketchPoint
                objPoint(1) = objPoints.Add(objTG.CreatePoint2d(gear.laengeZahnstange / 10, 0))
                objLine2 = objLines.AddByTwoPoints(objPoint(0), objPoint(1))
                objPoint(0) = objLine2.EndSketchPoint
                objPoint(1) = objLine.StartSketchPoint
                objLine2 = objLines.AddByTwoPoints(objPoint(0), objPoint(1))

                objProfile = objSketch.Profiles.AddForSolid(True)

                ' The block is extruded gear.b / 10 in the negative direction. The straight tooth
                ' cut uses the same direction and depth.
                objextrude = objCompDef.Features.ExtrudeFeatures.AddByDistanceExtent( _
                    objProfile, _
                    gear.b / 10, _
                    PartFeatureExtentDirectionEnum.kNegativeExtentDirection, _
                    PartFeatureOperationEnum.kJoinOperation)
            End If

            'Erstellen eines 2 Skizze zum Anbringen des Profils
            profilSkizze = objCompDef.Sketches.Add(objCompDef.WorkPlanes(3), False)
            'erstellen eines Profils für die Schrägverzahnung
            Profilerzeugen(objTG, profilSkizze, lines, splines, arcs)

            ' The profile comes from the sketch that Profilerzeugen filled on work plane 3 and is
            ' used by whichever cut follows.
            Profil_2d = profilSkizze.Profiles.AddForSolid(True)

            If gear.beta = 0 Then
                'Abschneiden der Schrägverzahnung nach unserem Profil
                If gear.radiusOrHoehe = True Then 'Radius
                    ' For the round rack, the cut extends symmetrically about the sketch plane
                    ' over the full bar diameter.
                    objSchneideOne = objCompDef.Features.ExtrudeFeatures.AddByDistanceExtent( _
                                    Profil_2d, _
                                    gear.d_a_Zahnstange / 10, _
                                    PartFeatureExtentDirectionEnum.kSymmetricExtentDirection, _
                                    PartFeatureOperationEnum.kCutOperation)
                Else 'Höhe
                    objSchneideOne = objCompDef.Features.ExtrudeFeatures.AddByDistanceExtent( _
                            Profil_2d, _
                            gear.b / 10, _
                            PartFeatureExtentDirectionEnum.kNegativeExtentDirection, _
                            PartFeatureOperationEnum.kCutOperation)
                End If
            Else
                'helical extrusion
                'Skizze erzeugen
                skizze3d = objCompDef.Sketches3D.Add()
                'Linie erzeugen
                Dim lh As Double = gear.b / 10 * 1.015
                ' lh is the half-length of the sweep line along z: the tooth width in API units
                ' plus 1.5 percent. L is the sideways offset for helix angle beta over that
                ' length. With b 20 and beta 15, lh = 2.03 and L is about 0.2679 * 2.03, roughly
                ' 0.544.
                Dim L As Double = Math.Tan((gear.beta / 180) * Math.PI) * lh
                ' R is the height of the sweep line. With d_a_Zahnstange 30, d 40 and d_a 44, R =
                ' 3 - 0.2 = 2.8.
                Dim R As Double = (gear.d_a_Zahnstange / 10) - (Math.Abs(gear.d - gear.d_a) / 20)
                ' A False helix direction mirrors the line by flipping the sign of L.
                If gear.schraegungsrichtung = False Then
                    L *= -1
                End If
                ' For the round rack, the line runs from -lh to +lh in z and is centred on the
                ' origin, crossing the bar symmetrically.
                If gear.radiusOrHoehe = True Then 'Radius
                    l3D = skizze3d.SketchLines3D.AddByTwoPoints( _
                                            objTG.CreatePoint(-L, R, lh), _
                                            objTG.CreatePoint(L, R, -lh), True)
                Else 'Höhe
                    ' For the rectangular rack, the line starts at z 0 and runs only toward
                    ' negative z, following the one-sided extrusion of the block.
                    l3D = skizze3d.SketchLines3D.AddByTwoPoints( _
                                            objTG.CreatePoint(0, R, 0), _
                                            objTG.CreatePoint(L, R, -lh), True)
                End If
                'Pfad erzeugen
                objPath = objCompDef.Features.CreatePath(l3D)

                'schneiden
                objSchneideOne = objCompDef.Features.SweepFeatures.AddUsingPath( _
                    Profil_2d, objPath, PartFeatureOperationEnum.kCutOperation, SweepProfileOrientationEnum.kNormalToPath)
            End If

            'Objekt-Collection erzeugen, In diese kommt als erstes die gerade erzeugte Schneideoperation
            'als Collection Objekt
            PatternObjects = InvApp.TransientObjects.CreateObjectCollection()
            'Objekte einfügen
            PatternObjects.Add(objSchneideOne)

            'Rechteckige Anordnung erzeugen
            'XAchse holen
            XAchse = objCompDef.WorkAxes.Item(1)

            'Anordnung anlegen
            objCompDef.Features.RectangularPatternFeatures.Add( _
                                            PatternObjects, _
                                            XAchse, _
                                            True, _
                                            pocount, _
                                            gear.stirnteilung / 10)

            ' The single cut feature, not the pattern, is what is passed on together with
            ' gear.XML_Data.
            SavedatatoCAD(InvApp, objPartDoc, objSchneideOne, gear.XML_Data)

            'Camera_Object holen
            ActiveView = InvApp.ActiveView()
            ' Camera and view are late-bound Objects. The orientation takes effect only after
            ' Apply, and Fit then frames the finished part.
            Camera_Object = ActiveView.Camera
            'Posieren
            Camera_Object.ViewOrientationType = ViewOrientationTypeEnum.kIsoTopLeftViewOrientation
            Camera_Object.Apply()

            InvApp.ActiveView().Fit(True)
            InvApp.ActiveView().Update()

            ResetProjectObjectsAsConstructionGeometry()

        Catch ex As System.Exception

            ' The VB Err object carries the caught exception's description, which is shown to the
            ' user and then cleared.
            If Err.Number <> 0 Then
                MsgBox(Err.Description, , msgboxHeadline)
                Err.Clear()
            End If

        End Try


        ' Each reference is released only if it was assigned, because an early failure can leave
        ' any of them Nothing. Setting it to Nothing afterwards keeps it from being used again.
        If Not objPartDoc Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objPartDoc)
            objPartDoc = Nothing
        End If
        If Not objCompDef Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objCompDef)
            objCompDef = Nothing
        End If
        If Not objTG Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objTG)
            objTG = Nothing
        End If
        If Not objSketch Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSketch)
            objSketch = Nothing
        End If
        If Not objCircles Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objCircles)
            objCircles = Nothing
        End If
        If Not objLines Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objLines)
            objLines = Nothing
        End If
        If Not objPoints Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objPoints)
            objPoints = Nothing
        End If

        If Not objLine Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objLine)
            objLine = Nothing
        End If
        If Not objLine2 Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objLine2)
            objLine2 = Nothing
        End If
        If Not objProfile Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objProfile)
            objProfile = Nothing
        End If
        If Not objextrude Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objextrude)
            objextrude = Nothing
        End If

        If Not profilSkizze Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(profilSkizze)
            profilSkizze = Nothing
        End If

        If Not VectorCircle Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(VectorCircle)
            VectorCircle = Nothing
        End If
        If Not Profil_2d Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Profil_2d)
            Profil_2d = Nothing
        End If
        If Not objSchneideOne Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objSchneideOne)
            objSchneideOne = Nothing
        End If
        If Not skizze3d Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(skizze3d)
            skizze3d = Nothing
        End If
        If Not l3D Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(l3D)
            l3D = Nothing
        End If
        If Not objPath Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objPath)
            objPath = Nothing
        End If
        If Not XAchse Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(XAchse)
            XAchse = Nothing
        End If
        If Not ActiveView Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(ActiveView)
            ActiveView = Nothing
        End If
        If Not Camera_Object Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Camera_Object)
            Camera_Object = Nothing
        End If
        ' After the rectangular branch, these slots hold the last sketch points used for the
        ' rectangle.
        If Not objPoint Is Nothing Then
            For i As Integer = 0 To objPoint.Length - 1
                If Not objPoint(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(objPoint(i))
                    objPoint(i) = Nothing
                End If
            Next
            objPoint = Nothing
        End If

        ' The entries Profilerzeugen filled are released one by one, and empty slots are skipped.
        If Not lines Is Nothing Then
            For i As Integer = 0 To lines.Length - 1
                If Not lines(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(lines(i))
                End If
            Next
            lines = Nothing
        End If
        If Not splines Is Nothing Then
            For i As Integer = 0 To splines.Length - 1
                If Not splines(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(splines(i))
                End If
            Next
            splines = Nothing
        End If
        If Not arcs Is Nothing Then
            For i As Integer = 0 To arcs.Length - 1
                If Not arcs(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(arcs(i))
                End If
            Next
            arcs = Nothing
        End If
        If Not PatternObjects Is Nothing Then
            ' ObjectCollection items are numbered from 1, so the loop runs from 1 to Count.
            For i As Integer = 1 To PatternObjects.Count
                If Not PatternObjects.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(PatternObjects.Item(i))
                End If
            Next
            PatternObjects = Nothing
        End If
        If Not circleCollection Is Nothing Then
            For i As Integer = 1 To circleCollection.Count
                If Not circleCollection.Item(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(circleCollection.Item(i))
                End If
            Next
            circleCollection = Nothing
        End If

    End Sub


End Module
