' Fills a checklist with the CN of each root certificate in the local machine store, pre-checked
' when its lowercased name is in the passed list. Certificates whose subject has no CN match are
' skipped. Errors are kept in ErrorMsg and closing keys work as in the group selector.
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography.X509Certificates
Public Class CASelector
    Public ErrorMsg As String = ""

    Public Sub New(ByVal SelectedItems As List(Of String), ByVal Location As Point, ByVal Width As Integer)
        ' Group 2 captures the CN value up to ", " or the end of the subject, so "CN=Example Root,
        ' O=Org" gives "Example Root".
        Dim RegexSubject As New Regex("(CN=)([\w|\s|\.|\d|\\|\-|,|\*|'|_|(|)|""]+)(,\s|$)")
        ' This call is required by the designer.
        InitializeComponent()
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = Location
        Me.Size = New Size(Width, Me.Size.Height)
        Try
            Using CAStore As New X509Store(StoreName.Root, StoreLocation.LocalMachine)
                CAStore.Open(OpenFlags.ReadOnly)
                For Each CA As X509Certificate2 In CAStore.Certificates
                    If RegexSubject.Match(CA.Subject).Success = True Then
                        ' The match is run again here to read the captured group.
                        Dim CAName As String = RegexSubject.Match(CA.Subject).Groups(2).Value
                        If String.IsNullOrEmpty(CAName) = False Then
                            ' SelectedItems must hold lowercase names for a certificate to start
                            ' checked.
                            If SelectedItems.Contains(CAName.ToLowerInvariant) Then
                                Me.CAList.Items.Add(CAName, True)
                            Else
                                Me.CAList.Items.Add(CAName, False)
                            End If
                        End If
                    End If
                Next
            End Using
        Catch ex As Exception
            Me.ErrorMsg = ex.Message.Replace(vbCrLf, " ")
        End Try
    End Sub

    Private Sub CASelector_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Escape) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf (e.KeyCode = Keys.Enter) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
