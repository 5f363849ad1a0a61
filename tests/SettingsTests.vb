Imports System.IO
Imports System.Reflection

Public Class SettingsTests
    ''' <summary>
    ''' Single throws unless exactly one open form has type T, so each call also checks that the
    ''' menu command opened one such form and no duplicate.
    ''' </summary>
    Private Shared Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    <Fact>
    Public Sub UserDataTickedPermanentIsSavedForTheNextStart()
        Using addIn As New AddIn()
            addIn.Run("GALBEDOR_mnu_Userdata")
            Dim form = OpenForm(Of Userdata)()
            Assert.Equal(lang.GetText("txt_Benutzer"), form.Label1.Text)
            form.Text1.Text = "anna"
            form.Text2.Text = "secret"
            ' Ticking Check1 is what makes the credentials last: the second AddIn, started with
            ' keepSettings, must read "anna" and "secret" back from the settings.
            form.Check1.Checked = True
            form.OKButton.PerformClick()
            ' bUserdata must be False once OK has closed the form, so the form's open flag is
            ' reset on the OK path.
            Assert.False(bUserdata)
        End Using
        ' Clearing the shared user field before the restart means the asserted value can only come
        ' from the saved settings, not from leftover state.
        user = ""
        Using addIn As New AddIn(keepSettings:=True)
            Assert.Equal("anna", user)
            Assert.Equal("secret", password)
        End Using
    End Sub

    <Fact>
    Public Sub EnterInUserDataTakesTheEnteredCredentials()
        Using addIn As New AddIn()
            addIn.Run("GALBEDOR_mnu_Userdata")
            Dim form = OpenForm(Of Userdata)()
            form.Text1.Text = "berta"
            form.Text2.Text = "geheim"
            form.ActiveControl = form.Text2
            ' ProcessDialogKey is protected, so reflection calls it with Enter while Text2 has
            ' focus, as a key press would; the credentials must then be taken without clicking OK.
            GetType(Form).GetMethod("ProcessDialogKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {Keys.Enter})
            Assert.Equal({"berta", "geheim"}, {user, password})
            Assert.False(bUserdata)
        End Using
    End Sub

    <Fact>
    Public Sub OptionsRejectAnAccuracyThatIsNoNumberAndSaveTheRest()
        Using addIn As New AddIn()
            addIn.Run("GALBEDOR_mnu_Options")
            Dim form = OpenForm(Of FrmOptions)()
            ' The private LostFocus handler is fetched once and invoked directly, as leaving the
            ' field would do, so the field's check runs on each new text.
            Dim lostFocus = GetType(FrmOptions).GetMethod("TfAccuracy_LostFocus", BindingFlags.NonPublic Or BindingFlags.Instance)
            form.tfAccuracy.Text = "fein"
            lostFocus.Invoke(form, {form, EventArgs.Empty})
            ' "fein" is not a number, so the handler puts 0.1 in its place.
            Assert.Equal("0.1", form.tfAccuracy.Text)
            ' The restart expects 0.05, so this comma form must be accepted as a decimal number
            ' and not replaced.
            form.tfAccuracy.Text = "0,05"
            lostFocus.Invoke(form, {form, EventArgs.Empty})
            form.cbUseToothCount.Checked = True
            form.tfToothCount.Text = "3"
            form.cbPunkteVerbinden.SelectedIndex = 1
            form.cbShowSurface.Checked = True
            form.OKButton.PerformClick()
        End Using
        Using addIn As New AddIn(keepSettings:=True)
            Assert.Equal({0.05, 3, 1}, {accuracy, toothCount, connectionType})
            Assert.True(useToothCount And showSurface)
        End Using
    End Sub

    <Fact>
    Public Sub EnglishIsSavedAndPressedAndTheNextStartSpeaksIt()
        ' Dialogs collects the message texts shown while it lives, and Single requires that
        ' switching language showed exactly one message.
        Using dialogs As New Dialogs(), addIn As New AddIn()
            addIn.Run("GALBEDOR_mnu_English")
            Assert.Equal(lang.GetText("msg_changLangE"), dialogs.Texts.Single())
            Dim definitions = addIn.App.CommandManager.ControlDefinitions
            ' Only the English button stays pressed, so the two language buttons act as a pair.
            Assert.True(definitions.Item("GALBEDOR_mnu_English").Pressed)
            Assert.False(definitions.Item("GALBEDOR_mnu_German").Pressed)
        End Using
        Using addIn As New AddIn(keepSettings:=True)
            ' After the restart the shaft button's label is English, so the language choice was
            ' saved and is read at start.
            Assert.Equal("Shaft", addIn.App.CommandManager.ControlDefinitions.Item("GALBEDOR_mnuShaft").DisplayName)
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionOnce()
        Using addIn As New AddIn()
            addIn.Run("GALBEDOR_mnu_About")
            ' The second run must not open another About form, or OpenForm's Single would throw.
            addIn.Run("GALBEDOR_mnu_About")
            Dim form = OpenForm(Of About)()
            Assert.Equal("Version 9.6 (10/2023)", form.lblVersion.Text)
            form.Close()
            Assert.False(bAbout)
        End Using
    End Sub

    <Fact>
    Public Sub HelpOpensTheHelpAddressOrInTheMisatroVersionTheManual()
        Using addIn As New AddIn()
            addIn.Run("GALBEDOR_mnu_eAOnlineHelp")
            ' Started returns what was handed to xdg-open, so help opens the configured help
            ' address rather than a file.
            Assert.Equal("http://localhost/help/index.html", AddIn.Started("xdg-open"))
        End Using
        ' The settings file is edited between starts to add misatroVersion="true" behind the temp
        ' attribute; the next start must read it and send help to the manual instead.
        File.WriteAllText(AddIn.SettingsFile, File.ReadAllText(AddIn.SettingsFile).Replace("temp=""""", "temp="""" misatroVersion=""true"""))
        Using addIn As New AddIn(keepSettings:=True)
            addIn.Run("GALBEDOR_mnu_eAOnlineHelp")
            Assert.Equal("MISATRO/help/de/MISATROHandbuch.pdf", AddIn.Started("xdg-open"))
        End Using
    End Sub
End Class
