''' <summary>
''' derived class from ComboBox
''' added a class to hold the items in the combobox
''' </summary>
Public Class ComboBoxCustom
    Inherits System.Windows.Forms.ComboBox

    Public Sub New()
        MyBase.New()
        'Set DrawMode property to OwnerDrawFixed
        DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        MyBase.OnDrawItem(e)
        'Make sure the index is valid
        If e.Index >= 0 Then
            'Draw the background
            e.DrawBackground()
            'Get the item from the collection
            Dim item As ComboBoxItem = CType(Items.Item(e.Index), ComboBoxItem)
            'Create a solid brush with the item's forecolor
            Using ForeBrush As New SolidBrush(item.ForeColor)
                Dim br As Brush = ForeBrush

                'If the item is selected, create a Yellow brush instead
                If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                    br = Brushes.Yellow
                End If

                'Draw the text
                e.Graphics.DrawString(item.Text, Font, br, e.Bounds.X, e.Bounds.Y)
            End Using
        End If
    End Sub 'OnDrawItem

    Private m_selectedValue As Object = Nothing

    Public Shadows Property SelectedValue() As Object
        Get
            Dim val As Object = Nothing

            If Not (SelectedIndex < 0) Then
                val = DirectCast(SelectedItem, ComboBoxItem).Value
            End If

            Return val
        End Get
        Set(ByVal value As Object)
            m_selectedValue = value
            ' Selects the first item that holds the value, or none.
            SelectedIndex = Items.Cast(Of ComboBoxItem).ToList.FindIndex(Function(Item) Object.Equals(Item.Value, value))
        End Set
    End Property

    Private m_selectedText As String = ""

    Public Shadows Property SelectedText() As String
        Get
            If SelectedIndex < 0 Then Return ""
            Return DirectCast(SelectedItem, ComboBoxItem).Text
        End Get
        Set(ByVal value As String)
            m_selectedText = value
            SelectedIndex = Items.Cast(Of ComboBoxItem).ToList.FindIndex(Function(Item) Item.Text = value)
        End Set
    End Property

End Class
