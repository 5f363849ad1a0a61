''' <summary>
''' Builds shaft and profile-joint parts from calculation XML files in a simulated session and
''' checks each result through its text dump. Each test loads a calculation with
''' AddIn.UseCalculation, puts a new ClShaft or ClProfil into the shared shaft or profil field,
''' requires PartDataFile to succeed and only then calls an INV builder, which creates a part or
''' edits the active one. ToText renders parameters, sketch lines, circles, features and stored
''' attributes, so the checks look for substrings. Questions from the builder are answered through
''' Dialogs, either with a fixed reply or with an action that fills the form.
''' </summary>
Public Class ShaftProfileTests
    ''' <summary>
    ''' Builds a new part from Shaft.xml as button 14 does behind its licence check.
    ''' </summary>
    Private Shared Function BuildShaft(addIn As AddIn) As Inventor.PartDocument
        AddIn.UseCalculation("Shaft.xml")
        shaft = New ClShaft
        ' PartDataFile must return True before Swshaft runs; the builder works from the shared
        ' shaft object filled here.
        Assert.True(PartDataFile("Shaft", 0, ""))
        INV.Swshaft()
        Return addIn.App.ActiveDocument
    End Function

    <Fact>
    Public Sub ShaftIsRevolvedFromItsSegmentsAndBoreAndKeepsCalculationAndLines()
        Using addIn As New AddIn()
            Dim text = BuildShaft(addIn).ToText()
            ' Segment ends 40, 60, 120 mm; radii 15, 18 -> 24 (cone), 20; bore Ø12 from 80 to 120.
            For Each p In {"Sketch1_eA_ID1_l = 40 mm", "Sketch1_eA_ID2_l = 60 mm", "Sketch1_eA_ID3_l = 120 mm",
                           "Sketch1_eA_ID1_d1 = 15 mm", "Sketch1_eA_ID2_d1 = 18 mm", "Sketch1_eA_ID2_d2 = 24 mm", "Sketch1_eA_ID3_d1 = 20 mm",
                           "Sketch2_eA_ID4_l = 80 mm", "Sketch2_eA_ID5_l = 120 mm", "Sketch2_eA_ID5_d1 = 6 mm",
                           "line (4, 1.8) - (6, 2.4)", "line (8, 0.6) - (12, 0.6)",
                           "profile of Sketch1 (8 curves), axis SketchLine (12, 0) - (0, 0) in Sketch1, full, join",
                           "profile of Sketch2 (4 curves), axis SketchLine (-1, 0) - (-0.5, 0) in Sketch2, full, cut",
                           "GWJeA = <?xml version=""1.0"" encoding=""utf-8""?><!-- Test input: shaft,",
                           "GALBEDOR_LinienXML = <?xml version=""1.0"" encoding=""ISO-8859-1""?><Segmente><Segment ID=""1"""}
                ' Parameters print in mm but geometry in cm: the cone of segment 2 runs from x 40
                ' to 60 mm with radius 18 to 24 mm, so it prints as line (4, 1.8) - (6, 2.4), and
                ' the bore line at 0.6 cm has radius 6 mm over 80 to 120 mm.
                Assert.Contains(p, text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SelectedShaftIsChangedInPlaceAfterTheQuestion()
        Using addIn As New AddIn()
            Dim part = BuildShaft(addIn)
            Dim revolve = part.ComponentDefinition.Features.RevolveFeatures.Item(1)
            ' Selecting the revolve feature is what leads Swshaft to ask whether to adjust this
            ' part instead of creating a new one.
            part.SelectSet.Select(revolve)
            AddIn.UseCalculation("Shaft2.xml")
            shaft = New ClShaft
            Assert.True(PartDataFile("Shaft", 0, ""))
            ' Dialogs("Yes") answers the question with Yes, and the asserted texts require that
            ' question to be the only message.
            Using dialogs As New Dialogs("Yes")
                INV.Swshaft()
                Assert.Equal({lang.GetText("txt_bauteil_anpassen")}, dialogs.Texts)
            End Using
            ' The same document stays active and no second one opens, so Yes edited the part in
            ' place.
            Assert.Same(part, addIn.App.ActiveDocument)
            Assert.Equal(1, addIn.App.Documents.Count)
            Dim text = part.ToText()
            For Each p In {"Sketch1_eA_ID1_l = 50 mm", "Sketch1_eA_ID2_l = 75 mm", "Sketch1_eA_ID3_l = 140 mm",
                           "Sketch1_eA_ID1_d1 = 16 mm", "Sketch1_eA_ID2_d1 = 19 mm", "Sketch1_eA_ID2_d2 = 25 mm", "Sketch1_eA_ID3_d1 = 21 mm",
                           "Sketch2_eA_ID4_l = 90 mm", "Sketch2_eA_ID5_l = 140 mm", "Sketch2_eA_ID5_d1 = 7 mm",
                           "GWJeA = <?xml version=""1.0"" encoding=""utf-8""?><!-- Test input: Shaft.xml changed in place"}
                Assert.Contains(p, text)
            Next
            ' Still two features, so the edit updated the existing revolve and cut instead of
            ' adding more.
            Assert.Equal(2, part.ComponentDefinition.Features.Count)
        End Using
    End Sub

    ' HSJoint3.xml holds a geometry node of another type after the serration's.
    <Theory>
    <InlineData("HSJoint1.xml")>
    <InlineData("HSJoint3.xml")>
    Public Sub SerratedShaftAndHubHaveTheToothCountLengthAndDiameters(file As String)
        Using addIn As New AddIn()
            AddIn.UseCalculation(file)
            ' The loop builds one document per nabe value with a fresh ClProfil each time, so the
            ' earlier pass's state is not reused.
            For Each nabe As Short In {0, 1}
                profil = New ClProfil
                Assert.True(PartDataFile("HSJoint", 1, ""))
                INV.Swprofil(1, nabe)
                Dim text = addIn.App.ActiveDocument.ToText()
                Assert.Contains("count 33 ul", text)
                Assert.Contains("distance 20 mm negative", text)
                Assert.Contains("GWJeA = <?xml version=""1.0"" encoding=""utf-8""?><!-- Test input: serration", text)
                ' Radii print in cm: for nabe 0, (17.3 − 0.345) / 2 = 8.4775 mm gives 0.84775.
                If nabe = 0 Then
                    ' the groove circle: d1 17.3 less the 0.345 allowance of its band
                    Assert.Contains("circle center (0, 0) radius 0.84775", text)
                Else
                    ' hub D1 40, its bore d2 19.5 plus the 0.365 allowance
                    Assert.Contains("circle center (0, 0) radius 2", text)
                    ' (19.5 + 0.365) / 2 = 9.9325 mm gives radius 0.99325 cm, and D1 40 gives
                    ' radius 2.
                    Assert.Contains("circle center (0, 0) radius 0.99325", text)
                    ' the tooth side runs in from its root point by the sine of that point's angle in degrees
                    Assert.Contains("line (0.002966, 0.848274) - (0.002956, 0.763447)", text)
                End If
            Next
            ' Each pass opened its own document, so two are open at the end.
            Assert.Equal(2, addIn.App.Documents.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ProfileShaftAndHubHaveTheToothCountLengthAndDiameters()
        Using addIn As New AddIn()
            AddIn.UseCalculation("HSJoint2.xml")
            For Each nabe As Short In {0, 1}
                profil = New ClProfil
                Assert.True(PartDataFile("HSJoint", 2, ""))
                ' the shaft asks for the bolt diameter (proposed d1 - d2 = 4); 5 mm gives a 7.5 mm flange
                Using dialogs As New Dialogs(New Action(Of Form)(Sub(f)
                                                                     Assert.Equal("4", f.Controls.OfType(Of TextBox)().Single().Text)
                                                                     f.Controls.OfType(Of TextBox)().Single().Text = "5"
                                                                     f.AcceptButton.PerformClick()
                                                                 End Sub))
                    INV.Swprofil2(2, nabe)
                    ' 1 - nabe means one dialog for nabe 0 and none for nabe 1, so only the first
                    ' pass asks.
                    Assert.Equal(1 - nabe, dialogs.Texts.Count)
                End Using
                Dim text = addIn.App.ActiveDocument.ToText()
                Assert.Contains("count 6 ul", text)
                Assert.Contains("distance 30 mm negative, join", text)
                ' This 1.3 cm circle appears for both nabe values.
                Assert.Contains("circle center (0, 0) radius 1.3", text)
                Assert.Contains("GWJeA = <?xml version=""1.0"" encoding=""utf-8""?><!-- Test input: straight-sided spline", text)
                If nabe = 0 Then
                    Assert.Contains("circle center (0, 0) radius 1.5", text)
                    ' This positive 7.5 mm join follows from the 5 mm entered in the dialog.
                    Assert.Contains("distance 7.5 mm positive, join", text)
                Else
                    Assert.Contains("circle center (0, 0) radius 2.5", text)
                End If
            Next
        End Using
    End Sub
End Class
