Imports System.Security.Principal
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.DirectoryServices

''' <summary>
''' Splash form whose progress, label and closing can be driven from other threads, because each
''' public method re-runs itself on the form's thread through Invoke.
''' </summary>
Public NotInheritable Class SplashScreen

    Public Delegate Sub PerformProgressCB()
    Public Delegate Sub DisplayProgressCB(ByVal Message As String)
    Public Delegate Sub CloseSplashCB()

    ''' <summary>
    ''' Gets the SID of the computer's domain from its objectSid and derives the Domain Admins group
    ''' SID from it. Any exception, such as having no domain or no directory access, returns False.
    ''' </summary>
    Private Function IsDomainAdmin(ByVal identity As WindowsIdentity) As Boolean
        Try
            Using de As DirectoryEntry = ActiveDirectory.Domain.GetDomain(New ActiveDirectory.DirectoryContext(ActiveDirectory.DirectoryContextType.Domain, ActiveDirectory.Domain.GetComputerDomain.Name)).GetDirectoryEntry()
                Dim DomainSidBytes As Byte() = DirectCast(de.Properties("objectSid").Value, Byte())
                Dim DomainSid As New SecurityIdentifier(DomainSidBytes, 0)
                Dim DomainAdminsSid As New SecurityIdentifier(WellKnownSidType.AccountDomainAdminsSid, DomainSid)
                Dim principal As New WindowsPrincipal(identity)
                Return (principal.IsInRole(DomainAdminsSid))
            End Using
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Lowers ProgressBar.Maximum by 2 unless the user is a local Administrator. If
    ''' Thread.CurrentPrincipal cannot be cast to WindowsPrincipal, the SystemException leads to the
    ''' domain-admin check instead. If that check also fails, Maximum is left unchanged.
    ''' </summary>
    Private Sub SplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim principal As WindowsPrincipal = CType(Thread.CurrentPrincipal, WindowsPrincipal)
            If Not principal.IsInRole(WindowsBuiltInRole.Administrator) Then
                Me.ProgressBar.Maximum -= 2
            End If
        Catch ex As SystemException
            Try
                If IsDomainAdmin(WindowsIdentity.GetCurrent) = False Then
                    Me.ProgressBar.Maximum -= 2
                End If
            Catch

            End Try
        End Try

        Me.VersionLabel.Text = "Version " & My.Application.Info.Version.ToString(2)
    End Sub

    Public Sub SetMaximum()
        ' Called from another thread, the method re-enters itself on the UI thread through Invoke,
        ' which waits until that call finishes.
        If Me.ProgressBar.InvokeRequired Then
            Dim d As New SplashScreen.PerformProgressCB(AddressOf Me.SetMaximum)
            Me.Invoke(d)
        Else
            Me.ProgressBar.Maximum -= 1
        End If
    End Sub

    Public Sub PerformProgress()
        If Me.ProgressBar.InvokeRequired Then
            Dim d As New SplashScreen.PerformProgressCB(AddressOf Me.PerformProgress)
            Me.Invoke(d)
        Else
            Me.ProgressBar.PerformStep()
        End If
    End Sub

    Public Sub DisplayProgress(ByVal Message As String)
        If Me.ProgressLabel.InvokeRequired Then
            Dim d As New SplashScreen.DisplayProgressCB(AddressOf Me.DisplayProgress)
            ' The message travels as the single delegate argument.
            Me.Invoke(d, New Object() {Message})
        Else
            Me.ProgressLabel.Text = Message
        End If
    End Sub

    Public Sub CloseSplash()
        If Me.InvokeRequired Then
            Dim d As New SplashScreen.CloseSplashCB(AddressOf Me.CloseSplash)
            ' An empty argument array matches the parameterless delegate.
            Me.Invoke(d, New Object() {})
        Else
            Me.Close()
        End If
    End Sub

End Class

Public Class MyProgressBar : Inherits ProgressBar

    Public Sub New()
        MyBase.New()

        ' UserPaint sends all drawing through OnPaint below.
        Me.SetStyle(ControlStyles.UserPaint, True)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim rec As Rectangle = Me.ClientRectangle

        ' Uses floating-point division, so a width of 200 with Value 50 and Maximum 100 gives 100
        ' - 2 = 98 pixels.
        rec.Width = CInt((rec.Width * (Me.Value / Me.Maximum))) - 2
        ' The themed background is drawn only when visual styles are available; otherwise only the
        ' orange fill appears.
        If Windows.Forms.ProgressBarRenderer.IsSupported Then _
            Windows.Forms.ProgressBarRenderer.DrawHorizontalBar(e.Graphics, Me.ClientRectangle)
        rec.Height = rec.Height - 2
        ' The fill starts one pixel in from the top-left corner, and its height is reduced by 2.
        e.Graphics.FillRectangle(Brushes.OrangeRed, 1, 1, rec.Width, rec.Height)

    End Sub 'OnPaint

End Class
