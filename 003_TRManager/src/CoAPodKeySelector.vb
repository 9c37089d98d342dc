''' <summary>
''' Dialog that checks the caller's selected entries in AttributeList, then closes with OK and
''' copies the checked items into ReturnItems on Enter, or closes with Cancel on Escape, leaving
''' ReturnItems untouched.
''' </summary>
Public Class CoAPodKeySelector
    Public ReturnItems As New List(Of String)
    Public Sub New(ByVal SelectedItems As List(Of String), ByVal Location As Point, ByVal Width As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        StartPosition = FormStartPosition.Manual
        Me.Location = Location
        ' Only the width comes from the caller; the height stays as designed.
        Size = New Size(Width, Size.Height)


        For Index As Integer = 0 To AttributeList.Items.Count - 1
            ' Items are matched by their string text, so selections absent from the list are
            ' silently ignored.
            If SelectedItems.Contains(CStr(AttributeList.Items.Item(Index))) Then
                AttributeList.SetItemChecked(Index, True)
            End If
        Next

    End Sub

    Private Sub CoAPodKeySelector_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Escape) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf (e.KeyCode = Keys.Enter) Then
            ReturnItems.Clear()
            ReturnItems.AddRange(AttributeList.CheckedItems.Cast(Of String))
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
