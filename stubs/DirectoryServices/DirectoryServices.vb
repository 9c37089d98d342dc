' Stand-in for System.DirectoryServices (Mono's binds anonymously, gives objectSid as a String and
' commits only String values): entries and searches over LDAP against the domain controller, and
' "WinNT://.,computer" for this machine's own groups. Only the members the project calls.
Namespace System.DirectoryServices

    Public Enum SearchScope
        Base = 0
        OneLevel = 1
        Subtree = 2
    End Enum

    Public Class PropertyValueCollection
        Inherits List(Of Object)

        Friend Changed As Boolean

        ''' <summary>Nothing, the one value, or an array of all of them.</summary>
        Public Property Value As Object
            Get
                If Count = 0 Then Return Nothing
                If Count = 1 Then Return Me(0)
                Return ToArray()
            End Get
            Set(value As Object)
                Clear()
                If value IsNot Nothing Then Add(value)
                Changed = True
            End Set
        End Property
    End Class

    Public Class PropertyCollection
        Private ReadOnly Items As New Dictionary(Of String, PropertyValueCollection)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal propertyName As String) As PropertyValueCollection
            Get
                If Not Items.ContainsKey(propertyName) Then Items(propertyName) = New PropertyValueCollection
                Return Items(propertyName)
            End Get
        End Property

        Public Function Contains(ByVal propertyName As String) As Boolean
            Return Items.ContainsKey(propertyName) AndAlso Items(propertyName).Count > 0
        End Function

        Friend ReadOnly Property Names As IEnumerable(Of String)
            Get
                Return Items.Keys
            End Get
        End Property
    End Class

    Public Class DirectoryEntry
        Implements IDisposable

        Private Loaded As PropertyCollection

        ''' <summary>Binds to the root of the computer's domain as the logged-on user.</summary>
        Public Sub New()
            Me.New("LDAP://" & ServerOf(Setting("AD_DOMAIN")) & "/" & If(Setting("AD_DOMAIN") = "", "", BaseDN(Setting("AD_DOMAIN"))))
        End Sub

        ''' <summary>"LDAP://host/DN", or "WinNT://.,computer" and its children.</summary>
        Public Sub New(ByVal path As String)
            Me.Path = path
            If path.StartsWith("WinNT://", StringComparison.OrdinalIgnoreCase) Then
                Name = path.Substring(8).Split(","c)(0).Split("/"c).Last()
                Loaded = New PropertyCollection
                Loaded("name").Add(Name)
            Else
                Dim rest As String = path.Substring(path.IndexOf("//") + 2)
                Server = rest.Split("/"c)(0)
                DistinguishedName = If(rest.Contains("/"), rest.Substring(rest.IndexOf("/") + 1), "")
                Name = DistinguishedName.Split(","c)(0)
            End If
        End Sub

        Friend Sub New(ByVal host As String, ByVal entry As LdapEntry)
            Me.New("LDAP://" & host & "/" & entry.DN)
            Loaded = New PropertyCollection
            For Each attr As LdapAttribute In entry.getAttributeSet()
                Loaded(attr.Name).AddRange(Values(attr))
            Next
        End Sub

        Public ReadOnly Property Path As String

        Public ReadOnly Property Name As String
        Friend ReadOnly Property Server As String
        Friend ReadOnly Property DistinguishedName As String

        Public ReadOnly Property Properties As PropertyCollection
            Get
                If Loaded Is Nothing Then
                    Dim found As List(Of LdapEntry) = Search(Server, DistinguishedName, LdapConnection.SCOPE_BASE, "(objectClass=*)", Nothing)
                    Loaded = New DirectoryEntry(Server, found(0)).Loaded
                End If
                Return Loaded
            End Get
        End Property

        ''' <summary>Writes every changed property, whatever the type of its values.</summary>
        Public Sub CommitChanges()
            Dim mods As New List(Of LdapModification)
            For Each name As String In Properties.Names
                Dim values As PropertyValueCollection = Properties(name)
                If Not values.Changed Then Continue For
                Dim attr As New LdapAttribute(name)
                For Each v As Object In values
                    If TypeOf v Is Byte() Then
                        Dim bytes As Byte() = DirectCast(v, Byte())
                        Dim signed(bytes.Length - 1) As SByte
                        Buffer.BlockCopy(bytes, 0, signed, 0, bytes.Length)
                        attr.addValue(signed)
                    Else
                        attr.addValue(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                    End If
                Next
                mods.Add(New LdapModification(If(values.Count = 0, LdapModification.DELETE, LdapModification.REPLACE), attr))
                values.Changed = False
            Next
            Modify(Server, DistinguishedName, mods)
        End Sub

        ''' <summary>For "WinNT://.,computer", this machine's groups (schema "group") and users ("user").</summary>
        Public ReadOnly Property Children As New DirectoryEntries(Me)

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class DirectoryEntries
        Implements IEnumerable

        Private ReadOnly Parent As DirectoryEntry
        Public ReadOnly Property SchemaFilter As New Specialized.StringCollection

        Friend Sub New(ByVal parent As DirectoryEntry)
            Me.Parent = parent
        End Sub

        ''' <summary>
        ''' Parent is ignored here: every entry lists this machine's users and groups. In .NET, an
        ''' entry lists its own children.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim children As New List(Of DirectoryEntry)
            For Each schema As String In {"user", "group"}
                If SchemaFilter.Count > 0 AndAlso Not SchemaFilter.Contains(schema) Then Continue For
                For Each name As String In MachineNames(If(schema = "user", "passwd", "group"))
                    children.Add(New DirectoryEntry("WinNT://./" & name & "," & schema))
                Next
            Next
            Return children.GetEnumerator()
        End Function
    End Class

    Public Class DirectorySearcher
        Implements IDisposable

        Private ReadOnly Root As DirectoryEntry
        Public Property Filter As String = "(objectClass=*)"
        Public Property SearchScope As SearchScope = SearchScope.Subtree
        Public ReadOnly Property PropertiesToLoad As New Specialized.StringCollection

        Public Sub New(ByVal searchRoot As DirectoryEntry)
            Root = searchRoot
        End Sub

        Public Function FindOne() As SearchResult
            Dim attrs As String() = If(PropertiesToLoad.Count = 0, Nothing, PropertiesToLoad.Cast(Of String).ToArray())
            Dim found As List(Of LdapEntry) = Search(Root.Server, Root.DistinguishedName, SearchScope, Filter, attrs)
            If found.Count = 0 Then Return Nothing
            Return New SearchResult(New DirectoryEntry(Root.Server, found(0)))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class SearchResult
        Private ReadOnly Entry As DirectoryEntry

        Friend Sub New(ByVal entry As DirectoryEntry)
            Me.Entry = entry
        End Sub

        Public ReadOnly Property Path As String
            Get
                Return Entry.Path
            End Get
        End Property

        ''' <summary>
        ''' Gives the entry's PropertyCollection, where .NET gives a separate
        ''' ResultPropertyCollection of the loaded values.
        ''' </summary>
        Public ReadOnly Property Properties As PropertyCollection
            Get
                Return Entry.Properties
            End Get
        End Property
    End Class

End Namespace
