' Stand-in for System.DirectoryServices.AccountManagement, which Mono does not have: only the
' members the logon client's IsInGroup calls, answered from the directory through
' System.DirectoryServices. The domain context is the logon's domain.
Namespace System.DirectoryServices.AccountManagement

    ''' <summary>
    ''' The contextType argument is ignored and every context opens the user's domain, whereas the
    ''' real class with ContextType.Machine works on the local computer's own accounts.
    ''' </summary>
    Public Enum ContextType
        Machine
        Domain
        ApplicationDirectory
    End Enum

    Public Enum IdentityType
        SamAccountName
        Name
    End Enum

    Public Class PrincipalContext
        Implements IDisposable

        Friend ReadOnly Root As DirectoryEntry

        Public Sub New(ByVal contextType As ContextType)
            Root = New DirectoryEntry("LDAP://" & Environment.UserDomainName)
        End Sub

        Friend Function Find(ByVal filter As String) As SearchResult
            Return New DirectorySearcher(Root, filter).FindOne()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Root.Dispose()
        End Sub
    End Class

    Public MustInherit Class Principal
        Friend DistinguishedName As String
        Friend MemberDNs As String()

        Friend Shared Function Load(Of T As {Principal, New})(ByVal result As SearchResult) As T
            If result Is Nothing Then Return Nothing
            Return New T() With {.DistinguishedName = result.Properties("distinguishedname")(0).ToString(),
                                 .MemberDNs = result.Properties("member").Select(Function(m) m.ToString()).ToArray()}
        End Function

        Public Function IsMemberOf(ByVal group As GroupPrincipal) As Boolean
            Return group.MemberDNs.Contains(DistinguishedName, StringComparer.OrdinalIgnoreCase)
        End Function
    End Class

    Public Class GroupPrincipal
        Inherits Principal

        Public Shared Function FindByIdentity(ByVal context As PrincipalContext, ByVal identityValue As String) As GroupPrincipal
            Return Load(Of GroupPrincipal)(context.Find("(&(objectClass=group)(|(sAMAccountName=" & identityValue & ")(cn=" & identityValue & ")))"))
        End Function
    End Class

    Public Class ComputerPrincipal
        Inherits Principal

        Public Shared Function FindByIdentity(ByVal context As PrincipalContext, ByVal identityType As IdentityType, ByVal identityValue As String) As ComputerPrincipal
            Dim attribute As String = If(identityType = IdentityType.SamAccountName, "sAMAccountName", "cn")
            Return Load(Of ComputerPrincipal)(context.Find("(&(objectClass=computer)(" & attribute & "=" & identityValue & "))"))
        End Function
    End Class
End Namespace
