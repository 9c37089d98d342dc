<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CoAPodKeySelector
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
        Me.AttributeList = New System.Windows.Forms.CheckedListBox()
        Me.SuspendLayout()
        '
        'AttributeList
        '
        Me.AttributeList.CheckOnClick = True
        Me.AttributeList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AttributeList.FormattingEnabled = True
        Me.AttributeList.Items.AddRange(New Object() {"User-Name", "Acct-Session-Id", "Acct-Multi-Session-Id", "Calling-Station-Id", "Called-Station-Id", "Framed-IP-Address", "NAS-Port", "NAS-IP-Address", "NAS-Identifier", "NAS-Port-Type", "Event-Timestamp"})
        Me.AttributeList.Location = New System.Drawing.Point(0, 0)
        Me.AttributeList.Margin = New System.Windows.Forms.Padding(0)
        Me.AttributeList.Name = "AttributeList"
        Me.AttributeList.Size = New System.Drawing.Size(128, 169)
        Me.AttributeList.TabIndex = 1
        '
        'CoAPodKeySelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(128, 169)
        Me.ControlBox = False
        Me.Controls.Add(Me.AttributeList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CoAPodKeySelector"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AttributeList As CheckedListBox
End Class
