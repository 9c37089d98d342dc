' Stand-in for System.DirectoryServices.AccountManagement, which Mono lacks: users and groups of the
' domain over LDAP (see LdapServer.vb), or of this machine's own store (passwd and group).
' Only the members the project calls.
Imports System.Security.Principal

Namespace System.DirectoryServices.AccountManagement

    Public Enum ContextType
        Machine = 0
        Domain = 1
        ApplicationDirectory = 2
    End Enum

    Public Enum IdentityType
        SamAccountName = 0
        Name = 1
        UserPrincipalName = 2
        DistinguishedName = 3
        Sid = 4
        Guid = 5
    End Enum

    Public Class PrincipalServerDownException
        Inherits Exception
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class PrincipalOperationException
        Inherits Exception
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class PrincipalContext
        Implements IDisposable

        Public ReadOnly Property ContextType As ContextType
        Public ReadOnly Property Name As String
        Friend ReadOnly Host As String

        Public Sub New(ByVal contextType As ContextType)
            Me.New(contextType, Nothing)
        End Sub

        ''' <summary>Throws, as Windows does, when the domain or the machine's store can't be reached.</summary>
        Public Sub New(ByVal contextType As ContextType, ByVal name As String)
            Me.ContextType = contextType
            Me.Name = If(name, If(contextType = ContextType.Domain, Setting("AD_DOMAIN"), Environment.MachineName))
            Try
                If contextType = ContextType.Domain Then
                    Host = ServerOf(Me.Name)
                    WithLdap(Host, Function(conn) True)
                Else
                    MachineNames("passwd")
                    MachineNames("group")
                End If
            Catch ex As Exception
                If contextType = ContextType.Domain Then Throw New PrincipalServerDownException("The server could not be contacted.", ex)
                Throw New PrincipalOperationException(ex.Message, ex)
            End Try
        End Sub

        Friend Function Find(ByVal filter As String) As List(Of Principal)
            If ContextType = ContextType.Machine Then
                Dim machine As New List(Of Principal)
                For Each child As DirectoryEntry In New DirectoryEntry("WinNT://.,computer").Children
                    Dim p As Principal = If(child.Path.EndsWith(",user"), New UserPrincipal(Me), CType(New GroupPrincipal(Me), Principal))
                    p.Entry = child
                    ' The machine's store is searched by kind of principal alone.
                    If p.Filter() = filter Then machine.Add(p)
                Next
                Return machine
            End If
            Return (From e In Search(Host, BaseDN(Name), LdapConnection.SCOPE_SUB, filter, Nothing)
                    Select Principal.FromEntry(Me, New DirectoryEntry(Host, e))).ToList()
        End Function

        Friend Function FindOne(ByVal filter As String) As Principal
            Return Find(filter).FirstOrDefault()
        End Function

        ''' <summary>
        ''' Does nothing here, unlike .NET, where Dispose releases the context's connections; this
        ''' stub keeps its LDAP connections open for the whole process.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class Principal
        Implements IDisposable

        Friend ReadOnly Context As PrincipalContext
        Friend Entry As DirectoryEntry
        Private ReadOnly Query As New Dictionary(Of String, String)

        Protected Sub New(ByVal context As PrincipalContext)
            If context Is Nothing Then Throw New ArgumentException("Context cannot be null.")
            Me.Context = context
        End Sub

        Friend Shared Function FromEntry(ByVal context As PrincipalContext, ByVal entry As DirectoryEntry) As Principal
            Dim p As Principal = If(entry.Properties("objectClass").Contains("group"), CType(New GroupPrincipal(context), Principal), New UserPrincipal(context))
            p.Entry = entry
            Return p
        End Function

        Friend MustOverride ReadOnly Property ObjectFilter As String

        ''' <summary>The LDAP filter of this principal used as a query by example.</summary>
        Friend Function Filter() As String
            Return "(&" & ObjectFilter & String.Concat(From q In Query Select "(" & q.Key & "=" & Escape(q.Value) & ")") & ")"
        End Function

        Protected Function Attribute(ByVal name As String) As String
            If Entry Is Nothing Then Return If(Query.ContainsKey(name), Query(name), Nothing)
            Return CStr(Entry.Properties(name).Value)
        End Function

        Public ReadOnly Property Name As String
            Get
                Return Attribute("name")
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return Attribute("description")
            End Get
        End Property

        Public Property SamAccountName As String
            Get
                Return Attribute("sAMAccountName")
            End Get
            Set(value As String)
                Query("sAMAccountName") = value
            End Set
        End Property

        Public ReadOnly Property Sid As SecurityIdentifier
            Get
                Return New SecurityIdentifier(CType(Entry.Properties("objectSid").Value, Byte()), 0)
            End Get
        End Property

        Public Function GetUnderlyingObject() As Object
            Return Entry
        End Function

        Public Overridable Sub Save()
            Entry.CommitChanges()
        End Sub

        ''' <summary>The groups of memberOf and, as on Windows, the primary group.</summary>
        Public Function GetGroups() As PrincipalSearchResult(Of Principal)
            Dim groups As New List(Of Principal)
            For Each dn As Object In Entry.Properties("memberOf")
                groups.Add(FromEntry(Context, New DirectoryEntry("LDAP://" & Context.Host & "/" & CStr(dn))))
            Next
            If Entry.Properties.Contains("primaryGroupID") Then
                Dim primary As String = Sid.AccountDomainSid.Value & "-" & CStr(Entry.Properties("primaryGroupID").Value)
                groups.AddRange(Context.Find("(objectSid=" & primary & ")"))
            End If
            Return New PrincipalSearchResult(Of Principal)(groups)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class UserPrincipal
        Inherits Principal

        Public Sub New(ByVal context As PrincipalContext)
            MyBase.New(context)
        End Sub

        Friend Overrides ReadOnly Property ObjectFilter As String
            Get
                Return "(objectCategory=person)(objectClass=user)"
            End Get
        End Property

        ''' <summary>
        ''' identityType is ignored here: the value is always matched against sAMAccountName,
        ''' whereas .NET matches it against the attribute that the identity type names.
        ''' </summary>
        Public Shared Function FindByIdentity(ByVal context As PrincipalContext, ByVal identityType As IdentityType, ByVal identityValue As String) As UserPrincipal
            Dim query As New UserPrincipal(context) With {.SamAccountName = identityValue}
            Return CType(context.FindOne(query.Filter()), UserPrincipal)
        End Function

        ''' <summary>The disable bit of userAccountControl, written by Save.</summary>
        Public Property Enabled As Boolean?
            Get
                Return (CInt(Entry.Properties("userAccountControl").Value) And 2) = 0
            End Get
            Set(value As Boolean?)
                Dim flags As Integer = CInt(Entry.Properties("userAccountControl").Value) And Not 2
                Entry.Properties("userAccountControl").Value = If(value.GetValueOrDefault(), flags, flags Or 2)
            End Set
        End Property
    End Class

    Public Class GroupPrincipal
        Inherits Principal

        ''' <summary>
        ''' Starts empty and only records the adds and removes that Save will write, unlike .NET,
        ''' where this collection lists the group's current members.
        ''' </summary>
        Public ReadOnly Property Members As New PrincipalCollection

        Public Sub New(ByVal context As PrincipalContext)
            MyBase.New(context)
        End Sub

        Friend Overrides ReadOnly Property ObjectFilter As String
            Get
                Return "(objectClass=group)"
            End Get
        End Property

        ''' <summary>
        ''' Matches only sAMAccountName or name, whereas the .NET overload without an identity type
        ''' also tries the other identity forms, such as the distinguished name, SID or GUID.
        ''' </summary>
        Public Shared Function FindByIdentity(ByVal context As PrincipalContext, ByVal identityValue As String) As GroupPrincipal
            Dim query As New GroupPrincipal(context)
            Return CType(context.FindOne("(&" & query.ObjectFilter & "(|(sAMAccountName=" & Escape(identityValue) & ")(name=" & Escape(identityValue) & ")))"), GroupPrincipal)
        End Function

        ''' <summary>Writes the members added and removed since the last Save.</summary>
        Public Overrides Sub Save()
            Dim mods As New List(Of LdapModification)
            For Each change In Members.Changes
                mods.Add(New LdapModification(If(change.Value, LdapModification.ADD, LdapModification.DELETE), New LdapAttribute("member", change.Key)))
            Next
            Members.Changes.Clear()
            Modify(Context.Host, Entry.DistinguishedName, mods)
            MyBase.Save()
        End Sub
    End Class

    Public Class PrincipalCollection
        ''' <summary>Member DNs to add (True) or remove (False) at Save.</summary>
        Friend ReadOnly Changes As New List(Of KeyValuePair(Of String, Boolean))

        ''' <summary>
        ''' Only users are looked up here and identityType is ignored, while .NET also accepts
        ''' groups as members and honours the identity type.
        ''' </summary>
        Public Sub Add(ByVal context As PrincipalContext, ByVal identityType As IdentityType, ByVal identityValue As String)
            Changes.Add(New KeyValuePair(Of String, Boolean)(Member(context, identityValue), True))
        End Sub

        ''' <summary>
        ''' Always returns True here, unlike .NET, which returns False when the principal was not a
        ''' member.
        ''' </summary>
        Public Function Remove(ByVal context As PrincipalContext, ByVal identityType As IdentityType, ByVal identityValue As String) As Boolean
            Changes.Add(New KeyValuePair(Of String, Boolean)(Member(context, identityValue), False))
            Return True
        End Function

        Private Shared Function Member(ByVal context As PrincipalContext, ByVal samAccountName As String) As String
            Dim user As UserPrincipal = UserPrincipal.FindByIdentity(context, IdentityType.SamAccountName, samAccountName)
            ' .NET throws NoMatchingPrincipalException with this message; this stub throws an
            ' ArgumentException instead.
            If user Is Nothing Then Throw New ArgumentException("No principal matching the specified parameters was found.")
            Return user.Entry.DistinguishedName
        End Function
    End Class

    Public Class PrincipalSearcher
        Implements IDisposable

        Private ReadOnly QueryFilter As Principal

        Public Sub New(ByVal queryFilter As Principal)
            Me.QueryFilter = queryFilter
        End Sub

        Public Function FindAll() As PrincipalSearchResult(Of Principal)
            Return New PrincipalSearchResult(Of Principal)(QueryFilter.Context.Find(QueryFilter.Filter()))
        End Function

        Public Function FindOne() As Principal
            Return QueryFilter.Context.FindOne(QueryFilter.Filter())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class PrincipalSearchResult(Of T)
        Implements IEnumerable(Of T), IDisposable

        Private ReadOnly Items As List(Of T)

        Friend Sub New(ByVal items As List(Of T))
            Me.Items = items
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
