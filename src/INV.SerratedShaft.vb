' Builds a serrated shaft or hub as an Inventor part from the module-level profil record:
' nabenindex 0 gives the shaft, any other value the hub. It first adjusts profil's two diameters
' and works out, by plane trigonometry, the end points of one tooth flank in centimetres, before
' it touches the shared InvApp instance. It then picks or creates a part document, draws a base
' body and sketches a single tooth outline, which is joined for the shaft and cut as a gap for the
' hub. That one feature is repeated profil.z times around the third work axis.
' DeactivateProjectObjectsAsConstructionGeometry runs before modelling and
' ResetProjectObjectsAsConstructionGeometry runs on both the success and the error path, and each
' object local still set at the end is released.
Option Strict Off
Option Explicit On 

Imports Inventor

Imports System.Reflection
Imports System.Runtime.InteropServices


Partial Module INV

    ''' <summary>
    ''' Inputs come from profil rather than from the parameters: d1, d2, z, ltr, ownInput, d5,
    ''' D1_Nabe and XML_Data are read, and d1 and d2 are written back. nabenindex is only compared
    ''' with 0. Lengths in profil are treated as millimetres and divided by 10, or by 20 for a
    ''' radius, before they reach Inventor.
    ''' </summary>
    Public Sub Swprofil(ByRef Typ As Short, ByRef nabenindex As Short)

        Dim oPartDoc As PartDocument = Nothing
        Dim oCompDef As PartComponentDefinition = Nothing
        Dim oTG As TransientGeometry = Nothing
        Dim oBodies As ObjectCollection = Nothing

        Dim oSketch As PlanarSketch = Nothing
        Dim oSketchCircles As SketchCircles = Nothing
        Dim oSketchCircles_cutui As SketchCircles = Nothing
        Dim oSketchCircles2_cutui As SketchCircles = Nothing
        Dim oProfile As Profile = Nothing
        Dim oProfile1_cutui As Profile = Nothing
        Dim oProfile2_cutui As Profile = Nothing
        Dim oProfile1 As Profile = Nothing
        Dim oExtrudeDef As ExtrudeFeature = Nothing
        Dim oExtrudeDef1_cutui As ExtrudeFeature = Nothing
        Dim oExtrudeDef2_cutui As ExtrudeFeature = Nothing
        Dim oExtrudeDef1 As ExtrudeFeature = Nothing

        Dim oSketch_cutui As PlanarSketch = Nothing
        Dim oSketch2_cutui As PlanarSketch = Nothing
        Dim oSketch1 As PlanarSketch = Nothing

        Dim oSketchPoints2 As SketchPoints = Nothing
        Dim oSketchPoints1 As SketchPoints = Nothing
        ' Two-slot arrays reused for every pair of points. Each Add overwrites a slot, so at the
        ' end they hold only the last pair written, and that pair is what the release loops see.
        Dim oSketchPoint2(1) As SketchPoint
        Dim oSketchPoint As SketchPoint = Nothing
        Dim oSketchPoint1(1) As SketchPoint
        Dim oSketchLine As SketchLine = Nothing
        Dim oSketchLine1 As SketchLine = Nothing
        Dim oSketchLine6 As SketchLine = Nothing
        Dim oSketchLine2 As SketchLine = Nothing
        Dim oSketchLine3 As SketchLine = Nothing
        Dim oSketchLine4 As SketchLine = Nothing
        Dim oSketchLine7 As SketchLine = Nothing
        Dim oSketchLine5 As SketchLine = Nothing
        Dim oSketchLinemitte As SketchLine = Nothing
        Dim oWorkPlane As WorkPlane = Nothing
        Dim oSketchArc As SketchArc = Nothing
        Dim oSketchArc1 As SketchArc = Nothing
        Dim oSketchArc2 As SketchArc = Nothing
        Dim oSketchArc3 As SketchArc = Nothing
        Dim oWorkAxis As WorkAxis = Nothing

        Dim oView As Object = Nothing
        Dim oCamera As Object = Nothing


        Dim Mittelpunkt_abstand, radius_d2, radius_d1, Zahnkopfdurchmesser, beta As Double
        Dim ptk_3_2d(1) As Double
        Dim ptk_4_2d(1) As Double
        Dim ptk_3_2d_neu(1) As Double

        Dim dSinus_pi As Double
        Dim dCosinus_pi As Double
        Dim beta_Radius_Nummer As Double
        Dim halbtellerwinkel_unten, halbtellerwinkel_oben As Double
        Dim halbtellerwinkel_oben_unten As Double
        Dim Winkel_oben_unten As Double
        Dim unten As Double
        Dim Punkt_y As Double
        Dim Punkt_x As Double
        Dim dr_strecke As Double
        Dim halbtellerwinkel_unten_oben As Double
        Dim differenz_y, differenz_x, sinusWert, grundkreis_punkt As Double
        Dim x As Double
        Dim y As Double
        Dim nausengrundkreis_unten As Double
        Dim nausengrundkreis_oben As Double
        Dim strecke1 As Double

        ' Any runtime error jumps to Fehler. There the message is shown, and control then falls
        ' through into the raus release block.
        On Error GoTo Fehler


        '   Abzüge wenn absolute Verzahnung vorliegt

        If profil.d2 <= 6 Then
        ElseIf profil.d2 <= 10 Then
            ' Each band adds a fixed allowance to d2 in place, e.g. 25 becomes 25.365. Values up
            ' to 6 and above 65 are left as they are. Because the result is stored back into
            ' profil, a second call on the same record shifts d2 again.
            profil.d2 += 0.325
        ElseIf profil.d2 <= 18 Then
            profil.d2 += 0.345
        ElseIf profil.d2 <= 30 Then
            profil.d2 += 0.365
        ElseIf profil.d2 <= 40 Then
            profil.d2 += 0.39
        ElseIf profil.d2 <= 50 Then
            profil.d2 += 0.4
        ElseIf profil.d2 <= 65 Then
            profil.d2 += 0.435
        End If

        ' Same bands as for d2, but the allowance is subtracted from d1, e.g. 22 becomes 21.635.
        ' The band is chosen from the value before the change.
        If profil.d1 <= 6 Then
        ElseIf profil.d1 <= 10 Then
            profil.d1 -= 0.325
        ElseIf profil.d1 <= 18 Then
            profil.d1 -= 0.345
        ElseIf profil.d1 <= 30 Then
            profil.d1 -= 0.365
        ElseIf profil.d1 <= 40 Then
            profil.d1 -= 0.39
        ElseIf profil.d1 <= 50 Then
            profil.d1 -= 0.4
        ElseIf profil.d1 <= 65 Then
            profil.d1 -= 0.435
        End If

        '   Radien und strecken ausrechnen für drehteil
        If profil.ownInput Then
            ' With ownInput the centre point lies at the mean of the two radii, e.g. (21.635 +
            ' 25.365) / 4 = 11.75 mm. Otherwise half of d5 is used.
            Mittelpunkt_abstand = (profil.d1 + profil.d2) / 4
        Else
            Mittelpunkt_abstand = profil.d5 / 2
        End If
        radius_d2 = profil.d2 / 2
        radius_d1 = profil.d1 / 2
        ' For z = 20 this is 355.5°. Later code uses only 360 minus this value, which is 90/z
        ' again, either doubled (180/z, half a pitch) or quadrupled (360/z, one full pitch).
        halbtellerwinkel_unten_oben = 360 - (90 / profil.z)

        halbtellerwinkel_unten = 90 / profil.z
        ' dSinus_pi and dCosinus_pi are the x and y, in cm, of the centre point at distance
        ' Mittelpunkt_abstand and at an angle of 90/z measured from the y axis. For 11.75 mm and
        ' 4.5° they come to about 0.0922 and 1.1714.
        dSinus_pi = Mittelpunkt_abstand * System.Math.Sin((halbtellerwinkel_unten * Allgemeines.Pi()) / 180) / 10
        dCosinus_pi = Mittelpunkt_abstand * System.Math.Cos((halbtellerwinkel_unten * Allgemeines.Pi()) / 180) / 10
        ' The flank angle W depends on the already adjusted d1: it is 60° below 60 mm and 55°
        ' otherwise.
        If profil.d1 < 60 Then
            Winkel_oben_unten = 60
        Else
            Winkel_oben_unten = 55
        End If

        ' Law of sines in the triangle made of the origin, the centre point at Mittelpunkt_abstand
        ' and the flank's hit on the radius_d1 circle. Math.Asin returns NaN if the ratio leaves [-1,
        ' 1].
        sinusWert = Mittelpunkt_abstand / radius_d1 * System.Math.Sin(((180 - Winkel_oben_unten / 2) + halbtellerwinkel_unten) * Allgemeines.Pi() / 180)
        ' The principal arcsine, in degrees, is the angle at the hit point. The next line keeps
        ' the angle left at the origin, because the angle at the centre point is 180 − W/2 +
        ' halbtellerwinkel_unten and the three angles sum to 180°.
        halbtellerwinkel_oben = System.Math.Asin(sinusWert) * 180 / Allgemeines.Pi()
        beta_Radius_Nummer = (Winkel_oben_unten / 2) - halbtellerwinkel_oben - halbtellerwinkel_unten


        ' Law of cosines gives the flank length from the centre point out to the radius_d1 circle. The
        ' /10 below converts mm to the cm units the Inventor API uses.
        unten = System.Math.Sqrt((Mittelpunkt_abstand ^ 2) + (radius_d1 ^ 2) - (2 * Mittelpunkt_abstand * radius_d1 * System.Math.Cos(beta_Radius_Nummer * Allgemeines.Pi() / 180)))

        ' Allgemeines.Pi()/(360/W) equals W/2 in radians, e.g. π/6 (30°) for W = 60. The flank
        ' therefore leans at half the profile angle. The first point lies on the radius_d1 circle and
        ' the second, below, on the radius_d2 circle, on opposite sides of the centre point.
        Punkt_x = dSinus_pi + (unten * System.Math.Sin(Allgemeines.Pi() / (360 / Winkel_oben_unten))) / 10
        Punkt_y = dCosinus_pi + (unten * System.Math.Cos(Allgemeines.Pi() / (360 / Winkel_oben_unten))) / 10


        ' This is the second triangle, for the radius_d2 circle. The angle at the centre point is
        ' now W/2 − halbtellerwinkel_unten, because the flank is followed in the opposite
        ' direction from there.
        halbtellerwinkel_oben = (Winkel_oben_unten / 2) - halbtellerwinkel_unten
        sinusWert = Mittelpunkt_abstand / radius_d2 * System.Math.Sin(halbtellerwinkel_oben * Allgemeines.Pi() / 180)
        ' 180° minus the arcsine takes the obtuse solution of the sine law for the angle at the
        ' hit point. beta_Radius_Nummer is again the angle left at the origin.
        halbtellerwinkel_oben_unten = 180 - System.Math.Asin(sinusWert) * 180 / Allgemeines.Pi()
        beta_Radius_Nummer = 180 - halbtellerwinkel_oben_unten - halbtellerwinkel_oben

        ' The law of cosines gives the distance from the centre point to the radius_d2 circle.
        ' Subtracting it along the flank direction gives the flank's other end, with x in
        ' nausengrundkreis_unten and y in nausengrundkreis_oben.
        unten = System.Math.Sqrt((Mittelpunkt_abstand ^ 2) + (radius_d2 ^ 2) - (2 * Mittelpunkt_abstand * radius_d2 * System.Math.Cos(beta_Radius_Nummer * Allgemeines.Pi() / 180)))
        nausengrundkreis_unten = dSinus_pi - (unten * System.Math.Sin(Allgemeines.Pi() / (360 / Winkel_oben_unten))) / 10
        nausengrundkreis_oben = dCosinus_pi - (unten * System.Math.Cos(Allgemeines.Pi() / (360 / Winkel_oben_unten))) / 10


        ' dr_strecke is where the normal to the flank through the end point (x, y) crosses the y
        ' axis: stepping along that normal until x reaches 0 raises y by x·tan(W/2). A circle
        ' centred there and passing through (x, y) is therefore tangent to the flank at that
        ' point.
        dr_strecke = nausengrundkreis_oben + (nausengrundkreis_unten * System.Math.Tan(Allgemeines.Pi() / (360 / Winkel_oben_unten)))
        ' Subtracting that circle's radius, the distance from (0, dr_strecke) to (x, y), from its
        ' centre height gives its lower crossing with the y axis. The shaft's core disc and the
        ' fillet arc oSketchArc2 both start from this value.
        grundkreis_punkt = dr_strecke - System.Math.Sqrt((nausengrundkreis_unten ^ 2) + (dr_strecke - nausengrundkreis_oben) ^ 2)
        ' This value is scaled from the end point's x in cm. Below it sets the groove circle's
        ' radius, and 1.2 times it sets the extent of the d1/20 disc and the offset of the shaft's
        ' tooth sketch plane.
        Zahnkopfdurchmesser = 30 * nausengrundkreis_unten


        'Inventor aufrufen
        If InvApp IsNot Nothing Then
            'Inventor anzeigen
            InvApp.Visible = True
        Else
            'Wenn Inventor nicht geladen ist
            MsgBox(lang.GetText("msg_swnotfound"), , msgboxHeadline)
            ' Nothing in Inventor has been touched yet, so this exit leaves only the changed
            ' profil diameters behind.
            Exit Sub
        End If

        'In der aktuellen Datei auf vorhandene Geometrie überprüfen
        If InvApp.ActiveDocumentType = DocumentTypeEnum.kPartDocumentObject Then
            ' An open part is reused only when its component definition exists and has no
            ' features. A part with features, or any other document type, leads to a new visible
            ' part built from the default part template.
            oPartDoc = InvApp.ActiveDocument

            oCompDef = oPartDoc.ComponentDefinition

            If oCompDef Is Nothing Then
                oPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject), True)
            Else
                If oCompDef.Features.Count <> 0 Then
                    oPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject), True)
                End If
            End If
        Else
            oPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject), True)

        End If

        ' Reset Project
        DeactivateProjectObjectsAsConstructionGeometry()

        oTG = InvApp.TransientGeometry
        ' oCompDef is read again because oPartDoc may have been replaced by a new document above,
        ' and the earlier value would belong to the old part.
        oCompDef = oPartDoc.ComponentDefinition

        ' Collects the tooth feature that the circular pattern at the end repeats. Each branch
        ' adds exactly one feature, oExtrudeDef1.
        oBodies = InvApp.TransientObjects.CreateObjectCollection

        'Welle


        'sonderlocke muss erst beendet werden sonst stürzt der invetor ab
        If InvApp.SoftwareVersion.Major > 11 Then
            If TypeOf InvApp.ActiveEditObject Is Sketch Then
                InvApp.ActiveEditObject.ExitEdit()
            End If
        End If

        ' Base sketch on the third origin work plane, which in Inventor's origin order is the XY
        ' plane, normal to the third work axis used for the pattern.
        oSketch = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes(3), False)
        oSketchCircles = oSketch.SketchCircles

        If nabenindex = 0 Then
            ' Shaft core: a disc of radius grundkreis_punkt plus 0.0001 cm, extruded ltr/10 cm in
            ' the negative direction, so it reaches just past the point (0, grundkreis_punkt)
            ' where each tooth outline starts.
            oSketchCircles.AddByCenterRadius(oTG.CreatePoint2d(0, 0), grundkreis_punkt + 0.0001)
            oProfile = oSketch.Profiles.AddForSolid
            oExtrudeDef = oCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(oProfile, profil.ltr / 10, PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kJoinOperation)


            'Nut
            If InvApp.SoftwareVersion.Major > 11 Then
                ' On newer versions a sketch that is already in edit mode receives the d1/20
                ' circle. Otherwise a new sketch is made on the third origin plane.
                If TypeOf InvApp.ActiveEditObject Is Sketch = False Then
                    oSketch_cutui = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes(3), False)
                Else
                    oSketch_cutui = InvApp.ActiveEditObject
                End If
            Else
                oSketch_cutui = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes(3), False)
            End If

            oSketchCircles_cutui = oSketch_cutui.SketchCircles
            oSketchCircles_cutui.AddByCenterRadius(oTG.CreatePoint2d(0, 0), profil.d1 / 20)
            oProfile1_cutui = oSketch_cutui.Profiles.AddForSolid
            ' This disc of radius d1/20 cm is joined in the positive direction, on the opposite
            ' side of the plane from the core, and is 1.2·Zahnkopfdurchmesser thick.
            oExtrudeDef1_cutui = oCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(oProfile1_cutui, 1.2 * Zahnkopfdurchmesser, PartFeatureExtentDirectionEnum.kPositiveExtentDirection, PartFeatureOperationEnum.kJoinOperation)

            If InvApp.SoftwareVersion.Major > 11 Then
                If TypeOf InvApp.ActiveEditObject Is Sketch = False Then
                    oSketch2_cutui = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes(1), False)
                Else
                    oSketch2_cutui = InvApp.ActiveEditObject
                End If
            Else
                oSketch2_cutui = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes(1), False)
            End If

            oSketchCircles2_cutui = oSketch2_cutui.SketchCircles
            ' Circle of radius Zahnkopfdurchmesser whose centre lies grundkreis_punkt +
            ' Zahnkopfdurchmesser along sketch x, so its nearest point is grundkreis_punkt from
            ' the sketch's y axis.
            oSketchCircles2_cutui.AddByCenterRadius(oTG.CreatePoint2d(grundkreis_punkt + Zahnkopfdurchmesser, 0), Zahnkopfdurchmesser)
            oSketchPoints2 = oSketch2_cutui.SketchPoints
            oSketchPoint2(0) = oSketchPoints2.Add(oTG.CreatePoint2d(0, 0.01))
            oSketchPoint2(1) = oSketchPoints2.Add(oTG.CreatePoint2d(0, -0.01))
            ' A 0.02 cm construction line through the origin along sketch y serves only as the
            ' revolve axis. Setting Construction keeps it out of the profile.
            oSketchLine = oSketch2_cutui.SketchLines.AddByTwoPoints(oSketchPoint2(1), oSketchPoint2(0))
            oSketchLine.Construction = True
            oProfile2_cutui = oSketch2_cutui.Profiles.AddForSolid
            ' Revolving the circle a full turn (2π rad) about that line as a cut removes a ring
            ' whose inner edge lies grundkreis_punkt from the axis.
            oCompDef.Features.RevolveFeatures.AddByAngle(oProfile2_cutui, oSketchLine, 2 * Allgemeines.Pi(), PartFeatureExtentDirectionEnum.kPositiveExtentDirection, PartFeatureOperationEnum.kCutOperation)
        Else
            ' Hub base: two concentric circles of radius radius_d2/10 and D1_Nabe/20 cm. The
            ' profile is the area between them, extruded ltr/10 cm in the negative direction.
            oSketchCircles.AddByCenterRadius(oTG.CreatePoint2d(0, 0), radius_d2 / 10)
            oSketchCircles.AddByCenterRadius(oTG.CreatePoint2d(0, 0), profil.D1_Nabe / 20)
            oProfile = oSketch.Profiles.AddForSolid
            oExtrudeDef = oCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(oProfile, profil.ltr / 10, PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kJoinOperation)
        End If
        'Zahn, der freigestellt wird
        If InvApp.SoftwareVersion.Major > 11 Then
            ' Picks the plane for the tooth sketch. For the shaft it is a hidden work plane offset
            ' 1.2·Zahnkopfdurchmesser from the third origin plane, level with the far face of the
            ' d1/20 disc. For the hub it is the origin plane itself. On newer versions a sketch
            ' already in edit mode is used for either branch.
            If TypeOf InvApp.ActiveEditObject Is Sketch = False Then
                If nabenindex = 0 Then
                    oWorkPlane = oPartDoc.ComponentDefinition.WorkPlanes.AddByPlaneAndOffset((oPartDoc.ComponentDefinition.WorkPlanes(3)), 1.2 * Zahnkopfdurchmesser, False)
                    oSketch1 = oCompDef.Sketches.Add(oWorkPlane, False)
                    oWorkPlane.Visible = False
                Else
                    oSketch1 = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes(3), False)
                End If
            Else
                oSketch1 = InvApp.ActiveEditObject
            End If
        Else
            If nabenindex = 0 Then
                oWorkPlane = oPartDoc.ComponentDefinition.WorkPlanes.AddByPlaneAndOffset((oPartDoc.ComponentDefinition.WorkPlanes(3)), 1.2 * Zahnkopfdurchmesser, False)
                oSketch1 = oCompDef.Sketches.Add(oWorkPlane, False)
                oWorkPlane.Visible = False
            Else
                oSketch1 = oCompDef.Sketches.Add(oPartDoc.ComponentDefinition.WorkPlanes(3), False)
            End If
        End If

        oSketchPoints1 = oSketch1.SketchPoints
        ' The flank line oSketchLine1 runs from (Punkt_x, Punkt_y) to the radius_d2 end. Its start
        ' and end are the points the merge lists below connect to.
        oSketchPoint1(0) = oSketchPoints1.Add(oTG.CreatePoint2d(nausengrundkreis_unten, nausengrundkreis_oben))
        oSketchPoint1(1) = oSketchPoints1.Add(oTG.CreatePoint2d(Punkt_x, Punkt_y))
        oSketchLine1 = oSketch1.SketchLines.AddByTwoPoints(oSketchPoint1(1), oSketchPoint1(0))
        oSketchPoint1(0) = oSketchPoints1.Add(oTG.CreatePoint2d(0, 0))
        ' Grounding the origin point fixes it, so the symmetry constraints added below solve
        ' relative to a fixed origin.
        oSketch1.GeometricConstraints.AddGround(oSketchPoint1(0))

        ' This point lies on the d1/20 circle at 2·(360 − halbtellerwinkel_unten_oben) = 180/z
        ' degrees from the y axis, e.g. 9° for z = 20. The construction line from the origin
        ' through it is the tooth's symmetry line at half a pitch.
        oSketchPoint1(1) = oSketchPoints1.Add(oTG.CreatePoint2d(profil.d1 / 20 * System.Math.Sin((2 * (360 - halbtellerwinkel_unten_oben) * Allgemeines.Pi() / 180)), profil.d1 / 20 * System.Math.Cos(2 * (360 - halbtellerwinkel_unten_oben) * Allgemeines.Pi() / 180)))

        oSketchLinemitte = oSketch1.SketchLines.AddByTwoPoints(oSketchPoint1(1), oSketchPoint1(0))
        oSketchLinemitte.Construction = True

        ' The chord from (0, r) to the 180/z point on the circle of radius r = d1/20 has length
        ' 2r·sin(90/z), so strecke1/r depends only on z. For z = 20 the ratio is 0.1569, Asin
        ' gives 0.1576 rad, and beta = π/2 − 0.1576 ≈ 1.4132 rad.
        differenz_x = profil.d1 / 20 * System.Math.Sin((2 * (360 - halbtellerwinkel_unten_oben) * Allgemeines.Pi() / 180))
        differenz_y = profil.d1 / 20 - (profil.d1 / 20 * System.Math.Cos((2 * (360 - halbtellerwinkel_unten_oben) * Allgemeines.Pi()) / 180))

        strecke1 = System.Math.Sqrt((differenz_x * differenz_x) + (differenz_y * differenz_y))
        beta = System.Math.Asin(strecke1 / (profil.d1 / 20))
        beta = (System.Math.PI / 2) - beta


        ' SpiegelPunkt returns a two-element array from a point and beta. Its result becomes the
        ' counterpart end of oSketchLine6.
        ptk_3_2d = SpiegelPunkt(nausengrundkreis_unten, nausengrundkreis_oben, beta)

        oSketchPoint1(0) = oSketchPoints1.Add(oTG.CreatePoint2d(ptk_3_2d(0), ptk_3_2d(1)))


        ptk_3_2d = SpiegelPunkt(Punkt_x, Punkt_y, beta)

        oSketchPoint1(1) = oSketchPoints1.Add(oTG.CreatePoint2d(ptk_3_2d(0), ptk_3_2d(1)))


        ' oSketchLine6 starts at the counterpart of the radius_d2 end and ends at the counterpart
        ' of (Punkt_x, Punkt_y), so it runs opposite to oSketchLine1. The merge lists below depend
        ' on that orientation.
        oSketchLine6 = oSketch1.SketchLines.AddByTwoPoints(oSketchPoint1(0), oSketchPoint1(1))

        oSketchPoint = oSketchPoints1.Add(oTG.CreatePoint2d(0, 0))
        ' Symmetry about oSketchLinemitte plus equal length tie the two flanks together, so the
        ' solver keeps them as a mirrored pair.
        oSketch1.GeometricConstraints.AddSymmetry(oSketchLine1, oSketchLine6, oSketchLinemitte)
        oSketch1.GeometricConstraints.AddEqualLength(oSketchLine1, oSketchLine6)

        ' The shaft outline, in merge order, is: d1 arc, flank, fillet arc, short drop, chord one
        ' pitch along, rise, mirrored fillet, mirrored flank, mirrored d1 arc.
        If nabenindex = 0 Then
            'bogen teil
            oSketchArc = oSketch1.SketchArcs.AddByCenterStartEndPoint(oTG.CreatePoint2d(0, 0), oTG.CreatePoint2d(profil.d1 / 20 * System.Math.Sin((2 * (360 - halbtellerwinkel_unten_oben) * Allgemeines.Pi() / 180)), profil.d1 / 20 * System.Math.Cos(2 * (360 - halbtellerwinkel_unten_oben) * Allgemeines.Pi() / 180)), oTG.CreatePoint2d(Punkt_x, Punkt_y), True)

            ptk_4_2d = SpiegelPunkt(profil.d1 / 20 * System.Math.Sin((2 * (360 - halbtellerwinkel_unten_oben) * Allgemeines.Pi() / 180)), profil.d1 / 20 * System.Math.Cos(2 * (360 - halbtellerwinkel_unten_oben) * Allgemeines.Pi() / 180), beta)

            ' ptk_3_2d still holds the counterpart of (Punkt_x, Punkt_y) from the earlier
            ' SpiegelPunkt call, so this arc runs from the mirrored flank's end to the mirrored
            ' half-pitch point.
            oSketchArc1 = oSketch1.SketchArcs.AddByCenterStartEndPoint(oTG.CreatePoint2d(0, 0), oTG.CreatePoint2d(ptk_3_2d(0), ptk_3_2d(1)), oTG.CreatePoint2d(ptk_4_2d(0), ptk_4_2d(1)), True)

            oSketch1.GeometricConstraints.AddSymmetry(oSketchArc, oSketchArc1, oSketchLinemitte)

            ' Fillet arc centred at (0, dr_strecke), running from (0, grundkreis_punkt) to the
            ' flank's radius_d2 end. Because of how dr_strecke is built, it meets the flank
            ' tangentially there.
            oSketchArc2 = oSketch1.SketchArcs.AddByCenterStartEndPoint(oTG.CreatePoint2d(0, dr_strecke), oTG.CreatePoint2d(0, grundkreis_punkt), oTG.CreatePoint2d(nausengrundkreis_unten, nausengrundkreis_oben), True)


            ' The fillet's centre and both ends go through SpiegelPunkt. Start and end swap roles
            ' in the call below, so the mirrored arc keeps the counter-clockwise sense.
            ptk_3_2d = SpiegelPunkt(0, dr_strecke, beta)
            ptk_4_2d = SpiegelPunkt(0, grundkreis_punkt, beta)
            ptk_3_2d_neu = SpiegelPunkt(nausengrundkreis_unten, nausengrundkreis_oben, beta)

            oSketchArc3 = oSketch1.SketchArcs.AddByCenterStartEndPoint(oTG.CreatePoint2d(ptk_3_2d(0), ptk_3_2d(1)), oTG.CreatePoint2d(ptk_3_2d_neu(0), ptk_3_2d_neu(1)), oTG.CreatePoint2d(ptk_4_2d(0), ptk_4_2d(1)), True)
            oSketch1.GeometricConstraints.AddSymmetry(oSketchArc2, oSketchArc3, oSketchLinemitte)

            ''Senkrechte Gerade

            oSketchPoint1(0) = oSketchPoints1.Add(oTG.CreatePoint2d(0, grundkreis_punkt))
            ' A 0.05 cm drop straight down the y axis from grundkreis_punkt.
            oSketchPoint1(1) = oSketchPoints1.Add(oTG.CreatePoint2d(0, grundkreis_punkt - 0.05))
            oSketchLine2 = oSketch1.SketchLines.AddByTwoPoints(oSketchPoint1(0), oSketchPoint1(1))

            oSketchPoint1(0) = oSketchPoints1.Add(oTG.CreatePoint2d(0, grundkreis_punkt - 0.05))
            ' Both points lie at 4·(360 − halbtellerwinkel_unten_oben) = 360/z degrees, one full
            ' pitch from the y axis (18° for z = 20). oSketchLine4 is a chord at radius
            ' grundkreis_punkt − 0.05, and oSketchLine5 rises back to radius grundkreis_punkt,
            ' where it is merged with arc3's end.
            oSketchPoint1(1) = oSketchPoints1.Add(oTG.CreatePoint2d((grundkreis_punkt - 0.05) * System.Math.Sin(((4 * (360 - halbtellerwinkel_unten_oben)) * Allgemeines.Pi()) / 180), (grundkreis_punkt - 0.05) * System.Math.Cos(((4 * (360 - halbtellerwinkel_unten_oben)) * Allgemeines.Pi()) / 180)))
            oSketchLine4 = oSketch1.SketchLines.AddByTwoPoints(oSketchPoint1(0), oSketchPoint1(1))

            oSketchPoint1(0) = oSketchPoints1.Add(oTG.CreatePoint2d((grundkreis_punkt - 0.05) * System.Math.Sin(((4 * (360 - halbtellerwinkel_unten_oben)) * Allgemeines.Pi()) / 180), (grundkreis_punkt - 0.05) * System.Math.Cos(((4 * (360 - halbtellerwinkel_unten_oben)) * Allgemeines.Pi()) / 180)))
            oSketchPoint1(1) = oSketchPoints1.Add(oTG.CreatePoint2d(grundkreis_punkt * System.Math.Sin(((4 * (360 - halbtellerwinkel_unten_oben)) * Allgemeines.Pi()) / 180), grundkreis_punkt * System.Math.Cos(((4 * (360 - halbtellerwinkel_unten_oben)) * Allgemeines.Pi()) / 180)))
            oSketchLine5 = oSketch1.SketchLines.AddByTwoPoints(oSketchPoint1(0), oSketchPoint1(1))

            ' Merge Points
            oSketchArc.EndSketchPoint.Merge(oSketchLine1.StartSketchPoint)
            ' Each merge joins two separately created points, so the pieces share their end points
            ' and form one closed loop that AddForSolid can take as a region.
            oSketchLine1.EndSketchPoint.Merge(oSketchArc2.EndSketchPoint)
            oSketchArc2.StartSketchPoint.Merge(oSketchLine2.StartSketchPoint)
            oSketchLine2.EndSketchPoint.Merge(oSketchLine4.StartSketchPoint)
            oSketchLine4.EndSketchPoint.Merge(oSketchLine5.StartSketchPoint)
            oSketchLine5.EndSketchPoint.Merge(oSketchArc3.EndSketchPoint)
            oSketchArc3.StartSketchPoint.Merge(oSketchLine6.StartSketchPoint)
            oSketchLine6.EndSketchPoint.Merge(oSketchArc1.StartSketchPoint)
            oSketchArc1.EndSketchPoint.Merge(oSketchArc.StartSketchPoint)

            oProfile1 = oSketch1.Profiles.AddForSolid

            ' The extrusion runs back from the offset plane through the disc and the whole shaft
            ' length, ltr/10 + 1.2·Zahnkopfdurchmesser cm, and joins the tooth to the body.
            oExtrudeDef1 = oCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(oProfile1, profil.ltr / 10 + (1.2 * Zahnkopfdurchmesser), PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kJoinOperation)
            oBodies.Add(oExtrudeDef1)
        Else
            'Zahn bogen teil
            halbtellerwinkel_oben_unten = System.Math.Atan(nausengrundkreis_unten / nausengrundkreis_oben) * 180 / Allgemeines.Pi()

            oSketchPoint1(0) = oSketchPoints1.Add(oTG.CreatePoint2d(nausengrundkreis_unten, nausengrundkreis_oben))
            ' The inner end of oSketchLine2 steps in from the flank end: x shrinks by x·sin(angle)
            ' and y by a tenth of y times cos(angle). For (0.1, 1.2) this gives about (0.0917,
            ' 1.0804).
            oSketchPoint1(1) = oSketchPoints1.Add(oTG.CreatePoint2d(nausengrundkreis_unten - nausengrundkreis_unten * System.Math.Sin(halbtellerwinkel_oben_unten * Allgemeines.Pi() / 180), nausengrundkreis_oben - (0.1 * nausengrundkreis_oben) * System.Math.Cos(halbtellerwinkel_oben_unten * Allgemeines.Pi() / 180)))

            oSketchLine2 = oSketch1.SketchLines.AddByTwoPoints(oSketchPoint1(0), oSketchPoint1(1))

            ptk_3_2d = SpiegelPunkt(nausengrundkreis_unten, nausengrundkreis_oben, beta)

            oSketchPoint1(0) = oSketchPoints1.Add(oTG.CreatePoint2d(ptk_3_2d(0), ptk_3_2d(1)))

            ptk_3_2d = SpiegelPunkt(nausengrundkreis_unten - nausengrundkreis_unten * System.Math.Sin(halbtellerwinkel_oben_unten * Allgemeines.Pi() / 180), nausengrundkreis_oben - (0.1 * nausengrundkreis_oben) * System.Math.Cos(halbtellerwinkel_oben_unten * Allgemeines.Pi() / 180), beta)

            oSketchPoint1(1) = oSketchPoints1.Add(oTG.CreatePoint2d(ptk_3_2d(0), ptk_3_2d(1)))

            oSketchLine3 = oSketch1.SketchLines.AddByTwoPoints(oSketchPoint1(0), oSketchPoint1(1))

            oSketch1.GeometricConstraints.AddSymmetry(oSketchLine2, oSketchLine3, oSketchLinemitte)

            oSketch1.GeometricConstraints.AddEqualLength(oSketchLine2, oSketchLine3)

            oSketchPoint1(0) = oSketchPoints1.Add(oTG.CreatePoint2d(nausengrundkreis_unten - nausengrundkreis_unten * System.Math.Sin(halbtellerwinkel_oben_unten * Allgemeines.Pi() / 180), nausengrundkreis_oben - (0.1 * nausengrundkreis_oben) * System.Math.Cos(halbtellerwinkel_oben_unten * Allgemeines.Pi() / 180)))
            ' The far end of oSketchLine4 has y' = y − 0.2·y·cos(angle) and x = y'·tan(180/z),
            ' which puts it on the half-pitch symmetry line. For the same example and z = 20 that
            ' is about (0.1522, 0.9608). oSketchLine7 ends at the mirrored point, and the two ends
            ' are merged below.
            oSketchPoint1(1) = oSketchPoints1.Add(oTG.CreatePoint2d(((nausengrundkreis_oben - (0.2 * nausengrundkreis_oben) * System.Math.Cos(halbtellerwinkel_oben_unten * Allgemeines.Pi() / 180)) * System.Math.Tan((2 * (360 - halbtellerwinkel_unten_oben) * Allgemeines.Pi()) / 180)), nausengrundkreis_oben - (0.2 * nausengrundkreis_oben) * System.Math.Cos(halbtellerwinkel_oben_unten * Allgemeines.Pi() / 180)))

            oSketchLine4 = oSketch1.SketchLines.AddByTwoPoints(oSketchPoint1(0), oSketchPoint1(1))

            ptk_3_2d = SpiegelPunkt(nausengrundkreis_unten - nausengrundkreis_unten * System.Math.Sin(halbtellerwinkel_oben_unten * Allgemeines.Pi() / 180), nausengrundkreis_oben - (0.1 * nausengrundkreis_oben) * System.Math.Cos(halbtellerwinkel_oben_unten * Allgemeines.Pi() / 180), beta)
            oSketchPoint1(0) = oSketchPoints1.Add(oTG.CreatePoint2d(ptk_3_2d(0), ptk_3_2d(1)))
            ptk_3_2d = SpiegelPunkt(((nausengrundkreis_oben - (0.2 * nausengrundkreis_oben) * System.Math.Cos(halbtellerwinkel_oben_unten * Allgemeines.Pi() / 180)) * System.Math.Tan((2 * (360 - halbtellerwinkel_unten_oben) * Allgemeines.Pi()) / 180)), nausengrundkreis_oben - (0.2 * nausengrundkreis_oben) * System.Math.Cos(halbtellerwinkel_oben_unten * Allgemeines.Pi() / 180), beta)
            oSketchPoint1(1) = oSketchPoints1.Add(oTG.CreatePoint2d(ptk_3_2d(0), ptk_3_2d(1)))
            oSketchLine7 = oSketch1.SketchLines.AddByTwoPoints(oSketchPoint1(0), oSketchPoint1(1))

            oSketch1.GeometricConstraints.AddSymmetry(oSketchLine4, oSketchLine7, oSketchLinemitte)
            oSketch1.GeometricConstraints.AddEqualLength(oSketchLine4, oSketchLine7)


            ' Grounding the straight pieces and the flank's start fixes their solved positions
            ' before the tip arc is added and made tangent.
            oSketch1.GeometricConstraints.AddGround(oSketchLine1)
            oSketch1.GeometricConstraints.AddGround(oSketchLine2)
            oSketch1.GeometricConstraints.AddGround(oSketchLine4)
            oSketch1.GeometricConstraints.AddGround(oSketchLine6)
            oSketch1.GeometricConstraints.AddGround(oSketchLine3)
            oSketch1.GeometricConstraints.AddGround(oSketchLine7)
            oSketch1.GeometricConstraints.AddGround(oSketchLine1.StartSketchPoint)


            ' x and y are offsets read from the solved sketch between the flank start and the
            ' mirrored flank's far end. The arc centre below is the midpoint of those two points,
            ' so the arc is a half circle joining the two flank tips.
            x = oSketchLine6.EndSketchPoint.Geometry.X - oSketchLine1.StartSketchPoint.Geometry.X
            y = oSketchLine1.StartSketchPoint.Geometry.Y - oSketchLine6.EndSketchPoint.Geometry.Y

            oSketchArc = oSketch1.SketchArcs.AddByCenterStartEndPoint(oTG.CreatePoint2d(oSketchLine1.StartSketchPoint.Geometry.X + x / 2, oSketchLine1.StartSketchPoint.Geometry.Y - y / 2), oSketchLine6.EndSketchPoint, oSketchLine1.StartSketchPoint, True)

            ' Closes the hub gap outline: flank, two inner steps on each side meeting on the
            ' symmetry line, then the mirrored flank. The arc is already attached through the
            ' sketch points passed to it.
            oSketchLine1.EndSketchPoint.Merge(oSketchLine2.StartSketchPoint)
            oSketchLine2.EndSketchPoint.Merge(oSketchLine4.StartSketchPoint)
            oSketchLine4.EndSketchPoint.Merge(oSketchLine7.EndSketchPoint)
            oSketchLine7.StartSketchPoint.Merge(oSketchLine3.EndSketchPoint)
            oSketchLine3.StartSketchPoint.Merge(oSketchLine6.StartSketchPoint)

            oSketch1.GeometricConstraints.AddTangent(oSketchLine1, oSketchArc)

            oProfile1 = oSketch1.Profiles.AddForSolid
            ' For the hub the outline is cut rather than joined, which removes one tooth space
            ' from the ring over ltr/10 cm.
            oExtrudeDef1 = oCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(oProfile1, profil.ltr / 10, PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kCutOperation)

            oBodies.Add(oExtrudeDef1)
        End If



        'Feature erzeugen
        oWorkAxis = oCompDef.WorkAxes(3)

        ' Repeats the single tooth feature profil.z times, spread evenly over a full 2π turn about
        ' the third work axis. True selects the natural direction.
        Call oCompDef.Features.CircularPatternFeatures.Add(oBodies, oWorkAxis, True, profil.z, 2 * Allgemeines.Pi())
        ' SavedatatoCAD receives the document, the last tooth feature and profil.XML_Data.
        Call SavedatatoCAD(InvApp, oPartDoc, oExtrudeDef1, profil.XML_Data)

        'View erstellen
        oView = InvApp.ActiveView
        oCamera = oView.Camera
        ' Sets an isometric camera. The fit and update below then show the whole new part.
        oCamera.ViewOrientationType = ViewOrientationTypeEnum.kIsoTopLeftViewOrientation
        oCamera.Apply()

        'Anpassen
        InvApp.ActiveView.Fit(True)
        InvApp.ActiveView.Update()

        'Reset Project
        ResetProjectObjectsAsConstructionGeometry()
        ' Jumps over the handler straight to the release block.
        GoTo raus
' Reached only by error. After the message and the restored setting, execution continues at raus,
' so the COM references are released on both paths.
Fehler:
        ' Err.Clear runs after the message and the reset, so no error number is left set while the
        ' release code runs.
        If Err.Number <> 0 Then
            MsgBox(Err.Description, , msgboxHeadline)
            ResetProjectObjectsAsConstructionGeometry()
            Err.Clear()
        End If
raus:

        ' Each reference that is not Nothing is passed to Marshal.ReleaseComObject, which
        ' decrements its runtime callable wrapper's count, and is then set to Nothing.
        If (Not (oPartDoc) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oPartDoc)
            oPartDoc = Nothing
        End If
        If (Not (oCompDef) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oCompDef)
            oCompDef = Nothing
        End If
        If (Not (oTG) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oTG)
            oTG = Nothing
        End If
        If (Not (oBodies) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oBodies)
            oBodies = Nothing
        End If
        If (Not (oSketch) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketch)
            oSketch = Nothing
        End If
        If (Not (oSketchCircles) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchCircles)
            oSketchCircles = Nothing
        End If
        If (Not (oSketchCircles_cutui) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchCircles_cutui)
            oSketchCircles_cutui = Nothing
        End If
        If (Not (oSketchCircles2_cutui) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchCircles2_cutui)
            oSketchCircles2_cutui = Nothing
        End If
        If (Not (oProfile) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oProfile)
            oProfile = Nothing
        End If
        If (Not (oProfile1_cutui) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oProfile1_cutui)
            oProfile1_cutui = Nothing
        End If
        If (Not (oProfile2_cutui) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oProfile2_cutui)
            oProfile2_cutui = Nothing
        End If
        If (Not (oProfile1) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oProfile1)
            oProfile1 = Nothing
        End If
        If (Not (oExtrudeDef) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oExtrudeDef)
            oExtrudeDef = Nothing
        End If
        If (Not (oExtrudeDef1_cutui) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oExtrudeDef1_cutui)
            oExtrudeDef1_cutui = Nothing
        End If
        If (Not (oExtrudeDef2_cutui) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oExtrudeDef2_cutui)
            oExtrudeDef2_cutui = Nothing
        End If
        If (Not (oExtrudeDef1) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oExtrudeDef1)
            oExtrudeDef1 = Nothing
        End If
        If (Not (oSketch_cutui) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketch_cutui)
            oSketch_cutui = Nothing
        End If
        If (Not (oSketch2_cutui) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketch2_cutui)
            oSketch2_cutui = Nothing
        End If
        If (Not (oSketch1) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketch1)
            oSketch1 = Nothing
        End If
        If (Not (oSketchPoints2) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchPoints2)
            oSketchPoints2 = Nothing
        End If
        If (Not (oSketchPoints1) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchPoints1)
            oSketchPoints1 = Nothing
        End If
        If (Not (oSketchPoint) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchPoint)
            oSketchPoint = Nothing
        End If
        If (Not (oSketchLine) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchLine)
            oSketchLine = Nothing
        End If
        If (Not (oSketchLine1) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchLine1)
            oSketchLine1 = Nothing
        End If
        If (Not (oSketchLine2) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchLine2)
            oSketchLine2 = Nothing
        End If
        If (Not (oSketchLine4) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchLine4)
            oSketchLine4 = Nothing
        End If
        If (Not (oSketchLine5) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchLine5)
            oSketchLine5 = Nothing
        End If
        If (Not (oSketchLinemitte) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchLinemitte)
            oSketchLinemitte = Nothing
        End If
        If (Not (oSketchLine6) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchLine6)
            oSketchLine6 = Nothing
        End If
        If (Not (oSketchLine3) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchLine3)
            oSketchLine3 = Nothing
        End If
        If (Not (oSketchLine7) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchLine7)
            oSketchLine7 = Nothing
        End If
        If (Not (oWorkPlane) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oWorkPlane)
            oWorkPlane = Nothing
        End If
        If (Not (oSketchArc) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchArc)
            oSketchArc = Nothing
        End If
        If (Not (oSketchArc2) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchArc2)
            oSketchArc2 = Nothing
        End If
        If (Not (oSketchArc1) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchArc1)
            oSketchArc1 = Nothing
        End If
        If (Not (oSketchArc3) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchArc3)
            oSketchArc3 = Nothing
        End If

        If (Not (oWorkAxis) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oWorkAxis)
            oWorkAxis = Nothing
        End If
        If (Not (oView) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oView)
            oView = Nothing
        End If
        If (Not (oCamera) Is Nothing) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oCamera)
            oCamera = Nothing
        End If
        ' The arrays hold only the last two points written into each one. Points added earlier
        ' through the same slots were overwritten and are not released here.
        If Not oSketchPoint2 Is Nothing Then
            For i = 0 To oSketchPoint2.Length - 1
                If Not oSketchPoint2(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchPoint2(i))
                    oSketchPoint2(i) = Nothing
                End If
            Next
            oSketchPoint2 = Nothing
        End If

        If Not oSketchPoint1 Is Nothing Then
            For i = 0 To oSketchPoint1.Length - 1
                If Not oSketchPoint1(i) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(oSketchPoint1(i))
                    oSketchPoint1(i) = Nothing
                End If
            Next
            oSketchPoint1 = Nothing
        End If
    End Sub

End Module
