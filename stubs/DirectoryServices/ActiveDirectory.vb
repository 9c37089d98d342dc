' Stand-in for System.DirectoryServices.ActiveDirectory: the computer's domain is the one that
' AD_DOMAIN names (see LdapServer.vb). Only the members the project calls.
Namespace System.DirectoryServices.ActiveDirectory

    Public Enum DirectoryContextType
        Domain = 0
        Forest = 1
        DirectoryServer = 2
        ConfigurationSet = 3
        ApplicationPartition = 4
    End Enum

    Public Class DirectoryContext
        Public ReadOnly Property ContextType As DirectoryContextType
        Public ReadOnly Property Name As String

        Public Sub New(ByVal contextType As DirectoryContextType, ByVal name As String)
            Me.ContextType = contextType
            Me.Name = name
        End Sub
    End Class

    Public Class ActiveDirectoryObjectNotFoundException
        Inherits Exception
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class Domain
        Public ReadOnly Property Name As String

        Private Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public Shared Function GetComputerDomain() As Domain
            If Setting("AD_DOMAIN") = "" Then Throw New ActiveDirectoryObjectNotFoundException("The local computer is not joined to a domain or the domain cannot be contacted.")
            Return New Domain(Setting("AD_DOMAIN"))
        End Function

        ''' <summary>
        ''' Unlike .NET, which contacts the domain and throws when the domain cannot be reached,
        ''' this only wraps the given name.
        ''' </summary>
        Public Shared Function GetDomain(ByVal context As DirectoryContext) As Domain
            Return New Domain(context.Name)
        End Function

        Public Function GetDirectoryEntry() As DirectoryEntry
            Return New DirectoryEntry("LDAP://" & ServerOf(Name) & "/" & BaseDN(Name))
        End Function
    End Class

End Namespace
