' Builds a Hirth-toothed part in Inventor from the values held in hirth. It reuses an empty active
' part or creates a new one, and revolves a ring-shaped blank from a closed four-line sketch. It
' then cuts one tooth gap by extruding a profile projected from a 3D sketch, and repeats that cut
' around a work axis with a circular pattern. On major version 23 and above, the two helper subs
' switch the sketch projection option off before building and restore it afterwards, sharing the
' module field projectObjectsAsConstructionGeometry. After the pattern, XML data is stored in the
' document, the view is fitted isometrically, and the COM references gathered along the way are
' released.
Imports Inventor
Imports System.Runtime.InteropServices
Imports System.Xml

Partial Module INV
    ''' <summary>
    ''' The steps must run in this order, because each feature uses geometry made by the one before:
    ''' the blank sketch, the revolve, the 3D sketch, the work plane, the projected sketch, the cut
    ''' and the pattern.
    ''' </summary>
    Public Sub SwHirth()
        Dim Document As PartDocument = Nothing
        Dim oCompDef As PartComponentDefinition = Nothing
        Dim oTG As TransientGeometry = Nothing

        Dim oSketch As PlanarSketch = Nothing
        Dim oSketchLines As SketchLines = Nothing
        Dim oSketchPoints As SketchPoints = Nothing
        Dim oSkPoints(1) As SketchPoint
        Dim oSkPoint1 As SketchPoint = Nothing
        Dim oSkL1 As SketchLine = Nothing

        Dim oProfile As Profile = Nothing
        Dim oRevFeat As RevolveFeature = Nothing

        '3D-Sketch testen
        Dim oSketch3d As Sketch3D = Nothing
        Dim oSkL3d(2) As SketchLine3D
        Dim oSkArc3d As SketchArc3D = Nothing

        Dim oWorkPlane1 As WorkPlane = Nothing
        Dim oSketch2 As Sketch
        Dim oCol As ObjectCollection = Nothing
        Dim oProfile2 As Profile = Nothing
        Dim oExtr1 As ExtrudeFeature
        Dim oWAxis As WorkAxis = Nothing
        Dim oView As Inventor.View = Nothing
        Dim oCamera As Camera = Nothing

        Try
            Dim Durchmesserdifferenz_radien As Double ' innendiameter zu hirtedreieck
            Dim outerDiameter_zu_Radienpunkt_Differenz As Double

            ' Without an application reference nothing is created; the user gets a message and the
            ' sub returns before the Try's other steps.
            If InvApp Is Nothing Then
                MsgBox(lang.GetText("msg_swnotfound"), , msgboxHeadline)
                Exit Sub
            Else
                InvApp.Visible = True
            End If
            '-----------------übergabe an SW

            '-----testen ob ein SW-Dokument bereits offen ist
            If InvApp.ActiveDocumentType = DocumentTypeEnum.kPartDocumentObject Then
                'ein Dokument ist offen, trotzdem die Frage, ob liegengeblieben, also ob 3D-Teil vorhanden
                Document = InvApp.ActiveDocument
                oCompDef = Document.ComponentDefinition
                If Not oCompDef Is Nothing Then
                    ' An active part with no features is reused as it is; a part that already has
                    ' features gets a fresh part from the default template, so the Hirth body is
                    ' never joined to existing geometry.
                    If oCompDef.Features.Count = 0 Then
                    Else
                        'bereits vorhandene Features in diesem Teil vorhanden, also neues Dokument erzeugen
                        Document = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)
                    End If
                Else 'kein oCompDef vorhanden: Neues Teil
                    Document = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)
                End If
            Else  'nicht sichtbar,also neu anlegen, kein PartdoumentObject vorhanden
                ' Any other active document type, or no document, also leads to a new part from
                ' the default template.
                Document = InvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard), True)
            End If

            ' Projected curves must stay normal geometry to form the profile below. The user's
            ' setting is restored at the end.
            DeactivateProjectObjectsAsConstructionGeometry()

            ' Tip clearance plus root radius gives how far below the sketch origin the outer top
            ' corner of the blank sits.
            Durchmesserdifferenz_radien = hirth.zahnspitzenSpiel + hirth.zahnfussradius 'vorher zahnflankenspiel
            ' The inner top corner sits lower by the tangent of the counter angle times the radial
            ' ring width. Example: outer 100, inner 60, angle 45, clearance 0.2, root radius 0.3
            ' gives 1 * 20 + 0.5 = 20.5, so the top edge slopes from 0.5 at the outside down to
            ' 20.5 at the inside.
            outerDiameter_zu_Radienpunkt_Differenz = Math.Tan(hirth.fraesbahnwinkel_alpha_gegen / 180 * Math.PI) * ((hirth.outerDiameter - hirth.innenDiameter) / 2) + Durchmesserdifferenz_radien
            oTG = InvApp.TransientGeometry

            oCompDef = Document.ComponentDefinition

            ' A sketch still in edit mode is left first, so the new sketch and features are added
            ' at part level.
            If TypeOf InvApp.ActiveEditObject Is Sketch Then
                InvApp.ActiveEditObject.ExitEdit()
            End If
            ' The blank's cross-section is drawn on the part's third work plane.
            oSketch = oCompDef.Sketches.Add(Document.ComponentDefinition.WorkPlanes.Item(3), False)
            oSketchLines = oSketch.SketchLines
            oSketchPoints = oSketch.SketchPoints

            'die Hauptzahnpunkte mit i übereinander angeordnent, wegen der z-Richtung; i = Höhe, da Hauptpunkte mit derselben Höhe eine Flanke formen
            ' das Quartet

            oSkPoints(0) = oSketchPoints.Add(oTG.CreatePoint2d(hirth.innenDiameter / 20, outerDiameter_zu_Radienpunkt_Differenz / -10), False)
            ' Corners are placed at x = diameter / 20, which is the radius at the same tenth scale
            ' used for all coordinates here, and at negative y, so the section hangs below the
            ' origin.
            oSkPoints(1) = oSketchPoints.Add(oTG.CreatePoint2d(hirth.outerDiameter / 20, Durchmesserdifferenz_radien / -10), False)
            ' Each following line starts at a fresh point taken from the previous line's end
            ' geometry, which is then merged with that line's end point so the four lines share
            ' corners and form one closed loop.
            oSkL1 = oSketchLines.AddByTwoPoints(oSkPoints(0), oSkPoints(1))
            ' The very first start point is kept so that the last line can be merged back onto it.
            oSkPoint1 = oSkL1.StartSketchPoint 'return object
            oSkPoints(0) = oSkL1.EndSketchPoint 'return object
            oSkPoints(1) = oSketchPoints.Add(oTG.CreatePoint2d(hirth.outerDiameter / 20, hirth.hoeheRohling / -10), False)
            oSkL1 = oSketchLines.AddByTwoPoints(oSkL1.Geometry.EndPoint, oSkPoints(1))
            oSkPoints(0).Merge(oSkL1.StartSketchPoint)
            oSkPoints(0) = oSkL1.EndSketchPoint
            oSkPoints(1) = oSketchPoints.Add(oTG.CreatePoint2d(hirth.innenDiameter / 20, hirth.hoeheRohling / -10), False)
            oSkL1 = oSketchLines.AddByTwoPoints(oSkL1.Geometry.EndPoint, oSkPoints(1))
            oSkPoints(0).Merge(oSkL1.StartSketchPoint)
            oSkPoints(0) = oSkL1.EndSketchPoint
            oSkPoints(1) = oSketchPoints.Add(oTG.CreatePoint2d(hirth.innenDiameter / 20, outerDiameter_zu_Radienpunkt_Differenz / -10), False)
            oSkL1 = oSketchLines.AddByTwoPoints(oSkL1.Geometry.EndPoint, oSkPoints(1))
            oSkPoints(0).Merge(oSkL1.StartSketchPoint)
            ' Merging the last end point onto the first start point closes the quadrilateral,
            ' which AddForSolid needs to find a solid profile.
            oSkL1.EndSketchPoint.Merge(oSkPoint1)

            ' The profile is taken before the axis line is drawn, so that line is not part of the
            ' section.
            oProfile = oSketch.Profiles.AddForSolid(True)
            'Linie mit der Rotationsachse als Mittellinie setzen
            'Die Mittellinie verläuft immer in Y-Richtung!!!!!
            '-----------für die MittelLINIE
            oSkPoints(0) = oSketchPoints.Add(oTG.CreatePoint2d(0, -0.01), False)
            ' Two points on x = 0 define the revolve axis. Only their direction matters, not the
            ' line's length.
            oSkPoints(1) = oSketchPoints.Add(oTG.CreatePoint2d(0, -0.005), False)
            oSkL1 = oSketchLines.AddByTwoPoints(oSkPoints(0), oSkPoints(1))
            ' A full revolve joined as a solid turns the four-corner section into the ring blank.
            oRevFeat = oCompDef.Features.RevolveFeatures.AddFull(oProfile, oSkL1, PartFeatureOperationEnum.kJoinOperation) 'neuen 3D-Sketch erzeugen und die Radien auslesen
            oSketch3d = oCompDef.Sketches3D.Add

            ' The 3D sketch forms one closed tooth-gap outline. It runs from triangle point 2 to
            ' radius point 2, along an arc about radius point 0 to radius point 1, to triangle
            ' point 1 and back to triangle point 2, with every coordinate divided by 10 like the
            ' 2D sketch.
            oSkL3d(0) = oSketch3d.SketchLines3D.AddByTwoPoints(oTG.CreatePoint(hirth.dreiecksPunkteArray(2).x / 10, hirth.dreiecksPunkteArray(2).y / 10, hirth.dreiecksPunkteArray(2).z / 10), oTG.CreatePoint(hirth.radiusPunkteArray(2).x / 10, hirth.radiusPunkteArray(2).y / 10, hirth.radiusPunkteArray(2).z / 10))
            oSkArc3d = oSketch3d.SketchArcs3D.AddByCenterStartEndPoint(oTG.CreatePoint(hirth.radiusPunkteArray(0).x / 10, hirth.radiusPunkteArray(0).y / 10, hirth.radiusPunkteArray(0).z / 10), oTG.CreatePoint(hirth.radiusPunkteArray(2).x / 10, hirth.radiusPunkteArray(2).y / 10, hirth.radiusPunkteArray(2).z / 10), oTG.CreatePoint(hirth.radiusPunkteArray(1).x / 10, hirth.radiusPunkteArray(1).y / 10, hirth.radiusPunkteArray(1).z / 10))
            oSkL3d(1) = oSketch3d.SketchLines3D.AddByTwoPoints(oTG.CreatePoint(hirth.radiusPunkteArray(1).x / 10, hirth.radiusPunkteArray(1).y / 10, hirth.radiusPunkteArray(1).z / 10), oTG.CreatePoint(hirth.dreiecksPunkteArray(1).x / 10, hirth.dreiecksPunkteArray(1).y / 10, hirth.dreiecksPunkteArray(1).z / 10))
            oSkL3d(2) = oSketch3d.SketchLines3D.AddByTwoPoints(oTG.CreatePoint(hirth.dreiecksPunkteArray(1).x / 10, hirth.dreiecksPunkteArray(1).y / 10, hirth.dreiecksPunkteArray(1).z / 10), oTG.CreatePoint(hirth.dreiecksPunkteArray(2).x / 10, hirth.dreiecksPunkteArray(2).y / 10, hirth.dreiecksPunkteArray(2).z / 10))

            ' The plane passes through triangle point 2, triangle point 1 and the arc's start at
            ' radius point 2, all points of the outline, so the outline lies in it.
            oWorkPlane1 = oCompDef.WorkPlanes.AddByThreePoints(oSkL3d(0).StartSketchPoint, oSkL3d(2).StartSketchPoint, oSkArc3d.StartSketchPoint)

            oSketch2 = oCompDef.Sketches.Add(oWorkPlane1, False)
            ' Projection copies the 3D outline into a planar sketch. The projected curves must be
            ' normal geometry, which is why the option was switched off earlier.
            oSketch2.AddByProjectingEntity(oSkL3d(0))
            oSketch2.AddByProjectingEntity(oSkL3d(1))
            oSketch2.AddByProjectingEntity(oSkL3d(2))
            oSketch2.AddByProjectingEntity(oSkArc3d)
            ' The helper 3D sketch and plane are only hidden, because the projected sketch still
            ' depends on them.
            oSketch3d.Visible = False
            oWorkPlane1.Visible = False

            oCol = InvApp.TransientObjects.CreateObjectCollection
            ' The four projected curves form the profile for the tooth-gap cut.
            oProfile2 = oSketch2.Profiles.AddForSolid
            Dim CutDepth As Double
            ' Example: outer diameter 100 gives radius 5; with an angle of 30 degrees, 5 / 0.866 =
            ' 5.774, and the next line raises this to about 5.831.
            CutDepth = hirth.outerDiameter / 20 / Math.Cos(hirth.fraesbahnwinkel_alpha / 180 * Math.PI)
            CutDepth *= 1.01 'eingefügt am 22.6.2015. Wegen Rundungsfehler zeichnete er Dreiecke des Hirthprofiles nicht aus.
            ' The cut goes in the negative direction from the work plane through the blank.
            oExtr1 = oCompDef.Features.ExtrudeFeatures.AddByDistanceExtent(oProfile2, CutDepth, PartFeatureExtentDirectionEnum.kNegativeExtentDirection, PartFeatureOperationEnum.kCutOperation)
            ' The collection holds only the single cut feature, which is the pattern's input.
            oCol.Add(oExtr1)
            ' The part's second work axis serves as the pattern axis.
            oWAxis = oCompDef.WorkAxes.Item(2)

            ' The teethCount copies are fitted evenly within a full turn. With 24 teeth they sit
            ' 15 degrees apart, and identical compute repeats the same cut shape each time.
            oCompDef.Features.CircularPatternFeatures.Add(oCol, oWAxis, True, hirth.teethCount, 2 * Pi(), True, PatternComputeTypeEnum.kIdenticalCompute)
            If InvApp.SoftwareVersion.Major > 11 Then 'Version 13-17 verträglich
                ' Only on major versions above 11 is an open sketch left again after the pattern.
                If TypeOf InvApp.ActiveEditObject Is Sketch Then
                    InvApp.ActiveEditObject.ExitEdit
                End If
            End If

            'Platz für XML-Daten-abspeichern
            SavedatatoCAD(InvApp, Document, oExtr1, hirth.XML_Data)

            ' The active view's camera is set to the top-left isometric orientation, applied, then
            ' fitted and refreshed so the finished part is in view.
            oView = InvApp.ActiveView

            oCamera = oView.Camera

            oCamera.ViewOrientationType = ViewOrientationTypeEnum.kIsoTopLeftViewOrientation

            oCamera.Apply()
            InvApp.ActiveView.Fit(True)
            InvApp.ActiveView.Update()

            ' On success the user's projection setting is restored here. On failure the Catch
            ' block restores it instead.
            ResetProjectObjectsAsConstructionGeometry()
        Catch ex As Exception
            ' Any failure along the way ends the build, shows its message and restores the setting.
            ' The releases below still run.
            If Err.Number <> 0 Then
                MsgBox(Err.Description, , msgboxHeadline)
                ResetProjectObjectsAsConstructionGeometry()
                Err.Clear()
            End If
        End Try
        ' The releases run after the Try on both success and failure, and each is guarded because
        ' a failure can leave later references still Nothing.
        If Not Document Is Nothing Then Marshal.ReleaseComObject(Document) : Document = Nothing
        If Not oCompDef Is Nothing Then Marshal.ReleaseComObject(oCompDef) : oCompDef = Nothing
        If Not oTG Is Nothing Then Marshal.ReleaseComObject(oTG) : oTG = Nothing
        If Not oSketch Is Nothing Then Marshal.ReleaseComObject(oSketch) : oSketch = Nothing

        If Not oSketchLines Is Nothing Then Marshal.ReleaseComObject(oSketchLines) : oSketchLines = Nothing
        If Not oSketchPoints Is Nothing Then Marshal.ReleaseComObject(oSketchPoints) : oSketchPoints = Nothing
        If Not oSkPoint1 Is Nothing Then Marshal.ReleaseComObject(oSkPoint1) : oSkPoint1 = Nothing
        If Not oSkL1 Is Nothing Then Marshal.ReleaseComObject(oSkL1) : oSkL1 = Nothing
        If Not oProfile Is Nothing Then Marshal.ReleaseComObject(oProfile) : oProfile = Nothing
        If Not oRevFeat Is Nothing Then Marshal.ReleaseComObject(oRevFeat) : oRevFeat = Nothing

        If Not oSketch3d Is Nothing Then Marshal.ReleaseComObject(oSketch3d) : oSketch3d = Nothing
        If Not oSkArc3d Is Nothing Then Marshal.ReleaseComObject(oSkArc3d) : oSkArc3d = Nothing

        If Not oWorkPlane1 Is Nothing Then Marshal.ReleaseComObject(oWorkPlane1) : oWorkPlane1 = Nothing
        If Not oProfile2 Is Nothing Then Marshal.ReleaseComObject(oProfile2) : oProfile2 = Nothing

        If Not oWAxis Is Nothing Then Marshal.ReleaseComObject(oWAxis) : oWAxis = Nothing
        If Not oView Is Nothing Then Marshal.ReleaseComObject(oView) : oView = Nothing
        If Not oCamera Is Nothing Then Marshal.ReleaseComObject(oCamera) : oCamera = Nothing
        ' The point and 3D line arrays are released element by element, since slots can be empty.
        If Not oSkPoints Is Nothing Then
            For i As Integer = 0 To oSkPoints.Length - 1
                If Not oSkPoints(i) Is Nothing Then Marshal.ReleaseComObject(oSkPoints(i)) : oSkPoints(i) = Nothing
            Next
        End If
        If Not oSkL3d Is Nothing Then
            For i As Integer = 0 To oSkL3d.Length - 1
                If Not oSkL3d(i) Is Nothing Then Marshal.ReleaseComObject(oSkL3d(i)) : oSkL3d(i) = Nothing
            Next
        End If
        If Not oCol Is Nothing Then
            ' ObjectCollection is indexed from 1, so the loop runs from 1 to Count.
            For i As Integer = 1 To oCol.Count
                If Not oCol(i) Is Nothing Then Marshal.ReleaseComObject(oCol(i))
            Next
            oCol = Nothing
        End If

    End Sub
    ''' <summary>
    ''' The user's current setting is saved in the module field before being switched off. Below
    ''' major version 23 the option is left untouched.
    ''' </summary>
    Sub DeactivateProjectObjectsAsConstructionGeometry()
        If InvApp.SoftwareVersion.Major < 23 Then Exit Sub

        projectObjectsAsConstructionGeometry = InvApp.SketchOptions.ProjectObjectsAsConstructionGeometry
        InvApp.SketchOptions.ProjectObjectsAsConstructionGeometry = False
    End Sub
    ''' <summary>
    ''' Writes back the value that Deactivate saved. The same version check makes both subs skip
    ''' together, so no unsaved value is ever written.
    ''' </summary>
    Sub ResetProjectObjectsAsConstructionGeometry()
        If InvApp.SoftwareVersion.Major < 23 Then Exit Sub

        InvApp.SketchOptions.ProjectObjectsAsConstructionGeometry = projectObjectsAsConstructionGeometry
    End Sub
End Module
