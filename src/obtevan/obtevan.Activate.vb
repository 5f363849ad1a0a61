' Implements the host's add-in activation. Activate loads settings and language text, checks the
' host's major version, and then registers each command of the add-in as a button definition under
' a fixed internal name, storing it in a class-level field. On the first activation only, it
' builds one custom ribbon tab with four panels on both the Part and the Drawing ribbon. It groups
' most commands into popups headed by the entries of the oButtonDefinition array and makes that
' tab visible in the part and drawing environments. The definitions must exist before the ribbon
' code refers to them, and the method ends by releasing the COM wrappers it obtained.
Imports System.Runtime.InteropServices
Imports Inventor
Imports telsalio_allgemeine_funktionen.telsalio_allgemeine_funktionen

Namespace obtevan
    Partial Public Class obtevan
        Implements Inventor.ApplicationAddInServer

#Region " ApplicationAddInServer Members"

        ''' <summary>
        ''' Host entry point from ApplicationAddInServer. FirstTime only gates the ribbon-building
        ''' block: the button definitions below are added on every call, while the tab, panels and
        ''' popups are built only when FirstTime is True. The early Exit Sub of the version check
        ''' returns before either happens.
        ''' </summary>
        Private Sub Activate(ByVal AddInSiteObject As Inventor.ApplicationAddInSite, ByVal FirstTime As Boolean) Implements Inventor.ApplicationAddInServer.Activate
            ' These locals start as Nothing so the release block at the end can test each one; any
            ' that was never assigned, for example oRibbon when FirstTime is False, is skipped
            ' there.
            Dim oUserInterfaceMgr As UserInterfaceManager = Nothing
            Dim oControlDefs As ControlDefinitions = Nothing
            Dim oStandardIcon As IPictureDisp = Nothing
            Dim oLargeIcon As IPictureDisp = Nothing
            ' One converter instance turns every embedded resource image into the IPictureDisp
            ' form that AddButtonDefinition takes for its icons.
            Dim ivIconConverter As New IconConverter
            Dim oPartEnv As Inventor.Environment = Nothing
            Dim oDrawingEnv As Inventor.Environment = Nothing
            Dim oRibbon As Ribbon = Nothing
            ' szTemp carries the host's major version as text between reading it and converting it
            ' to a Short.
            Dim szTemp As String
            ' strtemp is a one-slot array used twice: first to hold the client id text, later as
            ' the list of extra visible tab names handed to both environments.
            Dim strtemp() As String
            ' ClientID is passed to every AddButtonDefinition call and to every RibbonTabs.Add and
            ' RibbonPanels.Add call, tying all created UI items to the same client.
            Dim ClientID As String
            ' tempPath receives either the configured tempDir or the result of a fallback chain,
            ' and becomes the folder of calcfile.
            Dim tempPath As String
            ' a serves as the ribbon pass counter (0 for Part, 1 for Drawing) and later as the
            ' 1-based index when releasing control definitions.
            Dim a As Integer

            ' ReDim gives exactly index 0; nothing below uses any other index of strtemp.
            ReDim strtemp(0)
            ' The fixed GUID text becomes the client id; it is not altered anywhere in this
            ' method.
            strtemp(0) = "{6DF5AFA8-67CE-4BED-9891-1E99240D063D}"
            ' Strings are immutable, so ClientID keeps this text even after strtemp(0) is
            ' overwritten with the tab name at the end of the method.
            ClientID = strtemp(0)

            ' IniXML and InitLang run before the first lang.GetText call, since every caption,
            ' tooltip and message below is fetched through lang. Both run before On Error Resume
            ' Next, so an exception raised inside them is not suppressed by this method.
            Call IniXML()
            'Spracheinstellungen laden
            Call InitLang(langtype)
            ' setting messagebox-caption
            If misatroVersion = True Then
                ' msgboxHeadline becomes the caption of the version messages below; readErrorText
                ' is set alongside it but is not read in this method. The variant-specific keys
                ' are chosen when misatroVersion is True.
                msgboxHeadline = lang.GetText("msg_headline_MISATRO")
                readErrorText = lang.GetText("txt_readerror_MISATRO")
            Else
                ' Default keys for the other variant; the same pair of shared fields is filled in
                ' either branch.
                msgboxHeadline = lang.GetText("msg_headline")
                readErrorText = lang.GetText("txt_readerror")
            End If
            ' From here on, a statement that raises a runtime error is skipped and execution
            ' continues with the next one. A failed assignment leaves its target unchanged, so a
            ' definition field whose AddButtonDefinition call fails keeps its previous value, and
            ' later statements that use it are likewise skipped if they raise.
            On Error Resume Next

            ' InvApp is a shared field; the version read just below and every later host call in
            ' this method go through it.
            InvApp = AddInSiteObject.Application

            ' Major is read as text first and then converted; if the conversion raises, the error
            ' is skipped and INVversion keeps whatever value it held before.
            szTemp = CStr(InvApp.SoftwareVersion.Major)

            ' Example: Major 25 gives szTemp "25" and INVversion 25, which passes both checks
            ' below.
            INVversion = CShort(szTemp)

            ' Only majors 17 through 28 inclusive continue. Major 29 takes this branch, shows a
            ' message and returns; major 16 takes the ElseIf branch and returns. In both cases no
            ' command definitions or ribbon items are created, so the add-in adds nothing to the
            ' interface.
            If INVversion > 28 Then
                ' The two branches differ only in the reseller-contact key appended after the line
                ' break.
                If misatroVersion = True Then
                    ' The message is assembled from the check-version text, a fixed label, the
                    ' previous-text key and, after vbNewLine, the contact text, with
                    ' msgboxHeadline as the caption.
                    MsgBox(lang.GetText("txt_checkVersion") & " 2024 " & lang.GetText("txt_previous") & vbNewLine & lang.GetText("txt_contactReseller_MISATRO"), MsgBoxStyle.OkOnly, msgboxHeadline)
                Else
                    MsgBox(lang.GetText("txt_checkVersion") & " 2024 " & lang.GetText("txt_previous") & vbNewLine & lang.GetText("txt_contactReseller"), MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
                ' Returning here also skips the temp-path setup, so calcfile is not set by this
                ' call.
                Exit Sub
            ElseIf INVversion < 17 Then
                If misatroVersion = True Then
                    ' Concatenating the Integer 17 with strings converts it to its text form, so
                    ' the first line reads as the check text, a space, 17 and an exclamation mark.
                    MsgBox(lang.GetText("txt_checkVersion") & " " & 17 & "!" & vbNewLine & lang.GetText("txt_contactReseller_MISATRO"), MsgBoxStyle.OkOnly, msgboxHeadline)
                Else
                    MsgBox(lang.GetText("txt_checkVersion") & " " & 17 & "!" & vbNewLine & lang.GetText("txt_contactReseller"), MsgBoxStyle.OkOnly, msgboxHeadline)
                End If
                ' Same early return as above: no definitions, no ribbon and no release block.
                Exit Sub
            End If

            'Temp-Verzeichnis ermitteln und für Infos setzen
            If tempDir = "" Then
                ' tempDir overrides the environment lookup whenever it holds any text. When it is
                ' empty, TEMP is tried first.
                tempPath = GetEnvironmentVar("temp")
                If tempPath = "" Then
                    ' TMP is only consulted when the TEMP lookup gave an empty string.
                    tempPath = GetEnvironmentVar("tmp")
                End If
                If tempPath = "" Then
                    ' Last fallback when both lookups give empty strings; this method only names
                    ' the folder and does not create it.
                    tempPath = "C:\eAssistant_temp"
                End If
            Else
                ' A non-empty tempDir is used as it is, without checking that the folder exists.
                tempPath = tempDir
            End If

            ' calcfile is a shared field: the chosen folder, a backslash and a fixed XML file
            ' name. Example: tempDir empty, TEMP empty and TMP set to D:\T gives D:\T\ followed by
            ' that file name.
            calcfile = tempPath & "\eAssistant.xml"

            ' Get the user interface manager.
            oUserInterfaceMgr = InvApp.UserInterfaceManager

            'Get the environments we want to add a ribbon tab to:
            'the part and drawing environments.
            oPartEnv = oUserInterfaceMgr.Environments.Item("PMxPartEnvironment")
            ' Environments are fetched by their internal names. Both objects are kept until the
            ' end of the FirstTime block, where the tab name is added to their
            ' AdditionalVisibleRibbonTabs.
            oDrawingEnv = oUserInterfaceMgr.Environments.Item("DLxDrawingEnvironment")

            ' Get the ControlDefinitions (i.e. the commands).
            oControlDefs = InvApp.CommandManager.ControlDefinitions


#Region " Icons definieren "
            'Shaftcalculation
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Welle)
            ' Each command follows the same pattern: a standard icon from the base resource and a
            ' large one from the _32x32 resource, then AddButtonDefinition with both. The two icon
            ' variables are overwritten by every later pair, so only the last pair is still held
            ' when the release block runs.
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Welle_32x32)
            ' The internal names such as "GALBEDOR_mnuShaft" must be unique among the host's control
            ' definitions. Each name is the key under which the command is found again.
            oButtonDefinition1 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_shaft"), "GALBEDOR_mnuShaft", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("mnu_shaft"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("mnu_shaft"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Roller-Bearings
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Waelzlager)
            ' Definitions in this region are stored in class-level fields; the ribbon code further
            ' down refers to them through those fields, not by internal name.
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Waelzlager_32x32)
            ' Description and tooltip receive the same text: the category label from
            ' mnu_Berechnung, a space and the item label. Example: if the two keys give A and B,
            ' both read "A B". This one becomes the second plain button of the first panel.
            oButtonDefinition2 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_RollerBearings"), "GALBEDOR_mnuRollerBearing", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_RollerBearings"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_RollerBearings"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Spurgear-Pair
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Stirnradpaar)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Stirnradpaar_32x32)
            ' Spur gear pair definition; it ends up third in the gears popup of the first panel,
            ' after the two single-gear entries.
            oButtonDefinition3 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_SpurGearPair"), "GALBEDOR_mnuSpurGears", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_SpurGearPair"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_SpurGearPair"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'InterferenceFit
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Presssitz)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Presssitz_32x32)
            ' Goes into the shaft-hub popup of the first panel, headed by oButtonDefinition(2), as
            ' its first entry.
            oButtonDefinition4 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_InterferenceFit"), "GALBEDOR_mnuInterferenceFit", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_InterferenceFit"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_InterferenceFit"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'FeatherKey
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Passfeder)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Passfeder_32x32)
            ' Second entry of the shaft-hub popup.
            oButtonDefinition5 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_FeatherKey"), "GALBEDOR_mnuFeatherKey", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_FeatherKey"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_FeatherKey"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'InvoluteSplines
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Zahnwelle)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Zahnwelle_32x32)
            ' Third entry of the shaft-hub popup.
            oButtonDefinition6 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_InvoluteSplines"), "GALBEDOR_mnuInvoluteSplines", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_InvoluteSplines"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_InvoluteSplines"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'SerratedShaft
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Kerbzahnwelle)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Kerbzahnwelle_32x32)
            ' Fourth entry of the shaft-hub popup.
            oButtonDefinition7 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_SerratedShaft"), "GALBEDOR_mnuSerratedShaft", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_SerratedShaft"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_SerratedShaft"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'SplinedShaft
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Keilwelle)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Keilwelle_32x32)
            ' From here on, most internal names add an underscore after mnu; any lookup by name
            ' must use the exact string as written. Fifth entry of the shaft-hub popup.
            oButtonDefinition8 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_SplinedShaft"), "GALBEDOR_mnu_SplinedShaft", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_SplinedShaft"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_SplinedShaft"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Spring - Compression
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Druckfeder)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Druckfeder_32x32)
            ' First of the two entries in the spring popup headed by oButtonDefinition(3).
            oButtonDefinition9 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_CompressionSpring"), "GALBEDOR_mnu_CompressionSpring", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_CompressionSpring"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_CompressionSpring"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Spring - Extension
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Zugfeder)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Zugfeder_32x32)
            ' Second entry of the spring popup.
            oButtonDefinition10 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_ExtensionSpring"), "GALBEDOR_mnu_ExtensionSpring", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_ExtensionSpring"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_ExtensionSpring"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'FitCalculation
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Passungsrechner)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Passungsrechner_32x32)
            ' The language key Mnu_FitCalculcation is used with this exact spelling in all three
            ' places, so the language data must contain it the same way. First entry of the popup
            ' headed by oButtonDefinition(4).
            oButtonDefinition11 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_FitCalculcation"), "GALBEDOR_mnu_FitCalculation", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_FitCalculcation"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_FitCalculcation"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'ShaftDimension
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Wellendimensionierung)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Wellendimensionierung_32x32)
            ' Second entry of the oButtonDefinition(4) popup.
            oButtonDefinition12 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_ShaftDimension"), "GALBEDOR_mnu_ShaftDimension", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_ShaftDimension"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_ShaftDimension"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'HardnessConversion
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Haerteumrechnung)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Haerteumrechnung_32x32)
            ' Third entry of the oButtonDefinition(4) popup; the bolt-dimension definition 38
            ' follows it there.
            oButtonDefinition13 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_HardnessConversion"), "GALBEDOR_mnu_HardnessConversion", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_HardnessConversion"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_HardnessConversion"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'PartShaft
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Welle)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Welle_32x32)
            ' From here, new-part commands use Mnu_NewPart as the category prefix of description
            ' and tooltip. This one is the only new-part item added as a plain button, last in the
            ' second panel.
            oButtonDefinition14 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PartShaft"), "GALBEDOR_mnu_PartShaft", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartShaft"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartShaft"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'PartSpurgear1
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Stirnrad1)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Stirnrad1_32x32)
            ' First entry of the new-spur-gear popup headed by oButtonDefinition(5).
            oButtonDefinition15 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PartSpurgear1"), "GALBEDOR_mnu_PartSpurgear1", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartSpurgear1"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartSpurgear1"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'PartSpurgear2
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Stirnrad2)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Stirnrad2_32x32)
            ' Second entry of the oButtonDefinition(5) popup; 32 and 63 follow it.
            oButtonDefinition16 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PartSpurgear2"), "GALBEDOR_mnu_PartSpurgear2", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartSpurgear2"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartSpurgear2"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'ProdatRad1
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnrad1)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnrad1_32x32)
            ' Production-data commands use mnu_prodat as the category prefix. This is the first
            ' entry of the popup headed by oButtonDefinition(10) in the third panel.
            oButtonDefinition19 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_prodatRad1"), "GALBEDOR_mnu_prodatRad1", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatRad1"), lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatRad1"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'ProdatRad2
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnrad2)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnrad2_32x32)
            ' Second entry of the oButtonDefinition(10) popup.
            oButtonDefinition20 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_prodatRad2"), "GALBEDOR_mnu_prodatRad2", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatRad2"), lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatRad2"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Kerb_Welle
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Kerbverzahnung_Welle)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Kerbverzahnung_Welle_32x32)
            ' The label joins two keys with " - ", and the description and tooltip put the
            ' Mnu_NewPart text and a space in front of that. Example: keys giving N, K and W yield
            ' the label "K - W" and the tooltip "N K - W".
            oButtonDefinition21 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_Kerbverzahnung") & " - " & lang.GetText("mnu_Kerb_Welle"), "GALBEDOR_mnu_Kerb_Welle", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_Kerbverzahnung") & " - " & lang.GetText("mnu_Kerb_Welle"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_Kerbverzahnung") & " - " & lang.GetText("mnu_Kerb_Welle"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Kerb_Nabe
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Kerbverzahnung_Nabe)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Kerbverzahnung_Nabe_32x32)
            ' Same construction as the previous definition with the hub key; both sit in the
            ' connections popup headed by oButtonDefinition(6).
            oButtonDefinition22 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_Kerbverzahnung") & " - " & lang.GetText("mnu_Kerb_Nabe"), "GALBEDOR_mnu_Kerb_Nabe", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_Kerbverzahnung") & " - " & lang.GetText("mnu_Kerb_Nabe"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_Kerbverzahnung") & " - " & lang.GetText("mnu_Kerb_Nabe"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Profil-Welle
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Vielnutprofil_Welle)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Vielnutprofil_Welle_32x32)
            ' Same two-key label construction with the mnu_Profilwelle group key; fifth entry of
            ' the connections popup.
            oButtonDefinition23 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_Profilwelle") & " - " & lang.GetText("mnu_Profil_Welle"), "GALBEDOR_mnu_Profil_Welle", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_Profilwelle") & " - " & lang.GetText("mnu_Profil_Welle"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_Profilwelle") & " - " & lang.GetText("mnu_Profil_Welle"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Profil-Nabe
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Vielnutprofil_Nabe)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Vielnutprofil_Nabe_32x32)
            ' Sixth entry of the connections popup, right after its shaft counterpart.
            oButtonDefinition24 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_Profilwelle") & " - " & lang.GetText("mnu_Profil_Nabe"), "GALBEDOR_mnu_Profil_Nabe", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_Profilwelle") & " - " & lang.GetText("mnu_Profil_Nabe"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_Profilwelle") & " - " & lang.GetText("mnu_Profil_Nabe"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)

            ' The user-data definition exists only when misatroVersion is False. The same
            ' condition guards adding it to the settings panel, and both conditions must stay in
            ' step.
            If Not misatroVersion = True Then
                'Userdata
                oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Benutzerdaten)
                oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Benutzerdaten_32x32)
                ' When misatroVersion is True this field is not assigned during this call, so it
                ' keeps whatever it held before.
                oButtonDefinition25 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_Userdata"), "GALBEDOR_mnu_Userdata", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_Settings") & " " & lang.GetText("Mnu_Userdata"), lang.GetText("Mnu_Settings") & " " & lang.GetText("Mnu_Userdata"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            End If
            'German
            oStandardIcon = Nothing
            ' The standard icon is Nothing for this definition, so only a large icon is supplied.
            ' oStandardIcon is reset before each such definition so the previous small icon is not
            ' passed on.
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Deutsch_32x32)
            ' Uses the Mnu_Settings prefix; first entry of the language popup headed by
            ' oButtonDefinition(14) in the fourth panel.
            oButtonDefinition26 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_German"), "GALBEDOR_mnu_German", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_Settings") & " " & lang.GetText("mnu_German"), lang.GetText("Mnu_Settings") & " " & lang.GetText("mnu_German"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'English
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Englisch_32x32)
            ' Second entry of the language popup.
            oButtonDefinition27 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_English"), "GALBEDOR_mnu_English", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_Settings") & " " & lang.GetText("mnu_English"), lang.GetText("Mnu_Settings") & " " & lang.GetText("mnu_English"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Info
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.UeberSolidKissnG)
            ' Both variants below share these icons; only the label keys change.
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.UeberSolidKissnG_32x32)
            If misatroVersion = True Then
                ' Both variants share the internal name "GALBEDOR_mnu_About". Only the label keys
                ' differ, so anything that looks the command up by name works for either variant.
                oButtonDefinition28 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_About_MISATRO"), "GALBEDOR_mnu_About", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_Help") & " " & lang.GetText("Mnu_About_MISATRO"), lang.GetText("Mnu_Help") & " " & lang.GetText("Mnu_About_MISATRO"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            Else
                ' Placed as a plain button in the fourth panel, after the language popup.
                oButtonDefinition28 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_About"), "GALBEDOR_mnu_About", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_Help") & " " & lang.GetText("Mnu_About"), lang.GetText("Mnu_Help") & " " & lang.GetText("Mnu_About"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            End If
            'Help
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.eAssistantHilfe)
            ' Help icons, again shared by both variants.
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.eAssistantHilfe_32x32)
            If misatroVersion = True Then
                ' Same as above: one internal name "GALBEDOR_mnu_eAOnlineHelp" with variant-specific
                ' labels.
                oButtonDefinition29 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_MISATROHelp"), "GALBEDOR_mnu_eAOnlineHelp", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_Help") & " " & lang.GetText("Mnu_MISATROHelp"), lang.GetText("Mnu_Help") & " " & lang.GetText("Mnu_MISATROHelp"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            Else
                ' Becomes the last control added to the fourth panel.
                oButtonDefinition29 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_eAOnlineHelp"), "GALBEDOR_mnu_eAOnlineHelp", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_Help") & " " & lang.GetText("Mnu_eAOnlineHelp"), lang.GetText("Mnu_Help") & " " & lang.GetText("Mnu_eAOnlineHelp"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            End If

            'Planetenstufe-Pair
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Planetenstufe)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Planetenstufe_32x32)
            ' Planetary gear train definition; fifth entry of the gears popup.
            oButtonDefinition31 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PlanetaryGearTrain"), "GALBEDOR_mnuPlanetaryGearTrain", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_PlanetaryGearTrain"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_PlanetaryGearTrain"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            ' Partgear3
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Stirnrad3)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Stirnrad3_32x32)
            ' Third entry of the oButtonDefinition(5) popup.
            oButtonDefinition32 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PartSpurgear3"), "GALBEDOR_mnu_PartSpurgear3", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartSpurgear3"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartSpurgear3"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'ProdatRad3
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnrad3)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnrad3_32x32)
            ' Third entry of the oButtonDefinition(10) popup.
            oButtonDefinition33 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_prodatRad3"), "GALBEDOR_mnu_prodatRad3", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatRad3"), lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatRad3"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            ' Riemenantrieb
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Zahnriemen)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Zahnriemen_32x32)
            ' Placed as a plain button in the first panel, after the spring popup.
            oButtonDefinition34 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_Timingbelt"), "GALBEDOR_mnu_Timingbelt", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_Berechnung") & " " & lang.GetText("mnu_Timingbelt"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("mnu_Timingbelt"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'BolzenundStifte
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.BolzenundStifte)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.BolzenundStifte_32x32)
            ' Sixth entry of the shaft-hub popup.
            oButtonDefinition35 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_Pinbolt"), "GALBEDOR_mnu_Pinbolt", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("mnu_Pinbolt"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("mnu_Pinbolt"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            ' Options
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Options)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Options_32x32)
            ' Plain button in the fourth panel; it is added in both variants, unlike the user-data
            ' button.
            oButtonDefinition36 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_Options"), "GALBEDOR_mnu_Options", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_Settings") & " " & lang.GetText("Mnu_Options"), lang.GetText("Mnu_Settings") & " " & lang.GetText("Mnu_Options"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Clamp - connections
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Klemmverbindung_32x32)
            ' Seventh entry of the shaft-hub popup; only a large icon is supplied.
            oButtonDefinition37 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_clampConnection"), "GALBEDOR_mnu_clampConnection", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("mnu_clampConnection"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("mnu_clampConnection"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'VDI2230 - bolt
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Schraubendimensionierung_32x32)
            ' Last entry of the oButtonDefinition(4) popup; large icon only.
            oButtonDefinition38 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_boltDim"), "GALBEDOR_mnu_boltDim", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("mnu_boltDim"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("mnu_boltDim"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'PartInvolute Splines - shaft
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Zahnwelle_Welle)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Zahnwelle_Welle_32x32)
            ' First entry of the connections popup headed by oButtonDefinition(6).
            oButtonDefinition39 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_pInvoluteSplines_Welle"), "GALBEDOR_mnu_Zahnwelle_Welle", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_pInvoluteSplines_Welle"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_pInvoluteSplines_Welle"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'PartInvolute Splines - Hub
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Zahnwelle_Nabe)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Zahnwelle_Nabe_32x32)
            ' Second entry of the connections popup.
            oButtonDefinition40 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_pInvoluteSplines_Nabe"), "GALBEDOR_mnu_Zahnwelle_Nabe", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_pInvoluteSplines_Nabe"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_pInvoluteSplines_Nabe"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Prodat Welle
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnwelle_Welle)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnwelle_Welle_32x32)
            ' First entry of the production-data popup headed by oButtonDefinition(13).
            oButtonDefinition41 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_prodatZahnwelle1"), "GALBEDOR_mnu_prodatZahnwelle1", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatZahnwelle1"), lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatZahnwelle1"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Prodat Hub
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnwelle_Nabe)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnwelle_Nabe_32x32)
            ' Second entry of the oButtonDefinition(13) popup.
            oButtonDefinition42 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_prodatZahnwelle2"), "GALBEDOR_mnu_prodatZahnwelle2", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatZahnwelle2"), lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatZahnwelle2"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'bevel gear
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Kegelrad_gerad_32x32)
            ' Eighth entry of the gears popup; large icon only.
            oButtonDefinition43 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_bevelGearStraight"), "GALBEDOR_mnu_bevelGearStraight", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("mnu_bevelGearStraight"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("mnu_bevelGearStraight"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'bevel gear2
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Kegelrad_schraeg_32x32)
            ' Ninth and last entry of the gears popup.
            oButtonDefinition44 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_bevelGearSpiral"), "GALBEDOR_mnu_bevelGearSpiral", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("mnu_bevelGearSpiral"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("mnu_bevelGearSpiral"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'PartBevelgear1
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Kegelrad1_32x32)
            ' The internal name uses the Mnu_ capitalisation as written. First entry of the popup
            ' headed by oButtonDefinition(0).
            oButtonDefinition45 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PartBevelgear1"), "GALBEDOR_Mnu_PartBevelgear1", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartBevelgear1"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartBevelgear1"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'PartBevelgear2
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Kegelrad2_32x32)
            ' Second entry of the oButtonDefinition(0) popup.
            oButtonDefinition46 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PartBevelgear2"), "GALBEDOR_Mnu_PartBevelgear2", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartBevelgear2"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartBevelgear2"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'ProdatKegelrad1
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Kegelrad1)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Kegelrad1_32x32)
            ' First entry of the popup headed by oButtonDefinition(12).
            oButtonDefinition47 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_prodatKegelrad1"), "GALBEDOR_mnu_prodatKegelrad1", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatKegelrad1"), lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatKegelrad1"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'ProdatKegelrad2
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Kegelrad2)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Kegelrad2_32x32)
            ' Second entry of the oButtonDefinition(12) popup.
            oButtonDefinition48 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_prodatKegelrad2"), "GALBEDOR_mnu_prodatKegelrad2", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatKegelrad2"), lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatKegelrad2"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'bolt
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Schraube)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Schraube_32x32)
            ' Plain button in the first panel, between the shaft-hub popup and the spring popup.
            oButtonDefinition49 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_bolt"), "GALBEDOR_mnu_bolt", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("mnu_bolt"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("mnu_bolt"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'GearRack
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Zahnstange_32x32)
            ' Fourth entry of the gears popup.
            oButtonDefinition50 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_GearRack"), "GALBEDOR_mnu_GearRack", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_GearRack"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_GearRack"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'PartGearRack1
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Zahnstange_Ritzel_32x32)
            ' First entry of the popup headed by oButtonDefinition(7).
            oButtonDefinition51 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PartGearRack1"), "GALBEDOR_mnu_PartGearRack1", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartGearRack1"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartGearRack1"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'PartGearRack2
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Zahnstange_Zahnstange_32x32)
            ' Second entry of the oButtonDefinition(7) popup.
            oButtonDefinition52 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PartGearRack2"), "GALBEDOR_mnu_PartGearRack2", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartGearRack2"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartGearRack2"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'GearExternal
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.EinzelradAussen_32x32)
            ' First entry of the gears popup headed by oButtonDefinition(1).
            oButtonDefinition53 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_ExternalGear"), "GALBEDOR_mnuExternalGear", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_ExternalGear"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_ExternalGear"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'GearInternal
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.EinzelradInnen_32x32)
            ' Second entry of the gears popup.
            oButtonDefinition54 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_InternalGear"), "GALBEDOR_mnuInternalGear", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_InternalGear"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_InternalGear"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'PartGearExternal
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_EinzelradAussen_32x32)
            ' First entry of the popup headed by oButtonDefinition(8).
            oButtonDefinition55 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PartExternalGear"), "GALBEDOR_mnuPartExternalGear", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartExternalGear"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartExternalGear"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'PartGearInternal
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_EinzelradInnen_32x32)
            ' Second entry of the oButtonDefinition(8) popup.
            oButtonDefinition56 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PartInternalGear"), "GALBEDOR_mnuPartInternalGear", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartInternalGear"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartInternalGear"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)

            'Prodat Einzelzahnrad aussen
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_EinzelradAussen_16x16)
            ' From here several standard icons come from explicit _16x16 resources instead of
            ' base-named ones; the pattern is otherwise unchanged.
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_EinzelradAussen_32x32)
            ' First entry of the popup headed by oButtonDefinition(9).
            oButtonDefinition57 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_prodatExternalGear"), "GALBEDOR_mnu_prodatExternalGear", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatExternalGear"), lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatExternalGear"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Prodat Einzelzahnrad innen
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_EinzelradInnen_16x16)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_EinzelradInnen_32x32)
            ' Second entry of the oButtonDefinition(9) popup.
            oButtonDefinition58 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_prodatInternalGear"), "GALBEDOR_mnu_prodatInternalGear", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatInternalGear"), lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatInternalGear"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Prodat Zahnstange Ritzel
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnstange_Ritzel_16x16)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnstange_Ritzel_32x32)
            ' First entry of the popup headed by oButtonDefinition(11); the same two resources are
            ' used again for that popup head further down.
            oButtonDefinition59 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_prodatGearRackPinion"), "GALBEDOR_mnu_prodatGearRackPinion", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatGearRackPinion"), lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatGearRackPinion"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Prodat Zahnstange Zahnstange
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnstange_Zahnstange_16x16)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnstange_Zahnstange_32x32)
            ' The internal name ends in GearRackGearRack while the label key ends in GearRackRack;
            ' code that looks the command up must use the internal name exactly as written here.
            ' Second entry of the oButtonDefinition(11) popup.
            oButtonDefinition60 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_prodatGearRackRack"), "GALBEDOR_mnu_prodatGearRackGearRack", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatGearRackRack"), lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatGearRackRack"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            ' GearTrain3
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources._3Raeder_32x32)
            ' Sixth entry of the gears popup; large icon only.
            oButtonDefinition61 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_GearTrain3"), "GALBEDOR_mnuGearTrain3", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_GearTrain3"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_GearTrain3"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            ' GearTrain4
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources._4Raeder_32x32)
            ' Seventh entry of the gears popup.
            oButtonDefinition62 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_GearTrain4"), "GALBEDOR_mnuGearTrain4", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_GearTrain4"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_GearTrain4"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'PartGear4
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Stirnrad4_16x16)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Stirnrad4_32x32)
            ' Fourth and last entry of the oButtonDefinition(5) popup.
            oButtonDefinition63 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PartSpurgear4"), "GALBEDOR_mnu_PartSpurgear4", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartSpurgear4"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartSpurgear4"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'ProdatRad4
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnrad4_16x16)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnrad4_32x32)
            ' Fourth and last entry of the oButtonDefinition(10) popup.
            oButtonDefinition64 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_prodatRad4"), "GALBEDOR_mnu_prodatRad4", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatRad4"), lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatRad4"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Hirth calculation
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.HirthVerzahnung_32x32)
            ' Eighth and last entry of the shaft-hub popup.
            oButtonDefinition65 = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_HirthConnection"), "GALBEDOR_mnu_HirthConnection", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_HirthConnection"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_HirthConnection"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Part Hirth Workpiece 1
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Hirth_Werkstück1_32x32)
            ' Seventh entry of the connections popup.
            oButtonDefinition66 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_Hirth1"), "GALBEDOR_mnuPartHirth1", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_Hirth1"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_Hirth1"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Part Hirth Workpiece 2
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Hirth_Werkstück2_32x32)
            ' Eighth and last entry of the connections popup.
            oButtonDefinition67 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_Hirth2"), "GALBEDOR_mnuPartHirth2", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_Hirth2"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_Hirth2"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Prodat Hirth Workpiece 1
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_HirthWerkstueck1_32x32)
            ' Third entry of the oButtonDefinition(13) popup.
            oButtonDefinition68 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_prodatHirth1"), "GALBEDOR_mnu_prodatHirth1", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatHirth1"), lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatHirth1"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Prodat Hirth Workpiece 2
            oStandardIcon = Nothing
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_HirthWerkstueck2_32x32)
            ' Fourth and last entry of the oButtonDefinition(13) popup.
            oButtonDefinition69 = oControlDefs.AddButtonDefinition(lang.GetText("mnu_prodatHirth2"), "GALBEDOR_mnu_prodatHirth2", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatHirth2"), lang.GetText("mnu_prodat") & " " & lang.GetText("mnu_prodatHirth2"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)

            ' bevel gears
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Kegelrad)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Kegelrad_32x32)
            ' The array oButtonDefinition holds the popup heads at indices 0 through 14, so it
            ' must have at least 15 elements by this point; an index outside it raises an error
            ' that is skipped under On Error Resume Next. Index 0 heads the new-bevel-gear popup.
            oButtonDefinition(0) = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PartBevelgears"), "GALBEDOR_Mnu_PartBevelgears", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartBevelgears"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartBevelgears"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Zahnraeder_16x16)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Zahnraeder_32x32)
            ' Index 1 heads the gears popup in the first panel.
            oButtonDefinition(1) = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_Gears"), "GALBEDOR_Mnu_Gears", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_Gears"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_Gears"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.WelleNabeVerbindungen)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.WelleNabeVerbindungen_32x32)
            ' Index 2 heads the shaft-hub popup.
            oButtonDefinition(2) = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_ShaftHubConnections"), "GALBEDOR_Mnu_ShaftHubConnections", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_ShaftHubConnections"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_ShaftHubConnections"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            ' spring
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Federberechnung)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Federberechnung_32x32)
            ' Index 3 heads the spring popup.
            oButtonDefinition(3) = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_SpringCalculation"), "GALBEDOR_Mnu_SpringCalculation", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_SpringCalculation"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_SpringCalculation"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'freeModules
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.KostenfreieModule)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.KostenfreieModule_32x32)
            ' Index 4 heads the popup holding the fit, shaft-dimension, hardness and
            ' bolt-dimension commands.
            oButtonDefinition(4) = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_FreeModules"), "GALBEDOR_Mnu_FreeModules", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_FreeModules"), lang.GetText("mnu_Berechnung") & " " & lang.GetText("Mnu_FreeModules"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'gears
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Stirnrad)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Stirnrad_32x32)
            ' Index 5 heads the new-spur-gear popup in the second panel.
            oButtonDefinition(5) = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PartSpurgears"), "GALBEDOR_Mnu_PartSpurgears", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartSpurgears"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartSpurgears"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'connections
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Verbindungen)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Verbindungen_32x32)
            ' Index 6 heads the connections popup in the second panel.
            oButtonDefinition(6) = oControlDefs.AddButtonDefinition(lang.GetText("mnu_Verbindungen"), "GALBEDOR_mnu_Verbindungen", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_Verbindungen"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("mnu_Verbindungen"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'PartGearRack
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Zahnstange_16x16)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Zahnstange_32x32)
            ' Index 7 heads the new gear-rack popup.
            oButtonDefinition(7) = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PartGearRack"), "GALBEDOR_Mnu_PartGearRack", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartGearRack"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartGearRack"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'PartGear
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Einzelrad_16x16)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.NeuesTeil_Einzelrad_32x32)
            ' Index 8 heads the new single-gear popup, the first control of the second panel.
            oButtonDefinition(8) = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_PartGear"), "GALBEDOR_Mnu_PartGear", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartGear"), lang.GetText("Mnu_NewPart") & " " & lang.GetText("Mnu_PartGear"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Prodat Gears
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Einzelrad_16x16)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Einzelrad_32x32)
            ' Index 9 heads the first popup of the third panel.
            oButtonDefinition(9) = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_ProdatGear"), "GALBEDOR_Mnu_ProdatGear", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("Mnu_ProdatGear"), lang.GetText("mnu_prodat") & " " & lang.GetText("Mnu_ProdatGear"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Prodat Spurgear
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Stirnrad_16x16)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Stirnrad_32x32)
            ' Index 10 heads the production-data popup for the numbered gears.
            oButtonDefinition(10) = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_ProdatGears"), "GALBEDOR_Mnu_ProdatGears", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("Mnu_ProdatGears"), lang.GetText("mnu_prodat") & " " & lang.GetText("Mnu_ProdatGears"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Prodat PartGearRack
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnstange_Ritzel_16x16)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Zahnstange_Ritzel_32x32)
            ' Index 11 heads the gear-rack production-data popup with the same two resources as
            ' definition 59.
            oButtonDefinition(11) = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_ProdatGearRack"), "GALBEDOR_Mnu_ProdatGearRack", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("Mnu_ProdatGearRack"), lang.GetText("mnu_prodat") & " " & lang.GetText("Mnu_ProdatGearRack"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Prodat bevelgears
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Kegelrad_16x16)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Kegelrad_32x32)
            ' Index 12; its internal name spells BevelGears with a capital G while the label key
            ' does not.
            oButtonDefinition(12) = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_ProdatBevelgears"), "GALBEDOR_Mnu_ProdatBevelGears", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("Mnu_ProdatBevelgears"), lang.GetText("mnu_prodat") & " " & lang.GetText("Mnu_ProdatBevelgears"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Prodat connections
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Verbindungen_16x16)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Herstelldaten_Verbindungen_32x32)
            ' Index 13 heads the last popup of the third panel.
            oButtonDefinition(13) = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_ProDatConnections"), "GALBEDOR_Mnu_ProdatConnections", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("mnu_prodat") & " " & lang.GetText("Mnu_ProDatConnections"), lang.GetText("mnu_prodat") & " " & lang.GetText("Mnu_ProDatConnections"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)
            'Sprache
            oStandardIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Sprache_16x16)
            oLargeIcon = ivIconConverter.GetIPictureDispFromPicture(My.Resources.Sprache_32x32)
            ' Index 14 heads the language popup; its internal name contains a double underscore,
            ' kept as written.
            oButtonDefinition(14) = oControlDefs.AddButtonDefinition(lang.GetText("Mnu_Language"), "GALBEDOR_Mnu__Language", CommandTypesEnum.kQueryOnlyCmdType, ClientID, lang.GetText("Mnu_Settings") & " " & lang.GetText("Mnu_Language"), lang.GetText("Mnu_Settings") & " " & lang.GetText("Mnu_Language"), oStandardIcon, oLargeIcon, ButtonDisplayEnum.kDisplayTextInLearningMode)

#End Region

            'Ribbons hinzufügen
            If FirstTime = True Then
                ' objCol is one shared collection created once per building run. Each popup below
                ' clears it, fills it and passes it to AddPopup, so the order of the Add calls is
                ' the order handed over for that popup.
                objCol = InvApp.TransientObjects.CreateObjectCollection()
                ' Pass 0 fills the Part ribbon and pass 1 the Drawing ribbon with the same
                ' definitions. objRibbonTab, objRibbonPanel and oRibbon are overwritten each pass, so
                ' after the loop they refer to the Drawing ribbon.
                For a = 0 To 1
                    ' Pass 0 takes the Part ribbon and pass 1 the Drawing ribbon, both looked up
                    ' by name.
                    If a = 0 Then
                        oRibbon = oUserInterfaceMgr.Ribbons.Item("Part")
                    Else
                        oRibbon = oUserInterfaceMgr.Ribbons.Item("Drawing")
                    End If
                    ' The tab label is the only part that differs by variant.
                    If misatroVersion = True Then
                        ' The tab label depends on the variant, but the internal name
                        ' "GALBEDOR_MenuPopupCmdBar" is the same in both branches and in both
                        ' ribbons. It must match the name listed at the end.
                        objRibbonTab = oRibbon.RibbonTabs.Add(lang.GetText("title_MISATRO"), "GALBEDOR_MenuPopupCmdBar", ClientID, "", False, False)
                    Else
                        objRibbonTab = oRibbon.RibbonTabs.Add(lang.GetText("title_SK"), "GALBEDOR_MenuPopupCmdBar", ClientID, "", False, False)
                    End If
                    ' Add a panel to the ribbon tab.
                    objRibbonPanel(0) = objRibbonTab.RibbonPanels.Add(lang.GetText("mnu_Berechnung"), "GALBEDOR_mnu_Berechnung", ClientID, "", False)

                    'add buttons to CommandControls
                    objRibbonPanel(0).CommandControls.AddButton(oButtonDefinition1, False, True, "", False) ' Shaftcalculation
                    ' The first two controls of the first panel are plain buttons; after them,
                    ' popups and buttons follow in the order they are added.
                    objRibbonPanel(0).CommandControls.AddButton(oButtonDefinition2, False, True, "", False) ' Roller-Bearings
                    ' Clear must come before each group; without it the previous popup's entries
                    ' would be handed to the next AddPopup as well.
                    objCol.Clear()
                    ' Nine entries go into the gears popup, in this order.
                    objCol.Add(oButtonDefinition53) 'Einzelrad
                    objCol.Add(oButtonDefinition54) 'Einzelrad
                    objCol.Add(oButtonDefinition3) 'Spurgears
                    objCol.Add(oButtonDefinition50) 'Gearrack
                    objCol.Add(oButtonDefinition31) 'Planetary gear train
                    objCol.Add(oButtonDefinition61) 'Gear train 3
                    objCol.Add(oButtonDefinition62) 'Gear train 4
                    objCol.Add(oButtonDefinition43) 'bevel gear
                    objCol.Add(oButtonDefinition44) 'bevel gear
                    ' The head definition supplies the popup's own label and icons; the collection
                    ' supplies its entries.
                    objRibbonPanel(0).CommandControls.AddPopup(oButtonDefinition(1), objCol, False, True)
                    objCol.Clear()
                    objCol.Add(oButtonDefinition4) ' Interference Fit
                    objCol.Add(oButtonDefinition5) ' Feather Key
                    objCol.Add(oButtonDefinition6) 'Involute Splines
                    objCol.Add(oButtonDefinition7) 'Serrated Shaft
                    objCol.Add(oButtonDefinition8) 'Splined Shaft
                    objCol.Add(oButtonDefinition35) 'bolts and pins
                    objCol.Add(oButtonDefinition37) 'clamp - connections
                    objCol.Add(oButtonDefinition65) 'hirth
                    ' Shaft-hub popup with eight entries.
                    objRibbonPanel(0).CommandControls.AddPopup(oButtonDefinition(2), objCol, False, True)
                    ' A plain button placed between two popups.
                    objRibbonPanel(0).CommandControls.AddButton(oButtonDefinition49, False, True, "", False) 'bolt
                    'Springs
                    objCol.Clear()
                    ' Spring popup with two entries.
                    objCol.Add(oButtonDefinition9) ' Compression spring
                    objCol.Add(oButtonDefinition10) ' Extension spring
                    objRibbonPanel(0).CommandControls.AddPopup(oButtonDefinition(3), objCol, False, True)
                    objRibbonPanel(0).CommandControls.AddButton(oButtonDefinition34, False, True, "", False) 'Timingbelt
                    'CalculationTools
                    objCol.Clear()
                    ' Four calculation-tool entries for the oButtonDefinition(4) popup.
                    objCol.Add(oButtonDefinition11) ' Fit Calculation
                    objCol.Add(oButtonDefinition12) ' Shaft Dimension
                    objCol.Add(oButtonDefinition13) 'Hardness Conversion
                    objCol.Add(oButtonDefinition38) 'VDI2230 - bolt
                    objRibbonPanel(0).CommandControls.AddPopup(oButtonDefinition(4), objCol, False, True)


                    ' Second panel, for new-part commands; its internal name ends in Mnu_NewPart.
                    objRibbonPanel(1) = objRibbonTab.RibbonPanels.Add(lang.GetText("Mnu_NewPart"), "GALBEDOR_Mnu_NewPart", ClientID, "", False)
                    'New Parts
                    objCol.Clear()
                    ' Two entries for the single-gear popup.
                    objCol.Add(oButtonDefinition55) 'new gear (externalgear)
                    objCol.Add(oButtonDefinition56) 'new gear (internal gear)
                    objRibbonPanel(1).CommandControls.AddPopup(oButtonDefinition(8), objCol, False, True)
                    objCol.Clear()
                    ' The numbered spur-gear part definitions 15, 16, 32 and 63 go in, in this
                    ' order.
                    objCol.Add(oButtonDefinition15)
                    objCol.Add(oButtonDefinition16)
                    objCol.Add(oButtonDefinition32)
                    objCol.Add(oButtonDefinition63)
                    objRibbonPanel(1).CommandControls.AddPopup(oButtonDefinition(5), objCol, False, True)
                    objCol.Clear()
                    ' Two entries for the gear-rack part popup.
                    objCol.Add(oButtonDefinition51) 'gearrack and pinion
                    objCol.Add(oButtonDefinition52) 'gearrack
                    objRibbonPanel(1).CommandControls.AddPopup(oButtonDefinition(7), objCol, False, True)
                    objCol.Clear()
                    ' The bevel-gear part popup gets two entries.
                    objCol.Add(oButtonDefinition45) 'PartBevelgear1
                    objCol.Add(oButtonDefinition46) 'Partbevelgear2
                    objRibbonPanel(1).CommandControls.AddPopup(oButtonDefinition(0), objCol, False, True)
                    objCol.Clear()
                    ' Connections popup: eight part entries from the involute, serrated, profile
                    ' and Hirth groups.
                    objCol.Add(oButtonDefinition39) 'PartInvolute splines shaft
                    objCol.Add(oButtonDefinition40) 'PartInvolute splines Hub
                    objCol.Add(oButtonDefinition21) 'serrated Shaft
                    objCol.Add(oButtonDefinition22) 'serrated Hub
                    objCol.Add(oButtonDefinition23) 'polygon shaft
                    objCol.Add(oButtonDefinition24) 'polygon Hub
                    objCol.Add(oButtonDefinition66) 'Hirth Workpiece 1
                    objCol.Add(oButtonDefinition67) 'Hirth Workpiece 2
                    objRibbonPanel(1).CommandControls.AddPopup(oButtonDefinition(6), objCol, False, True)
                    ' Placed last in the second panel as a plain button, after all five popups.
                    objRibbonPanel(1).CommandControls.AddButton(oButtonDefinition14, False, True, "", False)

                    ' Third panel, for production data; its internal name ends in Herstelldaten.
                    objRibbonPanel(2) = objRibbonTab.RibbonPanels.Add(lang.GetText("mnu_prodat"), "GALBEDOR_Mnu_Herstelldaten", ClientID, "", False)
                    'Prodat Menu
                    objCol.Clear()
                    ' Five popups follow, and every production-data definition sits in one of
                    ' them; none is added as a plain button.
                    objCol.Add(oButtonDefinition57) 'prodat - Gear external parallel teeth
                    objCol.Add(oButtonDefinition58) 'prodat - gear internal parallel teeth
                    objRibbonPanel(2).CommandControls.AddPopup(oButtonDefinition(9), objCol, False, True)
                    objCol.Clear()
                    ' Numbered gear entries 19, 20, 33 and 64.
                    objCol.Add(oButtonDefinition19) 'prodat - spurgear 1
                    objCol.Add(oButtonDefinition20) 'prodat - spurgear 2
                    objCol.Add(oButtonDefinition33) 'prodat - gear 3
                    objCol.Add(oButtonDefinition64) 'prodat - gear 4
                    objRibbonPanel(2).CommandControls.AddPopup(oButtonDefinition(10), objCol, False, True)
                    objCol.Clear()
                    ' Gear-rack pair.
                    objCol.Add(oButtonDefinition59) 'prodat - gearrackpinion
                    objCol.Add(oButtonDefinition60) 'prodat - gear Rack
                    objRibbonPanel(2).CommandControls.AddPopup(oButtonDefinition(11), objCol, False, True)
                    objCol.Clear()
                    ' Bevel-gear pair.
                    objCol.Add(oButtonDefinition47) 'prodat - bevelgear 1
                    objCol.Add(oButtonDefinition48) 'prodat - bevelgear 2
                    objRibbonPanel(2).CommandControls.AddPopup(oButtonDefinition(12), objCol, False, True)
                    objCol.Clear()
                    ' Four entries mixing the involute-spline and Hirth production-data commands.
                    objCol.Add(oButtonDefinition41) 'prodat - involutesplines shaft
                    objCol.Add(oButtonDefinition42) 'prodat - involutesplines hub
                    objCol.Add(oButtonDefinition68) 'prodat - Hirth Workpiece 1
                    objCol.Add(oButtonDefinition69) 'prodat - Hirth Workpiece 2
                    objRibbonPanel(2).CommandControls.AddPopup(oButtonDefinition(13), objCol, False, True)

                    ' Fourth panel; its label joins the settings and help texts with a slash.
                    objRibbonPanel(3) = objRibbonTab.RibbonPanels.Add(lang.GetText("Mnu_Settings") & "/" & lang.GetText("Mnu_Help"), "GALBEDOR_Mnu_Help", ClientID, "", False)

                    'PanelHilfe
                    If Not misatroVersion = True Then
                        ' Kept under the same condition as the creation of oButtonDefinition25, so
                        ' the button is only added when that field was set during this call.
                        objRibbonPanel(3).CommandControls.AddButton(oButtonDefinition25, False, True, "") 'Userdata
                    End If
                    ' The options button is added in both variants.
                    objRibbonPanel(3).CommandControls.AddButton(oButtonDefinition36, False, True, "") 'options
                    ' Language popup with the German and English definitions.
                    objCol.Clear()
                    objCol.Add(oButtonDefinition26)
                    objCol.Add(oButtonDefinition27)
                    objRibbonPanel(3).CommandControls.AddPopup(oButtonDefinition(14), objCol, False, True)
                    ' About and help buttons are added for both variants; their definitions were
                    ' created with variant-specific labels above.
                    objRibbonPanel(3).CommandControls.AddButton(oButtonDefinition28, False, True, "") 'about
                    objRibbonPanel(3).CommandControls.AddButton(oButtonDefinition29, False, True, "") 'eAOnlinehelp

                    ' Visible and Active are set inside the loop, so each of the two ribbons shows
                    ' and selects its own copy of the tab.
                    objRibbonTab.Visible = True
                    objRibbonTab.Active = True
                Next

                ' After the loop, strtemp(0) is overwritten with the tab's internal name, making
                ' strtemp a one-element name list; the text must equal the name used in
                ' RibbonTabs.Add.
                strtemp(0) = "GALBEDOR_MenuPopupCmdBar"
                ' Assigning the list to both environments lets the tab appear in the part and
                ' drawing environments in addition to their own tabs.
                oPartEnv.AdditionalVisibleRibbonTabs = strtemp
                oDrawingEnv.AdditionalVisibleRibbonTabs = strtemp
            End If

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Release objects.
            If Not (oUserInterfaceMgr Is Nothing) Then
                ' ReleaseComObject drops this method's runtime wrapper reference; the variable is
                ' then set to Nothing so it no longer points at a released wrapper.
                Marshal.ReleaseComObject(oUserInterfaceMgr)
                oUserInterfaceMgr = Nothing
            End If

            ' Only the last icon pair assigned above is still held by these variables; here both
            ' come from the language popup head, so neither is Nothing when all definitions
            ' succeeded.
            If Not (oStandardIcon Is Nothing) Then
                Marshal.ReleaseComObject(oStandardIcon)
                oStandardIcon = Nothing
            End If

            If Not (oLargeIcon Is Nothing) Then
                Marshal.ReleaseComObject(oLargeIcon)
                oLargeIcon = Nothing
            End If

            ' Releases a wrapper for every item in the host's ControlDefinitions collection, not
            ' only the ones created here, indexing from 1 up to Count; with Count 0 the loop body
            ' does not run. Example: Count 3 releases items 1, 2 and 3.
            If Not (oControlDefs Is Nothing) Then
                For a = 1 To oControlDefs.Count
                    ' Each Item call fetches the definition again through the collection before
                    ' releasing it; an error raised here is skipped like any other in this method.
                    Marshal.ReleaseComObject(oControlDefs.Item(a))
                Next
                ' Only the local is cleared; the class-level definition fields keep their own
                ' references.
                oControlDefs = Nothing
            End If

            If Not (oRibbon Is Nothing) Then
                ' oRibbon holds only the Drawing ribbon at this point. It stays Nothing when FirstTime
                ' is False, so this block is then skipped.
                Marshal.ReleaseComObject(oRibbon)
                oRibbon = Nothing
            End If

        End Sub

#End Region

    End Class

End Namespace
