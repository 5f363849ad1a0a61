Public Class GearBuildTests
    ' Reads gear idx of a calculation as the part buttons do after the licence check.
    Private Shared Sub Load(file As String, type As String, idx As Short)
        AddIn.UseCalculation(file)
        gear = New ClGear
        Assert.True(PartDataFile(type, idx, ""))
    End Sub

    ' The same for a calculation given as text, written where the buttons read it.
    Private Shared Sub LoadText(xml As String, type As String, idx As Short)
        IO.File.WriteAllText(calcfile.Replace("\", "/"), xml)
        gear = New ClGear
        Assert.True(PartDataFile(type, idx, ""))
    End Sub

    ' A cylinder of radius 5 cm and height 2 cm on the XY plane; returns its top face.
    Private Shared Function Block(app As Inventor.Application) As Inventor.Face
        Dim doc As Inventor.PartDocument = app.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject)
        Dim def = doc.ComponentDefinition
        Dim sk = def.Sketches.Add(def.WorkPlanes(3))
        sk.SketchCircles.AddByCenterRadius(app.TransientGeometry.CreatePoint2d(0, 0), 5)
        Return def.Features.ExtrudeFeatures.AddByDistanceExtent(sk.Profiles.AddForSolid(), 2, Inventor.PartFeatureExtentDirectionEnum.kPositiveExtentDirection, Inventor.PartFeatureOperationEnum.kJoinOperation).Faces(2)
    End Function

    ' Answers FrmOffset: cutter radius 10, run-outs 5 at the start and 3 at the end (mm), both on.
    Private Shared ReadOnly RunOuts As New Action(Of Form)(
        Sub(f)
            f.Controls.Find("tfFraeserRadius", True)(0).Text = "10"
            f.Controls.Find("tfAuslauf1", True)(0).Text = "5"
            f.Controls.Find("tfAuslauf2", True)(0).Text = "3"
            CType(f.Controls.Find("cbAuslaufAnfang", True)(0), CheckBox).Checked = True
            CType(f.Controls.Find("cbAuslaufEnde", True)(0), CheckBox).Checked = True
            CType(f.Controls.Find("OKButton", True)(0), Button).PerformClick()
        End Sub)

    <Fact>
    Public Sub NewPartButtonRefusesTheCalculationWithoutLicence()
        Using addIn As New AddIn()
            AddIn.UseCalculation("GearPair.xml")
            Using dialogs As New Dialogs()
                addIn.Run("GALBEDOR_mnu_PartSpurgear1")
                Assert.Equal({lang.GetText("txt_lizenz_ungueltig") & vbCrLf & lang.GetText("txt_lizenz_support")}, dialogs.Texts)
            End Using
            Assert.Equal(0, addIn.App.Documents.Count)
        End Using
    End Sub

    ' Tip diameter, tooth count and face width of the input are in the part.
    <Theory>
    <InlineData("GearPair.xml", "GearPair", 1, 40, 84, 25)>
    <InlineData("PlanetaryGearTrain.xml", "PlanetaryGearTrain", 2, -70, -137, 25)>
    <InlineData("GearTrain3.xml", "GearTrain3", 2, 40, 84, 25)>
    <InlineData("GearTrain4.xml", "GearTrain4", 3, 50, 104, 25)>
    <InlineData("ExternalGear.xml", "ExternalGear", 0, 20, 44, 25)>
    <InlineData("InternalGear.xml", "InternalGear", 1, -60, -118, 25)>
    <InlineData("GearRack.xml", "GearRack", 0, 20, 44, 25)>
    <InlineData("Zahnwelle.xml", "Zahnwelle", 0, 14, 29.6, 24)>
    <InlineData("Zahnwelle.xml", "Zahnwelle", 1, -14, -26, 24)>
    Public Sub GearIsBuiltInANewPart(file As String, type As String, idx As Short, z As Integer, d_a As Double, b As Double)
        Using addIn As New AddIn()
            Load(file, type, idx)
            INV.Swgear()
            Dim text As String = addIn.App.ActiveDocument.ToText()
            Assert.Contains("Sketch1_eA_dk = " & Math.Abs(d_a) & " mm", text)
            Assert.Contains("_eA_lw = " & b & " mm", text)
            Assert.Contains("_eA_b = " & b & " mm", text)
            Assert.Contains("_eA_Anz = " & Math.Abs(z) & " ul", text)
        End Using
    End Sub

    <Fact>
    Public Sub HelicalGearIsCutByACoil()
        Using addIn As New AddIn()
            Load("GearPairHelical.xml", "GearPair", 0)
            INV.Swgear()
            Dim def As Inventor.PartComponentDefinition = addIn.App.ActiveDocument.ComponentDefinition
            Dim coil As Inventor.CoilFeature = def.Features.CoilFeatures(1)
            Assert.Equal(2.5, coil.Height.Value, 6)
            Assert.Equal(0, def.Features.ExtrudeFeatures.Cast(Of Inventor.ExtrudeFeature)().Count(Function(f) f.Operation = Inventor.PartFeatureOperationEnum.kCutOperation))
            Dim text As String = addIn.App.ActiveDocument.ToText()
            Assert.Contains("Sketch1_eA_dk = 45.411 mm", text)
            Assert.Contains("_eA_Anz = 20 ul", text)
        End Using
    End Sub

    ' The gaps start on the face; the run-outs move the start 5 mm above it and the end 3 mm beyond the face width.
    <Fact>
    Public Sub GearIsCutIntoASelectedFaceWithItsRunOuts()
        Using addIn As New AddIn()
            Dim face = Block(addIn.App)
            addIn.App.ActiveDocument.SelectSet.Select(face)
            Load("GearPair.xml", "GearPair", 0)
            Using dialogs As New Dialogs(RunOuts)
                INV.Swgear()
                Assert.Equal({"FrmOffset"}, dialogs.Texts)
            End Using
            Assert.Equal(1, addIn.App.Documents.Count)
            Dim text As String = addIn.App.ActiveDocument.ToText()
            Assert.Contains("Sketch2 on Face (plane, 1 edges) of Extrusion1: root (0, 0, 2)", text)
            Assert.Contains("WorkPlane Work Plane1: root (0, 0, 2.5)", text)
            Assert.Contains("WorkPlane Work Plane2: root (0, 0, -0.8)", text)
            Assert.Contains("Extrude Extrusion2: profile of Sketch2 (6 curves), distance 5 mm positive, cut", text)
            Assert.Contains("_eA_b = 28 mm", text)
            Assert.Contains("count 20 ul", text)
        End Using
    End Sub

    ' A helical gear on a face is swept along helices that run from the start run-out to the end one.
    <Fact>
    Public Sub HelicalGearOnASelectedFaceIsSwept()
        Using addIn As New AddIn()
            Dim face = Block(addIn.App)
            addIn.App.ActiveDocument.SelectSet.Select(face)
            Load("GearPairHelical.xml", "GearPair", 0)
            Using dialogs As New Dialogs(RunOuts)
                INV.Swgear()
            End Using
            Dim text As String = addIn.App.ActiveDocument.ToText()
            Assert.Contains("Sweep Sweep1: profile of Sketch2", text)
            Assert.Contains("Sweep Sweep2: profile of Sketch2", text)
            Assert.Contains(", 2.5)", text)
            Assert.Contains(", -0.8)", text)
            Assert.Contains("count 20 ul", text)
        End Using
    End Sub

    ' A helical gear wider than 50 mm: its root and tip rails end at the face width, where the
    ' rounded run-out edges joined to them start.
    <Fact>
    Public Sub WideHelicalGearRailsMeetTheirRunOutEdges()
        Using addIn As New AddIn()
            Dim face = Block(addIn.App)
            addIn.App.ActiveDocument.SelectSet.Select(face)
            LoadText(AddIn.ReadCalculation("GearPairHelical.xml").Replace("b=""25""", "b=""60"""), "GearPair", 0)
            Using dialogs As New Dialogs(RunOuts)
                INV.Swgear()
            End Using
            Dim def As Inventor.PartComponentDefinition = addIn.App.ActiveDocument.ComponentDefinition
            Dim gaps = From s In def.Sketches3D.Cast(Of Inventor.Sketch3D)() From c In s.SketchSplines3D.Cast(Of Inventor.SketchSpline3D)()
                       From p In c.EndSketchPoint.ConnectedTo Select c.EndSketchPoint.Geometry.DistanceTo(p.Geometry)
            Assert.Equal(4, gaps.Count())
            Assert.All(gaps, Sub(d) Assert.Equal(0, d, 6))
        End Using
    End Sub

    ' A spur gear with a tip rounding on a face: the cutter pocket runs down from both rounding ends.
    <Fact>
    Public Sub TipRoundedGearOnASelectedFaceGetsItsCutterPocket()
        Using addIn As New AddIn()
            Dim face = Block(addIn.App)
            addIn.App.ActiveDocument.SelectSet.Select(face)
            Dim xml = AddIn.ReadCalculation("GearPair.xml")
            xml = xml.Replace("Kommentar=""Pinion""/>", "Kommentar=""Pinion""><TipArea mode=""Tip Radius (Radius)"" radius=""0.5""/></Geometrie>")
            xml = xml.Insert(xml.IndexOf("</CADDATA>"), "<Kopfrundung><CenterPoint x=""-2.3"" y=""21.5""/><point x=""-2.754"" y=""21.827""/><point x=""-2.45"" y=""21.99""/></Kopfrundung>")
            LoadText(xml, "GearPair", 0)
            Assert.True(gear.hasKopfkantenrundung)
            Using dialogs As New Dialogs(RunOuts)
                INV.Swgear()
            End Using
            Dim sketch As Inventor.PlanarSketch = addIn.App.ActiveDocument.ComponentDefinition.Sketches("Sketch2")
            Assert.DoesNotContain(0.0, sketch.SketchLines.Cast(Of Inventor.SketchLine)().Select(Function(l) Math.Round(l.Length, 6)))
            Dim text As String = addIn.App.ActiveDocument.ToText()
            Assert.Contains("line (-0.245, ", text)
            Assert.Contains("line (0.245, 2.199) - (0.245, ", text)
        End Using
    End Sub

    ' The next gear of the same calculation replaces the selected one in its part; the third case
    ' gives that gear a tip edge generator curve (a spline more in the tooth gap).
    <Theory>
    <InlineData("GearPair.xml", "GearPair", 84, 40, False)>
    <InlineData("GearTrain3.xml", "GearTrain3", 64, 30, False)>
    <InlineData("GearPair.xml", "GearPair", 84, 40, True)>
    Public Sub SelectedGearIsChangedInPlace(file As String, type As String, d_a As Double, z As Integer, tipEdgeGenerator As Boolean)
        Using addIn As New AddIn()
            Load(file, type, 0)
            INV.Swgear()
            Dim doc = addIn.App.ActiveDocument
            doc.SelectSet.Select(doc.ComponentDefinition.Features.ExtrudeFeatures(2))
            If tipEdgeGenerator Then
                Dim xml = AddIn.ReadCalculation(file)
                xml = xml.Insert(xml.LastIndexOf("</CADDATA>"), "<Kopfkantenerzeuger><point x=""-2.536"" y=""41.923""/><point x=""-2.6"" y=""41.95""/><point x=""-2.7"" y=""41.97""/></Kopfkantenerzeuger>")
                LoadText(xml, type, 1)
                Assert.True(gear.hasKopfkantenerzeuger)
            Else
                Load(file, type, 1)
            End If
            Using dialogs As New Dialogs("Yes")
                INV.Swgear()
                Assert.Equal({lang.GetText("txt_bauteil_anpassen")}, dialogs.Texts)
            End Using
            Assert.Equal(1, addIn.App.Documents.Count)
            Dim text As String = doc.ToText()
            Assert.Contains("Sketch1_eA_dk = " & d_a & " mm", text)
            Assert.Contains("_eA_Anz = " & z & " ul", text)
            Assert.Single(doc.ComponentDefinition.Features.CircularPatternFeatures.Cast(Of Object))
        End Using
    End Sub

    ' Gear 1 is built from its own CAD data when the CAD section of gear 0 is empty.
    <Fact>
    Public Sub GearIsBuiltWhenTheFirstGearHasNoCadData()
        Using addIn As New AddIn()
            Dim xml = AddIn.ReadCalculation("GearPair.xml")
            Dim start = xml.IndexOf("<CADDATA>") + "<CADDATA>".Length
            LoadText(xml.Remove(start, xml.IndexOf("</CADDATA>") - start), "GearPair", 1)
            INV.Swgear()
            Assert.Contains("_eA_Anz = 40 ul", addIn.App.ActiveDocument.ToText())
        End Using
    End Sub

    ' Points joined by tangent arcs (setting connectionType 1): a root rounding on the circle about
    ' (0, 23.75) mm keeps that centre past its lowest point on the y-axis.
    <Fact>
    Public Sub RootRoundingArcsKeepTheirCentreAcrossTheYAxis()
        Using addIn As New AddIn()
            connectionType = 1
            Dim xml = AddIn.ReadCalculation("ExternalGear.xml")
            Dim start = xml.IndexOf("<Kopfabrundung>")
            xml = xml.Remove(start, xml.IndexOf("<Hauptschneide>") - start).Insert(start, "<Kopfabrundung><point x=""0"" y=""17.5""/><point x=""-3.75"" y=""18.75""/><point x=""-5"" y=""20""/></Kopfabrundung>")
            LoadText(xml, "ExternalGear", 0)
            INV.Swgear()
            Assert.Contains("arc center (0, 2.375) start (0, 1.75) end (0.375, 1.875)", addIn.App.ActiveDocument.ToText())
        End Using
    End Sub

    ' The chain of tangent arcs as Profilerzeugen builds it from the points: a point on the tangent
    ' at the joint (horizontal, then vertical) gives no arc, so the chain is empty.
    <Fact>
    Public Sub ArcChainIsEmptyWhenAPointLiesOnTheTangentAtTheJoint()
        Assert.Empty(New ClArcs(New Double(,) {{3, 6}, {4, 7}, {5, 10}, {5, 12}}))
        Assert.Empty(New ClArcs(New Double(,) {{6, 3}, {7, 4}, {10, 5}, {12, 5}}))
    End Sub

    ' Start and middle point mirrored across the y-axis: their bisector is the line x = 0, so the
    ' arc through (-3, 6), (3, 6) and (4, -1) has its centre at (0, 2).
    <Fact>
    Public Sub ArcThroughPointsMirroredAcrossTheYAxisHasItsCentreOnIt()
        Dim centre = New ClArcs(New Double(,) {{-3, 6}, {3, 6}, {4, -1}}).Single().CenterPoint
        Assert.Equal({0.0, 2.0}, {centre.XCoord, centre.YCoord})
    End Sub
End Class
