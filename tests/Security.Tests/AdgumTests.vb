Imports ADGUM

''' <summary>ADDGUM as the program loads it, against users and groups made on the server.</summary>
Public Class AdgumTests

    ''' <summary>
    ''' Show raises the form's Load event, so the user and group lists are filled before the test
    ''' looks at them; each caller disposes the form with Using.
    ''' </summary>
    Private Shared Function Start() As ADDGUM
        Dim form As New ADDGUM
        form.Show()
        Return form
    End Function

    ''' <summary>
    ''' Clears the selection before selecting the given keys, so with no keys the list ends up with
    ''' nothing selected. Items(key) finds an item by its Name, and the lookup ignores case; a key
    ''' with no item gives Nothing, so setting Selected fails.
    ''' </summary>
    Private Shared Sub SelectOnly(ByVal list As ListView, ParamArray keys() As String)
        list.SelectedItems.Clear()
        For Each key As String In keys
            list.Items(key).Selected = True
        Next
    End Sub

    <Fact>
    Public Sub UserListShowsUsersWithDescriptionsAndDisabledOnesInRed()
        OnUi(Sub()
            Dim user As String = NewUser("Disabled tester")
            Using form As ADDGUM = Start()
                Dim item As ListViewItem = form.UserList.Items(user)
                Assert.Equal("Disabled tester", item.SubItems(1).Text)
                ' A newly made user is expected to start disabled and to be shown in red, while
                ' the built-in administrator account is expected to be enabled.
                Assert.Equal(Color.Red, item.ForeColor)
                Assert.NotEqual(Color.Red, form.UserList.Items("administrator").ForeColor)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub GroupListShowsEveryGroupWithItsDescription()
        OnUi(Sub()
            Dim group As String = NewGroup("Testers")
            Using form As ADDGUM = Start()
                Assert.Equal("Testers", form.GroupList.Items(group).SubItems(1).Text)
                ' Relies on the standard description that the server gives its built-in Domain
                ' Users group.
                Assert.Equal("All domain users", form.GroupList.Items("Domain Users").SubItems(1).Text)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub OneSelectedUserShowsItsGroupsWithThePrimaryInBoldAndSeveralDisableTheList()
        OnUi(Sub()
            Dim group As String = NewGroup()
            Dim user As String = NewUser("", group)
            Dim other As String = NewUser("")
            Using form As ADDGUM = Start()
                SelectOnly(form.UserList, user)
                Assert.True(form.UsersGroup.Enabled)
                ' The item names are sorted before they are compared. The expected array therefore
                ' holds only if the new group's lowercased name sorts after "domain users".
                Assert.Equal({"domain users", group.ToLowerInvariant()}, From i As ListViewItem In form.UsersGroup.Items Select i.Name Order By Name)
                ' Domain Users is a fresh user's primary group, so it is the one shown in bold.
                Assert.True(form.UsersGroup.Items("domain users").Font.Bold)
                Assert.False(form.UsersGroup.Items(group).Font.Bold)
                ' With two users selected, the membership list is both disabled and emptied.
                SelectOnly(form.UserList, user, other)
                Assert.False(form.UsersGroup.Enabled)
                Assert.Equal(0, form.UsersGroup.Items.Count)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub DroppingGroupsOnTheMembershipsAddsTheUserSkippingGroupsItIsIn()
        OnUi(Sub()
            Dim member As String = NewGroup()
            Dim added As String = NewGroup()
            Dim user As String = NewUser("", member)
            Using form As ADDGUM = Start()
                SelectOnly(form.UserList, user)
                SelectOnly(form.UsersGroup, "domain users")
                ' Drop builds drag arguments whose source is the given list. A drag from the
                ' membership list onto itself must get no drop effect.
                Dim own As DragEventArgs = Drop(form.UsersGroup)
                Raise(form.UsersGroup, "OnDragEnter", own)
                Raise(form.UsersGroup, "OnDragOver", own)
                Assert.Equal(DragDropEffects.None, own.Effect)
                ' Both groups are dropped at once. The group the user is already in is skipped,
                ' and an empty status shows that no error was reported.
                SelectOnly(form.GroupList, member, added)
                form.StatusLabel.Text = ""
                Raise(form.UsersGroup, "OnDragDrop", Drop(form.GroupList))
                Assert.Equal("", form.StatusLabel.Text)
                ' The member attribute is read back from the server and holds the user's DN under
                ' the Users container, in that exact form.
                Assert.Equal({$"CN={user},{Users}"}, Values(added, "member"))
                Assert.True(form.UsersGroup.Items.ContainsKey(added))
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub DroppingMembershipsOnTheGroupListRemovesTheUser()
        OnUi(Sub()
            Dim group As String = NewGroup()
            Dim user As String = NewUser("", group)
            Using form As ADDGUM = Start()
                SelectOnly(form.UserList, user)
                SelectOnly(form.UsersGroup, group.ToLowerInvariant())
                ' A drag from the group list onto itself is refused, just as on the membership
                ' list.
                Dim own As DragEventArgs = Drop(form.GroupList)
                Raise(form.GroupList, "OnDragEnter", own)
                Raise(form.GroupList, "OnDragOver", own)
                Assert.Equal(DragDropEffects.None, own.Effect)
                Raise(form.GroupList, "OnDragDrop", Drop(form.UsersGroup))
                ' After the drop, the server shows no members left in the group, and the
                ' membership list no longer has that group.
                Assert.Empty(Values(group, "member"))
                Assert.False(form.UsersGroup.Items.ContainsKey(group))
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickingAMembershipAndAnsweringYesMakesItThePrimaryGroup()
        OnUi(Sub()
            Dim group As String = NewGroup()
            Dim user As String = NewUser("", group)
            Using form As ADDGUM = Start()
                SelectOnly(form.UserList, user)
                SelectOnly(form.UsersGroup, group.ToLowerInvariant())
                Dim question As String = Nothing
                ' The handler must be set before the double click that opens the question. It
                ' answers Yes and keeps the question's text for the assertion below.
                OnNextDialog(Sub(dialog) question = Click(dialog, "Yes"))
                Raise(form.UsersGroup, "OnDoubleClick", EventArgs.Empty)
                Assert.Contains($"Set '{group}' group as primary group for user '{user}'?", question)
                ' primaryGroupID holds only the group's RID, the last part of its SID, so it is
                ' compared with Rid(group).
                Assert.Equal(Rid(group), Values(user, "primaryGroupID").Single())
                Assert.True(form.UsersGroup.Items(group).Font.Bold)
            End Using
        End Sub)
    End Sub

    ''' <summary>
    ''' Takes the RID from the group's SID. For example, S-1-5-21-1-2-3-1105 is split on "-" and
    ''' gives "1105".
    ''' </summary>
    Private Shared Function Rid(ByVal group As String) As String
        Using context As New DirectoryServices.AccountManagement.PrincipalContext(DirectoryServices.AccountManagement.ContextType.Domain)
            Return DirectoryServices.AccountManagement.GroupPrincipal.FindByIdentity(context, group).Sid.Value.Split("-"c).Last()
        End Using
    End Function

    <Fact>
    Public Sub TheGroupMenuSetsThePrimaryGroupOfTheSelectedUsersOrSaysWhatToSelect()
        OnUi(Sub()
            Dim group As String = NewGroup()
            Dim first As String = NewUser("", group)
            Dim second As String = NewUser("", group)
            Using form As ADDGUM = Start()
                SelectOnly(form.UserList, first, second)
                SelectOnly(form.GroupList, group)
                ' One group with two selected users sets the primary group of both users.
                form.SetPrimaryGroupForSelectedUsersToolStripMenuItem.PerformClick()
                Assert.Equal(Rid(group), Values(first, "primaryGroupID").Single())
                Assert.Equal(Rid(group), Values(second, "primaryGroupID").Single())

                ' With two groups selected, the menu reports the group error. With no user
                ' selected and one group, it reports the user error.
                SelectOnly(form.GroupList, group, "Domain Users")
                form.SetPrimaryGroupForSelectedUsersToolStripMenuItem.PerformClick()
                Assert.Equal("Select only one group", form.StatusLabel.Text)
                SelectOnly(form.UserList)
                SelectOnly(form.GroupList, group)
                form.SetPrimaryGroupForSelectedUsersToolStripMenuItem.PerformClick()
                Assert.Equal("Select at least one user", form.StatusLabel.Text)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub APrimaryGroupTheUserIsNotInIsRefusedOnTheStatusBar()
        OnUi(Sub()
            Dim group As String = NewGroup()
            Dim user As String = NewUser("")
            Using form As ADDGUM = Start()
                form.StatusLabel.Text = ""
                ' The user is not in the group, so the change is refused on the status bar.
                ' primaryGroupID keeps 513, the well-known RID of Domain Users.
                form.SetPrimaryGroup(user, group)
                Assert.NotEqual("", form.StatusLabel.Text)
                Assert.Equal("513", Values(user, "primaryGroupID").Single())
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub ToogleStatusEnablesOrDisablesTheSelectedUsersAndDisableDisables()
        OnUi(Sub()
            Dim user As String = NewUser("")
            Using form As ADDGUM = Start()
                SelectOnly(form.UserList, user)
                form.ToogleStatusToolStripMenuItem.PerformClick()
                ' Bit 2 of userAccountControl is the disable flag. Clearing it, starting from a
                ' disabled new user, means the toggle enabled the user, and the red colour is
                ' gone.
                Assert.Equal(0, CInt(Values(user, "userAccountControl").Single()) And 2)
                Assert.NotEqual(Color.Red, form.UserList.Items(user).ForeColor)
                ' Selecting in the group list is expected to disable the membership list, even
                ' though a user is still selected.
                SelectOnly(form.GroupList, "Domain Users")
                Assert.False(form.UsersGroup.Enabled)
                ' Disable is called twice, and the bit is still set afterwards, so Disable does
                ' not toggle.
                form.Disable(user)
                form.Disable(user)
                Assert.Equal(2, CInt(Values(user, "userAccountControl").Single()) And 2)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub TheStatusBarGivesHintsWhileSelectingAndDraggingAndCaughtErrors()
        OnUi(Sub()
            Dim group As String = NewGroup()
            Dim user As String = NewUser("", group)
            Using form As ADDGUM = Start()
                SelectOnly(form.UserList, user)
                SelectOnly(form.GroupList, "Domain Admins")
                ' Selecting a user and a group shows the drag hint. Entering the membership list
                ' with a drag from the group list replaces it, and leaving brings the hint back.
                Assert.Equal($"Drag 'Domain Admins' group to Group Membership list to make user '{user}' member of 'Domain Admins' group.", form.StatusLabel.Text)
                Raise(form.UsersGroup, "OnDragEnter", Drop(form.GroupList))
                Assert.Equal($"Make selected user '{user}' member of selected group 'Domain Admins'.", form.StatusLabel.Text)
                Raise(form.UsersGroup, "OnDragLeave", EventArgs.Empty)
                Assert.StartsWith("Drag 'Domain Admins'", form.StatusLabel.Text)

                SelectOnly(form.UsersGroup, group.ToLowerInvariant())
                ' A left click on a membership shows the double-click hint. A drag from the
                ' memberships onto the group list shows the remove hint.
                Raise(form.UsersGroup, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                Assert.Equal($"Double click to set selected group as the primary group for user '{user}'.", form.StatusLabel.Text)
                Raise(form.GroupList, "OnDragEnter", Drop(form.UsersGroup))
                Assert.Equal($"Remove user '{user}' from '{group}' group.", form.StatusLabel.Text)

                ' An unknown group makes the add fail with a null reference, and its message goes
                ' to the status bar. TrimEnd lets the check pass whether or not the message ends
                ' with a period.
                form.AddUserToGroup(user, "no such group")
                Assert.Equal("Object reference not set to an instance of an object", form.StatusLabel.Text.TrimEnd("."c))
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub WithNoDomainTheMachineStoreIsUsedAndWithoutThatTheFormCloses()
        OnUi(Sub()
            ' AD_DOMAIN is saved so that Finally can restore it for later tests, which need the
            ' domain.
            Dim domain As String = Environment.GetEnvironmentVariable("AD_DOMAIN")
            Try
                ' With no domain set, the form falls back to this machine's store. The expected
                ' "root" group is read from the group file, and the user list is expected to stay
                ' empty.
                Environment.SetEnvironmentVariable("AD_DOMAIN", Nothing)
                Using form As ADDGUM = Start()
                    Assert.True(form.GroupList.Items.ContainsKey("root"))
                    Assert.Equal(0, form.UserList.Items.Count)
                End Using

                ' With the store's folder missing, the machine context cannot be made. The form
                ' reports this in a message box and then closes, so it is no longer visible.
                Environment.SetEnvironmentVariable("AD_MACHINE_ETC", "/nonexistent")
                Dim message As String = Nothing
                OnNextDialog(Sub(dialog) message = Click(dialog, "OK"))
                Using form As ADDGUM = Start()
                    Assert.StartsWith("Cannot get principal context. ", message)
                    Assert.False(form.Visible)
                End Using
            Finally
                Environment.SetEnvironmentVariable("AD_DOMAIN", domain)
                Environment.SetEnvironmentVariable("AD_MACHINE_ETC", Nothing)
            End Try
        End Sub)
    End Sub

End Class
