Imports System.Threading
Imports TRManager

''' <summary>
''' Drives the manager's forms as a user would, each test on an STA thread with its own message
''' loop, either through OnUi or, for the splash, on a thread that runs Application.Run itself.
''' Start and Choose both queue an answer with OnNextDialog before the step that opens a modal
''' dialog, because that step blocks until the dialog closes and the answer then runs from a timer
''' inside the dialog's loop. ManagerForm comes from the My.Forms default instance, so each Start
''' after a Close gets a new form. The settings file stays on disk between starts, and the restart
''' test depends on that.
''' </summary>
Public Class TRManagerTests

    <Fact>
    Public Sub SplashShowsVersionAndProgressFromAnotherThreadLowersMaximumForNonAdministratorsAndCloses()
        ' splash is set on the UI thread and read here only after shown is signalled, so the
        ' asserts below see a created form.
        Dim splash As SplashScreen = Nothing
        Dim shown As New ManualResetEventSlim
        Dim ui As New Thread(Sub()
                                 splash = New SplashScreen
                                 AddHandler splash.Shown, Sub() shown.Set()
                                 Application.Run(splash)
                             End Sub)
        ui.Start()
        ' Wait returns False after 30 seconds without Shown, which fails the test instead of
        ' hanging it.
        Assert.True(shown.Wait(30000))
        Assert.Equal("Version 1.0", splash.VersionLabel.Text)
        Assert.Equal(20, splash.ProgressBar.Maximum)
        ' These three calls come from the test thread, not the splash's own thread, so they
        ' exercise the cross-thread path the test's name promises.
        splash.DisplayProgress("Reading settings")
        splash.PerformProgress()
        ' The test's name ties the drop from 20 to 19 to non-administrators, so the expected value
        ' assumes the tests run without administrator rights.
        splash.SetMaximum()
        Assert.Equal("Reading settings", splash.ProgressLabel.Text)
        Assert.Equal(1, splash.ProgressBar.Value)
        Assert.Equal(19, splash.ProgressBar.Maximum)
        splash.CloseSplash()
        ' A successful Join shows that CloseSplash ended Application.Run on the splash's thread.
        Assert.True(ui.Join(30000))
    End Sub

    <Fact>
    Public Sub PinDialogStaysOpenOnTheHintHandsThePinToManagerFormAndEscapeCancels()
        OnUi(Sub()
                 Using dialog As New PIN("")
                     dialog.Show()
                     ' The prompt is still empty here, so OK only shows the hint and the dialog is
                     ' expected to stay visible.
                     dialog.OK_Button.PerformClick()
                     Assert.True(dialog.Visible)
                     ' The spaces around the PIN check that it reaches ManagerForm trimmed.
                     dialog.PromptText.Text = " 1234 "
                     dialog.OK_Button.PerformClick()
                     Assert.Equal("1234", TRManager.My.MyProject.Forms.ManagerForm.PIN)
                     Assert.Equal(DialogResult.OK, dialog.DialogResult)
                 End Using
                 Using dialog As New PIN("")
                     dialog.Show()
                     ' Escape is raised through the protected OnKeyDown, the same way a key press
                     ' would reach it.
                     Raise(dialog, "OnKeyDown", New KeyEventArgs(Keys.Escape))
                     Assert.Equal(DialogResult.Cancel, dialog.DialogResult)
                 End Using
             End Sub)
    End Sub

    ''' <summary>Starts the manager as the program does, answering the PIN dialog.</summary>
    Private Shared Function Start(ByVal pin As String) As ManagerForm
        Dim form As ManagerForm = TRManager.My.MyProject.Forms.ManagerForm
        ' The answer is queued before Show, because Show is expected to open the PIN dialog and
        ' wait for it; "Set" is that dialog's button text.
        OnNextDialog(Sub(dialog)
                         CType(dialog, PIN).PromptText.Text = pin
                         Click(dialog, "Set")
                     End Sub)
        form.Show()
        Return form
    End Function

    ''' <summary>Opens a field's selector, ticks the items given, closes it with Enter and tells what it showed ticked.</summary>
    Private Shared Function Choose(ByVal field As TextBox, ParamArray tick() As String) As String
        ' ticked is read before anything is ticked, so the result is what the selector showed on
        ' opening, which lets a later call check what a field kept.
        Dim ticked As String = Nothing
        OnNextDialog(Sub(selector)
                         Dim list As CheckedListBox = selector.Controls.OfType(Of CheckedListBox).Single()
                         ticked = String.Join("; ", list.CheckedItems.Cast(Of String))
                         ' The selector must open directly below the field at the field's width;
                         ' otherwise the sentinel text makes the caller's assertion fail.
                         If selector.Location <> field.PointToScreen(New Point(0, field.Height)) OrElse selector.Width <> field.Width Then ticked = "not under the field"
                         For Each item As String In tick
                             ' An item that is not listed gives an IndexOf of -1, SetItemChecked
                             ' then throws, and the test fails.
                             list.SetItemChecked(list.Items.IndexOf(item), True)
                         Next
                         Raise(selector, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                     End Sub)
        ' The click opens the selector and blocks until the queued answer closes it with Enter.
        Raise(field, "OnClick", EventArgs.Empty)
        Return ticked
    End Function

    <Fact>
    Public Sub EachFieldTakesItsSelectorsChoiceKeptUnderThePinAcrossARestart()
        OnUi(Sub()
                 Dim form As ManagerForm = Start("1234")
                 ' Deleting the settings first means the first selector starts with nothing
                 ' ticked, which the empty string expects.
                 IO.File.Delete(form.SettingsFile)
                 Assert.Equal("", Choose(form.ADGroups, "Domain Users", "Domain Guests"))
                 ' A separate CASelector supplies the first listed CA, so the test fixes no CA
                 ' name.
                 Dim ca As String = CStr(New CASelector(New List(Of String), Point.Empty, 200).CAList.Items(0))
                 Choose(form.TrustedCAs, ca)
                 Choose(form.CoAPodKeys, "NAS-Port", "User-Name")
                 ' Both fields list their choices in the selector's order, not the order they were
                 ' ticked in: "Domain Users" then "Domain Guests" became "Domain Guests; Domain
                 ' Users".
                 Assert.Equal("Domain Guests; Domain Users", form.ADGroups.Text)
                 Assert.Equal("User-Name; NAS-Port", form.CoAPodKeys.Text)
                 form.Close()

                 ' The second start reads the file back with the same PIN.
                 form = Start("1234")
                 Assert.Equal("Domain Guests; Domain Users", form.ADGroups.Text)
                 Assert.Equal(ca, form.TrustedCAs.Text)
                 ' Passing no ticks returns what each selector shows ticked, so the saved choices
                 ' must come back pre-ticked.
                 Assert.Equal("Domain Guests; Domain Users", Choose(form.ADGroups))
                 Assert.Equal(ca, Choose(form.TrustedCAs))
                 Assert.Equal("User-Name; NAS-Port", Choose(form.CoAPodKeys))
                 form.Close()

                 ' A different PIN leaves every field empty and reports a settings error.
                 form = Start("4321")
                 Assert.Equal({"", "", ""}, {form.ADGroups.Text, form.TrustedCAs.Text, form.CoAPodKeys.Text})
                 Assert.StartsWith("Cannot read the settings. ", form.StatusLabel.Text)
                 form.Close()

                 ' Starting again with the right PIN still restores the groups, so the run with
                 ' the wrong PIN left the saved file readable.
                 form = Start("1234")
                 Assert.Equal("Domain Guests; Domain Users", form.ADGroups.Text)
                 form.Close()
             End Sub)
    End Sub

    <Fact>
    Public Sub DomainListOffersTheComputersDomainAndThisMachineForTheGroupSelector()
        OnUi(Sub()
                 Dim form As ManagerForm = Start("1234")
                 ' The first entry is the computer's domain, and its value is True.
                 Assert.Equal(Domain, form.DomainList.SelectedText)
                 Assert.Equal(True, form.DomainList.SelectedValue)
                 ' The second entry stands for this machine, and its value is False.
                 form.DomainList.SelectedIndex = 1
                 Assert.Equal(False, form.DomainList.SelectedValue)
                 ' With the machine chosen, the selector lists local groups such as root.
                 Choose(form.ADGroups, "root")
                 Assert.Equal("root", form.ADGroups.Text)
                 form.Close()
             End Sub)
    End Sub

    <Fact>
    Public Sub ADGroupSelectorTicksLowercasedChoicesAndShowsWhyItCannotList()
        OnUi(Sub()
                 ' "domain users" is preselected in lower case and ticks the listed "Domain
                 ' Users", while the mixed-case "Domain Admins" is listed but left unticked.
                 Using selector As New ADGroupSelector(New List(Of String) From {"domain users", "Domain Admins"}, Point.Empty, 200, Domain, True)
                     Assert.Equal("", selector.ErrorMsg)
                     Assert.Equal({"Domain Users"}, selector.ADGroupList.CheckedItems.Cast(Of String))
                     Assert.Contains("Domain Admins", selector.ADGroupList.Items.Cast(Of String))
                 End Using
                 ' An unresolvable domain leaves the list empty and puts the reason in ErrorMsg.
                 Using selector As New ADGroupSelector(New List(Of String), Point.Empty, 200, "nowhere.invalid", True)
                     Assert.NotEqual("", selector.ErrorMsg)
                     Assert.Equal(0, selector.ADGroupList.Items.Count)
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub SelectorsCloseWithOkOnEnterAndCancelOnEscape()
        OnUi(Sub()
                 ' Each selector is shown and closed with Escape, which must set Cancel.
                 For Each selector As Form In {New ADGroupSelector(New List(Of String), Point.Empty, 200, Domain, True),
                                               New CASelector(New List(Of String), Point.Empty, 200),
                                               New CoAPodKeySelector(New List(Of String), Point.Empty, 200)}
                     selector.Show()
                     Raise(selector, "OnKeyDown", New KeyEventArgs(Keys.Escape))
                     Assert.Equal(DialogResult.Cancel, selector.DialogResult)
                 Next
                 ' "nas-port" does not match the listed "NAS-Port", so Enter returns only
                 ' "User-Name", whose case matches exactly.
                 Using selector As New CoAPodKeySelector(New List(Of String) From {"User-Name", "nas-port"}, Point.Empty, 200)
                     selector.Show()
                     Raise(selector, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                     Assert.Equal(DialogResult.OK, selector.DialogResult)
                     Assert.Equal({"User-Name"}, selector.ReturnItems)
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub ComboBoxCustomDrawsItemsInTheirColourOrYellowWhenSelected()
        OnUi(Sub()
                 ' The combo is never shown; OnDrawItem is raised by hand so that it paints into
                 ' the bitmap.
                 Using combo As New ComboBoxCustom, image As New Bitmap(120, 20), g As Graphics = Graphics.FromImage(image)
                     ' The first item carries its own colour, red; the second item uses the
                     ' two-argument form.
                     combo.Items.Add(New ComboBoxItem("WWWW", True, Color.Red))
                     combo.Items.Add(New ComboBoxItem("machine", False))
                     ' With no selection, SelectedValue is Nothing and SelectedText is empty.
                     Assert.Null(combo.SelectedValue)
                     Assert.Equal("", combo.SelectedText)
                     combo.SelectedIndex = 1
                     Assert.Equal("machine", combo.SelectedText)
                     Assert.Equal(False, combo.SelectedValue)
                     For Each state In {DrawItemState.None, DrawItemState.Selected}
                         g.Clear(Color.Black)
                         ' Item 0 is drawn over a black bitmap, so any red or yellow pixel found
                         ' must come from the drawing.
                         Raise(combo, "OnDrawItem", New DrawItemEventArgs(g, combo.Font, New Rectangle(0, 0, 120, 20), 0, state))
                         Dim colour As Color = If(state = DrawItemState.None, Color.Red, Color.Yellow)
                         ' Every pixel is searched, so the assertion holds wherever the text lands
                         ' in the rectangle.
                         Assert.Contains(colour.ToArgb(), From x In Enumerable.Range(0, 120) From y In Enumerable.Range(0, 20) Select image.GetPixel(x, y).ToArgb())
                     Next
                 End Using
             End Sub)
    End Sub

End Class
