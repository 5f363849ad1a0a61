' Builds a toothed part in the running Inventor session from the module-level profil values,
' either a shaft (nabenindex 0) or a hub (any other value). Control runs in one pass: choose or
' create a part document, switch the project-geometry setting off, build the base body, draw one
' tooth outline, extrude and pattern it, then cut a cone or a bore. The shaft path asks the user
' for one value, whose tenth (Ax) sizes a collar and a ring groove. At the end the part's data
' goes to SavedatatoCAD, the view is set and the setting restored. Every path, including errors,
' ends at the Fehler label, which releases the COM references.
Partial Module INV
    '---------------------------------------------------------------------------
    Public Sub Swprofil2(ByVal Typ As Integer, ByVal nabenindex As Integer)     'nabenindex = 0: autocreateseite0 nabenindex = 4: drehmasseite 4
        '-------------------------------------------------------------------------------------
        Dim AnzSummand As Double
        ' Tenth of the value the user enters on the shaft path, e.g. 10 gives 1; it is the groove
        ' circle radius, the collar height factor (1.5*Ax) and the offset of the tooth sketch
        ' plane.
        Dim Ax As Double
        Dim oPartDoc As Inventor.PartDocument = Nothing
        Dim oTG As Inventor.TransientGeometry = Nothing
        Dim oCompDef As Inventor.PartComponentDefinition = Nothing
        Dim oCol As Inventor.ObjectCollection = Nothing
        Dim oSketch1_1 As Inventor.PlanarSketch = Nothing
        Dim oCircles_1 As Inventor.SketchCircles = Nothing
        Dim oCircles2_1 As Inventor.SketchCircles = Nothing
        Dim oCircles3_1 As Inventor.SketchCircles = Nothing
        Dim oCircles4_1 As Inventor.SketchCircles = Nothing
        Dim oCircles_2 As Inventor.SketchCircles = Nothing
        Dim oExtrude1 As Inventor.ExtrudeFeature = Nothing
        Dim oProfile As Inventor.Profile = Nothing
        Dim oSketch1_2 As Inventor.PlanarSketch = Nothing
        Dim oSketch1_3 As Inventor.PlanarSketch = Nothing
        Dim oSketch1_4 As Inventor.PlanarSketch = Nothing
        Dim oProfile2 As Inventor.Profile = Nothing
        Dim oProfile3 As Inventor.Profile = Nothing
        Dim oProfile4 As Inventor.Profile = Nothing
        Dim oProfile5 As Inventor.Profile = Nothing
        Dim oExtrude2 As Inventor.ExtrudeFeature = Nothing
        Dim oExtrude3 As Inventor.ExtrudeFeature = Nothing
        Dim oSketchPoints As Inventor.SketchPoints = Nothing
        ' Two-slot buffer reused for the endpoints of every line drawn below, so only the last
        ' pair assigned stays in it for release at the end.
        Dim oSketchP(1) As Inventor.SketchPoint
        Dim oSketchLine As Inventor.SketchLine = Nothing
        Dim oSketchLine2 As Inventor.SketchLine = Nothing
        Dim oSketchLine3 As Inventor.SketchLine = Nothing
        Dim oSketchLine4 As Inventor.SketchLine = Nothing
        Dim oSketchLine5 As Inventor.SketchLine = Nothing
        Dim oSketchLine6 As Inventor.SketchLine = Nothing
        Dim oPlane As Inventor.WorkPlane = Nothing
        Dim oSketchCircle As Inventor.SketchCircle = Nothing
        Dim oSketchArc As Inventor.SketchArc = Nothing
        Dim oWaxis As Inventor.WorkAxis = Nothing
        Dim oSketch As Inventor.PlanarSketch = Nothing
        Dim oView As Object = Nothing
        Dim oCamera As Object = Nothing
        Dim s2 As String
        Dim X As Double
        Dim Y As Double
        ' del receives the parsed number as text; the While test and the division by ten convert
        ' it back to a number.
        Dim del As String
        ' Raw text from the input box; an empty string is what Cancel returns and ends the method.
        Dim dr As String
        '@@@@@@@@@@@@@@@@@@@@@@@@@@ 
        On Error GoTo Fehler
        ' Without a running application nothing has been changed yet, so leaving here needs no
        ' reset of the project-geometry setting.
        If Not InvApp Is Nothing Then
            InvApp.Visible = True
        Else
            MsgBox(lang.GetText("msg_swnotfound"), MsgBoxStyle.OkOnly, msgboxHeadline)
            Exit Sub
        End If
        ' An active part document is reused only when it has a component definition with no
        ' features; in every other case a new part is made from the default template, so the
        ' features below never land on an existing body.
        If Inventor.DocumentTypeEnum.kPartDocumentObject = InvApp.ActiveDocumentType Then
            oPartDoc = CType(InvApp.ActiveDocument, Inventor.PartDocument)
            oCompDef = oPartDoc.ComponentDefinition
            If Not oCompDef Is Nothing Then
                If oCompDef.Features.Count <> 0 Then
                    oPartDoc = CType(InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject, Inventor.SystemOfMeasureEnum.kDefaultSystemOfMeasure, Inventor.DraftingStandardEnum.kDefault_DraftingStandard), True), Inventor.PartDocument)
                End If
            Else
                oPartDoc = CType(InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject, Inventor.SystemOfMeasureEnum.kDefaultSystemOfMeasure, Inventor.DraftingStandardEnum.kDefault_DraftingStandard), True), Inventor.PartDocument)
            End If
        Else
            oPartDoc = CType(InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject, Inventor.SystemOfMeasureEnum.kDefaultSystemOfMeasure, Inventor.DraftingStandardEnum.kDefault_DraftingStandard), True), Inventor.PartDocument)
        End If
        '' Projekt-Geometrie deaktivieren
        DeactivateProjectObjectsAsConstructionGeometry()
        oTG = InvApp.TransientGeometry
        ' Read again because oPartDoc may now be the newly added document rather than the active
        ' one.
        oCompDef = oPartDoc.ComponentDefinition
        oCol = InvApp.TransientObjects.CreateObjectCollection

        '---------Skizze auf die 3.Ebene ----------------------------.
        If InvApp.SoftwareVersion.Major > 11 Then 'For Inventor 2012
            ' Leaving any sketch in edit makes the later TryCast checks find nothing, so those
            ' branches add fresh sketches on the named work planes.
            If Not InvApp.ActiveEditObject Is Nothing Then
                If TypeOf InvApp.ActiveEditObject Is Inventor.Sketch Then
                    InvApp.ActiveEditObject.ExitEdit()
                End If
            End If
        End If

        ' Work plane 3 holds the base circle of both paths; only its radius and what follows
        ' differ by nabenindex.
        oSketch1_1 = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes.Item(3), False)
        oCircles_1 = oSketch1_1.SketchCircles

        If nabenindex = 0 Then  'für Autocreateseite!
            s2 = lang.GetText("msg_outerdiameter") & profil.d1 & lang.GetText("msg_getdiameter")
            ' The default answer is d1 minus d2, rounded to whole units, e.g. d1 = 50 and d2 = 40
            ' offer 10.
            dr = InputBox(s2, lang.GetText("msg_question"), CStr(Math.Round(profil.d1 - profil.d2, 0)), , )
            ' An empty answer, which is also what Cancel returns, leaves before any feature is
            ' built, with the setting restored and the references released.
            If dr = "" Then ResetProjectObjectsAsConstructionGeometry() : GoTo Fehler
            ' Val reads only the leading number of the tested text, so an answer such as letters
            ' alone gives 0 and lands in the loop below.
            del = Val(Allgemeines.Testdezimal(dr))
            ' Repeats the question until the value is above zero; an empty answer inside the loop
            ' also jumps to cleanup with the setting restored.
            While del <= 0
                Call MsgBox(lang.GetText("msg_radius_is"))
                s2 = lang.GetText("msg_outerdiameter") & profil.d1 & lang.GetText("msg_getdiameter")
                dr = InputBox(s2, lang.GetText("msg_question"), CStr(Math.Round(profil.d1 - profil.d2, 0)), , )
                If dr = "" Then ResetProjectObjectsAsConstructionGeometry() : GoTo Fehler
                del = Val(Allgemeines.Testdezimal(dr))
            End While
            ' Scaled by ten like every /10 length here, e.g. an answer of 10 gives Ax = 1.
            Ax = del / 10

            ' Core circle radius d2/20, the /20 being a diameter halved and scaled like the /10
            ' lengths; it is extruded ltr/10 in the negative direction from plane 3.
            oCircles_1.AddByCenterRadius(oTG.CreatePoint2d(0, 0), profil.d2 / 20) 'Nabenloch1
            oProfile = oSketch1_1.Profiles.AddForSolid()
            oExtrude1 = oCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(oProfile, profil.ltr / 10, Inventor.PartFeatureExtentDirectionEnum.kNegativeExtentDirection,
                                                                Inventor.PartFeatureOperationEnum.kJoinOperation)
            'Skizze 2 auf die 3.Ebene für Nabe anlegen'''
            If InvApp.SoftwareVersion.Major > 11 Then 'For Inventor 2012
                If TryCast(InvApp.ActiveEditObject, Inventor.Sketch) Is Nothing Then
                    oSketch1_2 = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes.Item(3), False)
                Else
                    oSketch1_2 = CType(InvApp.ActiveEditObject, Inventor.PlanarSketch)
                End If
            Else
                oSketch1_2 = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes.Item(3), False)
            End If
            oCircles2_1 = oSketch1_2.SketchCircles
            ' Collar circle at radius d1/20 on plane 3, extruded 1.5*Ax in the positive direction,
            ' the side opposite the core.
            oCircles2_1.AddByCenterRadius(oTG.CreatePoint2d(0, 0), profil.d1 / 20) 'Nabenloch1/2
            oProfile2 = oSketch1_2.Profiles.AddForSolid()
            '------------'
            oExtrude2 = oCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(oProfile2, 1.5 * Ax, Inventor.PartFeatureExtentDirectionEnum.kPositiveExtentDirection,
                                                                                Inventor.PartFeatureOperationEnum.kJoinOperation)

'Flanche mit Bolzen
            'Skizze 3 auf die X bzw. Z Ebene für Flanschen drehen um Achse'
            If InvApp.SoftwareVersion.Major > 11 Then 'For Inventor 2012
                If TryCast(InvApp.ActiveEditObject, Inventor.Sketch) Is Nothing Then
                    oSketch1_3 = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes.Item(1), False)
                Else
                    oSketch1_3 = CType(InvApp.ActiveEditObject, Inventor.PlanarSketch)
                End If
            Else
                oSketch1_3 = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes.Item(1), False)
            End If
            oCircles3_1 = oSketch1_3.SketchCircles

            ' Centre at d2/20 + Ax with radius Ax, so the circle's inner edge sits exactly on the
            ' core radius; e.g. d2 = 40 and Ax = 0.5 give a circle spanning 2 to 3 from the axis.
            oCircles3_1.AddByCenterRadius(oTG.CreatePoint2d(profil.d2 / 20 + Ax, 0), Ax) 'Bolzen für Bolzenflansch
            oSketchPoints = oSketch1_3.SketchPoints
            ' Two points 0.02 apart on the sketch's second axis through the origin; the resulting
            ' line serves only as the revolve axis, and its construction flag keeps it out of the
            ' solid profile.
            oSketchP(0) = oSketchPoints.Add(oTG.CreatePoint2d(0, 0.01), False)
            oSketchP(1) = oSketchPoints.Add(oTG.CreatePoint2d(0, -0.01), False)
            oSketchLine = oSketch1_3.SketchLines.AddByTwoPoints(oSketchP(1), oSketchP(0))
            oSketchLine.Construction = True

            ' Revolving the circle a full turn about that line and cutting yields a ring-shaped
            ' groove where the core meets the collar.
            oProfile3 = oSketch1_3.Profiles.AddForSolid()
            'Rotieren um oSketchLine
            oCompDef.Features.RevolveFeatures.AddByAngle(oProfile3, oSketchLine, 2 * Pi(), Inventor.PartFeatureExtentDirectionEnum.kPositiveExtentDirection,
                                                                Inventor.PartFeatureOperationEnum.kCutOperation)


            '----------------'
            'Skizze 3 auf die Ebene für Nabe Außenschnitt seitlich
            'und Projektion und so weiter'
            '----------------'
            If InvApp.SoftwareVersion.Major > 11 Then 'For Inventor 2012
                If TryCast(InvApp.ActiveEditObject, Inventor.Sketch) Is Nothing Then
                    If nabenindex = 0 Then
                        ' Offsetting plane 3 by 1.5*Ax puts this sketch on the collar's outer
                        ' face, so the tooth extrusion below starts flush with it; the plane is
                        ' hidden afterwards.
                        oPlane = oPartDoc.ComponentDefinition.WorkPlanes.AddByPlaneAndOffset(oPartDoc.ComponentDefinition.WorkPlanes.Item(3), 1.5 * Ax, False)
                        oSketch1_4 = oCompDef.Sketches.Add(oPlane, False)
                        oPlane.Visible = False
                    Else
                        oSketch1_4 = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes.Item(3), False)
                    End If
                Else
                    oSketch1_4 = CType(InvApp.ActiveEditObject, Inventor.PlanarSketch)
                End If
            Else
                If nabenindex = 0 Then
                    oPlane = oPartDoc.ComponentDefinition.WorkPlanes.AddByPlaneAndOffset(oPartDoc.ComponentDefinition.WorkPlanes.Item(3), 1.5 * Ax, False)
                    oSketch1_4 = oCompDef.Sketches.Add(oPlane, False)
                    oPlane.Visible = False
                Else
                    oSketch1_4 = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes.Item(3), False)
                End If
            End If

            ' The circle added here at radius d1/20 only bounds the tooth's side lines and is
            ' deleted once they are constrained to it.
            oCircles4_1 = oSketch1_4.SketchCircles
            '------------'
            oSketchCircle = oCircles4_1.AddByCenterRadius(oTG.CreatePoint2d(0, 0), profil.d1 / 20) 'Kreis2

        Else
            ' Hub blank: a circle of radius D1_Nabe/20 extruded ltr/10 in the negative direction,
            ' into which the tooth slots and the bore are later cut.
            oCircles_1.AddByCenterRadius(oTG.CreatePoint2d(0, 0), profil.D1_Nabe / 20) 'Nabenloch
            oProfile = oSketch1_1.Profiles.AddForSolid()
            oExtrude1 = oCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(oProfile, profil.ltr / 10, Inventor.PartFeatureExtentDirectionEnum.kNegativeExtentDirection,
                                                                Inventor.PartFeatureOperationEnum.kJoinOperation)

            '----------------'
            'Skizze 3 auf die Ebene für Nabe Außenschnitt seitlich 
            '----------------'
            If InvApp.SoftwareVersion.Major > 11 Then 'For Inventor 2012
                If TryCast(InvApp.ActiveEditObject, Inventor.Sketch) Is Nothing Then
                    oSketch1_4 = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes.Item(3), False)
                Else
                    oSketch1_4 = CType(InvApp.ActiveEditObject, Inventor.PlanarSketch)
                End If
            Else
                oSketch1_4 = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes.Item(3), False)
            End If

            oCircles4_1 = oSketch1_4.SketchCircles
            '------------'
            oSketchCircle = oCircles4_1.AddByCenterRadius(oTG.CreatePoint2d(0, 0), profil.d1 / 20) 'Kreis2
        End If


        'Linie unten zeichnen 2 Punkte, 3 Linien, 3 Bedingungen Horizontal,senkrecht,Endpunkte
        oSketchPoints = oSketch1_4.SketchPoints
        ' Base line through the origin from -b/20 to +b/20, the width of one tooth; e.g. b = 10
        ' gives -0.5 to 0.5.
        oSketchP(0) = oSketchPoints.Add(oTG.CreatePoint2d(-profil.b / 20, 0), False)
        oSketchP(1) = oSketchPoints.Add(oTG.CreatePoint2d(profil.b / 20, 0), False)
        oSketchLine2 = oSketch1_4.SketchLines.AddByTwoPoints(oSketchP(0), oSketchP(1))

        ' Each side line starts at a base end and points up 0.01; its free end is moved later by
        ' the coincident constraints.
        oSketchP(0) = oSketchPoints.Add(oTG.CreatePoint2d(-profil.b / 20, 0), False)
        oSketchP(1) = oSketchPoints.Add(oTG.CreatePoint2d(-profil.b / 20, 0.01), False)
        oSketchLine = oSketch1_4.SketchLines.AddByTwoPoints(oSketchP(0), oSketchP(1))
        oSketchP(0) = oSketchPoints.Add(oTG.CreatePoint2d(profil.b / 20, 0), False)
        oSketchP(1) = oSketchPoints.Add(oTG.CreatePoint2d(profil.b / 20, 0.01), False)
        oSketchLine3 = oSketch1_4.SketchLines.AddByTwoPoints(oSketchP(0), oSketchP(1))

        ' Grounding the circle, its centre and both side-line starts leaves only the side-line
        ' ends free, so the coincident constraints below move just those ends up onto the circle;
        ' with b = 10 and d1 = 50 they land at height sqrt(2.5² − 0.5²) ≈ 2.449.
        oSketch1_4.GeometricConstraints.AddGround(oSketchCircle.CenterSketchPoint)
        oSketch1_4.GeometricConstraints.AddGround(oSketchLine.StartSketchPoint)
        oSketch1_4.GeometricConstraints.AddGround(oSketchLine3.StartSketchPoint)
        oSketch1_4.GeometricConstraints.AddGround(oSketchCircle)
        oSketch1_4.GeometricConstraints.AddHorizontal(oSketchLine2, True)
        oSketch1_4.GeometricConstraints.AddPerpendicular(oSketchLine2, oSketchLine, True, True)
        '------------'
        oSketch1_4.GeometricConstraints.AddCoincident(oSketchLine.EndSketchPoint, oSketchCircle)
        '-----------'
        oSketch1_4.GeometricConstraints.AddPerpendicular(oSketchLine2, oSketchLine3, True, True)
        oSketch1_4.GeometricConstraints.AddCoincident(oSketchLine3.EndSketchPoint, oSketchCircle)

        ' The base line and side lines were built from separate points at equal positions; merging
        ' joins them into one connected chain, which the closed profile needs.
        oSketchLine.StartSketchPoint.Merge(oSketchLine2.StartSketchPoint)
        oSketchLine3.StartSketchPoint.Merge(oSketchLine2.EndSketchPoint)
        ' Item(1) is the only circle this sketch holds; removing it stops it from splitting the
        ' region, while the constrained endpoints keep their solved positions.
        oSketch1_4.SketchCircles.Item(1).Delete()

        ' Arcs run counterclockwise from start to end, so going from the right side's end to the
        ' left's passes over the top and closes a region of width b from the centre line up to
        ' radius d1/2.
        oSketchArc = oSketch1_4.SketchArcs.AddByCenterStartEndPoint(oTG.CreatePoint2d(0, 0), oSketchLine3.EndSketchPoint, oSketchLine.EndSketchPoint)

        '----------------'
        'Nabe auf die Oberfläche extrudieren und revolve
        '----------------'

        If nabenindex = 0 Then
            ' The tooth runs from the collar face back through the collar and the full core,
            ' ltr/10 + 1.5*Ax long, and is joined to the body.
            oProfile4 = oSketch1_4.Profiles.AddForSolid()
            oExtrude3 = oCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(oProfile4, profil.ltr / 10 + 1.5 * Ax, Inventor.PartFeatureExtentDirectionEnum.kNegativeExtentDirection,
                                                                Inventor.PartFeatureOperationEnum.kJoinOperation)
            'Nabe um oWaxis rotieren
            oCol.Add(oExtrude3)
            ' Work axis 3 is the axis shared by both the tooth pattern and the cone cut that
            ' follows.
            oWaxis = oCompDef.WorkAxes.Item(3)
            ' Places profil.z copies, the original counted, spread evenly over a full turn.
            oCompDef.Features.CircularPatternFeatures.Add(oCol, oWaxis, True, profil.z, 2 * Pi(),
                                                                                True, Inventor.PatternComputeTypeEnum.kIdenticalCompute)
            ' Radial distance from the core radius to Sx, e.g. d1 = 50 and d2 = 40 give 2.5 + 0.5
            ' − 2 = 1.0.
            AnzSummand = profil.d1 / 20 + profil.d1 / 100 - profil.d2 / 20
            ' Rise of a line at 30° to the radial direction across that distance, e.g. 1.0 × tan
            ' 30° ≈ 0.577.
            X = AnzSummand * Math.Tan(Pi() / 6)

            'Revolve Teil 
            Y = -(profil.ltr / 10) + X
            Dim Sx As Double

            ' Outer radius plus a fifth of itself, e.g. 2.5 + 0.5 = 3.0, so the cut reaches past
            ' the tooth tips.
            Sx = profil.d1 / 20 + profil.d1 / 100

            If InvApp.SoftwareVersion.Major > 11 Then 'For Inventor 2012
                If TryCast(InvApp.ActiveEditObject, Inventor.Sketch) Is Nothing Then
                    oSketch = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes.Item(1), False)
                Else
                    oSketch = CType(InvApp.ActiveEditObject, Inventor.PlanarSketch)
                End If
            Else
                oSketch = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes.Item(1), False)
            End If


            oSketchPoints = oSketch.SketchPoints
            ' Triangle corners: core radius at the shaft end, Sx at the shaft end, and Sx raised
            ' to Y; with ltr = 100 and the numbers above Y = −10 + 0.577 ≈ −9.423.
            oSketchP(0) = oSketchPoints.Add(oTG.CreatePoint2d(profil.d2 / 20, -profil.ltr / 10), False)
            oSketchP(1) = oSketchPoints.Add(oTG.CreatePoint2d(Sx, -profil.ltr / 10), False)
            oSketchLine4 = oSketch.SketchLines.AddByTwoPoints(oSketchP(0), oSketchP(1))

            oSketchP(0) = oSketchPoints.Add(oTG.CreatePoint2d(Sx, -profil.ltr / 10), False)
            oSketchP(1) = oSketchPoints.Add(oTG.CreatePoint2d(Sx, Y), False)
            oSketchLine5 = oSketch.SketchLines.AddByTwoPoints(oSketchP(0), oSketchP(1))

            oSketchP(0) = oSketchPoints.Add(oTG.CreatePoint2d(Sx, Y), False)
            oSketchP(1) = oSketchPoints.Add(oTG.CreatePoint2d(profil.d2 / 20, -profil.ltr / 10), False)
            oSketchLine6 = oSketch.SketchLines.AddByTwoPoints(oSketchP(0), oSketchP(1))

            ' Each corner was added twice as separate points; the merges close the triangle into
            ' one loop for the profile.
            oSketchLine4.EndSketchPoint.Merge(oSketchLine5.StartSketchPoint)
            oSketchLine5.EndSketchPoint.Merge(oSketchLine6.StartSketchPoint)
            oSketchLine6.EndSketchPoint.Merge(oSketchLine4.StartSketchPoint)

            oProfile5 = oSketch.Profiles.AddForSolid()

            ' Revolving the triangle about work axis 3 and cutting removes a 30° conical ring from
            ' the tooth ends at the shaft end.
            oCompDef.Features.RevolveFeatures.AddByAngle(oProfile5, oWaxis, 2 * Pi(), Inventor.PartFeatureExtentDirectionEnum.kPositiveExtentDirection,
                                                                Inventor.PartFeatureOperationEnum.kCutOperation)
        Else

            ' Here the same tooth outline is cut through the hub length, producing a slot rather
            ' than a tooth.
            oProfile4 = oSketch1_4.Profiles.AddForSolid()
            oExtrude3 = oCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(oProfile4, profil.ltr / 10, Inventor.PartFeatureExtentDirectionEnum.kNegativeExtentDirection,
                                                                Inventor.PartFeatureOperationEnum.kCutOperation)

            'Nabe um oWaxis um 360 rotieren zM Achse 3

            oCol.Add(oExtrude3)
            oWaxis = oCompDef.WorkAxes.Item(3)
            ' profil.z slots result, spread over a full turn like the shaft's teeth.
            oCompDef.Features.CircularPatternFeatures.Add(oCol, oWaxis, True, profil.z, 2 * Pi(),
                                                                                True, Inventor.PatternComputeTypeEnum.kIdenticalCompute)
            If InvApp.SoftwareVersion.Major > 11 Then 'For Inventor 2012
                If TryCast(InvApp.ActiveEditObject, Inventor.Sketch) Is Nothing Then
                    oSketch = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes.Item(3), False)
                Else
                    oSketch = CType(InvApp.ActiveEditObject, Inventor.PlanarSketch)
                End If
            Else
                oSketch = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes.Item(3), False)
            End If
            oCircles_2 = oSketch.SketchCircles


            ' Bore at radius d2/20 cut through the full hub length ltr/10.
            oCircles_2.AddByCenterRadius(oTG.CreatePoint2d(0, 0), profil.d2 / 20) 'Nabenloch1
            oProfile5 = oSketch.Profiles.AddForSolid()
            oCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(oProfile5, profil.ltr / 10, Inventor.PartFeatureExtentDirectionEnum.kNegativeExtentDirection,
                                                                Inventor.PartFeatureOperationEnum.kCutOperation)

        End If

        ' oExtrude3 is the joined tooth on the shaft path and the first slot cut on the hub path.
        Call SavedatatoCAD(InvApp, oPartDoc, oExtrude3, profil.XML_Data)

        ' The orientation takes effect only after Apply, and Fit then frames the part.
        oView = InvApp.ActiveView
        oCamera = oView.Camera
        oCamera.ViewOrientationType = Inventor.ViewOrientationTypeEnum.kIsoTopLeftViewOrientation
        oCamera.Apply()
        InvApp.ActiveView.Fit(True)
        InvApp.ActiveView.Update()
        ' Projekt-Geometrie reaktivieren.
        ResetProjectObjectsAsConstructionGeometry()

' This point is reached by falling through after success, from a cancelled bolt question and
' through On Error on any failure, so the references below are released on all paths. A failure
' is shown and the setting restored. The Nothing checks cover variables the path taken never
' assigned.
Fehler:
        ' Err.Number is non-zero only when the jump came from On Error; a successful run and a
        ' cancelled question arrive with it at zero.
        If Err.Number <> 0 Then
            MsgBox(Err.Description, , msgboxHeadline)
            ResetProjectObjectsAsConstructionGeometry()
        End If
        ' Each reference is released and cleared once; objects from the path not taken are still
        ' Nothing and are skipped.
        If oPartDoc IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oPartDoc) : oPartDoc = Nothing
        If oTG IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oTG) : oTG = Nothing
        If oCompDef IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oCompDef) : oCompDef = Nothing
        If oCol IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oCol) : oCol = Nothing
        If oSketch1_1 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketch1_1) : oSketch1_1 = Nothing
        If oCircles_1 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oCircles_1) : oCircles_1 = Nothing
        If oCircles2_1 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oCircles2_1) : oCircles2_1 = Nothing
        If oCircles3_1 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oCircles3_1) : oCircles3_1 = Nothing
        If oCircles4_1 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oCircles4_1) : oCircles4_1 = Nothing
        If oCircles_2 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oCircles_2) : oCircles_2 = Nothing
        If oExtrude1 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oExtrude1) : oExtrude1 = Nothing
        If oProfile IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oProfile) : oProfile = Nothing
        If oSketch1_2 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketch1_2) : oSketch1_2 = Nothing
        If oSketch1_3 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketch1_3) : oSketch1_3 = Nothing
        If oSketch1_4 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketch1_4) : oSketch1_4 = Nothing
        If oProfile2 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oProfile2) : oProfile2 = Nothing
        If oProfile3 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oProfile3) : oProfile3 = Nothing
        If oProfile4 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oProfile4) : oProfile4 = Nothing
        If oProfile5 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oProfile5) : oProfile5 = Nothing
        If oExtrude2 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oExtrude2) : oExtrude2 = Nothing
        If oExtrude3 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oExtrude3) : oExtrude3 = Nothing
        If oSketchPoints IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchPoints) : oSketchPoints = Nothing
        If oSketchLine IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchLine) : oSketchLine = Nothing
        If oSketchLine3 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchLine3) : oSketchLine3 = Nothing
        If oSketchLine2 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchLine2) : oSketchLine2 = Nothing
        If oSketchLine4 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchLine4) : oSketchLine4 = Nothing
        If oSketchLine5 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchLine5) : oSketchLine5 = Nothing
        If oSketchLine6 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchLine6) : oSketchLine6 = Nothing
        If oPlane IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oPlane) : oPlane = Nothing
        If oSketchCircle IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchCircle) : oSketchCircle = Nothing
        If oSketchArc IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchArc) : oSketchArc = Nothing
        If oWaxis IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oWaxis) : oWaxis = Nothing
        If oSketch IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketch) : oSketch = Nothing
        If oView IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oView) : oView = Nothing
        If oCamera IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oCamera) : oCamera = Nothing
        ' Only the two points left from the last line drawn are still referenced here; earlier
        ' pairs were overwritten without release.
        If oSketchP IsNot Nothing Then
            For i As Integer = 0 To oSketchP.Length - 1
                If oSketchP(i) IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchP(i)) : oSketchP(i) = Nothing
            Next
            oSketchP = Nothing
        End If

    End Sub

End Module
