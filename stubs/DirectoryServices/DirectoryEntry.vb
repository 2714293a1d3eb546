' Stand-in for System.DirectoryServices, the Windows ADSI client, which Mono's own copy does not
' serve for these programs (no Guid, mangled objectGUID, wrong SchemaClassName, serverless paths
' searched from an empty base). Only the members the programs call, on Mono's Novell.Directory.Ldap.
' Paths keep the form they were given: "LDAP://server/DN", "LDAP://DN" (the server is the domain
' named by the DC parts) or "LDAP://domain" (that domain's naming context).
Namespace System.DirectoryServices

    Public Enum SearchScope
        Base
        OneLevel
        Subtree
    End Enum

    Friend Module Ldap
        Private ReadOnly BinaryAttributes As String() = {"objectguid", "objectsid", "ntsecuritydescriptor", "usercertificate", "thumbnailphoto"}

        'One connection per server and account, kept open for the process: closing a connection
        'while its reader thread waits (or finalizing one) raises an exception that ends the process
        Private ReadOnly Pool As New Dictionary(Of String, LdapConnection)

        Friend Function Connect(ByVal server As String, ByVal username As String, ByVal password As String) As LdapConnection
            'Mono answers this machine's own name (the logon domain of a user without one) with its
            'network addresses instead of the hosts file's; the domain's DC is on loopback
            If String.Equals(server, Environment.MachineName, StringComparison.OrdinalIgnoreCase) Then server = "localhost"
            Dim key As String = server & "|" & username & "|" & password
            Dim conn As LdapConnection = Nothing
            If Pool.TryGetValue(key, conn) AndAlso conn.Connected Then Return conn
            conn = New LdapConnection()
            GC.SuppressFinalize(conn)
            conn.Connect(server, 389)
            ' The username is sent as is in a simple bind, and with no username the connection
            ' stays anonymous, where ADSI would bind as the current Windows user.
            If Not String.IsNullOrEmpty(username) Then conn.Bind(3, username, password)
            Pool(key) = conn
            Return conn
        End Function

        Friend Function DomainOf(ByVal dn As String) As String
            Return String.Join(".", dn.Split(","c).Select(Function(p) p.Trim()).Where(Function(p) p.StartsWith("DC=", StringComparison.OrdinalIgnoreCase)).Select(Function(p) p.Substring(3)))
        End Function

        ''' <summary>
        ''' Only these five attributes come back as byte arrays, and every other value, integers and
        ''' booleans included, comes back as a string, whereas ADSI returns Int32 and Boolean values
        ''' for those syntaxes and byte arrays for any octet-string attribute.
        ''' </summary>
        Friend Function ValuesOf(ByVal attr As LdapAttribute) As List(Of Object)
            If BinaryAttributes.Contains(attr.Name.ToLowerInvariant()) Then
                Return attr.ByteValueArray.Select(Function(v) CObj(DirectCast(CObj(v), Byte()))).ToList()
            End If
            Return attr.StringValueArray.Cast(Of Object).ToList()
        End Function

        Friend Function ToAttribute(ByVal name As String, ByVal values As IEnumerable(Of Object)) As LdapAttribute
            Dim attr As New LdapAttribute(name)
            For Each v As Object In values
                If TypeOf v Is Byte() Then attr.addValue(DirectCast(v, SByte())) Else attr.addValue(v.ToString())
            Next
            Return attr
        End Function
    End Module

    Public Class DirectoryEntry
        Implements IDisposable

        Private ReadOnly server As String
        Private ReadOnly prefix As String
        Private dn As String
        Private conn As LdapConnection
        Private props As PropertyCollection
        Private newClass As String
        Friend ReadOnly Username As String
        Friend ReadOnly Password As String

        Public Sub New()
            Me.New("")
        End Sub

        Public Sub New(ByVal path As String)
            Me.New(path, Nothing, Nothing)
        End Sub

        Public Sub New(ByVal path As String, ByVal username As String, ByVal password As String)
            Me.Path = path
            Me.Username = username
            Me.Password = password
            Dim s As String = If(path, "")
            If s.StartsWith("LDAP://", StringComparison.OrdinalIgnoreCase) Then s = s.Substring(7)
            Dim slash As Integer = s.IndexOf("/"c)
            If slash >= 0 Then
                server = s.Substring(0, slash)
                dn = s.Substring(slash + 1)
                prefix = "LDAP://" & server & "/"
            ElseIf s.Contains("=") Then
                dn = s
                server = DomainOf(s)
                prefix = "LDAP://"
            Else
                server = s
                prefix = "LDAP://" & s & "/"
            End If
            If server = "" Then server = Environment.UserDomainName
        End Sub

        Friend Sub New(ByVal parent As DirectoryEntry, ByVal childDn As String, ByVal schemaClass As String)
            Me.New(parent.PathOf(childDn), parent.Username, parent.Password)
            newClass = schemaClass
        End Sub

        Public ReadOnly Property Path As String

        Friend Function Connection() As LdapConnection
            If conn Is Nothing Then conn = Connect(server, Username, Password)
            Return conn
        End Function

        Friend ReadOnly Property DistinguishedName As String
            Get
                If String.IsNullOrEmpty(dn) Then
                    dn = Connection().Read("", {"defaultNamingContext"}).getAttribute("defaultNamingContext").StringValue
                End If
                Return dn
            End Get
        End Property

        Friend Function PathOf(ByVal childDn As String) As String
            Return prefix & childDn
        End Function

        Public ReadOnly Property Name As String
            Get
                Return DistinguishedName.Split(","c)(0)
            End Get
        End Property

        Public ReadOnly Property Guid As Guid
            Get
                Return New Guid(DirectCast(Properties("objectGUID").Value, Byte()))
            End Get
        End Property

        Public ReadOnly Property SchemaClassName As String
            Get
                Dim classes As PropertyValueCollection = Properties("objectClass")
                Return If(classes.Count = 0, newClass, classes(classes.Count - 1).ToString())
            End Get
        End Property

        Public ReadOnly Property Properties As PropertyCollection
            Get
                If props Is Nothing Then RefreshCache()
                Return props
            End Get
        End Property

        Public ReadOnly Property Children As DirectoryEntries
            Get
                Return New DirectoryEntries(Me)
            End Get
        End Property

        Public ReadOnly Property Parent As DirectoryEntry
            Get
                Return New DirectoryEntry(prefix & DistinguishedName.Substring(DistinguishedName.IndexOf(","c) + 1), Username, Password)
            End Get
        End Property

        Public Sub RefreshCache()
            props = New PropertyCollection()
            If newClass IsNot Nothing Then Return
            Dim entry As LdapEntry = Connection().Read(DistinguishedName)
            For Each attr As LdapAttribute In entry.getAttributeSet()
                props(attr.Name).Load(ValuesOf(attr))
            Next
        End Sub

        Public Sub CommitChanges()
            If props Is Nothing AndAlso newClass Is Nothing Then Return
            If newClass IsNot Nothing Then
                Dim attrs As New LdapAttributeSet()
                attrs.Add(New LdapAttribute("objectClass", newClass))
                For Each p As PropertyValueCollection In Properties.Values.Where(Function(v) v.Count > 0)
                    attrs.Add(ToAttribute(p.PropertyName, p))
                Next
                Connection().Add(New LdapEntry(DistinguishedName, attrs))
                newClass = Nothing
            Else
                Dim mods As LdapModification() = props.Values.Where(Function(v) v.Changed).Select(Function(p) New LdapModification(LdapModification.REPLACE, ToAttribute(p.PropertyName, p))).ToArray()
                If mods.Length > 0 Then Connection().Modify(DistinguishedName, mods)
            End If
            RefreshCache()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            conn = Nothing
        End Sub
    End Class

    Public Class DirectoryEntries
        Implements IEnumerable

        Private ReadOnly parent As DirectoryEntry

        Friend Sub New(ByVal parent As DirectoryEntry)
            Me.parent = parent
        End Sub

        Public Function Add(ByVal name As String, ByVal schemaClassName As String) As DirectoryEntry
            Return New DirectoryEntry(parent, name & "," & parent.DistinguishedName, schemaClassName)
        End Function

        Public Sub Remove(ByVal entry As DirectoryEntry)
            parent.Connection().Delete(entry.DistinguishedName)
        End Sub

        ''' <summary>
        ''' A child that does not exist fails in Read with an LdapException, not the
        ''' DirectoryServicesCOMException the real Find throws.
        ''' </summary>
        Public Function Find(ByVal name As String, ByVal schemaClassName As String) As DirectoryEntry
            Dim child As New DirectoryEntry(parent.PathOf(name & "," & parent.DistinguishedName), parent.Username, parent.Password)
            child.RefreshCache()
            If Not child.Properties("objectClass").Cast(Of Object).Any(Function(c) String.Equals(c.ToString(), schemaClassName, StringComparison.OrdinalIgnoreCase)) Then
                Throw New DirectoryServicesCOMException("There is no such object on the server.")
            End If
            Return child
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim searcher As New DirectorySearcher(parent) With {.SearchScope = SearchScope.OneLevel}
            Return searcher.FindAll().Cast(Of SearchResult).Select(Function(r) r.GetDirectoryEntry()).GetEnumerator()
        End Function
    End Class

    Public Class PropertyCollection
        Inherits Dictionary(Of String, PropertyValueCollection)

        Public Sub New()
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal propertyName As String) As PropertyValueCollection
            Get
                If Not ContainsKey(propertyName) Then MyBase.Add(propertyName, New PropertyValueCollection(propertyName))
                Return MyBase.Item(propertyName)
            End Get
        End Property

        Public Function Contains(ByVal propertyName As String) As Boolean
            Return ContainsKey(propertyName) AndAlso MyBase.Item(propertyName).Count > 0
        End Function
    End Class

    Public Class PropertyValueCollection
        Inherits List(Of Object)

        Friend ReadOnly PropertyName As String
        ''' <summary>
        ''' Changed is set only by the shadowed Clear and Add and by the Value setter; AddRange,
        ''' Insert, Remove or setting an item by index leave it false, so CommitChanges skips those
        ''' edits on an existing entry, unlike the real class.
        ''' </summary>
        Friend Changed As Boolean

        Friend Sub New(ByVal propertyName As String)
            Me.PropertyName = propertyName
        End Sub

        Friend Sub Load(ByVal values As IEnumerable(Of Object))
            MyBase.AddRange(values)
        End Sub

        Public Property Value As Object
            Get
                Select Case Count
                    Case 0 : Return Nothing
                    Case 1 : Return Me(0)
                    Case Else : Return ToArray()
                End Select
            End Get
            Set(ByVal v As Object)
                Clear()
                If v Is Nothing Then Return
                If TypeOf v Is Object() Then AddRange(DirectCast(v, Object())) Else MyBase.Add(v)
            End Set
        End Property

        Public Shadows Sub Clear()
            MyBase.Clear()
            Changed = True
        End Sub

        Public Shadows Function Add(ByVal v As Object) As Integer
            MyBase.Add(v)
            Changed = True
            Return Count - 1
        End Function
    End Class

    Public Class DirectoryServicesCOMException
        Inherits Runtime.InteropServices.COMException

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
