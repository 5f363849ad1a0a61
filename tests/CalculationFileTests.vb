Imports System.IO

Public Class CalculationFileTests
    <Fact>
    Public Sub PartDataFileFillsTheGearOfTheIndexFromTheCalculationFile()
        calcfile = Path.Combine(AppContext.BaseDirectory, "data", "GearPair.xml")
        gear = New ClGear
        Assert.True(PartDataFile("GearPair", 1, ""))
        Assert.Equal({40, 2, 84}, {gear.z, gear.m, gear.d_a})
    End Sub

    <Fact>
    Public Sub PartDataFileRefusesACalculationOfAnotherType()
        calcfile = Path.Combine(AppContext.BaseDirectory, "data", "Shaft.xml")
        gear = New ClGear
        Assert.False(PartDataFile("GearPair", 0, ""))
    End Sub
End Class
