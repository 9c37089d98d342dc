<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CASelector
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
        Me.CAList = New System.Windows.Forms.CheckedListBox()
        Me.SuspendLayout()
        '
        'CAList
        '
        Me.CAList.CheckOnClick = True
        Me.CAList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CAList.FormattingEnabled = True
        Me.CAList.Location = New System.Drawing.Point(0, 0)
        Me.CAList.Margin = New System.Windows.Forms.Padding(0)
        Me.CAList.Name = "CAList"
        Me.CAList.Size = New System.Drawing.Size(178, 230)
        Me.CAList.Sorted = True
        Me.CAList.TabIndex = 1
        '
        'CASelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(178, 230)
        Me.ControlBox = False
        Me.Controls.Add(Me.CAList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CASelector"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CAList As System.Windows.Forms.CheckedListBox
End Class
