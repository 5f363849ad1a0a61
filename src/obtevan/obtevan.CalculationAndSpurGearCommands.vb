' Inventor add-in server members plus the handlers behind the add-in's ribbon buttons. Deactivate
' takes the add-in's tab off the Part and Drawing ribbons and releases the COM references kept in
' shared fields. Most buttons only call OpenModul with a fixed command name. Some first get a load
' name from LoaddataCAD and stop when it returns "BREAK". Others check the stored calculation
' type, run a Checksum test, create a fresh ClGear or ClShaft, read part data with PartDataFile,
' and then either call Swshaft or Swgear or write product properties.
Imports System.Windows.Forms
Imports Inventor
Imports System.Runtime.InteropServices

Namespace obtevan
    Partial Public Class obtevan
        Implements ApplicationAddInServer

#Region "Instanzvariablen"
#End Region

#Region "Add_InMethoden"

        ''' <summary>
        ''' Always returns Nothing, so the add-in offers no automation object to other clients of
        ''' the Inventor application.
        ''' </summary>
        Public ReadOnly Property Automation() As Object Implements ApplicationAddInServer.Automation
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Runs when Inventor unloads the add-in. The tab removal comes first because it still
        ''' reads the ribbons through the UserInterfaceManager, and that manager is released later
        ''' in this same method.
        ''' </summary>
        Public Sub Deactivate() Implements ApplicationAddInServer.Deactivate

            'Menüs löschen

            Dim UserInterfaceMgr As UserInterfaceManager
            ' The manager is reached through INV.InvApp, so this line has to run before INV.InvApp
            ' is released further down.
            UserInterfaceMgr = INV.InvApp.UserInterfaceManager


            ' Only the ribbons with the internal names "Part" and "Drawing" are searched. The tab
            ' is looked up by its internal name rather than through objRibbonTab, so it is removed
            ' even if that field was never set.
            For Each oRibbon As Ribbon In UserInterfaceMgr.Ribbons
                If oRibbon.InternalName.Equals("Part") Or oRibbon.InternalName.Equals("Drawing") Then
                    For Each Tab As RibbonTab In oRibbon.RibbonTabs
                        If Tab.InternalName.Equals("GALBEDOR_MenuPopupCmdBar") Then
                            Tab.Delete()
                        End If
                    Next

                End If

            Next

            ' Each shared COM reference is released once and then set to Nothing. A second
            ' Deactivate, or any later code that checks these fields, then sees Nothing instead of
            ' a released wrapper.
            If Not UserInterfaceMgr Is Nothing Then
                Marshal.ReleaseComObject(UserInterfaceMgr)
                UserInterfaceMgr = Nothing
            End If

            If Not objRibbonTab Is Nothing Then
                Marshal.ReleaseComObject(objRibbonTab)
                objRibbonTab = Nothing
            End If

            If Not INV.opoint Is Nothing Then
                Marshal.ReleaseComObject(INV.opoint)
                INV.opoint = Nothing
            End If

            If Not INV.InvApp Is Nothing Then
                Marshal.ReleaseComObject(INV.InvApp)
                INV.InvApp = Nothing
            End If


            ' Each panel in the array is released on its own before the array itself is dropped.
            ' Entries that are Nothing are skipped, so a partly filled array is handled.
            If Not objRibbonPanel Is Nothing Then
                For i As Integer = 0 To objRibbonPanel.Length - 1
                    If Not objRibbonPanel(i) Is Nothing Then
                        Marshal.ReleaseComObject(objRibbonPanel(i))
                        objRibbonPanel(i) = Nothing
                    End If
                Next
                objRibbonPanel = Nothing
            End If
            ' The button definitions are released in the same way, entry by entry. Entries that
            ' were never created are left alone.
            If Not oButtonDefinition Is Nothing Then
                For i As Integer = 0 To oButtonDefinition.Length - 1
                    If Not oButtonDefinition(i) Is Nothing Then
                        Marshal.ReleaseComObject(oButtonDefinition(i))
                        oButtonDefinition(i) = Nothing
                    End If
                Next
                oButtonDefinition = Nothing
            End If
            'schleife durch alle ObjectCollection und setzen auf nothing

            If Not objCol Is Nothing Then
                ' The loop counts from 1 because an Inventor ObjectCollection is indexed from 1 up
                ' to Count, not from 0.
                For x As Integer = 1 To objCol.Count
                    If Not objCol(x) Is Nothing Then
                        Marshal.ReleaseComObject(objCol(x))
                    End If
                Next
                objCol = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Left empty because every command is handled by a Handles event handler on its button
        ''' definition below, not through this callback.
        ''' </summary>
        Public Sub ExecuteCommand(ByVal CommandID As Integer) Implements ApplicationAddInServer.ExecuteCommand

        End Sub

#End Region

#Region "Menüaufrufroutinen"


        ''' <summary>
        ''' Shaft button. LoaddataCAD supplies a load name. The special value "import" hands the
        ''' choice to ImportShaft, and "BREAK" from either call cancels the command before any
        ''' module is opened.
        ''' </summary>
        Private Sub oButtonDefinition1_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition1.OnExecute

            'ausfüllen von Modulpfad und Programmaufruf

            Dim cmdline As String = "Shaft"
            Dim part As Short = 0
            Dim newpart As Boolean = False
            ' LoaddataCAD is called with the key "Shaft", part 0 and newpart False, and the string
            ' it returns decides which of the branches below runs.
            Dim ladename As String = LoaddataCAD(cmdline, part, newpart) 'Aufruf mit earegistered informationen
            ' String.Compare returns 0 only on an exact match, so "import" here is checked
            ' case-sensitively. ImportShaft's result replaces the load name, and it goes through
            ' the "BREAK" test below just like a LoaddataCAD result.
            If String.Compare(ladename, "import") = 0 Then
                ladename = ImportShaft()
            End If
            If ladename = "BREAK" Then
                Exit Sub
            End If
            ' The module command is the lower-case "shaft", while "Shaft" is kept as the callmod
            ' passed next to it.
            cmdline = "shaft"
            ' newpart and part are set again after the LoaddataCAD call. OpenModul therefore gets
            ' False and 0 here, whatever LoaddataCAD does with the variables it was given.
            newpart = False
            Dim callmod As String = "Shaft"
            part = 0
            ' In the handlers that load data, callmod is passed before the load name. In the
            ' handlers that load nothing, both of these arguments are empty strings.
            OpenModul(cmdline, newpart, callmod, ladename, part) 'Aufruf mit earegistered informationen

        End Sub


        ''' <summary>
        ''' Opens the "rollerbearing" module directly, without LoaddataCAD, so no load name can
        ''' cancel it.
        ''' </summary>
        Private Sub oButtonDefinition2_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition2.OnExecute

            Dim cmdline As String = "rollerbearing"
            Dim newpart As Boolean = False
            Dim ladename As String = ""
            Dim callmod As String = ""
            Dim part As Short = 0
            ' ladename and callmod are both empty strings, so OpenModul gets the same two values
            ' whichever order they are written in.
            OpenModul(cmdline, newpart, ladename, callmod, part)

        End Sub

        ''' <summary>
        ''' Gear pair button. LoaddataCAD is keyed with "GearPair", and OpenModul is then called
        ''' with the module command "spurgearpair" and callmod "GearPair".
        ''' </summary>
        Private Sub oButtonDefinition3_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition3.OnExecute

            Dim cmdline As String = "GearPair"
            Dim part As Short = 0
            Dim newpart As Boolean = False
            Dim ladename As String = LoaddataCAD(cmdline, part, newpart) 'Aufruf mit earegistered informationen


            ' A "BREAK" load name ends the handler, so OpenModul is never called for a cancelled
            ' load.
            If ladename = "BREAK" Then Exit Sub
            cmdline = "spurgearpair"
            newpart = False
            Dim callmod As String = "GearPair"
            part = 0
            OpenModul(cmdline, newpart, callmod, ladename, part) 'Aufruf mit earegistered informationen

        End Sub

        Private Sub oButtonDefinition4_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition4.OnExecute

            Dim cmdline As String = "interferencfit"
            Dim newpart As Boolean = False
            Dim ladename As String = ""
            Dim callmod As String = ""
            Dim part As Short = 0
            OpenModul(cmdline, newpart, ladename, callmod, part)

        End Sub

        Private Sub oButtonDefinition5_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition5.OnExecute

            Dim cmdline As String = "featherkey"
            Dim newpart As Boolean = False
            Dim ladename As String = ""
            Dim callmod As String = ""
            Dim part As Short = 0
            OpenModul(cmdline, newpart, ladename, callmod, part)

        End Sub

        ''' <summary>
        ''' Uses the same load-then-open pattern as the gear pair button. The load key and callmod
        ''' are "Zahnwelle", and the module command is "involutespline".
        ''' </summary>
        Private Sub oButtonDefinition6_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition6.OnExecute

            Dim cmdline As String = "Zahnwelle"
            Dim part As Short = 0
            Dim newpart As Boolean = False
            Dim ladename As String = LoaddataCAD(cmdline, part, newpart) 'Aufruf mit earegistered informationen

            If ladename = "BREAK" Then Exit Sub

            cmdline = "involutespline"
            newpart = False
            Dim callmod As String = "Zahnwelle"
            part = 0
            OpenModul(cmdline, newpart, callmod, ladename, part) 'Aufruf mit earegistered informationen

        End Sub

        ''' <summary>
        ''' This button and the next one share the load key and callmod "HSJoint". Only part tells
        ''' them apart: 1 here with "seratedshaft", 2 below with "splinedshaft".
        ''' </summary>
        Private Sub oButtonDefinition7_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition7.OnExecute


            Dim cmdline As String = "HSJoint"
            ' part is 1 for both the LoaddataCAD call and the OpenModul call, so the load and the
            ' module refer to the same part number.
            Dim part As Short = 1
            Dim newpart As Boolean = False
            Dim ladename As String = LoaddataCAD(cmdline, part, newpart) 'Aufruf mit earegistered informationen

            If ladename = "BREAK" Then Exit Sub

            cmdline = "seratedshaft"
            newpart = False
            Dim callmod As String = "HSJoint"
            part = 1
            OpenModul(cmdline, newpart, callmod, ladename, part) 'Aufruf mit earegistered informationen

        End Sub
        ''' <summary>
        ''' Same flow as the button above, but with part 2 and the module command "splinedshaft".
        ''' </summary>
        Private Sub oButtonDefinition8_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition8.OnExecute


            Dim cmdline As String = "HSJoint"
            Dim part As Short = 2
            Dim newpart As Boolean = False
            Dim ladename As String = LoaddataCAD(cmdline, part, newpart) 'Aufruf mit earegistered informationen

            If ladename = "BREAK" Then Exit Sub

            cmdline = "splinedshaft"
            newpart = False
            Dim callmod As String = "HSJoint"
            part = 2
            OpenModul(cmdline, newpart, callmod, ladename, part) 'Aufruf mit earegistered informationen

        End Sub

        Private Sub oButtonDefinition9_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition9.OnExecute

            Dim cmdline As String = "compressionspring"
            Dim newpart As Boolean = False
            Dim ladename As String = ""
            Dim callmod As String = ""
            Dim part As Short = 0
            OpenModul(cmdline, newpart, ladename, callmod, part)

        End Sub

        Private Sub oButtonDefinition10_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition10.OnExecute

            Dim cmdline As String = "extensionspring"
            Dim newpart As Boolean = False
            Dim ladename As String = ""
            Dim callmod As String = ""
            Dim part As Short = 0
            OpenModul(cmdline, newpart, ladename, callmod, part)

        End Sub
        Private Sub oButtonDefinition35_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition35.OnExecute

            Dim cmdline As String = "pinbolt"
            Dim newpart As Boolean = False
            Dim ladename As String = ""
            Dim callmod As String = ""
            Dim part As Short = 0
            OpenModul(cmdline, newpart, ladename, callmod, part)

        End Sub

        Private Sub oButtonDefinition34_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition34.OnExecute

            Dim cmdline As String = "timingbelt"
            Dim newpart As Boolean = False
            Dim ladename As String = ""
            Dim callmod As String = ""
            Dim part As Short = 0
            OpenModul(cmdline, newpart, ladename, callmod, part)

        End Sub

        ''' <summary>
        ''' This button and the next two set the shared earegistered flag to True before calling
        ''' OpenModul. They pass newpart True, while every other handler here passes False. The flag
        ''' stays True after the call.
        ''' </summary>
        Private Sub oButtonDefinition11_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition11.OnExecute
            earegistered = True
            Dim cmdline As String = "fitcalc"
            Dim newpart As Boolean = True
            Dim ladename As String = ""
            Dim callmod As String = ""
            Dim part As Short = 0
            OpenModul(cmdline, newpart, ladename, callmod, part)

        End Sub

        Private Sub oButtonDefinition12_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition12.OnExecute
            earegistered = True
            Dim cmdline As String = "shaftdim"
            Dim newpart As Boolean = True
            Dim ladename As String = ""
            Dim callmod As String = ""
            Dim part As Short = 0
            OpenModul(cmdline, newpart, ladename, callmod, part)

        End Sub

        Private Sub oButtonDefinition13_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition13.OnExecute
            earegistered = True
            Dim cmdline As String = "hardness"
            Dim newpart As Boolean = True
            Dim ladename As String = ""
            Dim callmod As String = ""
            Dim part As Short = 0
            OpenModul(cmdline, newpart, ladename, callmod, part)

        End Sub

        ''' <summary>
        ''' Shaft data button. fileError is cleared first, so a value left by an earlier command
        ''' cannot hide the licence message below.
        ''' </summary>
        Private Sub oButtonDefinition14_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition14.OnExecute
            fileError = False
            ' Checksum("Shaft") gates the whole action. Only when it passes is shaft replaced by a
            ' new ClShaft and filled through PartDataFile with part 0 and an empty load name.
            If Checksum("Shaft") Then
                shaft = New ClShaft
                If PartDataFile("Shaft", 0, "") Then
                    Swshaft()
                Else
                    ' A False result from PartDataFile shows readErrorText, and Swshaft is not
                    ' called in that case.
                    MsgBox(readErrorText, , msgboxHeadline)
                End If
            Else
                ' The licence text only appears when Checksum failed without setting fileError.
                ' When fileError is set, no message is shown here at all.
                If Not fileError Then
                    MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                    + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Chooses one of four calculation types from GetCalcType and reads part 0 for it. For
        ''' example, a result of "GearTrain3" leads to Checksum("GearTrain3"), a new ClGear,
        ''' PartDataFile("GearTrain3", 0, ""), and then Swgear.
        ''' </summary>
        Private Sub oButtonDefinition15_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition15.OnExecute
            fileError = False
            ' GetCalcType is called again in each ElseIf rather than once into a variable.
            ' "GearPair" is checked with the Checksum key "Gear", while the other types use their
            ' own name as the key.
            If GetCalcType().Equals("GearPair") Then
                If Checksum("Gear") Then
                    gear = New ClGear()
                    If PartDataFile("GearPair", 0, "") Then
                        ' gear is replaced by a new ClGear before PartDataFile runs, so Swgear
                        ' works on the object that this read has just filled.
                        Swgear()
                    Else
                        MsgBox(readErrorText, , msgboxHeadline)
                    End If
                Else
                    If Not fileError Then
                        MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                        + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                    End If
                End If
            ElseIf GetCalcType().Equals("PlanetaryGearTrain") Then
                If Checksum("PlanetaryGearTrain") Then
                    gear = New ClGear()
                    If PartDataFile("PlanetaryGearTrain", 0, "") Then
                        Swgear()
                    Else
                        MsgBox(readErrorText, , msgboxHeadline)
                    End If
                Else
                    If Not fileError Then
                        MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                        + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                    End If
                End If
            ElseIf GetCalcType().Equals("GearTrain3") Then
                If Checksum("GearTrain3") Then
                    gear = New ClGear()
                    If PartDataFile("GearTrain3", 0, "") Then
                        Swgear()
                    Else
                        MsgBox(readErrorText, , msgboxHeadline)
                    End If
                Else
                    If Not fileError Then
                        MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                        + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                    End If
                End If
            ElseIf GetCalcType().Equals("GearTrain4") Then
                If Checksum("GearTrain4") Then
                    gear = New ClGear()
                    If PartDataFile("GearTrain4", 0, "") Then
                        Swgear()
                    Else
                        MsgBox(readErrorText, , msgboxHeadline)
                    End If
                Else
                    If Not fileError Then
                        MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                        + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                    End If
                End If
            Else
                ' A calculation type other than the four listed also shows readErrorText, so that
                ' message covers an unknown type as well as a failed read.
                MsgBox(readErrorText, , msgboxHeadline)
            End If
        End Sub


        ''' <summary>
        ''' Same branching as the handler above, but PartDataFile is given part 1. With "GearPair",
        ''' for example, Checksum("Gear") must pass, and then PartDataFile("GearPair", 1, "") is
        ''' called before Swgear.
        ''' </summary>
        Private Sub oButtonDefinition16_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition16.OnExecute
            fileError = False
            If GetCalcType().Equals("GearPair") Then
                If Checksum("Gear") Then
                    gear = New ClGear()
                    If PartDataFile("GearPair", 1, "") Then
                        Swgear()
                    Else
                        MsgBox(readErrorText, , msgboxHeadline)
                    End If
                Else
                    If Not fileError Then
                        MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                        + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                    End If
                End If
            ElseIf GetCalcType().Equals("PlanetaryGearTrain") Then
                If Checksum("PlanetaryGearTrain") Then
                    gear = New ClGear()
                    If PartDataFile("PlanetaryGearTrain", 1, "") Then
                        Swgear()
                    Else
                        MsgBox(readErrorText, , msgboxHeadline)
                    End If
                Else
                    If Not fileError Then
                        MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                        + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                    End If
                End If
            ElseIf GetCalcType().Equals("GearTrain3") Then
                If Checksum("GearTrain3") Then
                    gear = New ClGear()
                    If PartDataFile("GearTrain3", 1, "") Then
                        Swgear()
                    Else
                        MsgBox(readErrorText, , msgboxHeadline)
                    End If
                Else
                    If Not fileError Then
                        MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                        + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                    End If
                End If
            ElseIf GetCalcType().Equals("GearTrain4") Then
                If Checksum("GearTrain4") Then
                    gear = New ClGear()
                    If PartDataFile("GearTrain4", 1, "") Then
                        Swgear()
                    Else
                        MsgBox(readErrorText, , msgboxHeadline)
                    End If
                Else
                    If Not fileError Then
                        MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                        + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                    End If
                End If
            Else
                MsgBox(readErrorText, , msgboxHeadline)
            End If
        End Sub


        ''' <summary>
        ''' Reads part 2. There is no "GearPair" branch, so a gear pair calculation falls through to
        ''' the readErrorText message. Only the planetary and the three- and four-gear trains offer
        ''' a part 2 here.
        ''' </summary>
        Private Sub oButtonDefinition32_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition32.OnExecute
            fileError = False
            If GetCalcType().Equals("PlanetaryGearTrain") Then
                If Checksum("PlanetaryGearTrain") Then
                    gear = New ClGear()
                    If PartDataFile("PlanetaryGearTrain", 2, "") Then
                        Swgear()
                    Else
                        MsgBox(readErrorText, , msgboxHeadline)
                    End If
                Else
                    If Not fileError Then
                        MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                        + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                    End If
                End If
            ElseIf GetCalcType().Equals("GearTrain3") Then
                If Checksum("GearTrain3") Then
                    gear = New ClGear()
                    If PartDataFile("GearTrain3", 2, "") Then
                        Swgear()
                    Else
                        MsgBox(readErrorText, , msgboxHeadline)
                    End If
                Else
                    If Not fileError Then
                        MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                        + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                    End If
                End If
            ElseIf GetCalcType().Equals("GearTrain4") Then
                If Checksum("GearTrain4") Then
                    gear = New ClGear()
                    If PartDataFile("GearTrain4", 2, "") Then
                        Swgear()
                    Else
                        MsgBox(readErrorText, , msgboxHeadline)
                    End If
                Else
                    If Not fileError Then
                        MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                        + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                    End If
                End If
            Else
                MsgBox(readErrorText, , msgboxHeadline)
            End If
        End Sub
        ''' <summary>
        ''' Writes product properties rather than calling Swgear. Each branch fetches a load name
        ''' for its type with part 0, checks it for "BREAK", reads the data with it, and passes a
        ''' property constant to INV.SetProdProperty.
        ''' </summary>
        Private Sub oButtonDefinition19_OnExecute1(ByVal Context As Inventor.NameValueMap) Handles oButtonDefinition19.OnExecute
            fileError = False
            If GetCalcType().Equals("GearPair") Then
                If Checksum("Gear") Then
                    gear = New ClGear()
                    ' The load name from LoaddataCAD goes to PartDataFile so properties are
                    ' written from the loaded data rather than from an empty name. "BREAK" means
                    ' the load step was cancelled, so nothing is written.
                    Dim ladename As String = LoaddataCAD("GearPair", 0, False)
                    ' On "BREAK" the handler returns after gear has already been replaced by a new
                    ' ClGear, so the previous gear object is gone even though nothing is written.
                    If ladename = "BREAK" Then Exit Sub
                    If PartDataFile("GearPair", 0, ladename) Then
                        ' GEARS is passed only for a gear pair. The other branches pass
                        ' PLANETARYGEARTRAIN or GEARTRAIN instead.
                        INV.SetProdProperty(GEARS)
                    Else
                        MsgBox(readErrorText, , msgboxHeadline)
                    End If
                Else
                    If Not fileError Then
                        MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                        + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                    End If
                End If
            ElseIf GetCalcType().Equals("PlanetaryGearTrain") Then
                If Checksum("PlanetaryGearTrain") Then
                    gear = New ClGear()
                    ' The planetary branch uses the same sequence: a new ClGear, a load name keyed
                    ' "PlanetaryGearTrain", then PartDataFile with that name and part 0.
                    Dim ladename As String = LoaddataCAD("PlanetaryGearTrain", 0, False)
                    If ladename = "BREAK" Then Exit Sub
                    If PartDataFile("PlanetaryGearTrain", 0, ladename) Then
                        INV.SetProdProperty(PLANETARYGEARTRAIN)
                    Else
                        MsgBox(readErrorText, , msgboxHeadline)
                    End If
                Else
                    If Not fileError Then
                        MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                        + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                    End If
                End If
            ElseIf GetCalcType().Equals("GearTrain3") Then
                If Checksum("GearTrain3") Then
                    gear = New ClGear()
                    Dim ladename As String = LoaddataCAD("GearTrain3", 0, False)
                    If ladename = "BREAK" Then Exit Sub
                    If PartDataFile("GearTrain3", 0, ladename) Then
                        ' Both "GearTrain3" and "GearTrain4" write the same GEARTRAIN constant, so
                        ' their property writes differ only in the data that PartDataFile read.
                        INV.SetProdProperty(GEARTRAIN)
                    Else
                        MsgBox(readErrorText, , msgboxHeadline)
                    End If
                Else
                    If Not fileError Then
                        MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                        + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                    End If
                End If
            ElseIf GetCalcType().Equals("GearTrain4") Then
                If Checksum("GearTrain4") Then
                    gear = New ClGear()
                    Dim ladename As String = LoaddataCAD("GearTrain4", 0, False)
                    If ladename = "BREAK" Then Exit Sub
                    If PartDataFile("GearTrain4", 0, ladename) Then
                        INV.SetProdProperty(GEARTRAIN)
                    Else
                        MsgBox(readErrorText, , msgboxHeadline)
                    End If
                Else
                    If Not fileError Then
                        MsgBox(lang.GetText("txt_lizenz_ungueltig") + vbCrLf _
                        + lang.GetText("txt_lizenz_support"), , msgboxHeadline)
                    End If
                End If
            Else
                ' An unknown calculation type ends here with readErrorText, without calling
                ' LoaddataCAD or checking the licence.
                MsgBox(readErrorText, , msgboxHeadline)
            End If
        End Sub
#End Region
    End Class

End Namespace
