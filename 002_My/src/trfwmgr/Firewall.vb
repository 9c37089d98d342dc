' Unpacks the interop assembly from a gzip resource beside the executable if it is not there yet.
' It then adds two application exceptions and two UDP port openings to the current firewall
' profile. Main must unpack before openFirewall runs, because openFirewall's locals use
' NetFwTypeLib types. setProfile fills the shared fwProfile field that openFirewall then reads,
' and getInstance creates each COM object by class ID.
Imports System.IO
Imports System.IO.Compression
Imports System.Reflection


Namespace trfwmgr
Module Firewall

    ' An INetFwProfile, held as Object: Mono loads the types of a module's fields before Main
    ' runs, and Main must first unpack the assembly that holds NetFwTypeLib.
    Private fwProfile As Object


    ''' <summary>
    ''' STAThread puts the main thread in a single-threaded apartment for the COM objects created
    ''' below.
    ''' </summary>
    <STAThread()> _
    Sub Main()

        Try
            ' Dir returns an empty string when no normal file matches, so only a missing dll is
            ' unpacked; an existing one is kept as it is.
            If Dir(My.Application.Info.DirectoryPath & "\Interop.NetFwTypeLib.dll", FileAttribute.Normal) = "" Then

                ' The resource is opened before the file is made, so a failure leaves no empty
                ' file behind that the check above would take for an unpacked copy.
                Using inFile As GZipStream = New GZipStream( _
                Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("trfwmgr.Interop.NetFwTypeLib.dll.zip"), _
                CompressionMode.Decompress)

                    Using outFile As FileStream = File.Create(My.Application.Info.DirectoryPath & "\Interop.NetFwTypeLib.dll")
                        ' ReadByte yields -1 at the end of the decompressed stream and otherwise 0
                        ' to 255, so the cast to Byte cannot overflow.
                        Dim i As Integer = inFile.ReadByte()
                        Do While i <> -1
                            outFile.WriteByte(CType(i, Byte))
                            i = inFile.ReadByte()
                        Loop

                    End Using

                End Using

            End If

            ' Any exception here or during unpacking falls into the empty Catch, so Main ends
            ' without reporting it and entries after the failing step are not added.
            openFirewall()

        Catch

        End Try

    End Sub


    ''' <summary>
    ''' Each entry is a fresh COM object, filled in fully before Add, and the collection is fetched
    ''' again from fwProfile before each addition.
    ''' </summary>
    Sub openFirewall()

        setProfile()

        Dim fwAuthApps As NetFwTypeLib.INetFwAuthorizedApplications

        ' fwProfile is an Object, so AuthorizedApplications is resolved by late binding at run
        ' time and then converted to the interface type.
        fwAuthApps = fwProfile.AuthorizedApplications
        Dim fwApp As NetFwTypeLib.INetFwAuthorizedApplication
        fwApp = CType(getInstance("INetAuthApp"), NetFwTypeLib.INetFwAuthorizedApplication)
        fwApp.Name = "TekRADIUS Server"
        fwApp.ProcessImageFileName = My.Application.Info.DirectoryPath & "\TekRADIUS.exe"
        fwAuthApps.Add(fwApp)
        fwAuthApps = Nothing


        fwAuthApps = fwProfile.AuthorizedApplications
        Dim fwM As NetFwTypeLib.INetFwAuthorizedApplication
        fwM = CType(getInstance("INetAuthApp"), NetFwTypeLib.INetFwAuthorizedApplication)
        fwM.Name = "TekRADIUS Manager"
        fwM.ProcessImageFileName = My.Application.Info.DirectoryPath & "\TRManager.exe"
        fwAuthApps.Add(fwM)
        fwAuthApps = Nothing


        Dim fwPorts As NetFwTypeLib.INetFwOpenPorts
        fwPorts = fwProfile.GloballyOpenPorts

        Dim fwPort1 As NetFwTypeLib.INetFwOpenPort
        fwPort1 = CType(getInstance("INetOpenPort"), NetFwTypeLib.INetFwOpenPort)
        ' The authentication entry uses port 1812 and the accounting entry below uses 1813, both
        ' over UDP.
        fwPort1.Port = 1812
        fwPort1.Protocol = NetFwTypeLib.NET_FW_IP_PROTOCOL_.NET_FW_IP_PROTOCOL_UDP
        fwPort1.Name = "TekRADIUS Authentication"
        fwPorts.Add(fwPort1)
        fwPorts = Nothing

        fwPorts = fwProfile.GloballyOpenPorts

        Dim fwPort2 As NetFwTypeLib.INetFwOpenPort
        fwPort2 = CType(getInstance("INetOpenPort"), NetFwTypeLib.INetFwOpenPort)
        fwPort2.Port = 1813
        fwPort2.Protocol = NetFwTypeLib.NET_FW_IP_PROTOCOL_.NET_FW_IP_PROTOCOL_UDP
        fwPort2.Name = "TekRADIUS Accounting"
        fwPorts.Add(fwPort2)
        fwPorts = Nothing

    End Sub


    ''' <summary>
    ''' Walks from manager to local policy to current profile and keeps only the profile; it must
    ''' run before openFirewall reads fwProfile, which is Nothing until then.
    ''' </summary>
    Private Sub setProfile()

        Dim fwMgr As NetFwTypeLib.INetFwMgr
        fwMgr = CType(getInstance("INetFwMgr"), NetFwTypeLib.INetFwMgr)
        Dim fwPolicy As NetFwTypeLib.INetFwPolicy
        fwPolicy = fwMgr.LocalPolicy
        fwProfile = fwPolicy.CurrentProfile
        fwMgr = Nothing
        fwPolicy = Nothing

    End Sub


    ''' <summary>
    ''' Maps each of three names to a class ID and creates that COM class; any other name returns
    ''' Nothing.
    ''' </summary>
    Private Function getInstance(ByVal typeName As String) As Object

        If typeName = "INetFwMgr" Then
            Dim firewallType As Type
            Dim firewallClass As New Guid("{304CE942-6E39-40D8-943A-B913C40C9CD4}")
            ' GetTypeFromCLSID returns a type even for an unregistered class; the failure shows
            ' only when CreateInstance runs.
            firewallType = Type.GetTypeFromCLSID(firewallClass)
            Return Activator.CreateInstance(firewallType)
        ElseIf typeName = "INetAuthApp" Then
            Dim firewallType As Type
            Dim firewallClass As New Guid("{EC9846B3-2762-4A6B-A214-6ACB603462D2}")
            firewallType = Type.GetTypeFromCLSID(firewallClass)
            Return Activator.CreateInstance(firewallType)
        ElseIf typeName = "INetOpenPort" Then
            Dim firewallType As Type
            Dim firewallClass As New Guid("{0CA545C6-37AD-4A6C-BF92-9F7610067EF5}")
            firewallType = Type.GetTypeFromCLSID(firewallClass)
            Return Activator.CreateInstance(firewallType)
        End If

        Return Nothing

    End Function


End Module
End Namespace
