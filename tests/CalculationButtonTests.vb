Imports System.IO

Public Class CalculationButtonTests
    ''' <summary>
    ''' Built from the TEMP environment variable, so TEMP must be set; the tests compare the started
    ''' URL's localFile and the MISATRO argument with this path, and read the file back to check
    ''' what was handed over.
    ''' </summary>
    Private Shared ReadOnly HandOverFile As String = Path.Combine(System.Environment.GetEnvironmentVariable("TEMP"), "eAssistantCAD.xml")

    ''' <summary>
    ''' Builds a spur gear from GearPair.xml as the new-part handler does after its licence check, so
    ''' the part holds the calculation.
    ''' </summary>
    Private Shared Sub BuildGear()
        AddIn.UseCalculation("GearPair.xml")
        gear = New ClGear
        Assert.True(PartDataFile("GearPair", 0, ""))
        INV.Swgear()
        ' Clearing the selection leaves nothing selected unless a test selects something itself,
        ' as the selectTheGear case and the shaft test do.
        InvApp.ActiveDocument.SelectSet.Clear()
    End Sub

    ''' <summary>
    ''' Runs once with nothing selected and once with the gear feature selected, and expects the
    ''' same message, URL and hand-over file both times.
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub AModuleGetsTheCalculationStoredInThePart(selectTheGear As Boolean)
        Using dialogs As New Dialogs("Yes"), addIn As New AddIn()
            BuildGear()
            If selectTheGear Then
                Dim doc As Inventor.PartDocument = InvApp.ActiveDocument
                ' Single throws unless exactly one feature carries the "AttribNameGALBEDOR"
                ' attribute set, so the build must store the calculation on one feature only.
                doc.SelectSet.Select(doc.ComponentDefinition.Features.Cast(Of Inventor.PartFeature)().Single(Function(f) f.AttributeSets.NameIsUsed("AttribNameGALBEDOR")))
            End If
            SetUserData("anna", "secret", False)
            addIn.Run("GALBEDOR_mnuSpurGears")
            Assert.Equal(lang.GetText("msg_opencalcfrompart"), dialogs.Texts.Single())
            ' The query carries the user data, the module spurgearpair and the hand-over path, and
            ' the next line checks that the stored GearPair calculation was written to that file.
            Assert.Equal("http://localhost/de/AppletProjectManager.html?AGBAkzeptiert=true&userName=anna&password=secret&modulName=spurgearpair&localFile=" & HandOverFile, AddIn.Started("xdg-open"))
            Assert.Contains("type=""GearPair""", File.ReadAllText(HandOverFile))
        End Using
    End Sub

    <Fact>
    Public Sub SeveralStoredCalculationsOfOneTypeOpenNoModule()
        Using dialogs As New Dialogs("Yes"), addIn As New AddIn()
            BuildGear()
            Dim doc As Inventor.PartDocument = InvApp.ActiveDocument
            ' Saving the gear's XML again onto the first feature gives the part two calculations
            ' of one type, which should bring up the second message and start no browser.
            SavedatatoCAD(InvApp, doc, doc.ComponentDefinition.Features.Item(1), gear.XML_Data)
            SetUserData("anna", "secret", False)
            addIn.Run("GALBEDOR_mnuSpurGears")
            Assert.Equal(lang.GetText("msg_multigearcalc"), dialogs.Texts(1))
            Assert.Null(AddIn.Started("xdg-open"))
        End Using
    End Sub

    <Fact>
    Public Sub AFreeToolOpensItsOwnAddress()
        Using addIn As New AddIn()
            addIn.Run("GALBEDOR_mnu_FitCalculation")
            Assert.Equal("http://localhost/de/fitcalc.html", AddIn.Started("xdg-open"))
        End Using
    End Sub

    <Fact>
    Public Sub UserAndPasswordAreEncodedForTheQuery()
        Using addIn As New AddIn()
            SetUserData("anna b", "se&cret #1", False)
            addIn.Run("GALBEDOR_mnuRollerBearing")
            ' Worked encoding: a space becomes %20, & becomes %26 and # becomes %23, so "se&cret
            ' #1" becomes "se%26cret%20%231"; no part is built here, so the URL has no localFile.
            Assert.Equal("http://localhost/de/AppletProjectManager.html?AGBAkzeptiert=true&userName=anna%20b&password=se%26cret%20%231&modulName=rollerbearing", AddIn.Started("xdg-open"))
        End Using
    End Sub

    <Fact>
    Public Sub WithoutUserDataTheRegistrationIsOffered()
        Using dialogs As New Dialogs("Yes"), addIn As New AddIn()
            ' SetUserData is not called, so there is no user data and the registration page is
            ' expected instead of the module.
            addIn.Run("GALBEDOR_mnuRollerBearing")
            Assert.StartsWith(lang.GetText("msg_data_eassistant1"), dialogs.Texts.Single())
            Assert.Equal("http://localhost/register.html", AddIn.Started("xdg-open"))
        End Using
    End Sub

    <Fact>
    Public Sub TheMisatroVersionStartsTheProgramWithModuleAndCalculation()
        Directory.CreateDirectory(Path.GetDirectoryName(AddIn.SettingsFile))
        ' Inserts misatroVersion="true" right after the temp="" attribute of the shipped settings;
        ' if that exact text is missing, Replace changes nothing. The file is written before the
        ' AddIn is created with keepSettings:=True.
        File.WriteAllText(AddIn.SettingsFile, File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "eAssistantXML.xml")).Replace("temp=""""", "temp="""" misatroVersion=""true"""))
        Using dialogs As New Dialogs("Yes"), addIn As New AddIn(keepSettings:=True)
            BuildGear()
            addIn.Run("GALBEDOR_mnuSpurGears")
            ' Only the separator before eAssistantCAD is turned into a backslash, so a TEMP of
            ' /tmp gives "-calculationFile=/tmp\eAssistantCAD.xml".
            Assert.Equal("-module=spurgearpair -calculationFile=" & HandOverFile.Replace("/eAssistantCAD", "\eAssistantCAD"), AddIn.Started("MISATRO2014.exe"))
        End Using
    End Sub

    <Fact>
    Public Sub TheShaftModuleImportsTheSelectedShaft()
        Using dialogs As New Dialogs(), addIn As New AddIn()
            ' Shaft.xml with the cone ending on the next segment's diameter (no _d2 of its own)
            File.WriteAllText(calcfile.Replace("\", "/"), File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "data", "Shaft.xml")).Replace("diameter_2=""48""", "diameter_2=""40"""))
            shaft = New ClShaft
            Assert.True(PartDataFile("Shaft", 0, ""))
            INV.Swshaft()
            Dim doc As Inventor.PartDocument = InvApp.ActiveDocument
            ' Selects every revolve feature of the shaft part before the module is run.
            For Each feature In doc.ComponentDefinition.Features.Cast(Of Object)().Where(Function(f) TypeOf f Is Inventor.RevolveFeature)
                doc.SelectSet.Select(feature)
            Next
            SetUserData("anna", "secret", False)
            addIn.Run("GALBEDOR_mnuShaft")
            Assert.EndsWith("&modulName=shaft&localFile=" & HandOverFile, AddIn.Started("xdg-open"))
            Dim calculation = XDocument.Load(HandOverFile)
            Dim segments = calculation.Descendants("Segment").Select(Function(s) s.@length & "x" & s.@diameter_1 & "-" & s.@diameter_2)
            ' Each entry is length x diameter_1 - diameter_2, in document order; "20x36-40" is the
            ' cone, which ends on the 40 of the next segment.
            Assert.Equal({"40x30-30", "20x36-40", "60x40-40"}, segments.ToArray())
            Dim hollow = calculation.Descendants("HollowSegment").Select(Function(s) s.@length & "x" & s.@diameter_1 & "-" & s.@diameter_2)
            Assert.Equal({"80x0-0", "40x12-12"}, hollow.ToArray())
        End Using
    End Sub
End Class
