''' <summary>
''' Checks what starting and stopping the add-in does to the host's user interface: the tab with its
''' panels in the part and drawing ribbons, the host version check, closing forms and removing the
''' tab. AddInTab looks the tab up by internal name and returns Nothing when it is absent, which the
''' version and deactivate tests rely on. Creating an AddIn activates the add-in, and disposing it
''' deactivates it.
''' </summary>
Public Class StartTests
    Private Shared Function AddInTab(app As Inventor.Application, ribbon As String) As Inventor.RibbonTab
        Return app.UserInterfaceManager.Ribbons.Item(ribbon).RibbonTabs.Cast(Of Inventor.RibbonTab)().SingleOrDefault(Function(t) t.InternalName = "GALBEDOR_MenuPopupCmdBar")
    End Function

    <Fact>
    Public Sub ActivatePutsTheTabWithItsPanelsIntoPartAndDrawing()
        Using addIn As New AddIn()
            For Each ribbon In {"Part", "Drawing"}
                Dim tab = AddInTab(addIn.App, ribbon)
                Assert.Equal("Maschinenelemente", tab.DisplayName)
                Assert.Equal({"Berechnung", "Neues Bauteil", "Fertigungsdaten", "Einstellungen/Hilfe"}, tab.RibbonPanels.Cast(Of Inventor.RibbonPanel)().Select(Function(p) p.DisplayName).ToArray())
                Dim first = tab.RibbonPanels.Cast(Of Inventor.RibbonPanel)().First().CommandControls.Cast(Of Inventor.CommandControl)().First()
                Assert.Equal("Welle", first.ControlDefinition.DisplayName)
                Assert.Equal("Berechnung Welle", first.ControlDefinition.ToolTipText)
            Next
            ' Besides the ribbon, the tab must be the only extra visible tab in the part
            ' environment.
            Assert.Equal({"GALBEDOR_MenuPopupCmdBar"}, addIn.App.UserInterfaceManager.Environments.Item("PMxPartEnvironment").AdditionalVisibleRibbonTabs)
        End Using
    End Sub

    <Theory>
    <InlineData(16, " 17!")>
    <InlineData(29, " 2024 ")>
    Public Sub AVersionOutsideTheRangeGetsItsMessageAndNoTab(version As Integer, shown As String)
        ' AddIn(version) starts the host with that version; 16 and 29 must each give exactly one
        ' message containing the shown text and leave no tab.
        Using dialogs As New Dialogs(), addIn As New AddIn(version)
            Assert.Contains(shown, dialogs.Texts.Single())
            Assert.Null(AddInTab(addIn.App, "Part"))
        End Using
    End Sub

    <Fact>
    Public Sub EndeClosesAllOpenForms()
        Using addIn As New AddIn()
            addIn.Run("GALBEDOR_mnu_About")
            addIn.Run("GALBEDOR_mnu_Userdata")
            ' About and Userdata together make exactly two open forms before Ende runs.
            Assert.Equal(2, Application.OpenForms.Count)
            Call New Global.obtevan.obtevan.obtevan().Ende()
            Assert.Equal(0, Application.OpenForms.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DeactivateRemovesTheTab()
        Dim addIn As New AddIn()
        ' Dispose runs deactivation, and the host object stays usable afterwards so the ribbons
        ' can still be searched.
        addIn.Dispose()
        Assert.Null(AddInTab(addIn.App, "Part"))
        Assert.Null(AddInTab(addIn.App, "Drawing"))
    End Sub
End Class
