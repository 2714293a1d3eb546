' Stand-in for System.DirectoryServices.ActiveDirectory's schema classes (see ../DirectoryEntry.vb):
' the classes and attributes of the current domain's schema, read from its schema naming context.
Namespace System.DirectoryServices.ActiveDirectory

    'Values are the last number of the attributeSyntax OID 2.5.5.n
    Public Enum ActiveDirectorySyntax
        ''' <summary>
        ''' Unlike the real enum, which starts at CaseExactString = 0 and also has members such as
        ''' UtcTime and IA5String, these numbers follow attributeSyntax alone, so syntaxes that
        ''' share one attributeSyntax (told apart by oMSyntax) come out as a single member here.
        ''' </summary>
        DN = 1
        Oid
        CaseExactString
        CaseIgnoreString
        PrintableString
        NumericString
        DNWithBinary
        Bool
        Int
        OctetString
        GeneralizedTime
        DirectoryString
        PresentationAddress
        DNWithString
        SecurityDescriptor
        Int64
        Sid
    End Enum

    Public Class ActiveDirectorySchema
        Implements IDisposable

        Private ReadOnly classes As New Dictionary(Of String, LdapEntry)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly attributes As New Dictionary(Of String, ActiveDirectorySchemaProperty)(StringComparer.OrdinalIgnoreCase)

        Private Sub New(ByVal root As DirectoryEntry)
            Dim conn As LdapConnection = root.Connection()
            Dim schemaDn As String = conn.Read("", {"schemaNamingContext"}).getAttribute("schemaNamingContext").StringValue
            Dim results As LdapSearchResults = conn.Search(schemaDn, LdapConnection.SCOPE_ONE, "(|(objectClass=classSchema)(objectClass=attributeSchema))",
                {"objectClass", "lDAPDisplayName", "attributeSyntax", "isSingleValued", "subClassOf", "mayContain", "systemMayContain", "auxiliaryClass", "systemAuxiliaryClass"}, False,
                New LdapSearchConstraints() With {.MaxResults = 0})
            While results.hasMore()
                Dim entry As LdapEntry = results.next()
                Dim name As String = entry.getAttribute("lDAPDisplayName").StringValue
                If entry.getAttribute("attributeSyntax") Is Nothing Then
                    classes(name) = entry
                Else
                    attributes(name) = New ActiveDirectorySchemaProperty(name, CType(CInt(entry.getAttribute("attributeSyntax").StringValue.Split("."c).Last()), ActiveDirectorySyntax), entry.getAttribute("isSingleValued").StringValue = "TRUE")
                End If
            End While
            root.Dispose()
        End Sub

        Public Shared Function GetCurrentSchema() As ActiveDirectorySchema
            Return New ActiveDirectorySchema(New DirectoryEntry("LDAP://" & Environment.UserDomainName))
        End Function

        ''' <summary>
        ''' A class name the schema lacks gives an empty OptionalProperties list here, where the
        ''' real FindClass throws ActiveDirectoryObjectNotFoundException.
        ''' </summary>
        Public Function FindClass(ByVal ldapDisplayName As String) As ActiveDirectorySchemaClass
            Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            CollectOptional(ldapDisplayName, names, New HashSet(Of String)(StringComparer.OrdinalIgnoreCase))
            Return New ActiveDirectorySchemaClass(names.Where(Function(n) attributes.ContainsKey(n)).Select(Function(n) attributes(n)).ToList())
        End Function

        'May-contain attributes of the class, its superclasses and auxiliary classes
        Private Sub CollectOptional(ByVal className As String, ByVal names As HashSet(Of String), ByVal seen As HashSet(Of String))
            If Not seen.Add(className) OrElse Not classes.ContainsKey(className) Then Return
            Dim entry As LdapEntry = classes(className)
            For Each attrName As String In {"mayContain", "systemMayContain"}
                If entry.getAttribute(attrName) IsNot Nothing Then names.UnionWith(entry.getAttribute(attrName).StringValueArray)
            Next
            For Each attrName As String In {"subClassOf", "auxiliaryClass", "systemAuxiliaryClass"}
                If entry.getAttribute(attrName) IsNot Nothing Then
                    For Each other As String In entry.getAttribute(attrName).StringValueArray
                        CollectOptional(other, names, seen)
                    Next
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ActiveDirectorySchemaClass
        Implements IDisposable

        Friend Sub New(ByVal optionalProperties As List(Of ActiveDirectorySchemaProperty))
            Me.OptionalProperties = optionalProperties
        End Sub

        Public ReadOnly Property OptionalProperties As List(Of ActiveDirectorySchemaProperty)

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ActiveDirectorySchemaProperty
        Friend Sub New(ByVal name As String, ByVal syntax As ActiveDirectorySyntax, ByVal isSingleValued As Boolean)
            Me.Name = name
            Me.Syntax = syntax
            Me.IsSingleValued = isSingleValued
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Syntax As ActiveDirectorySyntax
        Public ReadOnly Property IsSingleValued As Boolean
    End Class
End Namespace
