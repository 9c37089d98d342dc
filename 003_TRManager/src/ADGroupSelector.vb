' Fills a checklist with group names, each pre-checked when its lowercased name is in the passed
' list. The form is placed at the given location and width. When DomainMember is true, the groups
' come from the named domain. Otherwise they are the local machine's groups, read through the
' WinNT provider. Failures are caught into ErrorMsg instead of being thrown, so the caller should
' read it after construction. Escape and Enter close the form with Cancel or OK.
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Public Class ADGroupSelector
    Public ErrorMsg As String = ""

    Public Sub New(ByVal SelectedItems As List(Of String), ByVal Location As Point, ByVal Width As Integer, ByVal DomainName As String, ByVal DomainMember As Boolean)
        ' This call is required by the designer.
        InitializeComponent()
        ' Manual start position is needed so the Location set next is used instead of the default
        ' placement; only the width is overridden, and the designed height is kept.
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = Location
        Me.Size = New Size(Width, Me.Size.Height)
        Try
            If DomainMember = True Then
                Using Context As New PrincipalContext(ContextType.Domain, DomainName)
                    Using GroupPrincipal As New GroupPrincipal(Context)
                        Using PrincipalSearcher As New PrincipalSearcher(GroupPrincipal)
                            Using Results As PrincipalSearchResult(Of Principal) = PrincipalSearcher.FindAll()
                                ' Domain groups are sorted by name; the local-machine branch below
                                ' adds groups in enumeration order.
                                Dim Sorted As List(Of Principal) = (From x In Results Order By x.Name).ToList
                                For Each Prin As Principal In Sorted
                                    ' The name is lowercased before the lookup, so SelectedItems
                                    ' must hold lowercase names: "Admins" is checked only if the
                                    ' list contains "admins".
                                    If SelectedItems.Contains(Prin.Name.ToLowerInvariant) Then
                                        Me.ADGroupList.Items.Add(Prin.Name, True)
                                    Else
                                        Me.ADGroupList.Items.Add(Prin.Name, False)
                                    End If
                                    Prin.Dispose()
                                Next
                            End Using
                        End Using
                    End Using
                End Using
            Else
                Using DirEntry As New DirectoryEntry("WinNT://.,computer")
                    DirEntry.Children.SchemaFilter.Add("group")
                    For Each group As DirectoryEntry In DirEntry.Children
                        If SelectedItems.Contains(group.Name.ToLowerInvariant) Then
                            Me.ADGroupList.Items.Add(group.Name, True)
                        Else
                            Me.ADGroupList.Items.Add(group.Name, False)
                        End If
                        group.Dispose()
                    Next
                End Using
            End If
        Catch ex As Exception
            ' Items added before the failure stay in the list; line breaks are turned into spaces
            ' so the message fits on one line.
            Me.ErrorMsg = ex.Message.Replace(vbCrLf, " ")
        End Try
    End Sub

    ''' <summary>
    ''' The caller tells accept from cancel by DialogResult.
    ''' </summary>
    Private Sub ADGroupSelector_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Escape) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf (e.KeyCode = Keys.Enter) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
