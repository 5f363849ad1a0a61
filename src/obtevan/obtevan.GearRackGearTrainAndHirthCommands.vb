' Handles the button commands of the Inventor add-in for gear racks, external and internal gears,
' gear trains and Hirth joints, in three patterns. Open commands get calculation data from
' LoaddataCAD and pass it to OpenModul unless the result is "BREAK". Model commands check the
' module with checksum, create a fresh ClGear or ClHirth, read part data with PartDataFile and
' build geometry. Property commands do the same but pass the LoaddataCAD result to PartDataFile
' and write part properties with SetProdProperty. All share the class-level fileError, gear, hirth
' and data.
Imports Inventor
Namespace obtevan
Partial Public Class obtevan
    Implements Inventor.ApplicationAddInServer


    Private Sub oButtonDefinition52_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition52.OnExecute

        ' Reset before checksum so that a True left from an earlier command cannot suppress the
        ' message in the Else branch; only a change during this check counts.
        fileError = False

        ' checksum receives the same module name that PartDataFile gets below.
        If checksum("GearRack") = True Then

            ' Replaced on every run, so no values from an earlier gear command remain in gear.
            gear = New ClGear

            ' Model commands pass an empty string as the third argument, while property commands
            ' pass the LoaddataCAD result there.
            If data.PartDataFile("GearRack", 1, "") = True Then

                ' The rack builds its geometry with SwGearRack, while external gears, internal
                ' gears and the four-gear train use INV.Swgear, and Hirth joints use SwHirth.
                SwGearRack()

            Else

                ' Nothing is built when part data cannot be read, and readErrorText is the only
                ' feedback.
                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        Else

            ' If fileError became True during checksum, no text is shown here.
            If Not fileError Then

                ' The message joins two translated texts from lang with a line break.
                MsgBox(lang.GetText("txt_lizenz_ungueltig") & vbCrLf & lang.GetText("txt_lizenz_support"), MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Open commands call no checksum; this handler relies only on the LoaddataCAD result.
    ''' </summary>
    Private Sub oButtonDefinition53_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition53.OnExecute

        Dim calcXML As String


        'Abfrage ob Modul geladen werden kann 
        'modul=ExternalGear aktionsmodus=0 ansonsten Sperrmeldung
        '----------------------------------------------------------

        calcXML = LoaddataCAD("ExternalGear", 0, False)

        ' BREAK ends the command before OpenModul, so the module is not opened.
        If calcXML = "BREAK" Then Exit Sub

        ' The lower-case module name, False and mode 0 are the same in every open command here;
        ' only the names change.
        OpenModul("externalgear", False, "ExternalGear", calcXML, 0)


    End Sub

    Private Sub oButtonDefinition54_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition54.OnExecute

        Dim calcXML As String


        'Abfrage ob Modul geladen werden kann 
        'modul=InternalGear aktionsmodus=0 ansonsten Sperrmeldung
        '----------------------------------------------------------

        calcXML = LoaddataCAD("InternalGear", 0, False)

        If calcXML = "BREAK" Then Exit Sub

        OpenModul("internalgear", False, "InternalGear", calcXML, 0)


    End Sub


    Private Sub oButtonDefinition55_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition55.OnExecute


        fileError = False

        If checksum("ExternalGear") = True Then

            gear = New ClGear

            ' External gears read with mode 0 and internal gears with mode 1, in both the model
            ' and the property commands.
            If data.PartDataFile("ExternalGear", 0, "") = True Then

                INV.Swgear()

            Else

                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        Else

            If Not fileError Then

                MsgBox(lang.GetText("txt_lizenz_ungueltig") & vbCrLf & lang.GetText("txt_lizenz_support"), MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        End If


    End Sub

    Private Sub oButtonDefinition56_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition56.OnExecute

        fileError = False

        If checksum("InternalGear") = True Then

            gear = New ClGear

            If data.PartDataFile("InternalGear", 1, "") = True Then

                INV.Swgear()

            Else

                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        Else

            If Not fileError Then

                MsgBox(lang.GetText("txt_lizenz_ungueltig") & vbCrLf & lang.GetText("txt_lizenz_support"), MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        End If


    End Sub


    ''' <summary>
    ''' Writes the external gear data into the part properties with SetProdProperty(SINGLEGEAR); the
    ''' internal gear command uses the same value.
    ''' </summary>
    Private Sub oButtonDefinition57_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition57.OnExecute

        fileError = False

        If checksum("ExternalGear") = True Then


            ' gear is replaced before LoaddataCAD, so even when LoaddataCAD returns BREAK the
            ' previous gear object is gone.
            gear = New ClGear


            ' "BREAK" from LoaddataCAD ends the command, as in the open commands; any other string
            ' goes to PartDataFile.
            Dim calcXML As String = LoaddataCAD("ExternalGear", 0, False)
            If calcXML = "BREAK" Then Exit Sub
            If data.PartDataFile("ExternalGear", 0, calcXML) = True Then


                SetProdProperty(SINGLEGEAR)

            Else

                ' Nothing is written to the part properties when the read fails.
                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)


            End If

        Else

            If Not fileError Then

                MsgBox(lang.GetText("txt_lizenz_ungueltig") & vbCrLf & lang.GetText("txt_lizenz_support"), MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        End If
    End Sub

    Private Sub oButtonDefinition58_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition58.OnExecute

        Dim calcXML As String

        fileError = False

        If checksum("InternalGear") = True Then

            gear = New ClGear

            ' Every LoaddataCAD call here uses mode 0 and False, so the internal variant differs
            ' only in PartDataFile mode 1.
            calcXML = LoaddataCAD("InternalGear", 0, False)

            ' As in the external variant, BREAK leaves after checksum and the new ClGear but
            ' before PartDataFile.
            If calcXML = "BREAK" Then Exit Sub
            If data.PartDataFile("InternalGear", 1, calcXML) = True Then

                SetProdProperty(SINGLEGEAR)

            Else

                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        Else

            If Not fileError Then

                MsgBox(lang.GetText("txt_lizenz_ungueltig") & vbCrLf & lang.GetText("txt_lizenz_support"), MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        End If
    End Sub

    ''' <summary>
    ''' The two gear rack property commands differ: this one reads with mode 0 and writes
    ''' SetProdProperty(GEARRACKPINION), the next reads with mode 1 and writes
    ''' SetProdProperty(GEARRACK).
    ''' </summary>
    Private Sub oButtonDefinition59_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition59.OnExecute

        fileError = False

        If checksum("GearRack") = True Then

            gear = New ClGear


            Dim calcXML As String = LoaddataCAD("GearRack", 0, False)
            If calcXML = "BREAK" Then Exit Sub
            If data.PartDataFile("GearRack", 0, calcXML) = True Then


                SetProdProperty(GEARRACKPINION)

            Else

                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)


            End If

        Else

            If Not fileError Then

                MsgBox(lang.GetText("txt_lizenz_ungueltig") & vbCrLf & lang.GetText("txt_lizenz_support"), MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        End If
    End Sub
    Private Sub oButtonDefinition60_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition60.OnExecute

        Dim calcXML As String
        fileError = False

        If checksum("GearRack") = True Then

            gear = New ClGear

            calcXML = LoaddataCAD("GearRack", 0, False)

            If calcXML = "BREAK" Then Exit Sub
            If data.PartDataFile("GearRack", 1, calcXML) = True Then

                SetProdProperty(GEARRACK)

            Else

                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)


            End If

        Else

            If Not fileError Then

                MsgBox(lang.GetText("txt_lizenz_ungueltig") & vbCrLf & lang.GetText("txt_lizenz_support"), MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        End If

    End Sub


    Private Sub oButtonDefinition61_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition61.OnExecute


        Dim calcXML As String


        'Abfrage ob Modul geladen werden kann 
        'modul=GearTrain3 aktionsmodus=0 ansonsten Sperrmeldung
        '----------------------------------------------------------

        calcXML = LoaddataCAD("GearTrain3", 0, False)

        ' Only GearTrain4 has model and property commands here; GearTrain3 is reachable through
        ' this open command alone.
        If calcXML = "BREAK" Then Exit Sub

        OpenModul("geartrain3", False, "GearTrain3", calcXML, 0)


    End Sub

    Private Sub oButtonDefinition62_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition62.OnExecute


        Dim calcXML As String


        'Abfrage ob Modul geladen werden kann 
        'modul=GearTrain4 aktionsmodus=0 ansonsten Sperrmeldung
        '----------------------------------------------------------

        calcXML = LoaddataCAD("GearTrain4", 0, False)

        If calcXML = "BREAK" Then Exit Sub

        OpenModul("geartrain4", False, "GearTrain4", calcXML, 0)


    End Sub

    Private Sub oButtonDefinition63_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition63.OnExecute


        fileError = False

        If checksum("GearTrain4") = True Then

            gear = New ClGear

            ' Both four-gear-train commands read with mode 3, and the property command writes
            ' GEARTRAIN from the same kind of read.
            If data.PartDataFile("GearTrain4", 3, "") = True Then

                INV.Swgear()

            Else

                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        Else

            If Not fileError Then

                MsgBox(lang.GetText("txt_lizenz_ungueltig") & vbCrLf & lang.GetText("txt_lizenz_support"), MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        End If

    End Sub

    Private Sub oButtonDefinition64_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition64.OnExecute

        fileError = False

        If checksum("GearTrain4") = True Then

            gear = New ClGear

            Dim calcXML As String = LoaddataCAD("GearTrain4", 0, False)
            ' BREAK exits before PartDataFile, so no properties are written.
            If calcXML = "BREAK" Then Exit Sub
            If data.PartDataFile("GearTrain4", 3, calcXML) = True Then

                SetProdProperty(GEARTRAIN)

            Else

                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        Else

            If Not fileError Then

                MsgBox(lang.GetText("txt_lizenz_ungueltig") & vbCrLf & lang.GetText("txt_lizenz_support"), MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        End If

    End Sub

    Private Sub oButtonDefinition65_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition65.OnExecute

        Dim calcXML As String


        'Abfrage ob Modul geladen werden kann 
        'modul=Hirth aktionsmodus=0 ansonsten Sperrmeldung
        '----------------------------------------------------------

        calcXML = LoaddataCAD("Hirth", 0, False)

        If calcXML = "BREAK" Then Exit Sub

        OpenModul("hirth", False, "Hirth", calcXML, 0)


    End Sub

    Private Sub oButtonDefinition66_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition66.OnExecute

        fileError = False

        If checksum("Hirth") = True Then

            ' Hirth commands create a new ClHirth and leave gear unchanged.
            hirth = New ClHirth

            ' The two Hirth model commands differ only in the PartDataFile mode: 0 here and 1 in
            ' the next.
            If data.PartDataFile("Hirth", 0, "") = True Then

                SwHirth()

            Else

                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        Else

            If Not fileError Then

                MsgBox(lang.GetText("txt_lizenz_ungueltig") & vbCrLf & lang.GetText("txt_lizenz_support"), MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        End If

    End Sub


    Private Sub oButtonDefinition67_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition67.OnExecute

        fileError = False

        If checksum("Hirth") = True Then

            hirth = New ClHirth

            If data.PartDataFile("Hirth", 1, "") = True Then

                SwHirth()

            Else

                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        Else

            If Not fileError Then

                MsgBox(lang.GetText("txt_lizenz_ungueltig") & vbCrLf & lang.GetText("txt_lizenz_support"), MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Both Hirth property commands write SetProdProperty(HIRTHCONNECTION) and differ only in the
    ''' PartDataFile mode.
    ''' </summary>
    Private Sub oButtonDefinition68_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition68.OnExecute


        fileError = False

        If checksum("Hirth") = True Then

            ' Created before LoaddataCAD, so a BREAK still leaves hirth replaced.
            hirth = New ClHirth

            Dim calcXML As String = LoaddataCAD("Hirth", 0, False)
            If calcXML = "BREAK" Then Exit Sub
            If data.PartDataFile("Hirth", 0, calcXML) = True Then

                SetProdProperty(HIRTHCONNECTION)

            Else

                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)


            End If

        Else

            If Not fileError Then

                MsgBox(lang.GetText("txt_lizenz_ungueltig") & vbCrLf & lang.GetText("txt_lizenz_support"), MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        End If

    End Sub

    Private Sub oButtonDefinition69_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition69.OnExecute

        fileError = False

        If checksum("Hirth") = True Then

            hirth = New ClHirth

            Dim calcXML As String = LoaddataCAD("Hirth", 0, False)
            If calcXML = "BREAK" Then Exit Sub
            If data.PartDataFile("Hirth", 1, calcXML) = True Then

                SetProdProperty(HIRTHCONNECTION)

            Else

                MsgBox(readErrorText, MsgBoxStyle.OkOnly, msgboxHeadline)


            End If

        Else

            If Not fileError Then

                MsgBox(lang.GetText("txt_lizenz_ungueltig") & vbCrLf & lang.GetText("txt_lizenz_support"), MsgBoxStyle.OkOnly, msgboxHeadline)

            End If

        End If

    End Sub


    ''' <summary>
    ''' Closes all open Windows Forms forms of the process.
    ''' </summary>
    Sub Ende()
        ' With On Error Resume Next, an error from one Close does not stop the loop, so the
        ' remaining forms are still closed.
        On Error Resume Next
        ' A copy of the open forms is walked, as each Close takes the form out of the collection.
        For Each offeneForm As System.Windows.Forms.Form In New ArrayList(System.Windows.Forms.Application.OpenForms)
            offeneForm.Close()
        Next

    End Sub

End Class
End Namespace
