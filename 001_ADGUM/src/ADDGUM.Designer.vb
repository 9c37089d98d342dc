<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ADDGUM
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ADDGUM))
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.UserList = New System.Windows.Forms.ListView()
        Me.UserName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.UserDesc = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.UserContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToogleStatusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UsersGroup = New System.Windows.Forms.ListView()
        Me.GroupMembership = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupList = New System.Windows.Forms.ListView()
        Me.GroupName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupDesc = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupsContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SetPrimaryGroupForSelectedUsersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip.SuspendLayout()
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        Me.UserContextMenuStrip.SuspendLayout()
        Me.GroupsContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 424)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(800, 22)
        Me.StatusStrip.TabIndex = 2
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(785, 17)
        Me.StatusLabel.Spring = True
        Me.StatusLabel.Text = "Active Directory Group && User Manager"
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer
        '
        Me.SplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer.Name = "SplitContainer"
        '
        'SplitContainer.Panel1
        '
        Me.SplitContainer.Panel1.Controls.Add(Me.UserList)
        Me.SplitContainer.Panel1.Controls.Add(Me.UsersGroup)
        '
        'SplitContainer.Panel2
        '
        Me.SplitContainer.Panel2.Controls.Add(Me.GroupList)
        Me.SplitContainer.Size = New System.Drawing.Size(800, 424)
        Me.SplitContainer.SplitterDistance = 266
        Me.SplitContainer.SplitterWidth = 2
        Me.SplitContainer.TabIndex = 1
        '
        'UserList
        '
        Me.UserList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UserList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.UserName, Me.UserDesc})
        Me.UserList.ContextMenuStrip = Me.UserContextMenuStrip
        Me.UserList.FullRowSelect = True
        Me.UserList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.UserList.HideSelection = False
        Me.UserList.Location = New System.Drawing.Point(3, 3)
        Me.UserList.Name = "UserList"
        Me.UserList.Size = New System.Drawing.Size(262, 228)
        Me.UserList.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.UserList.TabIndex = 0
        Me.UserList.UseCompatibleStateImageBehavior = False
        Me.UserList.View = System.Windows.Forms.View.Details
        '
        'UserName
        '
        Me.UserName.Text = "Name"
        Me.UserName.Width = 116
        '
        'UserDesc
        '
        Me.UserDesc.Text = "Description"
        Me.UserDesc.Width = 111
        '
        'UserContextMenuStrip
        '
        Me.UserContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToogleStatusToolStripMenuItem})
        Me.UserContextMenuStrip.Name = "UserContextMenuStrip"
        Me.UserContextMenuStrip.Size = New System.Drawing.Size(145, 26)
        '
        'ToogleStatusToolStripMenuItem
        '
        Me.ToogleStatusToolStripMenuItem.Name = "ToogleStatusToolStripMenuItem"
        Me.ToogleStatusToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.ToogleStatusToolStripMenuItem.Text = "Toogle Status"
        '
        'UsersGroup
        '
        Me.UsersGroup.AllowDrop = True
        Me.UsersGroup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UsersGroup.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.GroupMembership})
        Me.UsersGroup.FullRowSelect = True
        Me.UsersGroup.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.UsersGroup.HideSelection = False
        Me.UsersGroup.Location = New System.Drawing.Point(3, 233)
        Me.UsersGroup.Name = "UsersGroup"
        Me.UsersGroup.Size = New System.Drawing.Size(262, 188)
        Me.UsersGroup.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.UsersGroup.TabIndex = 1
        Me.UsersGroup.UseCompatibleStateImageBehavior = False
        Me.UsersGroup.View = System.Windows.Forms.View.Details
        '
        'GroupMembership
        '
        Me.GroupMembership.Text = "Group Membership"
        Me.GroupMembership.Width = 230
        '
        'GroupList
        '
        Me.GroupList.AllowDrop = True
        Me.GroupList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.GroupName, Me.GroupDesc})
        Me.GroupList.ContextMenuStrip = Me.GroupsContextMenu
        Me.GroupList.FullRowSelect = True
        Me.GroupList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.GroupList.HideSelection = False
        Me.GroupList.Location = New System.Drawing.Point(1, 3)
        Me.GroupList.Name = "GroupList"
        Me.GroupList.Size = New System.Drawing.Size(532, 418)
        Me.GroupList.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.GroupList.TabIndex = 0
        Me.GroupList.UseCompatibleStateImageBehavior = False
        Me.GroupList.View = System.Windows.Forms.View.Details
        '
        'GroupName
        '
        Me.GroupName.Text = "Name"
        Me.GroupName.Width = 144
        '
        'GroupDesc
        '
        Me.GroupDesc.Text = "Description"
        Me.GroupDesc.Width = 277
        '
        'GroupsContextMenu
        '
        Me.GroupsContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetPrimaryGroupForSelectedUsersToolStripMenuItem})
        Me.GroupsContextMenu.Name = "GroupsContextMenu"
        Me.GroupsContextMenu.Size = New System.Drawing.Size(264, 26)
        '
        'SetPrimaryGroupForSelectedUsersToolStripMenuItem
        '
        Me.SetPrimaryGroupForSelectedUsersToolStripMenuItem.Name = "SetPrimaryGroupForSelectedUsersToolStripMenuItem"
        Me.SetPrimaryGroupForSelectedUsersToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.SetPrimaryGroupForSelectedUsersToolStripMenuItem.Text = "Set primary group for selected users"
        '
        'ADDGUM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 446)
        Me.Controls.Add(Me.SplitContainer)
        Me.Controls.Add(Me.StatusStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ADDGUM"
        Me.Text = "Active Directory Group & User Manager"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.SplitContainer.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer.ResumeLayout(False)
        Me.UserContextMenuStrip.ResumeLayout(False)
        Me.GroupsContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip As StatusStrip
    Friend WithEvents StatusLabel As ToolStripStatusLabel
    Friend WithEvents SplitContainer As SplitContainer
    Friend WithEvents UserList As ListView
    Friend WithEvents UserName As ColumnHeader
    Friend WithEvents UserDesc As ColumnHeader
    Friend WithEvents GroupList As ListView
    Friend WithEvents GroupName As ColumnHeader
    Friend WithEvents GroupDesc As ColumnHeader
    Friend WithEvents UsersGroup As ListView
    Friend WithEvents GroupMembership As ColumnHeader
    Friend WithEvents GroupsContextMenu As ContextMenuStrip
    Friend WithEvents SetPrimaryGroupForSelectedUsersToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UserContextMenuStrip As ContextMenuStrip
    Friend WithEvents ToogleStatusToolStripMenuItem As ToolStripMenuItem
End Class
