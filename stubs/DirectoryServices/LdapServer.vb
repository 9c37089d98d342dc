' Stand-in for the Windows domain that System.DirectoryServices reaches: the settings of the
' computer's domain and of the logged-on user, taken from environment variables, and the LDAP
' connection to the domain controller (stubs/samba-dc.sh) through Mono's Novell.Directory.Ldap.
'   AD_DOMAIN    the computer's domain (DNS name); unset means the computer is in no domain
'   AD_SERVER    the domain controller's host (default: AD_DOMAIN)
'   AD_USER      the account that stands for the logged-on Windows user
'   AD_PASSWORD  its password
'   AD_MACHINE_ETC  the folder of this machine's own store, passwd and group (default: /etc)
Friend Module LdapServer

    Friend Function Setting(ByVal name As String) As String
        Return If(Environment.GetEnvironmentVariable(name), "")
    End Function

    Friend Function ServerOf(ByVal domain As String) As String
        Return If(Setting("AD_SERVER") = "", domain, Setting("AD_SERVER"))
    End Function

    Friend Function BaseDN(ByVal domain As String) As String
        Return "DC=" & String.Join(",DC=", domain.Split("."c))
    End Function

    ''' <summary>A value written into an LDAP filter, its special characters escaped.</summary>
    Friend Function Escape(ByVal value As String) As String
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29")
    End Function

    ' Connections stay open for the life of the process: Disconnect in Mono's Novell.Directory.Ldap
    ' aborts its reader thread, which was seen to bring down the runtime.
    Private ReadOnly Connections As New Dictionary(Of String, LdapConnection)

    ''' <summary>Runs the action on a connection to the host, bound as the logged-on user.</summary>
    Friend Function WithLdap(Of T)(ByVal host As String, ByVal action As Func(Of LdapConnection, T)) As T
        If host = "" Then Throw New Runtime.InteropServices.COMException("The specified domain either does not exist or could not be contacted.")
        Dim user As String = Setting("AD_USER")
        If Not user.Contains("@") AndAlso Not user.Contains("=") Then user &= "@" & Setting("AD_DOMAIN")
        Dim key As String = host & vbLf & user & vbLf & Setting("AD_PASSWORD")
        SyncLock Connections
            Dim conn As LdapConnection = Nothing
            If Not Connections.TryGetValue(key, conn) OrElse Not conn.Connected Then
                conn = New LdapConnection()
                conn.Connect(host, 389)
                conn.Bind(3, user, Setting("AD_PASSWORD"))
                Connections(key) = conn
            End If
            Return action(conn)
        End SyncLock
    End Function

    ''' <summary>Applies the modifications to the entry, when there are any.</summary>
    Friend Sub Modify(ByVal host As String, ByVal dn As String, ByVal mods As List(Of LdapModification))
        If mods.Count > 0 Then WithLdap(host, Function(conn)
                                                  conn.Modify(dn, mods.ToArray())
                                                  Return True
                                              End Function)
    End Sub

    Friend Function Search(ByVal host As String, ByVal base As String, ByVal scope As Integer, ByVal filter As String, ByVal attrs As String()) As List(Of LdapEntry)
        Return WithLdap(host, Function(conn)
                                  Dim found As New List(Of LdapEntry)
                                  Dim results As LdapSearchResults = conn.Search(base, scope, filter, attrs, False)
                                  While results.hasMore()
                                      Try
                                          found.Add(results.next())
                                      Catch ex As LdapReferralException
                                          ' Referrals to other partitions are not followed.
                                      End Try
                                  End While
                                  Return found
                              End Function)
    End Function

    ''' <summary>The attribute's values in the types Windows gives them.</summary>
    Friend Function Values(ByVal attr As LdapAttribute) As List(Of Object)
        Dim list As New List(Of Object)
        Select Case attr.Name.ToLowerInvariant()
            Case "objectsid", "objectguid"
                For Each v As SByte() In attr.ByteValueArray
                    Dim bytes(v.Length - 1) As Byte
                    Buffer.BlockCopy(v, 0, bytes, 0, v.Length)
                    list.Add(bytes)
                Next
            Case "useraccountcontrol", "primarygroupid"
                For Each v As String In attr.StringValueArray
                    list.Add(CInt(v))
                Next
            Case Else
                list.AddRange(attr.StringValueArray)
        End Select
        Return list
    End Function

    ''' <summary>The names in the first field of each line of the machine store's passwd or group.</summary>
    Friend Function MachineNames(ByVal file As String) As List(Of String)
        Dim folder As String = If(Setting("AD_MACHINE_ETC") = "", "/etc", Setting("AD_MACHINE_ETC"))
        Return (From line In IO.File.ReadAllLines(IO.Path.Combine(folder, file))
                Where line.Contains(":") Select line.Split(":"c)(0)).ToList()
    End Function

End Module
