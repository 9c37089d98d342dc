''' <summary>
''' Empty internal user control class with no members of its own.
''' </summary>
Friend Class UserControl1

End Class
