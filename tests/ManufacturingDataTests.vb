''' <summary>
''' Places manufacturing data tables for each calculation type and checks the title, position and
''' rows written into the resulting drawing. PlaceTable is the common path: it renews the shared
''' object for the type, reads the calculation through PartDataFile, then runs SetProdProperty while
''' a Dialogs instance answers the windows in order and a timer clicks the insertion point.
''' UseOwnTemplate and the inline setups write template files into the settings folder and register
''' them in objINIXML before placing, so the dialog offers them. The tests share calcfile, the
''' settings and the static gear objects, so they run one after another.
''' </summary>
Public Class ManufacturingDataTests
    ''' <summary>
    ''' Reads the calculation as the prodat handlers do behind their licence check, then places the table:
    ''' the answers go to the windows SetProdProperty opens, the point is clicked at (10, 5) once
    ''' Selection waits for it. Returns the texts of the windows that were answered.
    ''' </summary>
    Private Shared Function PlaceTable(addIn As AddIn, calcType As String, index As Short, code As Integer, ParamArray answers() As Object) As List(Of String)
        ' Only the shared object matching the type is renewed: bevel gear pairs fill bevelgear,
        ' Hirth couplings fill hirth, and every other type fills gear.
        Select Case calcType
            Case "BevelGearPair" : bevelgear = New ClBevelgear
            Case "Hirth" : hirth = New ClHirth
            Case Else : gear = New ClGear
        End Select
        ' The timer ticks on the UI thread while SetProdProperty waits for a point, and each tick
        ' clicks (10, 5) only while a command interaction is active. Ticks before or after that do
        ' nothing.
        Using clicker As New Timer With {.Interval = 100}
            AddHandler clicker.Tick, Sub()
                                         If addIn.App.CommandManager.ActiveInteraction IsNot Nothing Then addIn.App.CommandManager.ActiveInteraction.MouseEvents.Click(10, 5)
                                     End Sub
            clicker.Start()
            ' Answers are used in the order the windows open. Usually that is the dialog action
            ' first, then the reply to the insert-point message box.
            Using dialogs As New Dialogs(answers)
                ' The CAD data argument comes from LoaddataCAD for the type, where the
                ' calculation-file tests pass an empty string.
                Assert.True(PartDataFile(calcType, index, INV.LoaddataCAD(calcType, 0, False)))
                ' The code selects the table type. The theory uses 0 to 8, with two codes for
                ' GearRack: 4 for the rack at index 1 and 5 for the pinion at index 0.
                INV.SetProdProperty(code)
                ' The texts are returned inside both Using blocks, after SetProdProperty has
                ' finished, so they hold every window answered during placement.
                Return dialogs.Texts
            End Using
        End Using
    End Function

    Private Shared Function Ok() As Action(Of Form)
        ' Confirms the dialog with its current choices: the first template and default settings
        ' unless the test changed them.
        Return Sub(f) DirectCast(f, FrmManufactoringdata).OKButton.PerformClick()
    End Function

    ''' <summary>
    ''' Every table type as the handlers pass it: with the dialog on (default settings) and its first
    ''' template, a new drawing, the table at the clicked point with the calculation's values.
    ''' </summary>
    <Theory>
    <InlineData("GearPair.xml", "GearPair", 0, 0, "Stirnrad;Normalmodul | mn | 2.000;Zähnezahl | z | 20;Kopfkreisdurchmesser | da | 44.000;Zahnbreite | b | 25.00;Zähnezahl Gegenrad | z2 | 40")>
    <InlineData("Zahnwelle.xml", "Zahnwelle", 0, 1, "Zahnwelle;Zähnezahl | z | 14;Kopfkreisdurchmesser | da | 29.600")>
    <InlineData("BevelGearStraight.xml", "BevelGearPair", 0, 2, "Kegelrad;Zähnezahl | z | 20;Zahnbreite | b | 20.00;Äußerer Teilkreisdurchmesser | de | 60.000;Zähnezahl Gegenrad | z2 | 40")>
    <InlineData("ExternalGear.xml", "ExternalGear", 0, 3, "Stirnrad;Normalmodul | mn | 2.000;Zähnezahl | z | 20;Kopfkreisdurchmesser | da | 44.000")>
    <InlineData("GearRack.xml", "GearRack", 1, 4, "Zahnstange;Zähnezahl | z | 16;Zahnbreite | b | 25.00;Länge | l | 100.00;Zähnezahl Gegenrad | z1 | 20")>
    <InlineData("GearRack.xml", "GearRack", 0, 5, "Ritzel;Zähnezahl | z | 20;Kopfkreisdurchmesser | da | 44.000;Zahnbreite | b | 25.00")>
    <InlineData("GearTrain4.xml", "GearTrain4", 3, 6, "Zahnradkette;Zähnezahl | z | 50;Kopfkreisdurchmesser | da | 104.000;Zähnezahl Gegenrad | z- | 40;Achsabstand | a1 | 90.000")>
    <InlineData("GearTrain4.xml", "GearTrain4", 0, 6, "Zahnradkette;Zähnezahl | z | 20;Zähnezahl Gegenrad | z+ | 30;Achsabstand | a1 | 50.000;Achsabstand | a2 | ")>
    <InlineData("Hirth.xml", "Hirth", 0, 7, "Hirth-Verzahnung;Zähnezahl | z | 24;Außendurchmesser | Do | 100.000;Innendurchmesser | Di | 60.000")>
    <InlineData("PlanetaryGearTrain.xml", "PlanetaryGearTrain", 0, 8, "Stirnrad;Zähnezahl | z | 20;Kopfkreisdurchmesser | da | 44.000;Zähnezahl Gegenrad | z2 | 25;Achsabstand | a | 45.000")>
    Public Sub TableShowsTheCalculationOfItsType(file As String, calcType As String, index As Short, code As Integer, expected As String)
        Using addIn As New AddIn()
            AddIn.UseCalculation(file)
            ' The dialog is confirmed first, then the insert-point message box gets OK, and the
            ' expected texts check that order.
            Dim texts = PlaceTable(addIn, calcType, index, code, Ok(), "OK")
            Assert.Equal({"frmManufactoringdata", lang.GetText("select_insert_point")}, texts)
            Dim drawing As Inventor.DrawingDocument = addIn.App.ActiveDocument
            Dim table = drawing.ActiveSheet.CustomTables.Cast(Of Inventor.CustomTable)().Single()
            ' The table position equals the clicked point, so the click goes straight to the table
            ' origin.
            Assert.Equal(10.0, table.Position.X)
            Assert.Equal(5.0, table.Position.Y)
            Dim text = drawing.ToText()
            ' The title comes first, then one row per part. For example,
            ' "Hirth-Verzahnung;Zähnezahl | z | 24;..." gives the title and rows that are each
            ' checked with Contains, so extra rows do not fail the test.
            Dim parts = expected.Split(";"c)
            Assert.Contains("table """ & parts(0) & """ at (10, 5)", text)
            ' The GearTrain4 gear 0 row "Achsabstand | a2 | " has no value, so only the label and
            ' symbol must appear.
            For Each row In parts.Skip(1)
                Assert.Contains("row: " & row, text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub AValueTheCalculationLacksStaysEmpty()
        Using addIn As New AddIn()
            ' The bevel gear calculation holds text (its tooth section paths), which a lookup of the
            ' missing pressure angle must not show.
            IO.File.WriteAllText(calcfile.Replace("\", "/"), AddIn.ReadCalculation("BevelGearStraight.xml").Replace(" pressureAngle=""20""", ""))
            ' The file written above is the bevel gear calculation without its pressureAngle
            ' attribute, so the lookup of that value finds nothing.
            PlaceTable(addIn, "BevelGearPair", 0, 2, Ok(), "OK")
            Dim text = addIn.App.ActiveDocument.ToText()
            ' The row must end right after the symbol, meaning an empty value and then the line
            ' end. CRLF is turned into LF first so the check holds for either line ending.
            Assert.Contains("row: " & lang.GetText("md_alpha_n") & " | αn | " & vbLf, text.Replace(vbCrLf, vbLf))
            ' Rows after the missing value are still filled.
            Assert.Contains("row: Zähnezahl | z | 20", text)
        End Using
    End Sub

    ''' <summary>
    ''' Writes a template of the user's own, made from a shipped one, and offers it first in the given
    ''' template group of the settings.
    ''' </summary>
    Private Shared Sub UseOwnTemplate(group As String, shipped As String, replace As String, [with] As String, ParamArray attributes() As String)
        ' The shipped argument names a template beside the test binaries, without its .xml
        ' extension.
        Dim text = IO.File.ReadAllText(IO.Path.Combine(AppContext.BaseDirectory, shipped & ".xml"))
        ' If the text to replace were absent, the own template would equal the shipped one and the
        ' test could pass without changing anything.
        Assert.Contains(replace, text)
        ' The own template is written into the settings folder under the name the template element
        ' refers to.
        IO.File.WriteAllText(IO.Path.Combine(IO.Path.GetDirectoryName(AddIn.SettingsFile), "OwnTemplate.xml"), text.Replace(replace, [with]))
        Dim template = objINIXML.CreateElement("template")
        template.SetAttribute("filename", "OwnTemplate")
        ' The attributes alternate name and value, so Step 2 pairs index i with i + 1. An odd
        ' count throws at the last pair.
        For i = 0 To attributes.Length - 1 Step 2
            template.SetAttribute(attributes(i), attributes(i + 1))
        Next
        ' PrependChild makes the own template the first entry of the group, which Ok() confirms.
        ' The change is made to objINIXML in memory.
        objINIXML.GetElementsByTagName(group)(0).PrependChild(template)
    End Sub

    <Fact>
    Public Sub FormatOfAValueTheCalculationLacksGivesEmptyText()
        Using addIn As New AddIn()
            ' The cell value becomes an XPath expression calling galbedorXpath:format on the
            ' pressure angle. With that attribute removed, formatting an empty result must give an
            ' empty cell.
            UseOwnTemplate("bevelgear", "ManufacturingdataBG", "value=""(//BevelGear)[%0%]/@pressureAngle"" format=""0.00""", "value=""string(galbedorXpath:format((//BevelGear)[%0%]/@pressureAngle, '0.00'))""", "bevelgearID", "0")
            IO.File.WriteAllText(calcfile.Replace("\", "/"), AddIn.ReadCalculation("BevelGearStraight.xml").Replace(" pressureAngle=""20""", ""))
            PlaceTable(addIn, "BevelGearPair", 0, 2, Ok(), "OK")
            Dim text = addIn.App.ActiveDocument.ToText()
            Assert.Contains("row: " & lang.GetText("md_alpha_n") & " | αn | " & vbLf, text.Replace(vbCrLf, vbLf))
        End Using
    End Sub

    <Fact>
    Public Sub AFontTheTemplateLacksIsReportedAndTheTableFinished()
        Using addIn As New AddIn()
            ' The first font turns into a user style with id 2. The expected texts below show that
            ' font 1 is then reported as missing.
            UseOwnTemplate("gear", "Manufacturingdata", "<FONTTYPE userstyle=""false"">" & vbLf & "    <FONT id=""1""", "<FONTTYPE userstyle=""true"">" & vbLf & "    <FONT id=""2""")
            AddIn.UseCalculation("GearPair.xml")
            Dim texts = PlaceTable(addIn, "GearPair", 0, 0, Ok(), "OK")
            ' The font error is a third message box, after the insert point. With no answers left,
            ' it is closed with its first button.
            Assert.Equal({"frmManufactoringdata", lang.GetText("select_insert_point"), "FontID 1 " & lang.GetText("err_Font")}, texts)
            ' The table is still completed: 3 columns, 12 rows, with every style named after font
            ' 1.
            Assert.Contains("table ""Stirnrad"" at (10, 5), 3 columns, 12 rows, styles GALBEDOR_FontID1 / GALBEDOR_FontID1 / GALBEDOR_FontID1", addIn.App.ActiveDocument.ToText())
        End Using
    End Sub

    <Fact>
    Public Sub TableTakesTheCalculationStoredInThePartBeforeTheFile()
        Using addIn As New AddIn()
            AddIn.UseCalculation("GearPair.xml")
            gear = New ClGear
            Assert.True(PartDataFile("GearPair", 0, ""))
            Using dialogs As New Dialogs()
                ' Gear 0 of the spur pair is built into a new part first. Any window opening
                ' meanwhile gets its first button or is closed.
                INV.Swgear()
            End Using
            ' The file now holds the helical calculation, so its differing values show which
            ' source the table used.
            AddIn.UseCalculation("GearPairHelical.xml")
            ' "Yes" answers the question whether to use the calculation stored in the part. This
            ' comes before the dialog and the insert point.
            Dim texts = PlaceTable(addIn, "GearPair", 0, 0, "Yes", Ok(), "OK")
            Assert.Equal(lang.GetText("msg_opencalcfrompart"), texts(0))
            Dim text = addIn.App.ActiveDocument.ToText()
            Assert.Contains("row: Kopfkreisdurchmesser | da | 44.000", text)
            ' Tip diameter 44 and helix angle 0 are the spur values from the part, not those of
            ' the helical file.
            Assert.Contains("row: Schrägungswinkel | β | 0.00", text)
        End Using
    End Sub

    <Fact>
    Public Sub DialogOffersTheTemplatesOfTheTypeAndTheChosenOneMakesTheTable()
        Using addIn As New AddIn()
            ' A copy of the shipped gear template with a literal title, so its table is recognised
            ' by "Own table".
            Dim own = IO.File.ReadAllText(IO.Path.Combine(AppContext.BaseDirectory, "Manufacturingdata.xml")).Replace("type=""lang"" value=""md_title_gear""", "type=""text"" value=""Own table""")
            IO.File.WriteAllText(IO.Path.Combine(IO.Path.GetDirectoryName(AddIn.SettingsFile), "OwnGearTable.xml"), own)
            Dim template = objINIXML.CreateElement("template")
            template.SetAttribute("filename", "OwnGearTable")
            template.SetAttribute("langKey", "md_title_gear")
            ' AppendChild puts the own template after the shipped Manufacturingdata entry, which
            ' the offered list checks.
            objINIXML.GetElementsByTagName("gear")(0).AppendChild(template)
            AddIn.UseCalculation("GearPair.xml")
            Dim offered As New List(Of String)
            ' Index 1 reads the pair's second gear: 40 teeth and tip diameter 84.
            PlaceTable(addIn, "GearPair", 1, 0, New Action(Of Form)(Sub(f)
                                                                        Dim form = DirectCast(f, FrmManufactoringdata)
                                                                        For Each item As ManufacturingDataComboBoxItem In form.TemplateSelectionComboBox.Items
                                                                            offered.Add(item.GetFileName())
                                                                        Next
                                                                        form.TemplateSelectionComboBox.SelectedIndex = 1
                                                                        form.OKButton.PerformClick()
                                                                    End Sub), "OK")
            Assert.Equal({"Manufacturingdata", "OwnGearTable"}, offered)
            Dim text = addIn.App.ActiveDocument.ToText()
            Assert.Contains("table ""Own table"" at (10, 5)", text)
            Assert.Contains("row: Zähnezahl | z | 40", text)
            Assert.Contains("row: Kopfkreisdurchmesser | da | 84.000", text)
        End Using
    End Sub

    <Fact>
    Public Sub CancelledDialogPlacesNoTableAndRestoresTheProjectObjectsOption()
        Using addIn As New AddIn()
            AddIn.UseCalculation("GearPair.xml")
            ' With no answers, the dialog form is closed rather than confirmed. It is the only
            ' text, and no insert-point message follows.
            Assert.Equal({"frmManufactoringdata"}, PlaceTable(addIn, "GearPair", 0, 0))
            Dim drawing As Inventor.DrawingDocument = addIn.App.ActiveDocument
            Assert.Equal(0, drawing.ActiveSheet.CustomTables.Count)
            ' After cancelling, the project-objects sketch option must be on.
            Assert.True(addIn.App.SketchOptions.ProjectObjectsAsConstructionGeometry)
        End Using
    End Sub

    ''' <summary>
    ''' A version 1 template (tests/data) chosen for the planet: both hidden columns go, the
    ''' second mesh's lower centre-distance allowance keeps its sign, the TABLE's image is placed
    ''' right of the table.
    ''' </summary>
    <Fact>
    Public Sub VersionOneTemplateHidesItsColumnsKeepsTheAllowanceSignAndPlacesItsImage()
        Using addIn As New AddIn()
            Dim folder = IO.Path.GetDirectoryName(AddIn.SettingsFile)
            ' The version 1 template is copied into the settings folder, where its filename
            ' attribute is looked up.
            IO.File.Copy(IO.Path.Combine(AppContext.BaseDirectory, "data", "ManufacturingdataVersion1.xml"), IO.Path.Combine(folder, "ManufacturingdataVersion1.xml"), True)
            ' An empty image file is enough, because only the sketched symbol's name and position
            ' are checked.
            IO.File.WriteAllBytes(IO.Path.Combine(folder, "symbol.png"), {})
            Dim template = objINIXML.CreateElement("template")
            template.SetAttribute("filename", "ManufacturingdataVersion1")
            template.SetAttribute("langKey", "md_title_gear")
            ' The template is registered second in the planetary gear train group, so the action
            ' picks index 1.
            objINIXML.GetElementsByTagName("planetarygeartrain")(0).AppendChild(template)
            AddIn.UseCalculation("PlanetaryGearTrain.xml")
            PlaceTable(addIn, "PlanetaryGearTrain", 1, 8, New Action(Of Form)(Sub(f)
                                                                                 Dim form = DirectCast(f, FrmManufactoringdata)
                                                                                 form.TemplateSelectionComboBox.SelectedIndex = 1
                                                                                 form.OKButton.PerformClick()
                                                                             End Sub), "OK")
            Dim text = addIn.App.ActiveDocument.ToText()
            ' The value -0.015 keeps its minus sign and follows the label directly, because both
            ' hidden columns are gone.
            Assert.Contains("row: Achsabstand | -0.015", text)
            ' With the table at (10, 5), the image sits at x 18.1, right of the table, at the same
            ' y.
            Assert.Contains("SketchedSymbol symbol.png at (18.1, 5)", text)
        End Using
    End Sub

    <Fact>
    Public Sub DialogSwitchedOffIsSkippedAndTheStandardTemplateGoesOnTheActiveDrawing()
        Using addIn As New AddIn()
            AddIn.UseCalculation("Hirth.xml")
            PlaceTable(addIn, "Hirth", 0, 7, New Action(Of Form)(Sub(f)
                                                                     Dim form = DirectCast(f, FrmManufactoringdata)
                                                                     ' Ticking the checkbox turns the dialog off, which
                                                                     ' the settings file then records as showDialog
                                                                     ' False.
                                                                     form.ShowManufacturingDataDialogCheckBox.Checked = True
                                                                     form.OKButton.PerformClick()
                                                                 End Sub), "OK")
            ' The comparison ignores case, since the boolean may be written with either
            ' capitalisation.
            Assert.Contains("showDialog=""False""", IO.File.ReadAllText(AddIn.SettingsFile), StringComparison.OrdinalIgnoreCase)
            Dim drawing As Inventor.DrawingDocument = addIn.App.ActiveDocument
            ' With the dialog off, only the insert-point message opens. Gear 1 of the Hirth file
            ' then gives a second table.
            Assert.Equal({lang.GetText("select_insert_point")}, PlaceTable(addIn, "Hirth", 1, 7, "OK"))
            ' The second table goes on the drawing opened by the first call, and no new document
            ' is created.
            Assert.Same(drawing, addIn.App.ActiveDocument)
            Assert.Equal(1, addIn.App.Documents.Count)
            Dim tables = drawing.ActiveSheet.CustomTables.Cast(Of Inventor.CustomTable)().ToList()
            Assert.Equal(2, tables.Count)
            ' Both tables carry the Hirth title of the standard template.
            Assert.All(tables, Sub(t) Assert.Equal("Hirth-Verzahnung", t.Title))
        End Using
    End Sub
End Class
