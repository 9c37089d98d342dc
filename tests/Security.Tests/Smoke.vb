Public Class Smoke
    <Fact>
    Public Sub Shows()
        Dim f As New ADGUM.ADDGUM
        f.Show()
        Application.DoEvents()
        Assert.True(f.UserList.Items.Count > 0)
        Assert.Equal("Version 1.0", TRManager.My.MyProject.Forms.SplashScreen.VersionLabel.Text)
        f.Close()
    End Sub
End Class
