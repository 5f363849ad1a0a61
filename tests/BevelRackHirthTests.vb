Imports System.Text.RegularExpressions

Public Class BevelRackHirthTests
    ' Straight bevel pinion and spiral bevel wheel: the calculation's modulName tells them apart; the
    ' spiral tooth sections are turned against each other, the straight ones stay parallel.
    <Theory>
    <InlineData("BevelGearStraight.xml", 0, 20, "3.26833", "0.6", False)>
    <InlineData("BevelGearSpiral.xml", 1, 40, "6.134165", "1.5", True)>
    Public Sub BevelGearIsLoftedThroughItsToothSections(file As String, idx As Short, z As Integer, tipRadius As String, boreRadius As String, spiral As Boolean)
        Using addIn As New AddIn()
            AddIn.UseCalculation(file)
            bevelgear = New ClBevelgear
            Assert.True(PartDataFile("BevelGearPair", idx, ""))
            Using dialogs As New Dialogs()
                INV.Swbevelgear()
                Assert.Equal({"frmMessageGE"}, dialogs.Texts)
            End Using
            Dim text As String = addIn.App.ActiveDocument.ToText()
            Assert.Contains(", " & tipRadius & ", ", Regex.Match(text, "Sketch1 on[\s\S]*?Sketch2 on").Value.Replace("(", ", ").Replace(")", ", "))
            Assert.Contains("Loft Loft1: 5 sections", text)
            Assert.Contains("count " & z & " ul", text)
            Assert.Contains("circle center (0, 0) radius " & boreRadius & vbLf, text)
            Dim normals = Regex.Matches(text, "(?m)^  WorkPlane Work Plane\d: root \([^)]*\) normal (<[^>]*>)").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
            Assert.Equal(5, normals.Count)
            Assert.Equal(spiral, normals.Distinct().Count() > 1)
        End Using
    End Sub

    ' Flat bar 100 x 20, face width 25, 16 teeth at the transverse pitch; the user's sketch option
    ' to project objects as construction geometry is the same afterwards.
    <Fact>
    Public Sub GearRackIsBuiltAndKeepsTheSketchOption()
        Using addIn As New AddIn()
            addIn.App.SketchOptions.ProjectObjectsAsConstructionGeometry = True
            projectObjectsAsConstructionGeometry = False ' left by an earlier build
            AddIn.UseCalculation("GearRack.xml")
            gear = New ClGear
            Assert.True(PartDataFile("GearRack", 1, ""))
            INV.SwGearRack()
            Dim text As String = addIn.App.ActiveDocument.ToText()
            Assert.Contains("line (10, 2) - (10, 0)", text)
            Assert.Contains("profile of Sketch1 (4 curves), distance 25 mm negative, join", text)
            Assert.Contains("count 17 ul, spacing 6.2832 mm", text)
            Assert.True(addIn.App.SketchOptions.ProjectObjectsAsConstructionGeometry)
        End Using
    End Sub

    ' Both workpieces: a ring Do 100 / Di 60, 25 high, with 24 gaps around its axis.
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub HirthWorkpieceIsBuilt(idx As Short)
        Using addIn As New AddIn()
            AddIn.UseCalculation("Hirth.xml")
            Allgemeines.hirth = New ClHirth
            Assert.True(PartDataFile("Hirth", idx, ""))
            INV.SwHirth()
            Dim text As String = addIn.App.ActiveDocument.ToText()
            Assert.Contains("line (5, -2.5) - (3, -2.5)", text)
            Assert.Contains("Revolve Revolution1: profile of Sketch1", text)
            Assert.Contains("CircularPattern Circular Pattern1: of [Extrusion1], axis WorkAxis Y Axis: root (0, 0, 0) direction <0, 1, 0>, count 24 ul", text)
        End Using
    End Sub
End Class
