' Builds a bevel gear part in Inventor from the values held in the module-level bevelgear object:
' a revolved blank, one tooth gap cut by a loft and repeated by a circular pattern, an optional
' bore, and optional reference cone surfaces. Swbevelgear draws the blank's half cross-section as
' one connected chain of lines on a single sketch, revolves it, and then calls
' ProfilerzeugenBevelgear five times. Those calls supply the loft's section sketches and fill the
' four point collections that become its spline rails. The
' project-objects-as-construction-geometry setting is switched off before modelling and restored
' at the end or in the Catch. COM references held in locals are released afterwards on both the
' success and the failure path.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Inventor
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Windows.Forms
Partial Module INV


#Region "Bevelgear"
    ''' <summary>
    ''' Takes no parameters; every input comes from module state (InvApp, bevelgear, useToothCount,
    ''' toothCount, showSurface, bMessageGE). Lengths are passed to the API divided by 10, and
    ''' diameters divided by 20, which halves them to radii at the same scale, in line with
    ''' Inventor's centimetre database units.
    ''' </summary>
    Public Sub Swbevelgear()
        ' Part
        Dim invPartDoc As PartDocument = Nothing
        Dim invComponentDef As PartComponentDefinition = Nothing
        Dim invTransGeom As TransientGeometry = Nothing
        ' Sketch
        Dim invSketch As PlanarSketch = Nothing
        Dim invSketchLines As SketchLines = Nothing
        Dim invSketchPoints As SketchPoints = Nothing
        ' Scratch pair reused for every profile segment: slot 0 is set to the previous line's end
        ' sketch point and slot 1 to the new end point, so each segment is added and joined in the
        ' same four steps.
        Dim invPoint(1) As SketchPoint
        Dim invAxisLine As SketchLine
        Dim invPosLine As SketchLine = Nothing
        ' Profile
        Dim invProfile As Profile = Nothing
        Dim invRevFeature As RevolveFeature = Nothing
        ' Five section sketches returned by ProfilerzeugenBevelgear; declared as Sketch, so the
        ' Profiles call made on them later is late-bound (Option Strict Off).
        Dim invSketchTooth(4) As Sketch
        ' Four point collections that become the loft rails; slot 0 is later replaced twice, first
        ' by the loft sections and then by the pattern input.
        Dim invTooth(3) As ObjectCollection
        Dim invSketchToothSpline(3) As Sketch3D
        Dim invLoftDef As LoftDefinition
        Dim invLoftRails As LoftRails
        Dim invLoft As LoftFeature
        Dim invWorkAxis As WorkAxis
        Dim Invview As Object
        Dim InvCamera As Object
        Dim invSketchBohrung As PlanarSketch = Nothing
        Dim invCircle As SketchCircle = Nothing
        Dim invBohrprofile As Profile = Nothing
        Dim invSketchSurface As PlanarSketch = Nothing
        Dim invSurfaceProfile As Profile = Nothing

        Dim alpha As Double
        Dim teethCount As Integer, useTeethCount As Integer
        Dim pA As Double, hyp As Double, x As Double

        ' Unless bMessageGE is set, a modal notice is shown before any modelling and is disposed
        ' as soon as it closes.
        If bMessageGE = False Then
            Dim dlg As New FrmMessageGE
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.SetText(lang.GetText("msg_keineFertigung"), lang.GetText("msg_GearEngineer"))
            dlg.ShowDialog()
            dlg.Dispose()
        End If

        Try
            ' isRitzel selects the pinion or the wheel values; the same flag later picks the pitch
            ' angle and the reference-surface dimensions.
            If bevelgear.isRitzel Then
                teethCount = bevelgear.teethCount_ritzel
            Else
                teethCount = bevelgear.teethCount_rad
            End If

            ' Partial patterns use toothCount + 1 instances, clamped to the range 2..teethCount;
            ' with 20 teeth, toothCount 0 gives 2 and toothCount 30 gives 20.
            If useToothCount Then
                useTeethCount = toothCount + 1
                If useTeethCount < 2 Then
                    useTeethCount = 2
                ElseIf useTeethCount > teethCount Then
                    useTeethCount = teethCount
                End If
            Else
                useTeethCount = teethCount
            End If

            ' pA is the lower end of the axis line; the profile closes there, while tB is the
            ' upper end.
            pA = bevelgear.tB - bevelgear.tH

            ' Leaving here happens before any COM object is acquired or the setting is changed, so
            ' skipping the release block below loses nothing.
            If Not InvApp Is Nothing Then
                InvApp.Visible = True
            Else
                MsgBox(lang.GetText("msg_swnotfound"), MsgBoxStyle.OkOnly, msgboxHeadline)
                Exit Sub
            End If

            ' ermittelt, ob bereits ein PartDokument aktiv ist
            If InvApp.ActiveDocumentType = DocumentTypeEnum.kPartDocumentObject Then
                invPartDoc = InvApp.ActiveDocument
                invComponentDef = invPartDoc.ComponentDefinition
                ' Ein neues Dokument erzeugen
                If Not invComponentDef Is Nothing Then
                    ' wenn Feature vorhanden
                    If invComponentDef.Features.Count Then
                        ' neues Part erzeugen
                        invPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, , DraftingStandardEnum.kDefault_DraftingStandard), True)
                    End If
                Else
                    ' neues Part erzeugen
                    invPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, , DraftingStandardEnum.kDefault_DraftingStandard), True)
                End If
            Else
                ' neues Part erzeugen
                invPartDoc = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, , DraftingStandardEnum.kDefault_DraftingStandard), True)
            End If

            ' Paired with ResetProjectObjectsAsConstructionGeometry, which runs both at the end of
            ' the Try and in the Catch.
            DeactivateProjectObjectsAsConstructionGeometry()

            invTransGeom = InvApp.TransientGeometry
            invComponentDef = invPartDoc.ComponentDefinition

            ' erstellt eine Skizze im Aufriss
            If TypeOf InvApp.ActiveEditObject Is Sketch Then
                CallByName(InvApp.ActiveEditObject, "ExitEdit", CallType.Method)
            End If
            ' The profile sketch sits on the third work plane; sketch y runs along the gear axis
            ' and sketch x is the radius.
            invSketch = invComponentDef.Sketches.Add(invPartDoc.ComponentDefinition.WorkPlanes(3), False)

            invSketchLines = invSketch.SketchLines
            invSketchPoints = invSketch.SketchPoints

            ' This axis segment is both the first edge of the closed profile and the revolve axis;
            ' its start point (0, pA) is where the chain closes at the end.
            invPoint(0) = invSketchPoints.Add(invTransGeom.CreatePoint2d(0, pA / 10), False)
            invPoint(1) = invSketchPoints.Add(invTransGeom.CreatePoint2d(0, bevelgear.tB / 10), False)
            invPosLine = invSketchLines.AddByTwoPoints(invPoint(0), invPoint(1))
            invAxisLine = invPosLine

            ' The pitch angle is in degrees and is converted with /180*π wherever Tan, Sin or Cos
            ' is applied.
            If bevelgear.isRitzel Then
                alpha = bevelgear.pitchAngle_ritzel
            Else
                alpha = bevelgear.pitchAngle_rad
            End If

            ' Plain gear with no hub and no bore step: a single top edge runs out to the radius
            ' where the outer tip cone meets height tB. Example: outerTipCone 100, tE 10, alpha
            ' 45° gives hyp = 50 − 10/1 = 40, so the point is (4, tB/10).
            If (bevelgear.lR = 0 Or bevelgear.dR = 0) And bevelgear.lB = 0 Then
                hyp = bevelgear.outerTipCone / 2 - bevelgear.tE / Tan(alpha / 180 * Math.PI)
                invPoint(0) = invPosLine.EndSketchPoint
                invPoint(1) = invSketchPoints.Add(invTransGeom.CreatePoint2d(hyp / 10, bevelgear.tB / 10), False)
                ' Chaining pattern: the new line starts at the previous line's geometric end and
                ' ends at the new point, then Merge fuses the old end sketch point with the new
                ' start point. This keeps every segment connected, which the closed solid profile
                ' at the end depends on.
                invPosLine = invSketchLines.AddByTwoPoints(invPosLine.Geometry.EndPoint, invPoint(1))
                invPoint(0).Merge(invPosLine.StartSketchPoint)
            Else
                ' Hub step: when both lR and dR are positive, the top edge stops at radius dR/2.
                ' If dB differs from dR, the edge then drops to height tB − tBB + lB.
                If bevelgear.lR > 0 And bevelgear.dR > 0 Then
                    invPoint(0) = invPosLine.EndSketchPoint
                    invPoint(1) = invSketchPoints.Add(invTransGeom.CreatePoint2d(bevelgear.dR / 20, bevelgear.tB / 10), False)
                    invPosLine = invSketchLines.AddByTwoPoints(invPosLine.Geometry.EndPoint, invPoint(1))
                    invPoint(0).Merge(invPosLine.StartSketchPoint)
                    If bevelgear.dB <> bevelgear.dR Then
                        ' Same height as the hub case of the lB block, so when dB equals dR the
                        ' two steps meet without an extra segment.
                        hyp = bevelgear.tB - bevelgear.tBB + bevelgear.lB
                        invPoint(0) = invPosLine.EndSketchPoint
                        invPoint(1) = invSketchPoints.Add(invTransGeom.CreatePoint2d(bevelgear.dR / 20, hyp / 10), False)
                        invPosLine = invSketchLines.AddByTwoPoints(invPosLine.Geometry.EndPoint, invPoint(1))
                        invPoint(0).Merge(invPosLine.StartSketchPoint)
                    End If
                End If
                ' Bore-side step: the edge goes out to radius dB/2 at the current height (hub
                ' height, or tB when there is no hub), then drops to tB − tBB.
                If bevelgear.lB > 0 Then
                    If bevelgear.lR > 0 And bevelgear.dR > 0 Then
                        hyp = bevelgear.tB - bevelgear.tBB + bevelgear.lB
                    Else
                        hyp = bevelgear.tB
                    End If
                    invPoint(0) = invPosLine.EndSketchPoint
                    invPoint(1) = invSketchPoints.Add(invTransGeom.CreatePoint2d(bevelgear.dB / 20, hyp / 10), False)
                    invPosLine = invSketchLines.AddByTwoPoints(invPosLine.Geometry.EndPoint, invPoint(1))
                    invPoint(0).Merge(invPosLine.StartSketchPoint)
                    hyp = bevelgear.tB - bevelgear.tBB
                    invPoint(0) = invPosLine.EndSketchPoint
                    invPoint(1) = invSketchPoints.Add(invTransGeom.CreatePoint2d(bevelgear.dB / 20, hyp / 10), False)
                    invPosLine = invSketchLines.AddByTwoPoints(invPosLine.Geometry.EndPoint, invPoint(1))
                    invPoint(0).Merge(invPosLine.StartSketchPoint)
                End If
            End If

            ' Outer tip point at radius outerTipCone/2 and height LA + LW; the optional tip-cone
            ' surface starts from this same point.
            hyp = bevelgear.LA + bevelgear.LW
            invPoint(0) = invPosLine.EndSketchPoint
            invPoint(1) = invSketchPoints.Add(invTransGeom.CreatePoint2d(bevelgear.outerTipCone / 20, hyp / 10), False)
            invPosLine = invSketchLines.AddByTwoPoints(invPosLine.Geometry.EndPoint, invPoint(1))
            invPoint(0).Merge(invPosLine.StartSketchPoint)

            ' With tip truncation, the outer tip runs along an edge tilted by delta_aik for length
            ' bk: radius d_aik/2 + sin·bk and height LW + cos·bk. It then falls to (d_aik/2, LW).
            If bevelgear.kopfkürzung Then
                hyp = bevelgear.d_aik / 2 + Sin(bevelgear.delta_aik / 180 * Math.PI) * bevelgear.bk
                x = bevelgear.LW + Cos(bevelgear.delta_aik / 180 * Math.PI) * bevelgear.bk
                invPoint(0) = invPosLine.EndSketchPoint
                invPoint(1) = invSketchPoints.Add(invTransGeom.CreatePoint2d(hyp / 10, x / 10), False)
                invPosLine = invSketchLines.AddByTwoPoints(invPosLine.Geometry.EndPoint, invPoint(1))
                invPoint(0).Merge(invPosLine.StartSketchPoint)
                invPoint(0) = invPosLine.EndSketchPoint
                invPoint(1) = invSketchPoints.Add(invTransGeom.CreatePoint2d(bevelgear.d_aik / 20, bevelgear.LW / 10), False)
                invPosLine = invSketchLines.AddByTwoPoints(invPosLine.Geometry.EndPoint, invPoint(1))
                invPoint(0).Merge(invPosLine.StartSketchPoint)
            Else
                invPoint(0) = invPosLine.EndSketchPoint
                ' Without truncation, the tip cone ends directly at the inner tip point
                ' (innerTipCone/2, LW).
                invPoint(1) = invSketchPoints.Add(invTransGeom.CreatePoint2d(bevelgear.innerTipCone / 20, bevelgear.LW / 10), False)
                invPosLine = invSketchLines.AddByTwoPoints(invPosLine.Geometry.EndPoint, invPoint(1))
                invPoint(0).Merge(invPosLine.StartSketchPoint)
            End If

            ' hyp is first the height gap pA − LW and is then reused for the radius at height pA:
            ' innerTipCone/2 − gap·cot(alpha). Example: innerTipCone 60, gap 5, alpha 45° gives
            ' 25, so the point is (2.5, pA/10). When the gap is 0, the segment is skipped and the
            ' chain goes straight to the axis.
            hyp = pA - bevelgear.LW
            If hyp <> 0 Then
                hyp = bevelgear.innerTipCone / 2 - hyp * Tan(Math.PI / 2 - alpha / 180 * Math.PI)
                invPoint(0) = invPosLine.EndSketchPoint
                invPoint(1) = invSketchPoints.Add(invTransGeom.CreatePoint2d(hyp / 10, pA / 10), False)
                invPosLine = invSketchLines.AddByTwoPoints(invPosLine.Geometry.EndPoint, invPoint(1))
                invPoint(0).Merge(invPosLine.StartSketchPoint)
            End If

            invPoint(0) = invPosLine.EndSketchPoint
            invPoint(1) = invSketchPoints.Add(invTransGeom.CreatePoint2d(0, pA / 10), False)
            invPosLine = invSketchLines.AddByTwoPoints(invPosLine.Geometry.EndPoint, invPoint(1))
            invPoint(0).Merge(invPosLine.StartSketchPoint)
            ' The final segment returns to (0, pA) and its end is merged with the axis line's
            ' start, which closes the loop for AddForSolid.
            invPosLine.EndSketchPoint.Merge(invAxisLine.StartSketchPoint)

            ' zeichnen des Profils
            invProfile = invSketch.Profiles.AddForSolid(True)

            ' Full 360° revolve about the axis line, joined as the first solid body of the gear
            ' blank.
            invRevFeature = invComponentDef.Features.RevolveFeatures.AddFull(invProfile, invAxisLine, PartFeatureOperationEnum.kJoinOperation)

            ' The collections must exist before the calls below, which receive the whole array and
            ' supply the fit points for the four rails.
            invTooth(0) = InvApp.TransientObjects.CreateObjectCollection
            invTooth(1) = InvApp.TransientObjects.CreateObjectCollection
            invTooth(2) = InvApp.TransientObjects.CreateObjectCollection
            invTooth(3) = InvApp.TransientObjects.CreateObjectCollection

            ' Indices 0 to 4 yield the five loft sections in order; that order becomes the section
            ' order of the loft.
            For i = 0 To 4
                invSketchTooth(i) = ProfilerzeugenBevelgear(i, invComponentDef, invTransGeom, invTooth)
            Next i

            invSketchToothSpline(0) = invComponentDef.Sketches3D.Add()
            invSketchToothSpline(1) = invComponentDef.Sketches3D.Add()
            invSketchToothSpline(2) = invComponentDef.Sketches3D.Add()
            invSketchToothSpline(3) = invComponentDef.Sketches3D.Add()

            ' Each spline is created with sweet fit, and its fit method is then switched to the
            ' AutoCAD-style fit.
            invSketchToothSpline(0).SketchSplines3D.Add(invTooth(0), SplineFitMethodEnum.kSweetSplineFit).FitMethod = SplineFitMethodEnum.kACADSplineFit
            invSketchToothSpline(1).SketchSplines3D.Add(invTooth(1), SplineFitMethodEnum.kSweetSplineFit).FitMethod = SplineFitMethodEnum.kACADSplineFit
            invSketchToothSpline(2).SketchSplines3D.Add(invTooth(2), SplineFitMethodEnum.kSweetSplineFit).FitMethod = SplineFitMethodEnum.kACADSplineFit
            invSketchToothSpline(3).SketchSplines3D.Add(invTooth(3), SplineFitMethodEnum.kSweetSplineFit).FitMethod = SplineFitMethodEnum.kACADSplineFit

            ' Only after the splines are built can slot 0 be replaced; it now gathers one solid
            ' profile from each of the five section sketches.
            invTooth(0) = InvApp.TransientObjects.CreateObjectCollection

            For k = 0 To 4
                invTooth(0).Add(CObj(invSketchTooth(k)).Profiles.AddForSolid())
            Next k

            ' The loft removes material, so the result is one tooth gap cut out of the revolved
            ' blank.
            invLoftDef = invComponentDef.Features.LoftFeatures.CreateLoftDefinition(invTooth(0), PartFeatureOperationEnum.kCutOperation)

            invLoftRails = invLoftDef.LoftRails
            ' Each rail spline is wrapped as an open 3D profile; all four guide the same loft
            ' between the five sections.
            invLoftRails.Add(invSketchToothSpline(0).Profiles3D.AddOpen)
            invLoftRails.Add(invSketchToothSpline(1).Profiles3D.AddOpen)
            invLoftRails.Add(invSketchToothSpline(2).Profiles3D.AddOpen)
            invLoftRails.Add(invSketchToothSpline(3).Profiles3D.AddOpen)

            invLoft = invComponentDef.Features.LoftFeatures.Add(invLoftDef)

            ' Work axis 2 is the part Y axis, which coincides with the sketch-y revolve axis on
            ' the third work plane of a default part.
            invWorkAxis = invComponentDef.WorkAxes(2)

            invTooth(0) = InvApp.TransientObjects.CreateObjectCollection
            invTooth(0).Add(invLoft)

            ' A full pattern spreads teethCount copies of the cut over 2π. Otherwise useTeethCount
            ' copies keep the real tooth pitch: 20 teeth and 5 copies span 2π/20·4 = 72°.
            If teethCount = useTeethCount Or useToothCount = False Then
                invComponentDef.Features.CircularPatternFeatures.Add(invTooth(0), invWorkAxis, True, teethCount, 2 * Pi())
            Else
                invComponentDef.Features.CircularPatternFeatures.Add(invTooth(0), invWorkAxis, True, useTeethCount, 2 * Pi() / teethCount * (useTeethCount - 1))
            End If

            ' On software major versions above 11, any sketch left in edit mode is closed after
            ' the features are built.
            If InvApp.SoftwareVersion.Major > 11 Then
                If TypeOf InvApp.ActiveEditObject Is Sketch Then
                    CallByName(InvApp.ActiveEditObject, "ExitEdit", CallType.Method)
                End If
            End If

            ' erstellt eine Bohrung
            If bevelgear.bohrungsdurchmesser <> 0 Then
                ' The bore circle is centred on the origin of work plane 2, perpendicular to the
                ' gear axis, with radius bohrungsdurchmesser/20. It is cut through all in the
                ' positive direction only.
                invSketchBohrung = invComponentDef.Sketches.Add(invComponentDef.WorkPlanes(2), False)
                invCircle = invSketchBohrung.SketchCircles.AddByCenterRadius(invTransGeom.CreatePoint2d(0, 0), bevelgear.bohrungsdurchmesser / 20)
                invBohrprofile = invSketchBohrung.Profiles.AddForSolid()
                invComponentDef.Features.ExtrudeFeatures.AddByThroughAllExtent(invBohrprofile, PartFeatureExtentDirectionEnum.kPositiveExtentDirection, PartFeatureOperationEnum.kCutOperation)
            End If

            ' Stores bevelgear.XML_Data through SavedatatoCAD, passing the document and the loft
            ' feature.
            SavedatatoCAD(InvApp, invPartDoc, invLoft, bevelgear.XML_Data)

            ' Optional reference surfaces: tip cone, pitch cone and root cone, each a single line
            ' revolved about work axis 2 as a surface.
            If showSurface Then
                ' Kopfkantenkreis
                invSketchSurface = invComponentDef.Sketches.Add(invPartDoc.ComponentDefinition.WorkPlanes(3), False)
                invSketchLines = invSketchSurface.SketchLines
                invSketchPoints = invSketchSurface.SketchPoints

                hyp = bevelgear.LA + bevelgear.LW

                ' These are the same outer and inner tip points used in the body profile, so the
                ' tip-cone surface lies on the blank's tip face.
                invPoint(0) = invSketchPoints.Add(invTransGeom.CreatePoint2d(bevelgear.outerTipCone / 20, hyp / 10), False)
                invPoint(1) = invSketchPoints.Add(invTransGeom.CreatePoint2d(bevelgear.innerTipCone / 20, bevelgear.LW / 10), False)

                invPosLine = invSketchLines.AddByTwoPoints(invPoint(0), invPoint(1))

                invSurfaceProfile = invSketchSurface.Profiles.AddForSurface()
                invComponentDef.Features.RevolveFeatures.AddFull(invSurfaceProfile, invPartDoc.ComponentDefinition.WorkAxes(2), PartFeatureOperationEnum.kSurfaceOperation)

                ' Teilkreis
                invSketchSurface = invComponentDef.Sketches.Add(invPartDoc.ComponentDefinition.WorkPlanes(3), False)
                invSketchLines = invSketchSurface.SketchLines
                invSketchPoints = invSketchSurface.SketchPoints

                ' Here hyp and x are already scaled (hyp by /20, x by /10) and are passed
                ' directly, unlike the other points. The pitch cone runs from the origin to the
                ' outer pitch circle.
                If bevelgear.isRitzel Then
                    hyp = bevelgear.pitchDiameter_outer_ritzel / 20
                    x = Cos(bevelgear.pitchAngle_ritzel / 180 * Math.PI) * bevelgear.coneDistance_outer_ritzel / 10
                Else
                    hyp = bevelgear.pitchDiameter_outer_rad / 20
                    x = Cos(bevelgear.pitchAngle_rad / 180 * Math.PI) * bevelgear.coneDistance_outer_rad / 10
                End If

                invPoint(0) = invSketchPoints.Add(invTransGeom.CreatePoint2d(hyp, x), False)
                invPoint(1) = invSketchPoints.Add(invTransGeom.CreatePoint2d(0, 0), False)

                invPosLine = invSketchLines.AddByTwoPoints(invPoint(0), invPoint(1))

                invSurfaceProfile = invSketchSurface.Profiles.AddForSurface()
                invComponentDef.Features.RevolveFeatures.AddFull(invSurfaceProfile, invPartDoc.ComponentDefinition.WorkAxes(2), PartFeatureOperationEnum.kSurfaceOperation)

                ' Fußkantenkreis
                invSketchSurface = invComponentDef.Sketches.Add(invPartDoc.ComponentDefinition.WorkPlanes(3), False)
                invSketchLines = invSketchSurface.SketchLines
                invSketchPoints = invSketchSurface.SketchPoints

                ' The root cone's outer height adds sin(pitch angle)·outer dedendum to the x left
                ' by the pitch-cone block, so that block must run first.
                If bevelgear.isRitzel Then
                    hyp = Cos(bevelgear.pitchAngle_ritzel / 180 * Math.PI) * bevelgear.coneDistance_inner_ritzel / 10
                    hyp = hyp + Sin(bevelgear.pitchAngle_ritzel / 180 * Math.PI) * bevelgear.dedendum_inner_ritzel / 10
                    x = x + Sin(bevelgear.pitchAngle_ritzel / 180 * Math.PI) * bevelgear.dedendum_outer_ritzel / 10
                Else
                    hyp = Cos(bevelgear.pitchAngle_rad / 180 * Math.PI) * bevelgear.coneDistance_inner_rad / 10
                    hyp = hyp + Sin(bevelgear.pitchAngle_rad / 180 * Math.PI) * bevelgear.dedendum_inner_rad / 10
                    x = x + Sin(bevelgear.pitchAngle_rad / 180 * Math.PI) * bevelgear.dedendum_outer_rad / 10
                End If

                invPoint(0) = invSketchPoints.Add(invTransGeom.CreatePoint2d(bevelgear.innerRootCone / 20, hyp), False)
                invPoint(1) = invSketchPoints.Add(invTransGeom.CreatePoint2d(bevelgear.outerRootCone / 20, x), False)

                invPosLine = invSketchLines.AddByTwoPoints(invPoint(0), invPoint(1))

                invSurfaceProfile = invSketchSurface.Profiles.AddForSurface()
                invComponentDef.Features.RevolveFeatures.AddFull(invSurfaceProfile, invPartDoc.ComponentDefinition.WorkAxes(2), PartFeatureOperationEnum.kSurfaceOperation)
            End If

            ' View and camera are held as Object and accessed late-bound; the iso view is applied
            ' before fitting and updating.
            Invview = InvApp.ActiveView
            InvCamera = Invview.Camera
            InvCamera.ViewOrientationType = ViewOrientationTypeEnum.kIsoTopLeftViewOrientation
            InvCamera.Apply()

            InvApp.ActiveView.Fit(True)
            InvApp.ActiveView.Update()

            ' This is the counterpart of DeactivateProjectObjectsAsConstructionGeometry. It sits
            ' inside the Try, so an exception above skips it and the Catch restores the setting.
            ResetProjectObjectsAsConstructionGeometry()

        Catch ex As Exception
            ' Err is filled from the caught exception. The message is shown, the
            ' construction-geometry setting is restored, and Err is cleared so no stale error
            ' remains.
            If Err.Number Then
                MsgBox(Err.Description, MsgBoxStyle.OkOnly, msgboxHeadline)
                ResetProjectObjectsAsConstructionGeometry()
                Err.Clear()
            End If
        End Try

        ' Runs after both the normal path and the Catch, so every local that still holds a COM
        ' reference is released once and set to Nothing.
        If Not invPartDoc Is Nothing Then
            Marshal.ReleaseComObject(invPartDoc)
            invPartDoc = Nothing
        End If
        If Not invComponentDef Is Nothing Then
            Marshal.ReleaseComObject(invComponentDef)
            invComponentDef = Nothing
        End If
        If Not invTransGeom Is Nothing Then
            Marshal.ReleaseComObject(invTransGeom)
            invTransGeom = Nothing
        End If
        If Not invSketch Is Nothing Then
            Marshal.ReleaseComObject(invSketch)
            invSketch = Nothing
        End If
        If Not invSketchLines Is Nothing Then
            Marshal.ReleaseComObject(invSketchLines)
            invSketchLines = Nothing
        End If
        If Not invSketchPoints Is Nothing Then
            Marshal.ReleaseComObject(invSketchPoints)
            invSketchPoints = Nothing
        End If
        If Not invPosLine Is Nothing Then
            Marshal.ReleaseComObject(invPosLine)
            invPosLine = Nothing
        End If
        If Not invProfile Is Nothing Then
            Marshal.ReleaseComObject(invProfile)
            invProfile = Nothing
        End If
        If Not invRevFeature Is Nothing Then
            Marshal.ReleaseComObject(invRevFeature)
            invRevFeature = Nothing
        End If
        If Not invSketchBohrung Is Nothing Then
            Marshal.ReleaseComObject(invSketchBohrung)
            invSketchBohrung = Nothing
        End If
        If Not invCircle Is Nothing Then
            Marshal.ReleaseComObject(invCircle)
            invCircle = Nothing
        End If
        If Not invBohrprofile Is Nothing Then
            Marshal.ReleaseComObject(invBohrprofile)
            invBohrprofile = Nothing
        End If
        If Not invSketchSurface Is Nothing Then
            Marshal.ReleaseComObject(invSketchSurface)
            invSketchSurface = Nothing
        End If
        If Not invSurfaceProfile Is Nothing Then
            Marshal.ReleaseComObject(invSurfaceProfile)
            invSurfaceProfile = Nothing
        End If
        If Not invPoint Is Nothing Then
            For j As Integer = 0 To invPoint.Length - 1
                If Not invPoint(j) Is Nothing Then
                    Marshal.ReleaseComObject(invPoint(j))
                    invPoint(j) = Nothing
                End If
            Next
        End If
    End Sub
#End Region


End Module
