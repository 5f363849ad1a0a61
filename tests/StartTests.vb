Public Class StartTests
    <Fact>
    Public Sub ActivateAddsTheTabWithItsPanelsAndLabels()
        Using addIn As New AddIn()
            For Each ribbonName In {"Part", "Drawing"}
                Dim tab = addIn.App.UserInterfaceManager.Ribbons.Item(ribbonName).RibbonTabs.Cast(Of Inventor.RibbonTab)().Single(Function(t) t.InternalName = "GALBEDOR_MenuPopupCmdBar")
                Assert.Equal(4, tab.RibbonPanels.Count)
                Console.WriteLine(tab.DisplayName)
                For Each panel As Inventor.RibbonPanel In tab.RibbonPanels
                    Console.WriteLine(" " & panel.DisplayName)
                    For Each c As Inventor.CommandControl In panel.CommandControls
                        Console.WriteLine("  " & c.ControlDefinition.DisplayName & " " & String.Join(",", c.ChildDefinitions.Select(Function(b) b.DisplayName)))
                    Next
                Next
            Next
        End Using
    End Sub
End Class
