<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManagerForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DomainLabel = New System.Windows.Forms.Label()
        Me.DomainList = New TRManager.ComboBoxCustom()
        Me.ADGroupsLabel = New System.Windows.Forms.Label()
        Me.ADGroups = New System.Windows.Forms.TextBox()
        Me.TrustedCAsLabel = New System.Windows.Forms.Label()
        Me.TrustedCAs = New System.Windows.Forms.TextBox()
        Me.CoAPodKeysLabel = New System.Windows.Forms.Label()
        Me.CoAPodKeys = New System.Windows.Forms.TextBox()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'DomainLabel
        '
        Me.DomainLabel.AutoSize = True
        Me.DomainLabel.Location = New System.Drawing.Point(12, 15)
        Me.DomainLabel.Name = "DomainLabel"
        Me.DomainLabel.Text = "Groups from"
        '
        'DomainList
        '
        Me.DomainList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DomainList.Location = New System.Drawing.Point(120, 12)
        Me.DomainList.Name = "DomainList"
        Me.DomainList.Size = New System.Drawing.Size(300, 21)
        Me.DomainList.TabIndex = 0
        '
        'ADGroupsLabel
        '
        Me.ADGroupsLabel.AutoSize = True
        Me.ADGroupsLabel.Location = New System.Drawing.Point(12, 45)
        Me.ADGroupsLabel.Name = "ADGroupsLabel"
        Me.ADGroupsLabel.Text = "AD groups"
        '
        'ADGroups
        '
        Me.ADGroups.Location = New System.Drawing.Point(120, 42)
        Me.ADGroups.Name = "ADGroups"
        Me.ADGroups.ReadOnly = True
        Me.ADGroups.Size = New System.Drawing.Size(300, 20)
        Me.ADGroups.TabIndex = 1
        '
        'TrustedCAsLabel
        '
        Me.TrustedCAsLabel.AutoSize = True
        Me.TrustedCAsLabel.Location = New System.Drawing.Point(12, 75)
        Me.TrustedCAsLabel.Name = "TrustedCAsLabel"
        Me.TrustedCAsLabel.Text = "Trusted CAs"
        '
        'TrustedCAs
        '
        Me.TrustedCAs.Location = New System.Drawing.Point(120, 72)
        Me.TrustedCAs.Name = "TrustedCAs"
        Me.TrustedCAs.ReadOnly = True
        Me.TrustedCAs.Size = New System.Drawing.Size(300, 20)
        Me.TrustedCAs.TabIndex = 2
        '
        'CoAPodKeysLabel
        '
        Me.CoAPodKeysLabel.AutoSize = True
        Me.CoAPodKeysLabel.Location = New System.Drawing.Point(12, 105)
        Me.CoAPodKeysLabel.Name = "CoAPodKeysLabel"
        Me.CoAPodKeysLabel.Text = "CoA/PoD keys"
        '
        'CoAPodKeys
        '
        Me.CoAPodKeys.Location = New System.Drawing.Point(120, 102)
        Me.CoAPodKeys.Name = "CoAPodKeys"
        Me.CoAPodKeys.ReadOnly = True
        Me.CoAPodKeys.Size = New System.Drawing.Size(300, 20)
        Me.CoAPodKeys.TabIndex = 3
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 138)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(434, 22)
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Spring = True
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ManagerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 160)
        Me.Controls.Add(Me.DomainLabel)
        Me.Controls.Add(Me.DomainList)
        Me.Controls.Add(Me.ADGroupsLabel)
        Me.Controls.Add(Me.ADGroups)
        Me.Controls.Add(Me.TrustedCAsLabel)
        Me.Controls.Add(Me.TrustedCAs)
        Me.Controls.Add(Me.CoAPodKeysLabel)
        Me.Controls.Add(Me.CoAPodKeys)
        Me.Controls.Add(Me.StatusStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "ManagerForm"
        Me.Text = "RADIUS Manager"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DomainLabel As System.Windows.Forms.Label
    Friend WithEvents DomainList As TRManager.ComboBoxCustom
    Friend WithEvents ADGroupsLabel As System.Windows.Forms.Label
    Friend WithEvents ADGroups As System.Windows.Forms.TextBox
    Friend WithEvents TrustedCAsLabel As System.Windows.Forms.Label
    Friend WithEvents TrustedCAs As System.Windows.Forms.TextBox
    Friend WithEvents CoAPodKeysLabel As System.Windows.Forms.Label
    Friend WithEvents CoAPodKeys As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
End Class
