Imports System.IO

''' <summary>
''' Runs the built trfwmgr.exe under Mono from a new temporary folder and checks the interop
''' assembly it leaves beside itself. Start copies the program in, can plant a file with given text
''' at the interop path, runs the program until it exits and returns that path for each test to
''' inspect.
''' </summary>
Public Class TrfwmgrTests

    ''' <summary>Starts trfwmgr.exe, copied into a folder of its own, as the README's command does.</summary>
    Private Shared Function Start(ByVal existingCopy As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "trfwmgr.exe"), Path.Combine(folder, "trfwmgr.exe"))
        ' A planted file of plain text lets a test tell whether the program overwrote it.
        If existingCopy IsNot Nothing Then File.WriteAllText(Path.Combine(folder, "Interop.NetFwTypeLib.dll"), existingCopy)
        Dim info As New ProcessStartInfo("mono", "trfwmgr.exe") With {.WorkingDirectory = folder, .UseShellExecute = False}
        ' MONO_IOMAP=all makes Mono match Windows-style paths regardless of case and separator.
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("MONO_DEBUG") = "no-gdb-backtrace"
        Using p As Process = Process.Start(info)
            ' Windows Firewall's COM classes are not on this machine: openFirewall ends the process.
            p.WaitForExit(60000)
        End Using
        ' The path is returned even when nothing was written, so a test that loads it fails at
        ' that point.
        Return Path.Combine(folder, "Interop.NetFwTypeLib.dll")
    End Function

    <Fact>
    Public Sub MainUnpacksTheInteropAssemblyBesideItself()
        Dim unpacked As String = Start(Nothing)
        Assert.NotNull(Reflection.Assembly.LoadFile(unpacked).GetType("NetFwTypeLib.INetFwMgr"))
    End Sub

    <Fact>
    Public Sub MainKeepsACopyThatIsAlreadyThere()
        Assert.Equal("kept", File.ReadAllText(Start("kept")))
    End Sub

End Class
