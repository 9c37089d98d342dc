'''<summary>
''' class to hold the items in the combobox
''' </summary>
Public Class ComboBoxItem

    Private m_text As String = ""

    Public Sub New()
        'Empty Constructor for VB Users
    End Sub

    Public Sub New(ByVal pText As String, ByVal pValue As Object)
        'Used to take in the display Text and Value pair of the ComboBoxItem
        m_text = pText
        val = pValue
    End Sub

    Public Sub New(ByVal pText As String, ByVal pValue As Object, ByVal pColor As Color)
        'Used to take in the display Text,Value,and Color of the ComboBoxItem
        m_text = pText
        val = pValue
        m_foreColor = pColor
    End Sub

    Public Property Text() As String
        Get
            Return m_text
        End Get
        Set(ByVal value As String)
            m_text = value
        End Set
    End Property

    Private val As Object
    Public Property Value() As Object
        Get
            Return val
        End Get
        Set(ByVal value2 As Object)
            val = value2
        End Set
    End Property

    Private m_foreColor As Color = Drawing.Color.Black
    Public Property ForeColor() As Color
        Get
            Return m_foreColor
        End Get
        Set(ByVal value As Color)
            m_foreColor = value
        End Set
    End Property

    'This function is used to display the Text in the ComboBox
    Public Overrides Function ToString() As String
        Return m_text
    End Function

End Class
