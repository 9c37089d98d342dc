''' <summary>
''' A modal prompt collects a PIN in a text box that shows a grey "PIN?" placeholder while empty.
''' Confirming copies the text to ManagerForm.PIN and closes with DialogResult OK, and Escape closes
''' with Cancel. The focus handlers swap the placeholder out and back in.
''' </summary>
Public Class PIN
    Public Sub New(ByVal newParameter As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

        ' Prompts the user for the password of the encrypted local file;
        ' the value is kept in the (runtime-state) ManagerForm object.
        OK_Button.Focus()
    End Sub

    Private Sub PIN_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Escape) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf (e.KeyCode = Keys.Enter) Then
            ManagerForm.PIN = PromptText.Text
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        PromptText.Text = PromptText.Text.Trim

        ' The comparison ignores case, so clicking while the placeholder shows, or after typing
        ' "pin?", keeps the dialog open.
        If (Not (PromptText.Text.ToLowerInvariant = "pin?")) Then
            ManagerForm.PIN = PromptText.Text
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub PromptText_GotFocus(sender As Object, e As EventArgs) Handles PromptText.GotFocus
        If PromptText.Text.Trim.ToLowerInvariant = "pin?" Then
            PromptText.Text = ""
            PromptText.ForeColor = Color.Black
        End If
    End Sub

    Private Sub PromptText_LostFocus(sender As Object, e As EventArgs) Handles PromptText.LostFocus
        ' Input made only of whitespace counts as empty and is replaced by the placeholder.
        If String.IsNullOrEmpty(PromptText.Text.Trim) Then
            PromptText.Text = "PIN?"
            PromptText.ForeColor = Color.Silver
        End If
    End Sub

    Private Sub PromptText_TextChanged(sender As Object, e As EventArgs) Handles PromptText.TextChanged
        ' Turns the text black once it differs from the placeholder, even when no focus change has
        ' cleared it.
        If PromptText.Text.Trim.ToLowerInvariant <> "pin?" Then
            PromptText.ForeColor = Color.Black
        End If
    End Sub
End Class
