Public Class ManagerForm
    ''' <summary>
    ''' The password of the encrypted settings file, set by the PIN dialog.
    ''' </summary>
    Public PIN As String

    Friend ReadOnly SettingsFile As String = My.Application.Info.DirectoryPath & "\TRManager.dat"

    Private Sub ManagerForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Progress("Reading the computer's domain")
        Try
            DomainList.Items.Add(New ComboBoxItem(ActiveDirectory.Domain.GetComputerDomain.Name, True))
        Catch ex As ActiveDirectory.ActiveDirectoryObjectNotFoundException
            ' Not in a domain: only the local machine's groups can be picked.
        End Try
        DomainList.Items.Add(New ComboBoxItem(Environment.MachineName, False))
        DomainList.SelectedIndex = 0

        Progress("Reading settings")
        If Splash IsNot Nothing Then Splash.CloseSplash()

        Using Prompt As New PIN("")
            If Prompt.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
                Me.Close()
                Return
            End If
        End Using
        Dim Settings As String = ""
        If IO.File.Exists(SettingsFile) Then
            Using Des As New Simple3Des(PIN)
                Try
                    Settings = Des.DecryptData(IO.File.ReadAllText(SettingsFile))
                Catch ex As Exception
                    ' A wrong PIN or a damaged file leaves every field empty; the PIN is not kept,
                    ' so closing the window leaves the file as it was.
                    PIN = Nothing
                    StatusLabel.Text = "Cannot read the settings. " & ex.Message.Replace(vbCrLf, " ")
                End Try
            End Using
        End If
        Dim Lines() As String = (Settings & vbLf & vbLf).Split(CChar(vbLf))
        ADGroups.Text = Lines(0)
        TrustedCAs.Text = Lines(1)
        CoAPodKeys.Text = Lines(2)
    End Sub

    Private Sub ManagerForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If PIN Is Nothing Then Return
        Using Des As New Simple3Des(PIN)
            IO.File.WriteAllText(SettingsFile, Des.EncryptData(ADGroups.Text & vbLf & TrustedCAs.Text & vbLf & CoAPodKeys.Text))
        End Using
    End Sub

    ''' <summary>
    ''' The splash the application framework shows while the window loads; none when started otherwise.
    ''' </summary>
    Private ReadOnly Property Splash As SplashScreen
        Get
            Return CType(My.Application.SplashScreen, SplashScreen)
        End Get
    End Property

    Private Sub Progress(ByVal Message As String)
        If Splash IsNot Nothing Then
            Splash.DisplayProgress(Message)
            Splash.PerformProgress()
        End If
    End Sub

#Region "Selectors"
    Private Sub ADGroups_Click(sender As Object, e As EventArgs) Handles ADGroups.Click
        Using Selector As New ADGroupSelector(Items(ADGroups, True), Below(ADGroups), ADGroups.Width, DomainList.SelectedText, DomainList.SelectedValue)
            If Choose(Selector, Selector.ErrorMsg) Then ADGroups.Text = String.Join("; ", Selector.ADGroupList.CheckedItems.Cast(Of String))
        End Using
    End Sub

    Private Sub TrustedCAs_Click(sender As Object, e As EventArgs) Handles TrustedCAs.Click
        Using Selector As New CASelector(Items(TrustedCAs, True), Below(TrustedCAs), TrustedCAs.Width)
            If Choose(Selector, Selector.ErrorMsg) Then TrustedCAs.Text = String.Join("; ", Selector.CAList.CheckedItems.Cast(Of String))
        End Using
    End Sub

    Private Sub CoAPodKeys_Click(sender As Object, e As EventArgs) Handles CoAPodKeys.Click
        Using Selector As New CoAPodKeySelector(Items(CoAPodKeys, False), Below(CoAPodKeys), CoAPodKeys.Width)
            If Choose(Selector, "") Then CoAPodKeys.Text = String.Join("; ", Selector.ReturnItems)
        End Using
    End Sub

    ''' <summary>
    ''' The field's items, lowercased for the selectors that compare them so.
    ''' </summary>
    Private Shared Function Items(ByVal Field As TextBox, ByVal Lowercase As Boolean) As List(Of String)
        Return (From Item In Field.Text.Split({"; "}, StringSplitOptions.RemoveEmptyEntries)
                Select If(Lowercase, Item.ToLowerInvariant, Item)).ToList
    End Function

    ''' <summary>
    ''' Where a selector drops down: right under the field, in screen coordinates.
    ''' </summary>
    Private Shared Function Below(ByVal Field As Control) As Point
        Return Field.PointToScreen(New Point(0, Field.Height))
    End Function

    Private Function Choose(ByVal Selector As Form, ByVal ErrorMsg As String) As Boolean
        StatusLabel.Text = ErrorMsg
        Return Selector.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK
    End Function
#End Region

End Class
