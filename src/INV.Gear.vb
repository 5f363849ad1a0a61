' Builds a gear in Autodesk Inventor: it picks or creates a target part, cuts one tooth gap and
' repeats that gap with a circular pattern. The target comes from the current selection. A planar
' face or work plane is cut in place. A selected feature carrying stored gear data can be updated
' through SwgearChange. Otherwise an empty active part is reused or a new part document is added.
' The routine reads and resets values held outside it (gear, toothCount, fraeserRadius,
' auslauf1/auslauf2, abbruch), names dimension parameters with _eA_ suffixes so a later run can
' find them, attaches gear data and an id to the cut, and releases its COM references after the
' Try block.
Partial Module INV
    Public Sub Swgear()
        Dim edges As Inventor.EdgeCollection = Nothing
        Dim Doc As Inventor.PartDocument = Nothing
        Dim Selset As Inventor.SelectSet = Nothing
        ' Holds the selected planar Face or WorkPlane, and is late bound so both kinds can be
        ' used. It stays Nothing whenever a blank has to be built, and later steps use that to
        ' choose between building a blank and cutting into the existing geometry.
        Dim Face As Object = Nothing
        Dim compDef As Inventor.PartComponentDefinition = Nothing
        Dim tg As Inventor.TransientGeometry = Nothing
        Dim sketch As Inventor.PlanarSketch = Nothing
        Dim sketch2Drehteil As Inventor.PlanarSketch = Nothing
        Dim sketchAuslauf1 As Inventor.PlanarSketch = Nothing
        Dim sketchAuslauf2 As Inventor.PlanarSketch = Nothing
        Dim Kreis As Inventor.SketchCircle = Nothing
        Dim Kreis1 As Inventor.SketchCircle = Nothing
        Dim holeProfile As Inventor.Profile = Nothing
        Dim profile2Drehteil As Inventor.Profile = Nothing
        Dim ProfileAuslauf1 As Inventor.Profile = Nothing
        Dim ProfileAuslauf2 As Inventor.Profile = Nothing
        Dim ausz As Inventor.ExtrudeFeature = Nothing
        Dim Features As Inventor.ObjectCollection = Nothing
        Dim Sketch2DrehteilCollection As Inventor.ObjectCollection = Nothing
        Dim Sketch2Drehteilpoints As Inventor.SketchPoints = Nothing
        Dim origin As Object = Nothing
        ' Two sketch points that define the construction line used for each runout cut. The array
        ' is zero-based, so Punkte(1) gives two slots.
        Dim Punkte(1) As Inventor.SketchPoint
        ' Sketch geometry arrays are passed to Profilerzeugen and read again later, when the
        ' profile is projected onto the runout sketches. Empty slots are skipped there and in the
        ' release loops.
        Dim Line(8) As Inventor.SketchLine
        Dim sketchsplines(5) As Inventor.SketchSpline
        Dim Bogen(4) As Inventor.SketchArc
        Dim slot As Object = Nothing
        Dim aussch As Object = Nothing
        Dim AuslaufDiff_FC As Object = Nothing
        Dim AuslaufDiff2_FC As Object = Nothing
        Dim oView As Object = Nothing
        Dim oCamera As Object = Nothing
        Dim point2d As Inventor.Point2d = Nothing
        Dim KreisDM As Inventor.DiameterDimConstraint = Nothing
        Dim Parameter As Inventor.Parameter = Nothing
        Dim fDim As Inventor.FeatureDimensions = Nothing
        Dim Dim1 As Inventor.FeatureDimension = Nothing
        Dim sketches As Inventor.PlanarSketches = Nothing
        Dim dimconst As Inventor.DimensionConstraint = Nothing
        Dim cFeats As Inventor.CircularPatternFeature = Nothing
        Dim face2 As Object = Nothing
        Dim centerPoint As Inventor.Point2d = Nothing
        Dim werkebene As Inventor.WorkPlane = Nothing
        Dim sketchSurface2 As Inventor.PlanarSketch = Nothing
        Dim sketchSurface1 As Inventor.PlanarSketch = Nothing
        Dim sketchSurface As Inventor.PlanarSketch = Nothing
        Dim profile_surface As Inventor.Profile = Nothing
        Dim surface_loft As Inventor.ExtrudeFeature = Nothing
        ' Without a running Inventor instance nothing can be built, so a localized message is
        ' shown and the routine returns before any state is reset.
        If Not InvApp Is Nothing Then
            InvApp.Visible = True
        Else
            MsgBox(lang.GetText("msg_swnotfound"), , msgboxHeadline)
            Exit Sub
        End If
        Try
            ' Number of gap instances the pattern creates. Example: toothCount 3 with gear.z = 20
            ' gives 4. A toothCount of 0 gives 1, which is raised to 2. Any value above |z| is
            ' capped at |z|.
            Dim zaehnezahl As Integer
            If useToothCount Then
                zaehnezahl = toothCount + 1
                If zaehnezahl < 2 Then
                    zaehnezahl = 2
                ElseIf zaehnezahl > Math.Abs(gear.z) Then
                    zaehnezahl = Math.Abs(gear.z)
                End If
            Else
                zaehnezahl = Math.Abs(gear.z)
            End If
            ' abbruch starts as True. Only code that runs during the offset dialog can clear it,
            ' and a value that is still True after the dialog ends the routine.
            abbruch = True
            ' These values are reset on every call, so runout settings from an earlier gear do not
            ' carry over. With fraeserRadius at 0, no runout planes or runout cuts are made unless
            ' something changes it before they are used.
            fraeserRadius = 0
            auslauf1 = 0
            auslauf2 = 0
            auslaufAnfang = False
            auslaufEnde = False
            Dim neueDatei As Boolean = False
            ' Edges of the selected face or of the new blank are gathered here. The collection's
            ' elements are released individually at the end.
            edges = InvApp.TransientObjects.CreateEdgeCollection
            If InvApp.ActiveDocumentType = Inventor.DocumentTypeEnum.kPartDocumentObject Then
                Doc = InvApp.ActiveDocument
                Selset = Doc.SelectSet
                ' Only a single selected object is examined. With no selection or several, the
                ' code falls through to the empty-part check below.
                If Selset.Count = 1 Then
                    If TypeOf Selset.Item(1) Is Inventor.Face Or TypeOf Selset.Item(1) Is Inventor.WorkPlane Then
                        Face = Selset.Item(1)
                        If TypeOf Face Is Inventor.Face Then
                            ' A selected face that is not planar cannot carry the sketch. It is
                            ' dropped and the gear is built as a blank in a new part.
                            If Not Face.SurfaceType = Inventor.SurfaceTypeEnum.kPlaneSurface Then
                                Face = Nothing
                                Doc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject))
                            Else
                                edges.Add(Face.Edges(1))
                            End If
                        End If
                        ' Below major version 11 the in-place cut is not offered. The user chooses
                        ' between a new part (Yes) and cancelling (No), and the selected face is
                        ' dropped in both cases.
                        If InvApp.SoftwareVersion.Major < 11 Then
                            Face = Nothing
                            Dim erg As Integer = MsgBox(lang.GetText("msg_hinweis_auslauf"), vbYesNo, msgboxHeadline)
                            If erg = vbYes Then
                                Doc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject))
                            ElseIf erg = vbNo Then
                                Exit Sub
                            End If
                        End If
                        ' The offset dialog appears only when a usable face or work plane remains
                        ' and bfrmOffset is False. If abbruch is still True when the dialog
                        ' closes, the routine exits.
                        If Not Face Is Nothing Then
                            If Not bfrmOffset Then
                                Dim offsetFrm As New FrmOffset
                                offsetFrm.ShowDialog()
                                offsetFrm.Dispose()
                                If abbruch Then Exit Sub
                            End If
                        End If
                    ElseIf TypeOf Selset.Item(1) Is Inventor.ExtrudeFeature Or TypeOf Selset.Item(1) Is Inventor.CoilFeature Then
                        Dim attset As Inventor.AttributeSet
                        ' A missing attribute set makes the lookup throw. The empty Catch leaves
                        ' attset as Nothing, which leads to a new part.
                        Try
                            attset = Nothing
                            attset = Selset.Item(1).AttributeSets("AttribNameGALBEDOR")
                        Catch ex As Exception
                        End Try
                        If Not attset Is Nothing Then
                            If Not attset.Item("GWJeA") Is Nothing Then
                                Dim attItem As Inventor.Attribute = attset.Item("GWJeA")
                                Dim XML_Data As String = attItem.Value
                                Dim XML_Doc As New System.Xml.XmlDocument
                                ' With no resolver set, the XML parser does not fetch any external
                                ' resource named in the stored text.
                                XML_Doc.XmlResolver = Nothing
                                XML_Doc.LoadXml(XML_Data)
                                Dim XML_Elements As System.Xml.XmlNodeList
                                Dim Calculation As String = ""
                                XML_Elements = XML_Doc.GetElementsByTagName("Calculation")
                                ' Only the type attribute of the first Calculation element is
                                ' read. If there is no such element, Calculation stays empty and
                                ' the list test below fails.
                                If Not XML_Elements.Item(0) Is Nothing Then Calculation = XML_Elements.Item(0).Attributes.GetNamedItem("type").Value
                                If Calculation = "GearPair" Or Calculation = "PlanetaryGearTrain" Or Calculation = "Zahnwelle" Or Calculation = "ExternalGear" Or Calculation = "InternalGear" Or Calculation = "GearTrain3" Or Calculation = "GearTrain4" Then
                                    Dim beta1 As Double = -1
                                    XML_Elements = XML_Doc.GetElementsByTagName("Geometrie")
                                    ' CDbl parses the stored beta with the current culture's
                                    ' number format. The default of -1 is nonzero, so if no
                                    ' Geometrie element exists, only a gear with nonzero gear.beta
                                    ' passes the next test.
                                    If Not XML_Elements.Item(0) Is Nothing Then beta1 = CDbl(XML_Elements.Item(0).Attributes.GetNamedItem("beta").Value)
                                    ' An in-place change is offered only when stored and current
                                    ' beta agree on being zero or nonzero. A mismatch always leads
                                    ' to a new part.
                                    If (beta1 = 0 And gear.beta = 0) Or (beta1 <> 0 And gear.beta <> 0) Then
                                        Dim dk As Double = 0
                                        Dim di As Double = 0
                                        compDef = Doc.ComponentDefinition
                                        sketches = compDef.Sketches
                                        Dim anzahl As Integer = 0
                                        ' The blank diameters are found through the _eA_dk and
                                        ' _eA_di suffixes this routine gives their parameters, after
                                        ' the sketch name without spaces, when it creates a blank.
                                        For Each s1 As Inventor.PlanarSketch In sketches
                                            ' Every dimension of every sketch is checked. anzahl
                                            ' counts only the _eA_dk matches, and when several
                                            ' _eA_di matches exist the last one wins.
                                            Dim n As Integer = s1.DimensionConstraints.Count
                                            For i As Integer = 1 To n
                                                dimconst = s1.DimensionConstraints(i)
                                                Parameter = dimconst.Parameter
                                                If Parameter.Name = s1.Name.Replace(" ", "") & "_eA_dk" Then
                                                    dk = Parameter.Value
                                                    anzahl = anzahl + 1
                                                ElseIf Parameter.Name = s1.Name.Replace(" ", "") & "_eA_di" Then
                                                    di = Parameter.Value
                                                End If
                                            Next
                                        Next
                                        ' An in-place change needs exactly one blank outer
                                        ' diameter, and it must be nonzero. Two sketches with a
                                        ' matching name give anzahl 2 and lead to a new part.
                                        If Not dk = 0 And anzahl = 1 Then
                                            ' The existing blank has to fit the gear type. With z
                                            ' < 0, di must exceed dk (for example di 6, dk 5).
                                            ' With z > 0, di must not exceed dk, so a blank with
                                            ' no _eA_di (di = 0) always passes.
                                            If (di > dk And gear.z < 0) Or (di <= dk And gear.z > 0) Then
                                                Dim ret As Integer = MsgBox(lang.GetText("txt_bauteil_anpassen"), vbYesNo, msgboxHeadline)
                                                If ret = vbYes Then
                                                    face2 = Selset.Item(1)
                                                    ' The selected feature is changed in place, then the
                                                    ' current gear data and id are written onto it, and
                                                    ' the view is reset the same way as at the end of a
                                                    ' normal build.
                                                    SwgearChange(InvApp, Doc, face2)
                                                    SavedatatoCAD(InvApp, Doc, face2, gear.XML_Data)
                                                    AddIdAttribute(face2, gear.id)
                                                    oView = InvApp.ActiveView
                                                    oCamera = oView.Camera
                                                    oCamera.ViewOrientationType = Inventor.ViewOrientationTypeEnum.kIsoTopLeftViewOrientation
                                                    oCamera.Apply()
                                                    InvApp.ActiveView.Fit(True)
                                                    InvApp.ActiveView.Update()
                                                    ' Exit Try leaves the block directly, so none of the
                                                    ' blank or pattern code below runs. The release code
                                                    ' after End Try still runs.
                                                    Exit Try
                                                Else
                                                    ' If the user declines to change the existing gear,
                                                    ' a fresh part is built instead and the old feature
                                                    ' is not touched.
                                                    Doc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject))
                                                End If
                                            Else
                                                Doc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject))
                                            End If
                                        Else
                                            Doc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject))
                                        End If
                                    Else
                                        Doc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject))
                                    End If
                                Else
                                    Doc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject))
                                End If
                            Else
                                Doc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject))
                            End If
                        Else
                            Doc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject))
                        End If
                    Else
                        Doc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject))
                    End If
                Else
                    ' Be sure that the component is empty
                    compDef = Doc.ComponentDefinition
                    ' The active part is reused only if it has no features yet. Any existing
                    ' feature sends the build into a new document, so existing work is not cut
                    ' into.
                    If Not compDef Is Nothing Then
                        If compDef.Features.Count <> 0 Then
                            Doc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject))
                        End If
                    Else
                        Doc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject))
                    End If
                End If
            Else
                Doc = InvApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, InvApp.GetTemplateFile(Inventor.DocumentTypeEnum.kPartDocumentObject))
            End If
            ' This setting stays off during the build and is switched back at the end of a
            ' successful build, and also in the Catch.
            DeactivateProjectObjectsAsConstructionGeometry()
            tg = InvApp.TransientGeometry
            ' Doc may have been replaced above, so the component definition is read again from the
            ' final target document.
            compDef = Doc.ComponentDefinition
            ' The notice is informational only and does not change what is built. It appears when
            ' gear.hasWidthModifications is set and bMessageGE is False.
            If bMessageGE = False And gear.hasWidthModifications Then
                Dim msgboxFrm As New FrmMessageGE With {.StartPosition = FormStartPosition.CenterParent}
                With msgboxFrm
                    .SetText(lang.GetText("msg_modifikation"), lang.GetText("msg_GearEngineerGP"))
                End With
                msgboxFrm.ShowDialog()
                msgboxFrm.Dispose()
            End If

            Dim text As String
            ' No usable face means a solid blank has to be built first. neueDatei records this,
            ' and later it selects the coil cut over the in-place helical cut.
            If Face Is Nothing Then
                neueDatei = True
                ' A sketch still open for edit would be the active edit object when new sketches
                ' are added, so it is closed first.
                If InvApp.SoftwareVersion.Major > 11 Then
                    If TypeOf InvApp.ActiveEditObject Is Inventor.Sketch Then
                        'Den Aktiven Sketch bearbeiten schließen, wenn vorhanden!
                        InvApp.ActiveEditObject.ExitEdit()
                    End If
                End If
                ' Work plane 3 is the XY origin plane. Its normal is origin axis 3 (Z), which is
                ' used later as the pattern and coil axis.
                sketch = compDef.Sketches.Add(Doc.ComponentDefinition.WorkPlanes(3), False)

                ''''''''''''''Bohrung erstellen
                Dim distance As Double
                ' Gear dimensions are in millimetres and Inventor's API works in centimetres, so
                ' diameters divided by 20 give radii in cm. Example: d_a 50 mm gives a 2.5 cm
                ' radius.
                distance = Math.Abs(gear.d_a + gear.A_da_userDefined / 1000)
                ' kreisanzahl 2 marks a blank with two circles (a ring profile) and 1 marks a solid
                ' disc. The value selects which end-face edges are collected below.
                Dim kreisanzahl As Integer = 1

                Kreis = sketch.SketchCircles.AddByCenterRadius(tg.CreatePoint2d(0, 0), distance / 20)
                point2d = tg.CreatePoint2d(distance / 20, distance / 20)
                ' The point only places the dimension text. The diameter parameter it creates is
                ' what gets renamed.
                KreisDM = sketch.DimensionConstraints.AddDiameter(Kreis, point2d)
                Parameter = KreisDM.Parameter
                text = sketch.Name
                text = text.Replace(" ", "")
                ' Spaces are stripped because Inventor parameter names cannot contain them. The
                ' sketch-name prefix keeps the name unique within the part.
                Parameter.Name = text & "_eA_dk"

                'Lock center point of circle
                sketch.GeometricConstraints.AddGround(Kreis.CenterSketchPoint)

                ' With z < 0 a second circle is always added. With z > 0 one is added only when
                ' Innendurchmesser is nonzero. The signed value in point2d only affects where the
                ' text is placed.
                If gear.z < 0 Then
                    Kreis1 = sketch.SketchCircles.AddByCenterRadius(tg.CreatePoint2d(0, 0), Math.Abs(gear.Innendurchmesser) / 20)
                    kreisanzahl = 2
                    point2d = tg.CreatePoint2d(gear.Innendurchmesser / 20, gear.Innendurchmesser / 20)
                    KreisDM = sketch.DimensionConstraints.AddDiameter(Kreis1, point2d)
                    Parameter = KreisDM.Parameter
                    text = sketch.Name
                    text = text.Replace(" ", "")
                    Parameter.Name = text & "_eA_di"

                    'Lock center point of circle
                    sketch.GeometricConstraints.AddGround(Kreis1.CenterSketchPoint)
                End If

                If Not gear.Innendurchmesser = 0 And gear.z > 0 Then
                    Kreis1 = sketch.SketchCircles.AddByCenterRadius(tg.CreatePoint2d(0, 0), Math.Abs(gear.Innendurchmesser) / 20)
                    kreisanzahl = 2
                    point2d = tg.CreatePoint2d(gear.Innendurchmesser / 20, gear.Innendurchmesser / 20)
                    KreisDM = sketch.DimensionConstraints.AddDiameter(Kreis1, point2d)
                    Parameter = KreisDM.Parameter
                    text = sketch.Name
                    text = text.Replace(" ", "")
                    Parameter.Name = text & "_eA_di"

                    'Lock center point of circle
                    sketch.GeometricConstraints.AddGround(Kreis1.CenterSketchPoint)
                End If

                ' With two concentric circles the solid profile is the ring between them. With one
                ' circle it is the full disc.
                holeProfile = sketch.Profiles.AddForSolid(True)
                ' The blank is extruded b/10 cm in the negative direction from the XY plane, so
                ' its front face lies on that plane where the gap sketch is drawn. Example: b 20
                ' mm gives 2 cm.
                ausz = compDef.Features.ExtrudeFeatures.AddByDistanceExtent(holeProfile, gear.b / 10, Inventor.PartFeatureExtentDirectionEnum.kNegativeExtentDirection, Inventor.PartFeatureOperationEnum.kJoinOperation)
                fDim = ausz.FeatureDimensions
                Dim1 = fDim.Item(1)
                Parameter = Dim1.Parameter
                text = ausz.Name
                text = text.Replace(" ", "")
                Parameter.Name = text & "_eA_lw"
                Dim Face1 As Object
                ' On a disc, only the two end faces have exactly one edge, since the cylinder side
                ' has two, so those single circular edges are collected.
                If kreisanzahl = 1 Then
                    For Each Face1 In ausz.Faces
                        If Face1.Edges.Count = 1 Then
                            edges.Add(Face1.Edges(1))
                        End If
                    Next
                End If
                ' On a ring, the planar faces with two edges are the end faces. Which of their two
                ' edges is taken depends on the sign of z and on the order Inventor reports them
                ' in.
                If kreisanzahl = 2 Then
                    For Each Face1 In ausz.Faces
                        If Face1.Edges.Count = 2 And Face1.SurfaceType = Inventor.SurfaceTypeEnum.kPlaneSurface Then
                            If gear.z > 0 Then
                                edges.Add(Face1.Edges(2))
                            Else
                                edges.Add(Face1.Edges(1))
                            End If
                        End If
                    Next
                End If

                ''''''''''''''''
                sketch2Drehteil = compDef.Sketches.Add(Doc.ComponentDefinition.WorkPlanes(3), False)
            Else

                If showSurface Then
                    ' A zero-offset work plane on the face gives the surface sketches a plane to
                    ' sit on. It is created before the runout planes, so those two remain the last
                    ' work planes.
                    werkebene = compDef.WorkPlanes.AddByPlaneAndOffset(Face, 0, False)
                End If
                sketch2Drehteil = compDef.Sketches.Add(Face, False)

            End If
            Dim point As Inventor.Point
            Dim normal As Inventor.UnitVector

            Dim Y, Z As Double
            Dim isDimX As Double = 1
            Dim isDimY As Double = 1
            ' isDimX and isDimY flip the sketch axes to match the face's parameter direction. They
            ' are used only for the surface circle centres.
            If Not Face Is Nothing Then

                If TypeOf Face Is Inventor.Face Then
                    ' The equality test is exact, so these branches apply only when the face
                    ' normal is parallel to a model axis. Other normals leave Y and Z at 0 and
                    ' create no axis here.
                    If Math.Abs(Face.Geometry.Normal.x) = 1 Then
                        If Not Face.IsParamReversed Then isDimX = -1
                    End If

                    If Math.Abs(Face.Geometry.Normal.y) = 1 Then
                        If Not Face.IsParamReversed Then isDimY = -1
                    End If

                    If Math.Abs(Face.Geometry.Normal.z) = 1 Then
                        If Face.IsParamReversed Then isDimX = -1
                    End If
                End If
                Z = 0 'WZ_Z
                Y = 0 'WZ_Y
                If TypeOf Face Is Inventor.Face Then
                    If Math.Abs(Face.Geometry.Normal.x) = 1 Then

                        ' Each edge of the face adds another fixed work axis. A circular edge
                        ' gives its centre, and any other edge gives the plane's root point. Z, Y
                        ' and origin keep the values from the last edge.
                        For i As Object = 1 To Face.Edges.Count
                            If Face.Edges(i).CurveType = Inventor.CurveTypeEnum.kCircleCurve Then
                                point = Face.Edges(i).Geometry.Center
                            Else
                                point = Face.Geometry.RootPoint
                            End If
                            ' For a face with an X-direction normal, the model Z and Y coordinates
                            ' are the in-plane position, used later as the surface circle centre
                            ' and passed to SchraegaufTeil.
                            Z = point.Z
                            Y = point.Y
                            normal = tg.CreateUnitVector(Face.Geometry.Normal.x, Face.Geometry.Normal.y, Face.Geometry.Normal.z)
                            origin = compDef.WorkAxes.AddFixed(point, normal, True)
                        Next

                    End If


                    If Math.Abs(Face.Geometry.Normal.y) = 1 Then

                        For i As Object = 1 To Face.Edges.Count
                            If Face.Edges(i).CurveType = Inventor.CurveTypeEnum.kCircleCurve Then
                                point = Face.Edges(i).Geometry.Center
                            Else
                                point = Face.Geometry.RootPoint
                            End If
                            ' For a face with a Y-direction normal, the in-plane pair is taken
                            ' from model X and Z.
                            Z = point.X
                            Y = point.Z
                            normal = tg.CreateUnitVector(Face.Geometry.Normal.x, Face.Geometry.Normal.y, Face.Geometry.Normal.z)
                            origin = compDef.WorkAxes.AddFixed(point, normal, True)
                        Next

                    End If

                    If Math.Abs(Face.Geometry.Normal.z) = 1 Then

                        For i As Object = 1 To Face.Edges.Count
                            If Face.Edges(i).CurveType = Inventor.CurveTypeEnum.kCircleCurve Then
                                point = Face.Edges(i).Geometry.Center
                            Else
                                point = Face.Geometry.RootPoint
                            End If
                            ' For a face with a Z-direction normal, the in-plane pair is taken
                            ' from model X and Y.
                            Z = point.X
                            Y = point.Y
                            normal = tg.CreateUnitVector(Face.Geometry.Normal.x, Face.Geometry.Normal.y, Face.Geometry.Normal.z)
                            origin = compDef.WorkAxes.AddFixed(point, normal, True)
                        Next

                    End If
                ElseIf TypeOf Face Is Inventor.WorkPlane Then

                    ' A work plane gives a single axis through its root point along its normal.
                    ' The in-plane pair is mapped separately for each normal direction.
                    point = Face.Plane.RootPoint
                    If Math.Abs(Face.Plane.Normal.x) = 1 Then
                        Z = point.Y
                        Y = point.Z
                    End If
                    If Math.Abs(Face.Plane.Normal.y) = 1 Then
                        Z = point.X
                        Y = point.Z

                    End If
                    If Math.Abs(Face.Plane.Normal.z) = 1 Then
                        Z = point.X
                        Y = point.Y
                    End If
                    origin = compDef.WorkAxes.AddFixed(point, Face.Plane.Normal, True)
                End If
            End If
            ' For a straight gear with a runout, two extra planes are placed on the face: one
            ' auslauf1 in front of it and one at b/10 + auslauf2 behind it. The later lookups by
            ' WorkPlanes.Count depend on these being the last two planes added.
            If gear.beta = 0 Then
                If fraeserRadius > 0 Then
                    'Die beiden Auslaufebenen!
                    Doc.ComponentDefinition.WorkPlanes.AddByPlaneAndOffset(Face, auslauf1, False)
                    Doc.ComponentDefinition.WorkPlanes.AddByPlaneAndOffset(Face, -1 * (gear.b / 10 + auslauf2), False)
                End If
            End If
            ' Profilerzeugen draws the gap profile into sketch2Drehteil. The Line, sketchsplines
            ' and Bogen arrays passed in are read later when that profile is projected onto the
            ' runout sketches.
            Profilerzeugen(tg, sketch2Drehteil, Line, sketchsplines, Bogen)

            ' Every cut that belongs to one gap is added here, so the circular pattern repeats
            ' them together.
            Features = InvApp.TransientObjects.CreateObjectCollection

            Dim ebenenIndex As Integer
            ' The cut and pattern are skipped entirely for z = 0.
            If gear.z > 0 Or gear.z < 0 Then
                'The normal sketch 2D
                If gear.beta = 0 Then

                    profile2Drehteil = sketch2Drehteil.Profiles.AddForSolid(True)
                    ' A positive auslauf1 also cuts the profile forward from the sketch plane, so
                    ' the gap runs out in front of the face.
                    If auslauf1 > 0 Then
                        aussch = compDef.Features.ExtrudeFeatures.AddByDistanceExtent(profile2Drehteil, auslauf1, Inventor.PartFeatureExtentDirectionEnum.kPositiveExtentDirection, Inventor.PartFeatureOperationEnum.kCutOperation)
                        Features.Add(aussch)
                    End If
                    ' The main gap is cut through the face width plus auslauf2. auslauf1 and
                    ' auslauf2 are used unscaled beside b/10, so they are in centimetres. Example:
                    ' b 20 mm with auslauf2 0.3 gives 2.3 cm.
                    slot = compDef.Features.ExtrudeFeatures.AddByDistanceExtent(profile2Drehteil, gear.b / 10 + auslauf2, Inventor.PartFeatureExtentDirectionEnum.kNegativeExtentDirection, Inventor.PartFeatureOperationEnum.kCutOperation)

                    Features.Add(slot)

                    fDim = slot.FeatureDimensions
                    Dim1 = fDim.Item(1)
                    Parameter = Dim1.Parameter
                    text = slot.Name
                    text = text.Replace(" ", "")
                    ' This depth parameter is named _eA_b after the cut feature.
                    Parameter.Name = text & "_eA_b"


                    If fraeserRadius > 0 Then
                        Dim spline As Inventor.SketchSpline
                        Dim projLine As Inventor.SketchLine
                        Dim arc As Inventor.SketchArc

                        '''Auslauf1
                        If auslaufAnfang Then
                            ' Count - 1 selects the plane auslauf1 in front of the face, which is
                            ' the second-to-last plane added above.
                            ebenenIndex = Doc.ComponentDefinition.WorkPlanes.Count - 1
                            sketchAuslauf1 = compDef.Sketches.Add(Doc.ComponentDefinition.WorkPlanes(ebenenIndex), False)
                            Sketch2Drehteilpoints = sketchAuslauf1.SketchPoints
                            Sketch2DrehteilCollection = InvApp.TransientObjects.CreateObjectCollection

                            ' The gap profile is projected onto the runout plane. Each array is
                            ' walked in full, and empty slots are skipped.
                            For Each spline In sketchsplines
                                If Not spline Is Nothing Then
                                    Sketch2DrehteilCollection.Add(sketchAuslauf1.AddByProjectingEntity(spline))
                                End If
                            Next
                            For Each projLine In Line
                                If Not projLine Is Nothing Then
                                    Sketch2DrehteilCollection.Add(sketchAuslauf1.AddByProjectingEntity(projLine))
                                End If
                            Next
                            For Each arc In Bogen
                                If Not arc Is Nothing Then
                                    Sketch2DrehteilCollection.Add(sketchAuslauf1.AddByProjectingEntity(arc))
                                End If
                            Next
                            Dim xOben, yOben, xUnten, yUnten As Double
                            ' The construction line is anchored at a point on the profile: the
                            ' involute start when tool_index is 2, and otherwise the middle entry
                            ' of FUarray. The / operator returns a Double, and it is rounded to an
                            ' index, so FUlength 7 gives 3.5, which rounds to 4.
                            If gear.tool_index = 2 Then
                                xUnten = (gear.StartKonstruierteEvolvente.x / 10) - fraeserRadius
                                yUnten = (gear.StartKonstruierteEvolvente.y / 10) + fraeserRadius
                                xOben = (gear.StartKonstruierteEvolvente.x / 10) + fraeserRadius
                                yOben = (gear.StartKonstruierteEvolvente.y / 10) + fraeserRadius
                            Else
                                xUnten = ((gear.FUarray(gear.FUlength / 2).x) / 10) - fraeserRadius
                                yUnten = ((gear.FUarray(gear.FUlength / 2).y) / 10) + fraeserRadius
                                xOben = ((gear.FUarray(gear.FUlength / 2).x) / 10) + fraeserRadius
                                yOben = ((gear.FUarray(gear.FUlength / 2).y) / 10) + fraeserRadius
                            End If
                            ' The two points lie fraeserRadius to either side in x and
                            ' fraeserRadius higher in y. Example: anchor (1.2, 4.0) cm with r 0.5
                            ' gives (0.7, 4.5) and (1.7, 4.5).
                            Punkte(0) = Sketch2Drehteilpoints.Add(tg.CreatePoint2d(xUnten, yUnten))
                            Punkte(1) = Sketch2Drehteilpoints.Add(tg.CreatePoint2d(xOben, yOben))
                            ' The projections above have already been made, so reusing the Line(5)
                            ' slot for the new line does not change what was projected.
                            Line(5) = sketchAuslauf1.SketchLines.AddByTwoPoints(Punkte(1), Punkte(0))
                            Line(5).Construction = True
                            Sketch2DrehteilCollection.Add(Line(5))
                            ProfileAuslauf1 = sketchAuslauf1.Profiles.AddForSolid(True)
                            ' GeradeAuslaufRotation receives the profile, the construction line
                            ' and a True flag (False for the rear runout). The feature it returns
                            ' through AuslaufDiff_FC is added to the pattern.
                            GeradeAuslaufRotation(compDef, ProfileAuslauf1, Line(5), True, AuslaufDiff_FC)
                            Features.Add(AuslaufDiff_FC)

                        End If
                        If auslaufEnde Then
                            ' Count selects the last plane added, which lies b/10 + auslauf2
                            ' behind the face.
                            ebenenIndex = Doc.ComponentDefinition.WorkPlanes.Count
                            sketchAuslauf2 = compDef.Sketches.Add(Doc.ComponentDefinition.WorkPlanes(ebenenIndex), False)
                            Sketch2Drehteilpoints = sketchAuslauf2.SketchPoints
                            Sketch2DrehteilCollection = InvApp.TransientObjects.CreateObjectCollection
                            For Each spline In sketchsplines
                                If Not spline Is Nothing Then
                                    Sketch2DrehteilCollection.Add(sketchAuslauf2.AddByProjectingEntity(spline))
                                End If
                            Next
                            For Each projLine In Line
                                If Not projLine Is Nothing Then
                                    Sketch2DrehteilCollection.Add(sketchAuslauf2.AddByProjectingEntity(projLine))
                                End If
                            Next
                            For Each arc In Bogen
                                If Not arc Is Nothing Then
                                    Sketch2DrehteilCollection.Add(sketchAuslauf2.AddByProjectingEntity(arc))
                                End If
                            Next
                            Dim xOben, yOben, xUnten, yUnten As Double
                            If gear.tool_index = 2 Then
                                xUnten = (gear.StartKonstruierteEvolvente.x / 10) - fraeserRadius
                                yUnten = (gear.StartKonstruierteEvolvente.y / 10) + fraeserRadius
                                xOben = (gear.StartKonstruierteEvolvente.x / 10) + fraeserRadius
                                yOben = (gear.StartKonstruierteEvolvente.y / 10) + fraeserRadius
                            Else
                                xUnten = ((gear.FUarray(gear.FUlength / 2).x) / 10) - fraeserRadius
                                yUnten = ((gear.FUarray(gear.FUlength / 2).y) / 10) + fraeserRadius
                                xOben = ((gear.FUarray(gear.FUlength / 2).x) / 10) + fraeserRadius
                                yOben = ((gear.FUarray(gear.FUlength / 2).y) / 10) + fraeserRadius
                            End If
                            Punkte(0) = Sketch2Drehteilpoints.Add(tg.CreatePoint2d(xUnten, yUnten))
                            Punkte(1) = Sketch2Drehteilpoints.Add(tg.CreatePoint2d(xOben, yOben))
                            Line(5) = sketchAuslauf2.SketchLines.AddByTwoPoints(Punkte(1), Punkte(0))
                            Line(5).Construction = True
                            ProfileAuslauf2 = sketchAuslauf2.Profiles.AddForSolid(True)
                            GeradeAuslaufRotation(compDef, ProfileAuslauf2, Line(5), False, AuslaufDiff2_FC)
                            Features.Add(AuslaufDiff2_FC)
                        End If

                    End If

                Else
                    If neueDatei = True Then
                        Dim steigung, Coilanzahl, coilhoehe As Double
                        Dim direct As Short
                        ' The coil lead is p_x/10 multiplied by |z|, and the revolution count is
                        ' the width divided by that lead. Example: p_x 2 mm, z 30 and b 30 mm give
                        ' a 6 cm lead, 0.5 revolutions and a 3 cm height.
                        steigung = gear.p_x / 10 * Math.Abs(gear.z)
                        Coilanzahl = gear.b / 10 / steigung
                        coilhoehe = gear.b / 10
                        direct = CShort(gear.schraegungsrichtung)
                        profile2Drehteil = sketch2Drehteil.Profiles.AddForSolid(True)

                        Dim fillCoil As Boolean = True

                        ' The coil winds around origin axis 3 (Z), the axis of the blank built
                        ' above.
                        origin = compDef.WorkAxes.Item(3)
                        slot = compDef.Features.CoilFeatures.AddByRevolutionAndHeight(profile2Drehteil, origin, Coilanzahl, coilhoehe, Inventor.PartFeatureOperationEnum.kCutOperation, fillCoil, direct)
                        Features.Add(slot)
                    Else
                        ' When cutting into an existing face, SchraegaufTeil receives the face,
                        ' the in-plane Z/Y pair and the Features collection, and the slot and
                        ' origin it returns are used below.
                        SchraegaufTeil(compDef, tg, Features, sketch2Drehteil, Face, slot, origin, Z, Y)
                    End If

                End If
                Dim computeType As Object = Inventor.PatternComputeTypeEnum.kIdenticalCompute

                If Face Is Nothing Then
                    ' A new blank is patterned about the Z axis. Otherwise origin keeps the axis
                    ' that was set from the face or work plane.
                    origin = compDef.WorkAxes.Item(3)
                Else

                End If

                ' With the full tooth count, the pattern makes |z| instances over a full turn.
                If (Math.Abs(gear.z) = zaehnezahl Or useToothCount = False) Then
                    cFeats = compDef.Features.CircularPatternFeatures.Add(Features, origin, True, Math.Abs(gear.z), 2 * Pi(), True, computeType)
                Else
                    ' A partial pattern keeps the tooth pitch by spanning zaehnezahl - 1 pitches.
                    ' Example: z 20 and zaehnezahl 4 give 2π/20*3 = 54°, with 4 instances 18°
                    ' apart.
                    cFeats = compDef.Features.CircularPatternFeatures.Add(Features, origin, True, Math.Abs(zaehnezahl), 2 * Pi() / Math.Abs(gear.z) * (zaehnezahl - 1), True, computeType)
                End If

                ' The renames assume item 1 is the pattern angle and item 2 is the instance count.
                fDim = cFeats.FeatureDimensions
                Dim1 = fDim.Item(2)
                Parameter = Dim1.Parameter
                text = cFeats.Name
                text = text.Replace(" ", "")
                Parameter.Name = text & "_eA_Anz"
                Dim1 = fDim.Item(1)
                Parameter = Dim1.Parameter
                text = cFeats.Name
                text = text.Replace(" ", "")
                Parameter.Name = text & "_eA_Angle"
            End If

            ''''''surface  Anfang''''''''''''''
            If InvApp.SoftwareVersion.Major > 11 Then
                If TypeOf InvApp.ActiveEditObject Is Inventor.Sketch Then
                    'Den Aktiven Sketch bearbeiten schließen, wenn vorhanden!
                    InvApp.ActiveEditObject.ExitEdit()
                End If
            End If
            ' Gear data and id are attached to slot, the last gap cut or coil assigned above. This
            ' is the feature a later selection checks for stored data.
            SavedatatoCAD(InvApp, Doc, slot, gear.XML_Data)
            AddIdAttribute(slot, gear.id)
            ' The optional surfaces are three separate surface extrusions of the root, reference
            ' and tip circles (d_f, d, d_a), each as wide as the gear and sketched on the XY plane
            ' or on the face plane.
            If showSurface Then
                If Face Is Nothing Then
                    sketchSurface = compDef.Sketches.Add(Doc.ComponentDefinition.WorkPlanes(3), False)
                Else
                    sketchSurface = compDef.Sketches.Add(werkebene, False)
                End If

                ' Only a real face uses the axis-adjusted in-plane centre. A work plane or a new
                ' blank (Face is Nothing) centres the circles at the sketch origin.
                If TypeOf Face Is Inventor.Face Then
                    centerPoint = tg.CreatePoint2d(Z * isDimX, Y * isDimY)
                Else
                    centerPoint = tg.CreatePoint2d(0, 0)
                End If
                ' Radius in cm from the root diameter in mm. Example: d_f 45 mm gives 2.25 cm. Abs
                ' keeps the radius positive when the diameter is stored negative.
                Kreis = sketchSurface.SketchCircles.AddByCenterRadius(centerPoint, Math.Abs(gear.d_f / 20))
                point2d = tg.CreatePoint2d(Math.Abs(gear.d_f / 20), Math.Abs(gear.d_f / 20))
                KreisDM = sketchSurface.DimensionConstraints.AddDiameter(Kreis, point2d)

                Parameter = KreisDM.Parameter
                text = sketchSurface.Name
                text = text.Replace(" ", "")
                Parameter.Name = text & "_eA_surface_d_f"

                ' A surface profile gives a cylindrical sheet instead of a solid, so the part
                ' geometry is not changed.
                profile_surface = sketchSurface.Profiles.AddForSurface()
                surface_loft = compDef.Features.ExtrudeFeatures.AddByDistanceExtent(profile_surface, gear.b / 10, Inventor.PartFeatureExtentDirectionEnum.kNegativeExtentDirection, Inventor.PartFeatureOperationEnum.kSurfaceOperation)

                fDim = surface_loft.FeatureDimensions
                Dim1 = fDim.Item(1)
                Parameter = Dim1.Parameter
                text = surface_loft.Name
                text = text.Replace(" ", "")
                ' All three surface depths end in _eA_surface_b, and each stays unique because it
                ' is prefixed with its own feature name.
                Parameter.Name = text & "_eA_surface_b"

                AddIdAttribute(sketchSurface, gear.id)

                If Face Is Nothing Then
                    sketchSurface1 = compDef.Sketches.Add(Doc.ComponentDefinition.WorkPlanes(3), False)
                Else
                    sketchSurface1 = compDef.Sketches.Add(werkebene, False)
                End If

                Kreis = sketchSurface1.SketchCircles.AddByCenterRadius(centerPoint, Math.Abs(gear.d / 20))
                point2d = tg.CreatePoint2d(Math.Abs(gear.d / 20), Math.Abs(gear.d / 20))
                KreisDM = sketchSurface1.DimensionConstraints.AddDiameter(Kreis, point2d)

                Parameter = KreisDM.Parameter
                text = sketchSurface1.Name
                text = text.Replace(" ", "")
                Parameter.Name = text & "_eA_surface_d"

                profile_surface = sketchSurface1.Profiles.AddForSurface()
                surface_loft = compDef.Features.ExtrudeFeatures.AddByDistanceExtent(profile_surface, gear.b / 10, Inventor.PartFeatureExtentDirectionEnum.kNegativeExtentDirection, Inventor.PartFeatureOperationEnum.kSurfaceOperation)

                fDim = surface_loft.FeatureDimensions
                Dim1 = fDim.Item(1)
                Parameter = Dim1.Parameter
                text = surface_loft.Name
                text = text.Replace(" ", "")
                Parameter.Name = text & "_eA_surface_b"

                AddIdAttribute(sketchSurface1, gear.id)
                If Face Is Nothing Then
                    sketchSurface2 = compDef.Sketches.Add(Doc.ComponentDefinition.WorkPlanes(3), False)
                Else
                    sketchSurface2 = compDef.Sketches.Add(werkebene, False)
                End If

                Kreis = sketchSurface2.SketchCircles.AddByCenterRadius(centerPoint, Math.Abs(gear.d_a / 20))
                point2d = tg.CreatePoint2d(Math.Abs(gear.d_a / 20), Math.Abs(gear.d_a / 20))
                KreisDM = sketchSurface2.DimensionConstraints.AddDiameter(Kreis, point2d)

                Parameter = KreisDM.Parameter
                text = sketchSurface2.Name
                text = text.Replace(" ", "")
                Parameter.Name = text & "_eA_surface_d_a"

                profile_surface = sketchSurface2.Profiles.AddForSurface()
                surface_loft = compDef.Features.ExtrudeFeatures.AddByDistanceExtent(profile_surface, gear.b / 10, Inventor.PartFeatureExtentDirectionEnum.kNegativeExtentDirection, Inventor.PartFeatureOperationEnum.kSurfaceOperation)
                fDim = surface_loft.FeatureDimensions
                Dim1 = fDim.Item(1)
                Parameter = Dim1.Parameter
                text = surface_loft.Name
                text = text.Replace(" ", "")
                Parameter.Name = text & "_eA_surface_b"

                AddIdAttribute(sketchSurface2, gear.id)
            End If
            ''''''''''surface  ende''''''''''''''''''''
            oView = InvApp.ActiveView
            oCamera = oView.Camera
            oCamera.ViewOrientationType = Inventor.ViewOrientationTypeEnum.kIsoTopLeftViewOrientation
            oCamera.Apply()
            InvApp.ActiveView.Fit(True)
            InvApp.ActiveView.Update()
            ' On the normal path the setting that was switched off before the build is switched
            ' back here. The Catch handles the failure path.
            ResetProjectObjectsAsConstructionGeometry()

        Catch ex As Exception
            ' Inside a VB Catch the Err object carries the exception, so its description is shown.
            ' tg is set just after the setting was turned off, so only a failed build restores it,
            ' not a failed in-place change. The release code below runs after both success and
            ' failure.
            If Err.Number Then
                MsgBox(Err.Description, , msgboxHeadline)
                If Not tg Is Nothing Then ResetProjectObjectsAsConstructionGeometry()
                Err.Clear()
            End If
        End Try
        ' ReleaseComObject releases only the .NET wrapper around the Inventor object. A document
        ' added above stays open in Inventor.
        If Not Doc Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Doc)
            Doc = Nothing
        End If
        If Not Face Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Face)
            Face = Nothing
        End If
        If Not compDef Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(compDef)
            compDef = Nothing
        End If
        If Not tg Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(tg)
            tg = Nothing
        End If
        If Not sketch Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(sketch)
            sketch = Nothing
        End If
        If Not sketch2Drehteil Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(sketch2Drehteil)
            sketch2Drehteil = Nothing
        End If
        If Not sketchAuslauf1 Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(sketchAuslauf1)
            sketchAuslauf1 = Nothing
        End If
        If Not sketchAuslauf2 Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(sketchAuslauf2)
            sketchAuslauf2 = Nothing
        End If
        If Not Kreis Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Kreis)
            Kreis = Nothing
        End If
        If Not Kreis1 Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Kreis1)
            Kreis1 = Nothing
        End If
        If Not ausz Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(ausz)
            ausz = Nothing
        End If
        If Not origin Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(origin)
            origin = Nothing
        End If
        If Not slot Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(slot)
            slot = Nothing
        End If
        If Not aussch Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(aussch)
            aussch = Nothing
        End If
        If Not AuslaufDiff_FC Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(AuslaufDiff_FC)
            AuslaufDiff_FC = Nothing
        End If
        If Not AuslaufDiff2_FC Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(AuslaufDiff2_FC)
            AuslaufDiff2_FC = Nothing
        End If
        If Not oView Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oView)
            oView = Nothing
        End If
        If Not oCamera Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oCamera)
            oCamera = Nothing
        End If
        If Not point2d Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(point2d)
            point2d = Nothing
        End If
        If Not KreisDM Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(KreisDM)
            KreisDM = Nothing
        End If
        If Not Parameter Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Parameter)
            Parameter = Nothing
        End If
        If Not fDim Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(fDim)
            fDim = Nothing
        End If
        If Not Dim1 Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Dim1)
            Dim1 = Nothing
        End If
        If Not sketches Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(sketches)
            sketches = Nothing
        End If
        If Not dimconst Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(dimconst)
            dimconst = Nothing
        End If
        If Not cFeats Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(cFeats)
            cFeats = Nothing
        End If
        If Not face2 Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(face2)
            face2 = Nothing
        End If
        If Not werkebene Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(werkebene)
            werkebene = Nothing
        End If
        If Not sketchSurface Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(sketchSurface)
            sketchSurface = Nothing
        End If
        If Not sketchSurface1 Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(sketchSurface1)
            sketchSurface1 = Nothing
        End If
        If Not sketchSurface2 Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(sketchSurface2)
            sketchSurface2 = Nothing
        End If
        If Not profile_surface Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(profile_surface)
            profile_surface = Nothing
        End If
        If Not centerPoint Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(centerPoint)
            centerPoint = Nothing
        End If
        ' For collections each element is released one by one with a 1-based index, and the
        ' collection reference is then simply dropped.
        If Not edges Is Nothing Then
            Dim i1 As Integer
            Dim n As Integer = edges.Count
            For i1 = 1 To n
                If Not edges(i1) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(edges(i1))
                End If
            Next
            edges = Nothing
        End If
        If Not Selset Is Nothing Then
            Dim i1 As Integer
            Dim n As Integer = Selset.Count
            For i1 = 1 To n
                If Not Selset(i1) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Selset(i1))
                End If
            Next
            Selset = Nothing
        End If
        If Not holeProfile Is Nothing Then
            Dim i1 As Integer
            Dim n As Integer = holeProfile.Count
            For i1 = 1 To n
                If Not holeProfile(i1) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(holeProfile(i1))
                End If
            Next
            holeProfile = Nothing
        End If
        If Not profile2Drehteil Is Nothing Then
            Dim i1 As Integer
            Dim n As Integer = profile2Drehteil.Count
            For i1 = 1 To n
                If Not profile2Drehteil(i1) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(profile2Drehteil(i1))
                End If
            Next
            profile2Drehteil = Nothing
        End If
        ' Local arrays are zero-based, so they are walked from 0 to Length - 1. For example,
        ' Line(8) has 9 slots.
        If Not sketchsplines Is Nothing Then
            Dim i1 As Integer
            Dim n As Integer = sketchsplines.Length - 1
            For i1 = 0 To n
                If Not sketchsplines(i1) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(sketchsplines(i1))
                End If
            Next
            sketchsplines = Nothing
        End If
        If Not Line Is Nothing Then
            Dim i1 As Integer
            Dim n As Integer = Line.Length - 1
            For i1 = 0 To n
                If Not Line(i1) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Line(i1))
                End If
            Next
            Line = Nothing
        End If
        If Not Bogen Is Nothing Then
            Dim i1 As Integer
            Dim n As Integer = Bogen.Length - 1
            For i1 = 0 To n
                If Not Bogen(i1) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Bogen(i1))
                End If
            Next
            Bogen = Nothing
        End If
        If Not ProfileAuslauf1 Is Nothing Then
            Dim i1 As Integer
            Dim n As Integer = ProfileAuslauf1.Count
            For i1 = 1 To n
                If Not ProfileAuslauf1(i1) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(ProfileAuslauf1(i1))
                End If
            Next
            ProfileAuslauf1 = Nothing
        End If
        If Not ProfileAuslauf2 Is Nothing Then
            Dim i1 As Integer
            Dim n As Integer = ProfileAuslauf2.Count
            For i1 = 1 To n
                If Not ProfileAuslauf2(i1) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(ProfileAuslauf2(i1))
                End If
            Next
            ProfileAuslauf2 = Nothing
        End If
        If Not Features Is Nothing Then
            Dim i1 As Integer
            Dim n As Integer = Features.Count
            For i1 = 1 To n
                If Not Features(i1) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Features(i1))
                End If
            Next
            Features = Nothing
        End If
        If Not Sketch2DrehteilCollection Is Nothing Then
            Dim i1 As Integer
            Dim n As Integer = Sketch2DrehteilCollection.Count
            For i1 = 1 To n
                If Not Sketch2DrehteilCollection(i1) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Sketch2DrehteilCollection(i1))
                End If
            Next
            Sketch2DrehteilCollection = Nothing
        End If
        If Not Sketch2Drehteilpoints Is Nothing Then
            Dim i1 As Integer
            Dim n As Integer = Sketch2Drehteilpoints.Count
            For i1 = 1 To n
                If Not Sketch2Drehteilpoints(i1) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Sketch2Drehteilpoints(i1))
                End If
            Next
            Sketch2Drehteilpoints = Nothing
        End If
        If Not Punkte Is Nothing Then
            Dim i1 As Integer
            Dim n As Integer = Punkte.Length - 1
            For i1 = 0 To n
                ' The point slots are also cleared before the array reference is dropped.
                If Not Punkte(i1) Is Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(Punkte(i1))
                    Punkte(i1) = Nothing
                End If
            Next
            Punkte = Nothing
        End If
    End Sub
End Module
