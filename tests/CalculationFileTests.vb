Imports System.IO

Public Class CalculationFileTests
    <Fact>
    Public Sub PartDataFileFillsTheGearOfTheIndexFromTheCalculationFile()
        ' PartDataFile reads the file named by the shared calcfile and writes into the shared
        ' gear, so each test sets both before calling it.
        calcfile = Path.Combine(AppContext.BaseDirectory, "data", "GearPair.xml")
        gear = New ClGear
        Assert.True(PartDataFile("GearPair", 1, ""))
        ' Index 1 is the second gear of the pair: 40 teeth, module 2 and tip diameter 84 mm, which
        ' is 2 × (40 + 2).
        Assert.Equal({40, 2, 84}, {gear.z, gear.m, gear.d_a})
    End Sub

    <Fact>
    Public Sub PartDataFileRefusesACalculationOfAnotherType()
        calcfile = Path.Combine(AppContext.BaseDirectory, "data", "Shaft.xml")
        gear = New ClGear
        ' A file of another calculation type makes PartDataFile return False instead of filling
        ' the gear.
        Assert.False(PartDataFile("GearPair", 0, ""))
    End Sub

    ' A rack's mesh is the first GearPair node, position 1 in the tables' (//GearPair)[%3%].
    <Fact>
    Public Sub PartDataFileGivesTheRackItsMeshPosition()
        calcfile = Path.Combine(AppContext.BaseDirectory, "data", "GearRack.xml")
        gear = New ClGear
        Assert.True(PartDataFile("GearRack", 1, ""))
        Assert.Equal("1", gear.steuerungszeichen3Replacement)
    End Sub
End Class
