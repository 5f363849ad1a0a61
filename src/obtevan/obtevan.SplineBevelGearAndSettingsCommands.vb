' Carries out the add-in's Inventor ribbon commands: each handler runs when one ButtonDefinition
' raises OnExecute. Most handlers follow one pattern. They reset Allgemeines.fileError, check a
' calc type with XML.Checksum, and put a fresh shared object (gear, profil or bevelgear) into
' Allgemeines. They then call data.PartDataFile and, only when it returns True, hand off to an INV
' routine. Some handlers first ask INV.LoaddataCAD for a name and stop on "BREAK", and the rest
' open a module through Allgemeines.OpenModul, show a form, or switch the language. Handlers talk
' to each other only through the static fields in Allgemeines, so the order of each handler's
' steps is what ties object creation, loading and output together.
Imports Inventor


Namespace obtevan
    Partial Public Class obtevan
        Implements ApplicationAddInServer

        ''' <summary>
        ''' Declared WithEvents so the Handles clauses below can bind to their OnExecute events; the
        ''' two language handlers also set the Pressed state of both buttons together, so these two
        ''' act as a pair.
        ''' </summary>
        Private WithEvents oButtonDefinition26 As ButtonDefinition
        Private WithEvents oButtonDefinition27 As ButtonDefinition

        ''' <summary>
        ''' Dispatches on the current calc type among four values and always passes 1 as
        ''' PartDataFile's second argument; oButtonDefinition33 repeats the multi-stage cases with
        ''' 2. GetCalcType is called again for each ElseIf test, up to four times per click.
        ''' </summary>
        Private Sub oButtonDefinition20_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition20.OnExecute
            ' Reset before any check, so only a file error raised during this run can suppress the
            ' message shown when the check fails.
            Allgemeines.fileError = False

            ' For calc type "GearPair" the checksum key is "Gear", not the calc type name, unlike
            ' the three branches below.
            If XML.GetCalcType.Equals("GearPair") Then
                If XML.Checksum("Gear") Then
                    ' The new ClGear replaces any earlier object before LoaddataCAD runs, so a
                    ' cancelled load still leaves this new object in Allgemeines.gear.
                    Allgemeines.gear = New ClGear
                    ' LoaddataCAD is evaluated first; "BREAK" means the load step was cancelled, so
                    ' nothing is written. Any other result is the third argument to PartDataFile.
                    Dim ladename As String = INV.LoaddataCAD("GearPair", 0, False)
                    If ladename = "BREAK" Then Exit Sub
                    ' The loaded name ladename is handed on as the third argument; on False
                    ' nothing is written and only readErrorText is shown.
                    If data.PartDataFile("GearPair", 1, ladename) Then
                        ' Product properties are set only after PartDataFile reports success, with
                        ' the GEARS constant for this calc type.
                        INV.SetProdProperty(Allgemeines.GEARS)
                    Else
                        MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                    End If
                Else
                    ' The failure message is suppressed when fileError was set during this run, so
                    ' the user sees at most one kind of error for a failed check.
                    If Allgemeines.fileError = False Then
                        MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                    End If
                End If

            ElseIf XML.GetCalcType.Equals("PlanetaryGearTrain") Then
                ' Same sequence as the gear pair branch, but the checksum key equals the calc type
                ' name.
                If XML.Checksum("PlanetaryGearTrain") Then
                    Allgemeines.gear = New ClGear
                    Dim ladename As String = INV.LoaddataCAD("PlanetaryGearTrain", 0, False)
                    If ladename = "BREAK" Then Exit Sub
                    If data.PartDataFile("PlanetaryGearTrain", 1, ladename) Then
                        ' The planetary calc type writes with PLANETARYGEARTRAIN instead of GEARS.
                        INV.SetProdProperty(Allgemeines.PLANETARYGEARTRAIN)
                    Else
                        MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                    End If
                Else
                    If Allgemeines.fileError = False Then
                        MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                    End If
                End If

            ElseIf XML.GetCalcType.Equals("GearTrain3") Then
                If XML.Checksum("GearTrain3") Then
                    Allgemeines.gear = New ClGear
                    Dim ladename As String = INV.LoaddataCAD("GearTrain3", 0, False)
                    If ladename = "BREAK" Then Exit Sub
                    If data.PartDataFile("GearTrain3", 1, ladename) Then
                        ' GearTrain3 and GearTrain4 both end in the same GEARTRAIN constant; they
                        ' differ only in the calc type string passed to each call.
                        INV.SetProdProperty(Allgemeines.GEARTRAIN)
                    Else
                        MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                    End If
                Else
                    If Allgemeines.fileError = False Then
                        MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                    End If
                End If

            ElseIf XML.GetCalcType.Equals("GearTrain4") Then
                ' Four-stage variant: identical to the branch above except for the "GearTrain4"
                ' key.
                If XML.Checksum("GearTrain4") Then
                    Allgemeines.gear = New ClGear
                    Dim ladename As String = INV.LoaddataCAD("GearTrain4", 0, False)
                    If ladename = "BREAK" Then Exit Sub
                    If data.PartDataFile("GearTrain4", 1, ladename) Then
                        INV.SetProdProperty(Allgemeines.GEARTRAIN)
                    Else
                        MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                    End If
                Else
                    If Allgemeines.fileError = False Then
                        MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                    End If
                End If

            Else
                ' Any other calc type skips the checksum and loading and only shows readErrorText.
                MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
            End If
        End Sub

        ''' <summary>
        ''' Mirrors oButtonDefinition20 for the three multi-stage calc types but passes 2 to
        ''' PartDataFile. There is no GearPair branch and no final Else, so for any other calc type
        ''' the click does nothing.
        ''' </summary>
        Private Sub oButtonDefinition33_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition33.OnExecute
            Allgemeines.fileError = False
            If XML.GetCalcType.Equals("PlanetaryGearTrain") Then
                If XML.Checksum("PlanetaryGearTrain") Then
                    Allgemeines.gear = New ClGear
                    Dim ladename As String = INV.LoaddataCAD("PlanetaryGearTrain", 0, False)
                    If ladename = "BREAK" Then Exit Sub
                    ' The second argument 2 is the only difference from the planetary branch in
                    ' oButtonDefinition20.
                    If data.PartDataFile("PlanetaryGearTrain", 2, ladename) Then
                        INV.SetProdProperty(Allgemeines.PLANETARYGEARTRAIN)
                    Else
                        MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                    End If
                Else
                    If Allgemeines.fileError = False Then
                        MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                    End If
                End If

            ElseIf XML.GetCalcType.Equals("GearTrain3") Then
                If XML.Checksum("GearTrain3") Then
                    Allgemeines.gear = New ClGear
                    Dim ladename As String = INV.LoaddataCAD("GearTrain3", 0, False)
                    If ladename = "BREAK" Then Exit Sub
                    ' Like the branch above, the three-stage case here passes 2 and writes with
                    ' GEARTRAIN.
                    If data.PartDataFile("GearTrain3", 2, ladename) Then
                        INV.SetProdProperty(Allgemeines.GEARTRAIN)
                    Else
                        MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                    End If
                Else
                    If Allgemeines.fileError = False Then
                        MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                    End If
                End If

            ElseIf XML.GetCalcType.Equals("GearTrain4") Then
                If XML.Checksum("GearTrain4") Then
                    Allgemeines.gear = New ClGear
                    Dim ladename As String = INV.LoaddataCAD("GearTrain4", 0, False)
                    If ladename = "BREAK" Then Exit Sub
                    ' The four-stage case likewise passes 2 and uses the shared GEARTRAIN
                    ' constant.
                    If data.PartDataFile("GearTrain4", 2, ladename) Then
                        INV.SetProdProperty(Allgemeines.GEARTRAIN)
                    Else
                        MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                    End If
                Else
                    If Allgemeines.fileError = False Then
                        MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' HSJoint commands do not call LoaddataCAD and pass an empty name to PartDataFile. This
        ''' handler and oButtonDefinition22 both use 1 as the second argument and differ only in the
        ''' second argument to Swprofil (0 here, 1 there).
        ''' </summary>
        Private Sub oButtonDefinition21_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition21.OnExecute
            Allgemeines.fileError = False
            If XML.Checksum("HSJoint") Then
                ' A fresh ClProfil is stored in the shared Allgemeines.profil before loading, so
                ' Swprofil works on the object this run created.
                Allgemeines.profil = New ClProfil
                If data.PartDataFile("HSJoint", 1, "") Then
                    INV.Swprofil(1, 0)
                Else
                    MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            Else
                If Allgemeines.fileError = False Then
                    MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same as oButtonDefinition21 except that Swprofil receives 1 as its second argument.
        ''' </summary>
        Private Sub oButtonDefinition22_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition22.OnExecute
            Allgemeines.fileError = False
            If XML.Checksum("HSJoint") Then
                Allgemeines.profil = New ClProfil
                If data.PartDataFile("HSJoint", 1, "") Then
                    INV.Swprofil(1, 1)
                Else
                    MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            Else
                If Allgemeines.fileError = False Then
                    MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Uses 2 for PartDataFile and calls Swprofil2 instead of Swprofil. This one and
        ''' oButtonDefinition24 differ only in the last argument (0 versus 1).
        ''' </summary>
        Private Sub oButtonDefinition23_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition23.OnExecute
            Allgemeines.fileError = False
            If XML.Checksum("HSJoint") Then
                Allgemeines.profil = New ClProfil
                If data.PartDataFile("HSJoint", 2, "") Then
                    INV.Swprofil2(2, 0)
                Else
                    MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            Else
                If Allgemeines.fileError = False Then
                    MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Identical to oButtonDefinition23 apart from passing 1 as Swprofil2's second argument.
        ''' </summary>
        Private Sub oButtonDefinition24_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition24.OnExecute
            Allgemeines.fileError = False
            If XML.Checksum("HSJoint") Then
                Allgemeines.profil = New ClProfil
                If data.PartDataFile("HSJoint", 2, "") Then
                    INV.Swprofil2(2, 1)
                Else
                    MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            Else
                If Allgemeines.fileError = False Then
                    MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            End If
        End Sub

        Private Sub oButtonDefinition25_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition25.OnExecute
            ' A new Userdata form is created only while INV.bUserdata is False. Show is non-modal,
            ' so the handler returns as soon as the form appears.
            If Not INV.bUserdata Then
                Dim userdata As New Userdata
                userdata.Show()
            End If
        End Sub

        Private Sub oButtonDefinition26_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition26.OnExecute
            ' activeLang is assigned before SetLanguage is called with it; the message and the
            ' button toggle run only when SetLanguage returns True.
            Allgemeines.activeLang = "german"
            If XML.SetLanguage(Allgemeines.activeLang) Then
                ' The confirmation text is read through Allgemeines.lang after SetLanguage has
                ' run.
                MsgBox(Allgemeines.lang.GetText("msg_changLangD"), vbOKOnly, Allgemeines.msgboxHeadline)
                ' Setting both Pressed flags together keeps exactly one language button shown as
                ' pressed.
                oButtonDefinition26.Pressed = True
                oButtonDefinition27.Pressed = False
            End If
        End Sub

        Private Sub oButtonDefinition27_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition27.OnExecute
            ' English counterpart of the handler above, with the Pressed states reversed.
            Allgemeines.activeLang = "english"
            If XML.SetLanguage(Allgemeines.activeLang) Then
                MsgBox(Allgemeines.lang.GetText("msg_changLangE"), vbOKOnly, Allgemeines.msgboxHeadline)
                XML.SetLanguage(Allgemeines.activeLang)
                oButtonDefinition26.Pressed = False
                oButtonDefinition27.Pressed = True
            End If
        End Sub

        Private Sub oButtonDefinition29_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition29.OnExecute
            ' earegistered is True only while OpenHelp runs and is reset as soon as it returns.
            Allgemeines.earegistered = True
            Allgemeines.OpenHelp()
            Allgemeines.earegistered = False
        End Sub

        Private Sub oButtonDefinition28_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition28.OnExecute
            ' INV.bAbout guards against creating a new About form while the flag is True; TopMost
            ' keeps the non-modal form above the Inventor window.
            If Not INV.bAbout Then
                Dim about As New About
                about.TopMost = True
                about.Show()
            End If
        End Sub

        Private Sub oButtonDefinition31_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition31.OnExecute
            ' No checksum and no shared object are set up here; the loaded name is only passed on
            ' to the module.
            Dim ladename As String = INV.LoaddataCAD("PlanetaryGearTrain", 0, False)
            If ladename = "BREAK" Then
                Exit Sub
            End If

            ' The arguments are the module key, False, the calc type, the loaded name and 0, the
            ' same layout used by the other OpenModul calls below.
            Allgemeines.OpenModul("planatarygeartrain", False, "PlanetaryGearTrain", ladename, 0)
        End Sub

        Private Sub oButtonDefinition36_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition36.OnExecute
            ' As with the About form, a new FrmOptions is shown only while INV.bOptions is False,
            ' and it is kept on top.
            If Not INV.bOptions Then
                Dim options As New FrmOptions
                options.TopMost = True
                options.Show()
            End If
        End Sub

        '''<summary>
        '''Clamp connection
        '''</summary>
        Private Sub oButtonDefinition37_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition37.OnExecute
            ' Opens the module without loading a name first, so calc type and name are passed as
            ' empty strings.
            Allgemeines.OpenModul("clampconnection", False, "", "", 0)
        End Sub

        Private Sub oButtonDefinition38_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition38.OnExecute
            ' earegistered is set before the module opens. This is the only OpenModul call here
            ' with True as its second argument.
            Allgemeines.earegistered = True
            Allgemeines.OpenModul("boltdim", True, "", "", 0)
        End Sub


        ''' <summary>
        ''' Shaft commands with ClGear: this one passes 0 and oButtonDefinition40 passes 1 to
        ''' PartDataFile; both then call Swgear with no arguments.
        ''' </summary>
        Private Sub oButtonDefinition39_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition39.OnExecute
            Allgemeines.fileError = False
            If XML.Checksum("Zahnwelle") Then
                Allgemeines.gear = New ClGear
                ' An empty name is passed because this path does not ask LoaddataCAD for one.
                If data.PartDataFile("Zahnwelle", 0, "") Then
                    INV.Swgear()
                Else
                    MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            Else
                If Allgemeines.fileError = False Then
                    MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same as oButtonDefinition39 except that it passes 1 as PartDataFile's second argument.
        ''' </summary>
        Private Sub oButtonDefinition40_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition40.OnExecute
            Allgemeines.fileError = False
            If XML.Checksum("Zahnwelle") Then
                Allgemeines.gear = New ClGear
                If data.PartDataFile("Zahnwelle", 1, "") Then
                    INV.Swgear()
                Else
                    MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            Else
                If Allgemeines.fileError = False Then
                    MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Property-writing variant of the shaft commands. This one passes 0 and
        ''' oButtonDefinition42 passes 1, and both finish with SetProdProperty(ZAHNWELLEN) instead
        ''' of Swgear.
        ''' </summary>
        Private Sub oButtonDefinition41_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition41.OnExecute
            Allgemeines.fileError = False
            If XML.Checksum("Zahnwelle") Then
                Allgemeines.gear = New ClGear
                Dim ladename As String = INV.LoaddataCAD("Zahnwelle", 0, False)
                ' Returning on "BREAK" happens after the new ClGear was stored, as in the gear
                ' pair path.
                If ladename = "BREAK" Then Exit Sub
                If data.PartDataFile("Zahnwelle", 0, ladename) Then
                    INV.SetProdProperty(Allgemeines.ZAHNWELLEN)
                Else
                    MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            Else
                If Allgemeines.fileError = False Then
                    MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same as oButtonDefinition41 except that it passes 1 as PartDataFile's second argument.
        ''' </summary>
        Private Sub oButtonDefinition42_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition42.OnExecute
            Allgemeines.fileError = False
            If XML.Checksum("Zahnwelle") Then
                Allgemeines.gear = New ClGear
                Dim ladename As String = INV.LoaddataCAD("Zahnwelle", 0, False)
                If ladename = "BREAK" Then Exit Sub
                If data.PartDataFile("Zahnwelle", 1, ladename) Then
                    INV.SetProdProperty(Allgemeines.ZAHNWELLEN)
                Else
                    MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            Else
                If Allgemeines.fileError = False Then
                    MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            End If
        End Sub

        Private Sub oButtonDefinition43_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition43.OnExecute
            ' The straight and spiral bevel commands share the "BevelGearPair" calc type and
            ' loaded name; only the module key passed to OpenModul differs.
            Dim ladename As String = INV.LoaddataCAD("BevelGearPair", 0, False)
            If ladename = "BREAK" Then
                Exit Sub
            End If

            Allgemeines.OpenModul("bevelgearstraight", False, "BevelGearPair", ladename, 0)
        End Sub

        Private Sub oButtonDefinition44_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition44.OnExecute
            ' Spiral variant of the handler above, with the same load-then-open sequence.
            Dim ladename As String = INV.LoaddataCAD("BevelGearPair", 0, False)
            If ladename = "BREAK" Then
                Exit Sub
            End If

            ' Only "bevelgearspiral" versus "bevelgearstraight" separates this call from the one
            ' in oButtonDefinition43.
            Allgemeines.OpenModul("bevelgearspiral", False, "BevelGearPair", ladename, 0)
        End Sub

        ''' <summary>
        ''' Bevel gear commands store their object in Allgemeines.bevelgear rather than
        ''' Allgemeines.gear. This one passes 0 and oButtonDefinition46 passes 1, and both then call
        ''' Swbevelgear.
        ''' </summary>
        Private Sub oButtonDefinition45_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition45.OnExecute
            Allgemeines.fileError = False
            If XML.Checksum("BevelGearPair") Then
                ' Swbevelgear runs only after this new ClBevelgear has been loaded successfully.
                Allgemeines.bevelgear = New ClBevelgear
                If data.PartDataFile("BevelGearPair", 0, "") Then
                    INV.Swbevelgear()
                Else
                    MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            Else
                If Allgemeines.fileError = False Then
                    MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same as oButtonDefinition45 except for the second PartDataFile argument, 1.
        ''' </summary>
        Private Sub oButtonDefinition46_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition46.OnExecute
            Allgemeines.fileError = False
            If XML.Checksum("BevelGearPair") Then
                Allgemeines.bevelgear = New ClBevelgear
                If data.PartDataFile("BevelGearPair", 1, "") Then
                    INV.Swbevelgear()
                Else
                    MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            Else
                If Allgemeines.fileError = False Then
                    MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)

                End If
            End If
        End Sub

        ''' <summary>
        ''' Property-writing bevel variant: it asks for a name first and ends with
        ''' SetProdProperty(BEVELGEARS). It passes 0, and oButtonDefinition48 passes 1.
        ''' </summary>
        Private Sub oButtonDefinition47_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition47.OnExecute
            Allgemeines.fileError = False
            If XML.Checksum("BevelGearPair") Then
                Allgemeines.bevelgear = New ClBevelgear
                Dim ladename As String = INV.LoaddataCAD("BevelGearPair", 0, False)
                ' On "BREAK" the new ClBevelgear stays in Allgemeines.bevelgear, but no data is
                ' read and no properties are written.
                If ladename = "BREAK" Then Exit Sub
                If data.PartDataFile("BevelGearPair", 0, ladename) Then
                    INV.SetProdProperty(Allgemeines.BEVELGEARS)
                Else
                    MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            Else
                If Allgemeines.fileError = False Then
                    MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same as oButtonDefinition47 but passes 1 to PartDataFile.
        ''' </summary>
        Private Sub oButtonDefinition48_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition48.OnExecute
            Allgemeines.fileError = False
            If XML.Checksum("BevelGearPair") Then
                Allgemeines.bevelgear = New ClBevelgear
                Dim ladename As String = INV.LoaddataCAD("BevelGearPair", 0, False)
                If ladename = "BREAK" Then Exit Sub
                If data.PartDataFile("BevelGearPair", 1, ladename) Then
                    INV.SetProdProperty(Allgemeines.BEVELGEARS)
                Else
                    MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            Else
                If Allgemeines.fileError = False Then
                    MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            End If
        End Sub

        Private Sub oButtonDefinition49_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition49.OnExecute
            ' Opens the bolt module directly, with no name loading and empty calc type and name.
            Allgemeines.OpenModul("bolt", False, "", "", 0)
        End Sub

        '''<summary>
        '''Show Gear rack
        '''</summary>
        Private Sub oButtonDefinition50_OnExecute(ByVal Context As NameValueMap) Handles oButtonDefinition50.OnExecute
            ' The gear rack is opened as a module: the name is loaded first, and a cancelled load
            ' ends the command before OpenModul.
            Dim ladename As String = INV.LoaddataCAD("GearRack", 0, False)

            If ladename = "BREAK" Then
                Exit Sub
            End If

            ' "GearRack" is passed as both the calc type here and the key for LoaddataCAD above.
            Allgemeines.OpenModul("gearrack", False, "GearRack", ladename, 0)
        End Sub

        ''' <summary>
        ''' Gear rack data is read into a ClGear and handed to the same Swgear routine the shaft
        ''' commands use, with 0 as PartDataFile's second argument and no name loading.
        ''' </summary>
        Private Sub oButtonDefinition51_OnExecute1(ByVal Context As NameValueMap) Handles oButtonDefinition51.OnExecute
            Allgemeines.fileError = False
            If XML.Checksum("GearRack") Then
                Allgemeines.gear = New ClGear
                If data.PartDataFile("GearRack", 0, "") Then
                    INV.Swgear()
                Else
                    MsgBox(Allgemeines.readErrorText, vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            Else
                If Allgemeines.fileError = False Then
                    MsgBox(Allgemeines.lang.GetText("txt_lizenz_ungueltig") & vbNewLine & Allgemeines.lang.GetText("txt_lizenz_support"), vbOKOnly, Allgemeines.msgboxHeadline)
                End If
            End If
        End Sub
    End Class
End Namespace
