' STAND-IN for ADSI, the Windows directory client behind System.DirectoryServices: Mono's own
' System.DirectoryServices fails on the calls that OU Passwords makes. It has only the members
' that the program calls, and does the LDAP work through Novell.Directory.Ldap. As ADSI does, a
' serverless path ("LDAP://rootDSE", "LDAP://DC=example,DC=com") goes to the domain controller,
' here the host that $ADSI_SERVER names (host or host:port; localhost by default); paths keep
' the form "LDAP://" and the DN; SchemaClassName is the object's most specific class; and a
' filter's "(!attr...)" is read as "(!(attr...))".

Public Enum SearchScope
    Base = LdapConnection.SCOPE_BASE
    OneLevel = LdapConnection.SCOPE_ONE
    Subtree = LdapConnection.SCOPE_SUB
End Enum

Friend Module Directory

    Private conn As LdapConnection

    ''' <summary>Runs one search; NO_SUCH_OBJECT (32) comes back as an LdapException.</summary>
    Function Search(ByVal dn As String, ByVal scope As SearchScope, ByVal filter As String, ByVal attrs() As String) As List(Of LdapEntry)
        If conn Is Nothing OrElse Not conn.Connected Then
            Dim server() As String = (If(Environment.GetEnvironmentVariable("ADSI_SERVER"), "") & ":").Split(":"c)
            conn = New LdapConnection()
            conn.Connect(If(server(0) = "", "localhost", server(0)), If(server(1) = "", 389, CInt(server(1))))
        End If
        filter = Text.RegularExpressions.Regex.Replace(filter, "\(!([^()]+)\)", "(!($1))")
        Dim found As New List(Of LdapEntry)
        Dim results As LdapSearchResults = conn.Search(dn, scope, filter, attrs, False)
        While results.hasMore()
            Try
                found.Add(results.next())
            Catch ex As LdapReferralException
                ' A reference to another naming context is not followed.
            End Try
        End While
        Return found
    End Function

    ''' <summary>The attributes of an entry, with whole numbers as Long and the rest as String.</summary>
    Function PropertiesOf(ByVal entry As LdapEntry) As PropertyCollection
        Dim props As New PropertyCollection
        For Each attr As LdapAttribute In entry.getAttributeSet()
            Dim values As New PropertyValueCollection
            For Each s As String In attr.StringValueArray
                Dim n As Long
                If Long.TryParse(s, Globalization.NumberStyles.AllowLeadingSign, Globalization.CultureInfo.InvariantCulture, n) Then values.Add(n) Else values.Add(s)
            Next
            props.Add(attr.Name, values)
        Next
        Return props
    End Function

End Module

Public Class DirectoryEntry

    Private ReadOnly m_path As String
    Private m_props As PropertyCollection

    Public Sub New(ByVal path As String)
        m_path = path
    End Sub

    Public ReadOnly Property Path() As String
        Get
            Return m_path
        End Get
    End Property

    ''' <summary>The DN; the empty DN of the rootDSE for "LDAP://rootDSE".</summary>
    Friend ReadOnly Property DN() As String
        Get
            Dim rest As String = m_path.Substring("LDAP://".Length)
            Return If(String.Equals(rest, "rootDSE", StringComparison.OrdinalIgnoreCase), "", rest)
        End Get
    End Property

    ''' <summary>Where the first unescaped comma of the DN stands, or -1.</summary>
    Private Function RdnEnd() As Integer
        Dim dn As String = Me.DN
        Dim i As Integer = 0
        While i < dn.Length
            If dn(i) = "\"c Then
                i += 1
            ElseIf dn(i) = ","c Then
                Return i
            End If
            i += 1
        End While
        Return -1
    End Function

    ''' <summary>The relative name, such as "OU=Sales".</summary>
    Public ReadOnly Property Name() As String
        Get
            Return If(RdnEnd() < 0, DN, DN.Substring(0, RdnEnd()))
        End Get
    End Property

    ''' <summary>Above the topmost DN stands the provider itself, "LDAP:", which has no DN.</summary>
    Public ReadOnly Property Parent() As DirectoryEntry
        Get
            Return New DirectoryEntry(If(RdnEnd() < 0, "LDAP:", "LDAP://" & DN.Substring(RdnEnd() + 1)))
        End Get
    End Property

    Public ReadOnly Property Children() As DirectoryEntries
        Get
            Return New DirectoryEntries(Me)
        End Get
    End Property

    Public ReadOnly Property Properties() As PropertyCollection
        Get
            If m_props Is Nothing Then
                Dim found As List(Of LdapEntry) = Directory.Search(DN, SearchScope.Base, "(objectClass=*)", Nothing)
                m_props = Directory.PropertiesOf(found(0))
            End If
            Return m_props
        End Get
    End Property

    ''' <summary>The most specific of the object's classes, which the directory lists last.</summary>
    Public ReadOnly Property SchemaClassName() As String
        Get
            Dim classes As PropertyValueCollection = Properties("objectClass")
            Return CStr(classes(classes.Count - 1))
        End Get
    End Property

    Public Shared Function Exists(ByVal path As String) As Boolean
        Try
            Return Directory.Search(New DirectoryEntry(path).DN, SearchScope.Base, "(objectClass=*)", New String() {"1.1"}).Count > 0
        Catch ex As LdapException When ex.ResultCode = LdapException.NO_SUCH_OBJECT
            Return False
        End Try
    End Function

End Class

''' <summary>The objects directly below an entry, read each time they are enumerated.</summary>
Public Class DirectoryEntries
    Implements IEnumerable

    Private ReadOnly m_parent As DirectoryEntry

    Friend Sub New(ByVal parent As DirectoryEntry)
        m_parent = parent
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Dim children As New List(Of DirectoryEntry)
        For Each entry As LdapEntry In Directory.Search(m_parent.DN, SearchScope.OneLevel, "(objectClass=*)", New String() {"1.1"})
            children.Add(New DirectoryEntry("LDAP://" & entry.DN))
        Next
        Return children.GetEnumerator()
    End Function

End Class

''' <summary>Attribute values by attribute name, in any case.</summary>
Public Class PropertyCollection
    Inherits Dictionary(Of String, PropertyValueCollection)

    Public Sub New()
        MyBase.New(StringComparer.OrdinalIgnoreCase)
    End Sub

    Public Function Contains(ByVal name As String) As Boolean
        Return ContainsKey(name)
    End Function

    ''' <summary>An attribute the entry lacks has no values.</summary>
    Default Public Overloads ReadOnly Property Item(ByVal name As String) As PropertyValueCollection
        Get
            Dim values As PropertyValueCollection = Nothing
            If TryGetValue(name, values) Then Return values
            Return New PropertyValueCollection
        End Get
    End Property

End Class

Public Class PropertyValueCollection
    Inherits ObjectModel.Collection(Of Object)

    ''' <summary>Nothing, the one value, or all of them as an array.</summary>
    Public ReadOnly Property Value() As Object
        Get
            If Count = 0 Then Return Nothing
            If Count = 1 Then Return Item(0)
            Return Me.ToArray()
        End Get
    End Property

End Class

Public Class DirectorySearcher

    Private ReadOnly m_root As DirectoryEntry
    Public Property Filter As String = "(objectClass=*)"
    Public Property SearchScope As SearchScope = SearchScope.Subtree
    Public ReadOnly Property PropertiesToLoad As New Specialized.StringCollection

    Public Sub New(ByVal searchRoot As DirectoryEntry)
        m_root = searchRoot
    End Sub

    Public Function FindAll() As SearchResultCollection
        Dim attrs() As String = Nothing
        If PropertiesToLoad.Count > 0 Then
            ReDim attrs(PropertiesToLoad.Count - 1)
            PropertiesToLoad.CopyTo(attrs, 0)
        End If
        Dim results As New SearchResultCollection
        For Each entry As LdapEntry In Directory.Search(m_root.DN, SearchScope, Filter, attrs)
            results.Add(New SearchResult(entry))
        Next
        Return results
    End Function

    ''' <summary>The first result, or Nothing.</summary>
    Public Function FindOne() As SearchResult
        Dim results As SearchResultCollection = FindAll()
        Return If(results.Count = 0, Nothing, results(0))
    End Function

End Class

Public Class SearchResultCollection
    Inherits ObjectModel.Collection(Of SearchResult)
End Class

Public Class SearchResult

    Public ReadOnly Path As String
    Public ReadOnly Properties As PropertyCollection

    Friend Sub New(ByVal entry As LdapEntry)
        Path = "LDAP://" & entry.DN
        Properties = Directory.PropertiesOf(entry)
    End Sub

    Public Function GetDirectoryEntry() As DirectoryEntry
        Return New DirectoryEntry(Path)
    End Function

End Class
