' Stand-in for System.DirectoryServices' searcher (see DirectoryEntry.vb). Every result carries
' "adspath", in the form of the search root's path.
Imports System.Collections.Specialized

Namespace System.DirectoryServices

    Public Class DirectorySearcher
        Implements IDisposable

        Public Property SearchRoot As DirectoryEntry
        Public Property Filter As String = "(objectClass=*)"
        Public Property SearchScope As SearchScope = SearchScope.Subtree
        ''' <summary>
        ''' PageSize is stored but never read: searches are not paged, so a server size limit caps
        ''' FindAll, where the real searcher with a PageSize set pages past it.
        ''' </summary>
        Public Property PageSize As Integer
        Public ReadOnly Property PropertiesToLoad As New StringCollection()

        Public Sub New()
            Me.New(New DirectoryEntry(), Nothing)
        End Sub

        Public Sub New(ByVal searchRoot As DirectoryEntry)
            Me.New(searchRoot, Nothing)
        End Sub

        Public Sub New(ByVal searchRoot As DirectoryEntry, ByVal filter As String)
            Me.SearchRoot = searchRoot
            If filter IsNot Nothing Then Me.Filter = filter
        End Sub

        Public Function FindOne() As SearchResult
            Return FindAll(1).Cast(Of SearchResult).FirstOrDefault()
        End Function

        Public Function FindAll() As SearchResultCollection
            Return FindAll(0)
        End Function

        Private Function FindAll(ByVal limit As Integer) As SearchResultCollection
            Dim attrs As String() = PropertiesToLoad.Cast(Of String).Where(Function(a) a <> "").ToArray()
            Dim constraints As New LdapSearchConstraints() With {.MaxResults = limit}
            Dim results As LdapSearchResults = SearchRoot.Connection().Search(SearchRoot.DistinguishedName, CInt(SearchScope), Filter, If(attrs.Length = 0, Nothing, attrs), False, constraints)
            Dim found As New SearchResultCollection()
            While results.hasMore()
                Try
                    found.Add(New SearchResult(SearchRoot, results.next()))
                Catch ex As LdapReferralException
                    'Other naming contexts (CN=Configuration) are not followed, as ADSI by default
                End Try
            End While
            Return found
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class SearchResult
        Private ReadOnly root As DirectoryEntry

        Friend Sub New(ByVal root As DirectoryEntry, ByVal entry As LdapEntry)
            Me.root = root
            Path = root.PathOf(entry.DN)
            Properties("adspath").Add(Path)
            For Each attr As LdapAttribute In entry.getAttributeSet()
                Properties(attr.Name.ToLowerInvariant()).AddRange(ValuesOf(attr))
            Next
        End Sub

        Public ReadOnly Property Path As String
        Public ReadOnly Property Properties As New ResultPropertyCollection()

        Public Function GetDirectoryEntry() As DirectoryEntry
            Return New DirectoryEntry(Path, root.Username, root.Password)
        End Function
    End Class

    Public Class ResultPropertyCollection
        Inherits Dictionary(Of String, List(Of Object))

        Public Sub New()
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As List(Of Object)
            Get
                If Not ContainsKey(name) Then MyBase.Add(name, New List(Of Object))
                Return MyBase.Item(name)
            End Get
        End Property

        Public Function Contains(ByVal name As String) As Boolean
            Return ContainsKey(name) AndAlso MyBase.Item(name).Count > 0
        End Function
    End Class

    Public Class SearchResultCollection
        Inherits List(Of SearchResult)
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
