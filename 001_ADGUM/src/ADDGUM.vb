' Lists directory user accounts and groups in three list views, and lets the operator change
' memberships, primary groups and enabled state by drag and drop, by double click and from menu
' items. Load opens a domain principal context, or the local machine's if that fails, then fills
' the user and group lists and selects the first user, which fills the membership pane. Dragging
' groups from the group list onto the membership pane adds the selected user to them. Dragging
' memberships back onto the group list removes them, and each change reloads the pane. Primary
' group names come from raw LDAP searches and are kept in a concurrent dictionary that both the
' lookup and SetPrimaryGroup use, and most errors end up as one line in the status label.
Imports System.DirectoryServices.AccountManagement
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Text.RegularExpressions

Public Class ADDGUM

#Region "Listview Classes"
    ''' <summary>
    ''' Turns on native list-view extended styles by sending window messages straight to the
    ''' control's handle.
    ''' </summary>
    Public Class ListViewHelper
        ''' <summary>
        ''' The private constructor keeps the class from being instantiated; callers use its shared
        ''' members.
        ''' </summary>
        Private Sub New()

        End Sub
        Public Shared Sub EnableDoubleBuffer(ByVal control As Control)
            ' Reading the current extended style first keeps any styles already set.
            Dim styles As ListViewExtendedStyles = CType(SendMessage(control.Handle, ListViewMessages.GetExtendedStyle, 0, 0), ListViewExtendedStyles)
            ' With GridLines and FullRowSelect already set (1 + 32 = 33), the new value is 33 Or
            ' 32768 Or 65536 = 98337.
            styles = styles Or ListViewExtendedStyles.DoubleBuffer Or ListViewExtendedStyles.BorderSelect
            ' A wparam of zero applies lparam to every extended-style bit, which is why the old
            ' bits had to be merged in first.
            SendMessage(control.Handle, ListViewMessages.SetExtendedStyle, 0, styles)
        End Sub
        <DllImport("user32.dll", CharSet:=CharSet.Auto)>
        Private Shared Function SendMessage(ByVal handle As IntPtr, ByVal messg As Int32, ByVal wparam As Int32, ByVal lparam As Int32) As Int32
        End Function
    End Class

    ''' <summary>
    ''' Extended-style bits; each value is a distinct power of two, so values combine with Or.
    ''' </summary>
    Public Enum ListViewExtendedStyles
        GridLines = 1
        SubItemImages = 2
        CheckBoxes = 4
        TrackSelect = 8
        HeaderDragDrop = 16
        FullRowSelect = 32
        OneClickActivate = 64
        TwoClickActivate = 128
        FlatsB = 256
        Regional = 512
        InfoTip = 1024
        UnderlineHot = 2048
        UnderlineCold = 4096
        MultilWorkAreas = 8192
        LabelTip = 16384
        BorderSelect = 32768
        DoubleBuffer = 65536
        HideLabels = 131072
        SingleRow = 262144
        SnapToGrid = 524288
        SimpleSelect = 1048576
    End Enum

    ''' <summary>
    ''' Message numbers, offset from the list-view message base, for reading and writing the
    ''' extended style.
    ''' </summary>
    Public Enum ListViewMessages
        First = &H1000
        SetExtendedStyle = First + 54
        GetExtendedStyle = First + 55
    End Enum
#End Region

    ''' <summary>
    ''' Cache of primary group names keyed by the account name exactly as passed in; the concurrent
    ''' type gives TryAdd and indexed replacement without explicit locking.
    ''' </summary>
    Private PrimaryGroups As New Concurrent.ConcurrentDictionary(Of String, PrimaryGroupEntry)
    ''' <summary>
    ''' Set once in Load and used by every principal search and update below.
    ''' </summary>
    Private Context As PrincipalContext
    ''' <summary>
    ''' Status text saved when a drag starts or enters a list, and put back by the DragLeave
    ''' handlers.
    ''' </summary>
    Public OldMessage As String = ""

#Region "Account Settings"
    Public Structure PrimaryGroupEntry
        Public GroupName As String
        ''' <summary>
        ''' Set four hours after the lookup that stored the entry; SetPrimaryGroup keeps whatever
        ''' value the entry already had.
        ''' </summary>
        Public Expires As DateTime
    End Structure

    ''' <summary>
    ''' Bits of the userAccountControl attribute that are tested when listing users.
    ''' </summary>
    Public Enum UserAccountControl As UInt32
        ADS_UF_ACCOUNTDISABLE = &H2
        ADS_UF_NORMAL_ACCOUNT = &H200
        ADS_UF_DONT_EXPIRE_PASSWD = &H10000
        ADS_UF_PASSWORD_EXPIRED = &H800000
    End Enum
#End Region

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the user list from every user principal in the context, reading the raw
    ''' userAccountControl attribute through each principal's underlying directory entry. The item's
    ''' Name holds the lower-cased account name, which is the key other methods pass back to the
    ''' directory. The description column stays empty when the attribute is absent.
    ''' </summary>
    Private Sub PopulateUserList()

        UserList.Items.Clear()

        Try
            Using searcher As New PrincipalSearcher(New UserPrincipal(Me.Context))
                Using rs As PrincipalSearchResult(Of Principal) = searcher.FindAll()
                    ' A failure on one account shows a message box and the loop moves on; a
                    ' failure of the search itself only sets the status label.
                    For Each reply As Object In rs
                        Try
                            Using de As System.DirectoryServices.DirectoryEntry = reply.GetUnderlyingObject
                                Dim uacFlags As UInt32 = CUInt(de.Properties.Item("userAccountControl").Value)
                                ' A value of &H202 has the &H200 bit, so the account is listed
                                ' and, with the &H2 bit set, shown as disabled; a value of &H1000
                                ' lacks &H200 and is skipped.
                                If (uacFlags And UserAccountControl.ADS_UF_NORMAL_ACCOUNT) = 0 Then
                                    ' Do not consider in listing sysvol scripts etc
                                    Continue For
                                End If
                                Dim CN As String = de.Properties.Item("sAMAccountName").Value.ToString()
                                Dim Description As String = ""
                                ' Disabled accounts are drawn in red.
                                Dim Disabled As Boolean = (uacFlags And UserAccountControl.ADS_UF_ACCOUNTDISABLE) <> 0
                                Dim item As New ListViewItem
                                ' Keeps the text between the first colon and the at sign, e.g.
                                ' "x:jdoe@corp" becomes "jdoe".
                                If CN.Contains("@") Then
                                    ' Convert from userPrincipalName to sAMAccountName
                                    CN = CN.Split("@")(0).Split(":")(1)
                                End If
                                If de.Properties.Contains("description") Then
                                    Description = de.Properties.Item("description").Value.ToString()
                                End If
                                If Disabled Then item.ForeColor = Color.Red
                                ' The lower-cased key is what the primary group cache and the
                                ' membership comparisons receive.
                                item.Name = CN.ToLowerInvariant()
                                item.Text = CN
                                item.SubItems.Add(Description)
                                UserList.Items.Add(item)
                            End Using
                        Catch ex As Exception
                            MsgBox(ex.ToString())
                        End Try
                    Next
                End Using
            End Using
        Catch ex As Exception
            StatusLabel.Text = ex.Message.Replace(vbCrLf, " ")
        End Try

    End Sub

    ''' <summary>
    ''' Appends one item per group principal, with its name as both key and text; the list is not
    ''' cleared here and is filled only from Load.
    ''' </summary>
    Private Sub PopulateGroupList()

        Try
            Using gp As New PrincipalSearcher(New GroupPrincipal(Me.Context))
                Using rs As PrincipalSearchResult(Of Principal) = gp.FindAll()
                    For Each g As Principal In rs
                        Dim CN As String = g.Name
                        Dim Description As String = g.Description
                        Dim item As New ListViewItem
                        item.Name = CN
                        item.Text = CN
                        item.SubItems.Add(Description)
                        GroupList.Items.Add(item)
                    Next
                End Using
            End Using

        Catch ex As Exception
            StatusLabel.Text = ex.Message.Replace(vbCrLf, " ")
        End Try

    End Sub


    Private Sub ADDGUM_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            ' A domain context is tried first, and the local machine's accounts are used if it
            ' cannot be created.
            Me.Context = New PrincipalContext(ContextType.Domain)
        Catch
            Try
                Me.Context = New PrincipalContext(ContextType.Machine)
            Catch ex As Exception
                ' If neither context can be created the form closes.
                MsgBox("Cannot get principal context. " & ex.Message.Replace(vbCrLf, " "))
                Me.Close()
            End Try
        End Try

        ListViewHelper.EnableDoubleBuffer(UserList)
        ListViewHelper.EnableDoubleBuffer(GroupList)
        ListViewHelper.EnableDoubleBuffer(UsersGroup)

        PopulateUserList()

        PopulateGroupList()

        ' Selecting the first user raises SelectedIndexChanged, which fills the membership pane.
        If UserList.Items.Count > 0 Then
            UserList.Items(0).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Shows the groups of the single selected user and draws the primary group in bold. Finds the
    ''' user with a query-by-example search, gets its groups, and compares each lower-cased group
    ''' name with the lower-cased primary group name from GetPrimaryGroupName.
    ''' </summary>
    Private Sub PopulateUsersGroup()

        Dim User As UserPrincipal
        Dim PrimaryGroup As String

        UsersGroup.Items.Clear()

        ' With exactly one user selected, the user list takes a fixed height and the pane is
        ' enabled; otherwise the list matches the group list's height and the pane is disabled.
        If UserList.SelectedItems.Count = 1 Then

            If UserList.Height <> 228 Then UserList.Height = 228
            If UsersGroup.Enabled = False Then UsersGroup.Enabled = True

            User = New UserPrincipal(Me.Context)
            User.SamAccountName = UserList.SelectedItems(0).Name

            Using Searcher As New PrincipalSearcher(User)
                ' FindOne returns Nothing when no principal matches the example.
                User = Searcher.FindOne()
            End Using
            ' Gone from the directory since the list was filled: no memberships to show.
            If User Is Nothing Then Return

            Using Groups As PrincipalSearchResult(Of Principal) = User.GetGroups()

                ' Get Primary Group
                PrimaryGroup = GetPrimaryGroupName(UserList.SelectedItems(0).Name).ToLowerInvariant

                For Each group As Principal In Groups
                    Dim item As New ListViewItem
                    Dim IsPrimaryGroup = PrimaryGroup = (group.Name.ToLowerInvariant())
                    ' Keys are lower-cased; ListView key lookups ignore case, so the drop handler
                    ' still finds group-list names kept in their original case.
                    item.Name = group.Name.ToLowerInvariant()
                    item.Text = group.Name
                    If IsPrimaryGroup Then
                        item.Font = New Font(item.Font, FontStyle.Bold)
                    End If
                    UsersGroup.Items.Add(item)
                Next
            End Using
        Else
            UserList.Height = GroupList.Height
            UsersGroup.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Runs on every selection change, including the one Load makes.
    ''' </summary>
    Private Sub UserList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles UserList.SelectedIndexChanged
        PopulateUsersGroup()
    End Sub


    ' Retrieving a user's Primary Group requires a bit of magic
    ' - https://stackoverflow.com/questions/40798980/how-to-use-primary-group-system-directoryservices-accountmanagement?noredirect=1&lq=1

    Private Function GetPrimaryGroupName(ByVal sAMAccountName As String) As String

        ' Resolves the primary group with two LDAP searches: first the user's objectSid and
        ' primaryGroupID, then the group whose objectSid is the user's domain SID plus that ID. A
        ' cached name is returned without searching. On any failure the message goes to the status
        ' label and the empty string is returned. Empty results are not cached, so the next call
        ' searches again.
        Dim PrimaryGroup As String = ""

        Try

            If PrimaryGroups.ContainsKey(sAMAccountName) Then
                PrimaryGroup = PrimaryGroups(sAMAccountName).GroupName
            Else
                ' A DirectoryEntry with no path binds to the current domain, and the subtree scope
                ' searches all of it.
                Using de As DirectoryServices.DirectoryEntry = New DirectoryServices.DirectoryEntry
                    Using ds As DirectoryServices.DirectorySearcher = New DirectoryServices.DirectorySearcher(de)
                        ' An at sign means a userPrincipalName was given, so that attribute is
                        ' matched instead.
                        If sAMAccountName.Contains("@") Then
                            ds.Filter = "(&(sAMAccountType=805306368)(userPrincipalName=" + EscapeLdapFilter(sAMAccountName) + "))"
                        Else
                            ds.Filter = "(&(sAMAccountType=805306368)(sAMAccountName=" + EscapeLdapFilter(sAMAccountName) + "))"
                        End If
                        ds.SearchScope = System.DirectoryServices.SearchScope.Subtree
                        ds.PropertiesToLoad.Add("memberOf")
                        ds.PropertiesToLoad.Add("primaryGroupID")
                        ds.PropertiesToLoad.Add("objectSid")
                        ' If no user matches, result is Nothing and the next line throws, which
                        ' the Catch turns into an empty return.
                        Dim result As DirectoryServices.SearchResult = ds.FindOne
                        Dim UserSid As New SecurityIdentifier(CType(result.Properties("objectSid")(0), Byte()), 0)
                        ' The group SID is the user's domain SID with the primary group ID
                        ' appended, e.g. S-1-5-21-10-20-30 and 1105 give S-1-5-21-10-20-30-1105.
                        Dim PrimaryGroupSid As SecurityIdentifier = New SecurityIdentifier(UserSid.AccountDomainSid.ToString & "-" + CType(result.Properties("primaryGroupID")(0), String))
                        Dim SidBuilder As New System.Text.StringBuilder
                        Dim SidBytes(PrimaryGroupSid.BinaryLength - 1) As Byte
                        PrimaryGroupSid.GetBinaryForm(SidBytes, 0)
                        ' An LDAP filter matches a binary attribute as backslash-hex byte pairs;
                        ' padding to two digits turns byte 1 into \01 and byte 255 into \FF.
                        For i As Integer = 0 To SidBytes.Length - 1
                            SidBuilder.Append("\" + Hex(SidBytes(i)).PadLeft(2, "0"c))
                        Next
                        ' The same searcher, root and scope are reused, with only the filter
                        ' changed.
                        ds.Filter = "(objectSid=" + SidBuilder.ToString + ")"
                        Dim PrimaryGroupResult As DirectoryServices.SearchResult = ds.FindOne
                        If Not PrimaryGroupResult Is Nothing _
                        Then PrimaryGroup = Regex.Match(PrimaryGroupResult.Path, "(.+/CN=)([^,]+)(.+)").Groups(2).Value
                    End Using
                End Using
                If Not String.IsNullOrEmpty(PrimaryGroup) Then
                    ' Stored under the name as passed; the callers here pass the lower-cased item
                    ' key.
                    Dim PrimaryGroupEntry As New PrimaryGroupEntry With {.GroupName = PrimaryGroup, .Expires = Now.AddHours(4.0)}
                    PrimaryGroups.TryAdd(sAMAccountName, PrimaryGroupEntry)
                End If
            End If

        Catch ex As Exception
            StatusLabel.Text = ex.Message.Replace(vbCrLf, " ")
        End Try

        Return PrimaryGroup

    End Function

    ''' <summary>
    ''' Escapes the characters that carry meaning inside an LDAP filter value. Backslash is replaced
    ''' first so the backslashes added by the later replacements are not escaped again; e.g. a*(b)
    ''' becomes a\2a\28b\29.
    ''' </summary>
    Private Shared Function EscapeLdapFilter(ByVal value As String) As String
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

#Region "User to Group assignment"
    ''' <summary>
    ''' Finds the group by any identity form FindByIdentity accepts, adds the account by its
    ''' sAMAccountName and saves. Any failure, including a group that is not found, ends in the
    ''' status label.
    ''' </summary>
    Public Sub AddUserToGroup(ByVal userId As String, ByVal groupName As String)

        Try
            Using Group As GroupPrincipal = GroupPrincipal.FindByIdentity(Me.Context, groupName)
                Group.Members.Add(Me.Context, IdentityType.SamAccountName, userId)
                Group.Save()
            End Using
        Catch ex As Exception
            StatusLabel.Text = ex.Message.Replace(vbCrLf, " ")
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors AddUserToGroup, but removes the member before saving.
    ''' </summary>
    Public Sub RemoveUserFromGroup(ByVal userId As String, ByVal groupName As String)

        Try
            Using Group As GroupPrincipal = GroupPrincipal.FindByIdentity(Me.Context, groupName)
                Group.Members.Remove(Me.Context, IdentityType.SamAccountName, userId)
                Group.Save()
            End Using
        Catch ex As Exception
            StatusLabel.Text = ex.Message.Replace(vbCrLf, " ")
        End Try

    End Sub

#End Region

#Region "Items drag and drop"

    ''' <summary>
    ''' Starts a drag only when exactly one user is selected, because the drop acts on that user.
    ''' The data is the group list's own selection collection, which DraggedFrom compares by
    ''' reference.
    ''' </summary>
    Private Sub GroupList_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles GroupList.ItemDrag

        If GroupList.SelectedItems.Count > 0 AndAlso UserList.SelectedItems.Count = 1 Then
            OldMessage = StatusLabel.Text
            ' Offering Copy as well lets the membership pane's Copy effect be accepted.
            GroupList.DoDragDrop(GroupList.SelectedItems, DragDropEffects.Move Or DragDropEffects.Copy)
        End If

    End Sub

    ''' <summary>
    ''' Whether the drag carries this list's selection, as the list's ItemDrag hands it on. Each
    ''' list takes drops from the other one only.
    ''' </summary>
    Private Shared Function DraggedFrom(ByVal e As DragEventArgs, ByVal List As ListView) As Boolean
        Return e.Data.GetData(GetType(ListView.SelectedListViewItemCollection)) Is List.SelectedItems
    End Function

    ''' <summary>
    ''' Accepts only drags of the group list's selection and shows what a drop would do, worded for
    ''' one or several users and groups.
    ''' </summary>
    Private Sub UsersGroup_DragEnter(sender As Object, e As DragEventArgs) Handles UsersGroup.DragEnter

        OldMessage = StatusLabel.Text
        If UserList.SelectedItems.Count > 0 AndAlso DraggedFrom(e, GroupList) Then
            e.Effect = DragDropEffects.Copy
            If UserList.SelectedItems.Count = 1 Then
                If GroupList.SelectedItems.Count > 1 Then
                    StatusLabel.Text = "Make selected user '" & UserList.SelectedItems(0).Text & "' member of selected groups."
                Else
                    StatusLabel.Text = "Make selected user '" & UserList.SelectedItems(0).Text & "' member of selected group '" & GroupList.SelectedItems(0).Text & "'."
                End If
            Else
                If GroupList.SelectedItems.Count > 1 Then
                    StatusLabel.Text = "Make selected users member of selected groups."
                Else
                    StatusLabel.Text = "Make selected users member of selected group '" & GroupList.SelectedItems(0).Text & "'."
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Puts back the status text that was saved when the drag entered.
    ''' </summary>
    Private Sub UsersGroup_DragLeave(sender As Object, e As EventArgs) Handles UsersGroup.DragLeave

        StatusLabel.Text = OldMessage

    End Sub

    ''' <summary>
    ''' Keeps accepting only the group list's selection while the pointer moves over the pane.
    ''' </summary>
    Private Sub UsersGroup_DragOver(sender As Object, e As DragEventArgs) Handles UsersGroup.DragOver

        If DraggedFrom(e, GroupList) Then e.Effect = DragDropEffects.Copy

    End Sub

    ''' <summary>
    ''' Adds the first selected user to each dragged group, then reloads the pane so the new
    ''' memberships appear.
    ''' </summary>
    Private Sub UsersGroup_DragDrop(sender As Object, e As DragEventArgs) Handles UsersGroup.DragDrop

        Try

            For Each item As ListViewItem In GroupList.SelectedItems
                ' Groups already shown in the pane are skipped, so a repeated drop adds nothing.
                If Not UsersGroup.Items.ContainsKey(item.Name) Then
                    AddUserToGroup(UserList.SelectedItems(0).Name, item.Name)
                End If
            Next

            PopulateUsersGroup()

        Catch ex As Exception
            StatusLabel.Text = ex.Message.Replace(vbCrLf, " ")
        End Try

    End Sub

    ''' <summary>
    ''' Dragging memberships out is the removal path; only Move is offered, which matches the effect
    ''' the group list sets.
    ''' </summary>
    Private Sub UsersGroup_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles UsersGroup.ItemDrag

        If UsersGroup.SelectedItems.Count > 0 AndAlso UserList.SelectedItems.Count = 1 Then
            OldMessage = StatusLabel.Text
            UsersGroup.DoDragDrop(UsersGroup.SelectedItems, DragDropEffects.Move)
        End If

    End Sub

    ''' <summary>
    ''' Accepts only drags of the membership pane's selection and describes the removal in the
    ''' status label.
    ''' </summary>
    Private Sub GroupList_DragEnter(sender As Object, e As DragEventArgs) Handles GroupList.DragEnter

        OldMessage = StatusLabel.Text
        If Not DraggedFrom(e, UsersGroup) Then Return

        e.Effect = DragDropEffects.Move
        StatusLabel.Text = "Terminate group membership for selected groups."
        If UsersGroup.SelectedItems.Count > 1 Then
            StatusLabel.Text = "Remove user '" & UserList.SelectedItems(0).Text & "' from selected groups."
        Else
            StatusLabel.Text = "Remove user '" & UserList.SelectedItems(0).Text & "' from '" & UsersGroup.SelectedItems(0).Text & "' group."
        End If

    End Sub

    Private Sub GroupList_DragLeave(sender As Object, e As EventArgs) Handles GroupList.DragLeave

        StatusLabel.Text = OldMessage

    End Sub

    Private Sub GroupList_DragOver(sender As Object, e As DragEventArgs) Handles GroupList.DragOver

        If DraggedFrom(e, UsersGroup) Then e.Effect = DragDropEffects.Move

    End Sub

    ''' <summary>
    ''' Removes the selected user from each dragged group, using the pane's lower-cased names, then
    ''' reloads the pane.
    ''' </summary>
    Private Sub GroupList_DragDrop(sender As Object, e As DragEventArgs) Handles GroupList.DragDrop

        Try

            For Each item As ListViewItem In UsersGroup.SelectedItems
                RemoveUserFromGroup(UserList.SelectedItems(0).Name, item.Name)
            Next

            PopulateUsersGroup()

        Catch ex As Exception
            StatusLabel.Text = ex.Message.Replace(vbCrLf, " ")
        End Try

    End Sub

#End Region

#Region "Set Primary Group"
    ''' <summary>
    ''' Makes a group the user's primary group by writing the group's RID to primaryGroupID on the
    ''' user's directory entry, then records the new name in the cache.
    ''' </summary>
    Public Sub SetPrimaryGroup(ByVal username As String, ByVal groupname As String)

        Try
            Using Group As GroupPrincipal = GroupPrincipal.FindByIdentity(Me.Context, groupname)
                Using User As UserPrincipal = UserPrincipal.FindByIdentity(Me.Context, IdentityType.SamAccountName, username)
                    Dim groupSid As String = Group.Sid.Value
                    ' The RID is the number after the last dash of the group SID, e.g.
                    ' S-1-5-21-10-20-30-1105 gives 1105.
                    Dim rid As Integer = CInt(groupSid.Substring(groupSid.LastIndexOf("-"c) + 1))
                    Dim direntry As DirectoryServices.DirectoryEntry = CType(User.GetUnderlyingObject(), DirectoryServices.DirectoryEntry)
                    direntry.Properties("primaryGroupID").Value = rid
                    direntry.CommitChanges()
                    Dim PrimaryGroupEntry As PrimaryGroupEntry = Nothing
                    ' When no entry exists, TryGetValue leaves a default entry, so only the name
                    ' is filled in before it is stored.
                    PrimaryGroups.TryGetValue(username, PrimaryGroupEntry)
                    PrimaryGroupEntry.GroupName = groupname
                    ' PopulateUsersGroup lower-cases both sides when comparing, so the case of
                    ' groupname does not affect the bold marking.
                    PrimaryGroups(username) = PrimaryGroupEntry
                End Using
            End Using
        Catch ex As Exception
            StatusLabel.Text = ex.Message.Replace(vbCrLf, " ")
        End Try

    End Sub

    ''' <summary>
    ''' Sets the one chosen group as primary for each selected user; the pane is reloaded only when
    ''' it shows a single user.
    ''' </summary>
    Private Sub SetPrimaryGroupForSelectedUsersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetPrimaryGroupForSelectedUsersToolStripMenuItem.Click


        If GroupList.SelectedItems.Count = 1 AndAlso UserList.SelectedItems.Count > 0 Then

            For Each item As ListViewItem In UserList.SelectedItems
                SetPrimaryGroup(item.Name, GroupList.SelectedItems(0).Name)
            Next

            If UserList.SelectedItems.Count = 1 Then
                PopulateUsersGroup()
            End If

        Else
            If GroupList.SelectedItems.Count > 1 Then
                StatusLabel.Text = "Select only one group"
            ElseIf UserList.SelectedItems.Count = 0 Then
                StatusLabel.Text = "Select at least one user"
            End If
        End If
    End Sub
#End Region

#Region "Toogle status"
    ''' <summary>
    ''' Flips the account's enabled state from its current value in the directory, then saves.
    ''' </summary>
    Public Sub Toogle(ByVal sAMAccountName As String)

        Try
            Using UserPrincipal As UserPrincipal = UserPrincipal.FindByIdentity(Me.Context, IdentityType.SamAccountName, sAMAccountName)
                UserPrincipal.Enabled = Not UserPrincipal.Enabled
                UserPrincipal.Save()
            End Using
        Catch ex As Exception
            StatusLabel.Text = ex.Message.Replace(vbCrLf, " ") & " (Enable)"
        End Try

    End Sub


    ''' <summary>
    ''' Disables the account whatever its current state.
    ''' </summary>
    Public Sub Disable(ByVal sAMAccountName As String)

        Try
            Using UserPrincipal As UserPrincipal = UserPrincipal.FindByIdentity(Me.Context, IdentityType.SamAccountName, sAMAccountName)
                UserPrincipal.Enabled = False
                UserPrincipal.Save()
            End Using
        Catch ex As Exception
            StatusLabel.Text = ex.Message.Replace(vbCrLf, " ") & " (Disable)"
        End Try

    End Sub

    Private Sub ToogleStatusToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToogleStatusToolStripMenuItem.Click
        ' Each selected account is flipped on its own, so a mixed selection swaps states instead
        ' of ending all enabled or all disabled.
        If UserList.SelectedItems.Count > 0 Then
            For Each item As ListViewItem In UserList.SelectedItems
                Toogle(item.Name)
            Next
            ' The user list is rebuilt so disabled accounts change colour. Clearing the items also
            ' drops the current selection, so the membership pane is set for no selected user.
            PopulateUserList()
            PopulateUsersGroup()
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Asks for confirmation, then sets the double-clicked membership as primary and reloads the
    ''' pane so the bold marking moves.
    ''' </summary>
    Private Sub UsersGroup_DoubleClick(sender As Object, e As EventArgs) Handles UsersGroup.DoubleClick

        If UsersGroup.SelectedItems.Count = 1 AndAlso UserList.SelectedItems.Count = 1 Then
            If MsgBox("Set '" & UsersGroup.SelectedItems(0).Text & "' group as primary group for user '" & UserList.SelectedItems(0).Text & "'?", vbYesNo, "Active Directory User && Group Manager") = MsgBoxResult.Yes Then
                SetPrimaryGroup(UserList.SelectedItems(0).Name, UsersGroup.SelectedItems(0).Name)
                PopulateUsersGroup()
            End If
        End If

    End Sub


    Private Sub UsersGroup_MouseClick(sender As Object, e As EventArgs) Handles UsersGroup.MouseClick

        ' The pane is enabled only while exactly one user is selected, so a click here always has
        ' a first selected user to name.
        StatusLabel.Text = "Double click to set selected group as the primary group for user '" & UserList.SelectedItems(0).Text & "'."

    End Sub

    Private Sub GroupList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GroupList.SelectedIndexChanged

        ' Hints appear only while the membership pane is enabled, which means exactly one user is
        ' selected, so SelectedItems(0) exists.
        If UsersGroup.Enabled Then
            If GroupList.SelectedItems.Count > 0 Then
                If GroupList.SelectedItems.Count > 1 Then
                    StatusLabel.Text = "Drag selected groups to Group Membership list to make user '" & UserList.SelectedItems(0).Text & "' member of selected groups"
                Else
                    StatusLabel.Text = "Drag '" & GroupList.SelectedItems(0).Text & "' group to Group Membership list to make user '" & UserList.SelectedItems(0).Text & "' member of '" & GroupList.SelectedItems(0).Text & "' group."
                End If
            End If
        End If

    End Sub


End Class
