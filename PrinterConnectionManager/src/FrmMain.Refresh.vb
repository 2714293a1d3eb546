' Fills the main form's printer views from Active Directory and encrypts settings values. The
' refresh handler clears every view, then in turn builds the first level of the OU tree, loads the
' printer groups whose GUIDs are listed in the user's and the computer's directory attributes,
' resolves the computer's location OU into the status bar and lists installed printers; each stage
' catches its own errors so later ones still run. The strLocation field carries the location value
' between two of these stages. Tree nodes are keyed by directory path and loaded lazily: each OU
' node gets a placeholder child that expanding replaces with its sub-containers and printer
' groups.
Imports System.DirectoryServices
Imports System.Printing
Imports System.IO
Imports encyption

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Encrypts strValue with RijndaelSimple.Encrypt for the three EncryptItem kinds. Each branch
    ''' passes the same passphrase, salt, SHA1 hash name, 2 iterations, init vector and 256-bit key
    ''' size, so a given input gives the same result whichever kind is chosen. On an exception the
    ''' error is shown in a message box and the empty string is returned, as it also is for any
    ''' other EncryptItem value.
    ''' </summary>
    Private Function WriteEncrypt(ByVal strField As EncryptItem, ByVal strValue As String) As String
        Dim Results As String = ""
        Select Case strField
            Case EncryptItem.Password
                Try
                    Dim PassPhrase As String = "PASSPHRASE_PLACEHOLDER"
                    Dim SaltValue As String = "SALT_PLACEHOLDER"
                    Dim HashAlgorithm As String = "SHA1"
                    Dim PasswordIterations As Integer = 2
                    Dim InitVector As String = "INIT_VECTOR_16CH" ' must be 16 bytes
                    Dim KeySize As Integer = 256

                    Results = RijndaelSimple.Encrypt(strValue, _
                                                                                PassPhrase, _
                                                                                SaltValue, _
                                                                                HashAlgorithm, _
                                                                                PasswordIterations, _
                                                                                InitVector, _
                                                                                KeySize)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error Encrypting Password")
                End Try
            Case EncryptItem.AdminGroup
                Try
                    Dim PassPhrase As String = "PASSPHRASE_PLACEHOLDER"
                    Dim SaltValue As String = "SALT_PLACEHOLDER"
                    Dim HashAlgorithm As String = "SHA1"
                    Dim PasswordIterations As Integer = 2
                    Dim InitVector As String = "INIT_VECTOR_16CH" ' must be 16 bytes
                    Dim KeySize As Integer = 256

                    Results = RijndaelSimple.Encrypt(strValue, _
                                                                                PassPhrase, _
                                                                                SaltValue, _
                                                                                HashAlgorithm, _
                                                                                PasswordIterations, _
                                                                                InitVector, _
                                                                                KeySize)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error Encrypting Admin Group")
                End Try
            Case EncryptItem.ServiceDeskGroup
                Try
                    Dim PassPhrase As String = "PASSPHRASE_PLACEHOLDER"
                    Dim SaltValue As String = "SALT_PLACEHOLDER"
                    Dim HashAlgorithm As String = "SHA1"
                    Dim PasswordIterations As Integer = 2
                    Dim InitVector As String = "INIT_VECTOR_16CH" ' must be 16 bytes
                    Dim KeySize As Integer = 256

                    Results = RijndaelSimple.Encrypt(strValue, _
                                                                                PassPhrase, _
                                                                                SaltValue, _
                                                                                HashAlgorithm, _
                                                                                PasswordIterations, _
                                                                                InitVector, _
                                                                                KeySize)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error Encrypting Admin Group")
                End Try
        End Select
        Return Results
    End Function

    ''' <summary>
    ''' Rebuilds every view from scratch. The stages run in a fixed order because the computer stage
    ''' sets strLocation, which the location stage then resolves.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        TreeView1.Nodes.Clear()
        lbAllPrinters.Items.Clear()
        lbCompPrinters.Items.Clear()
        lbUserPrinters.Items.Clear()
        StatusLabel.Text = "Ready."
        ' Repaints now so the cleared lists and status show before the slow directory queries
        ' start. The wait cursor set next is restored only at the end of this handler, which is
        ' reached because each stage catches its own exceptions.
        Refresh()
        Cursor = Cursors.WaitCursor

        xmlString = Nothing 'Clear for refresh

        Dim strShowErrors As String
        ' Any value other than the exact text False turns on the message boxes in the later Catch
        ' blocks; otherwise those errors are dropped silently.
        strShowErrors = Read_XML_Value(strXMLFile, "Settings/Client", "ShowErrors", "False")

        ' Resets the search box to its grey italic hint text.
        Dim myFont As New Font("Segoe UI", 9, FontStyle.Italic)
        SearchText.Font = myFont
        SearchText.ForeColor = Color.Gray
        SearchText.Text = "Search"

        '**********************  Populate OU's  *****************************

        Try
            ' The root OU path comes from the admin settings; when it is absent the tree stays
            ' empty and the extra tabs are shown instead.
            Dim OUPath As String = Read_XML_Value(strXMLFile, "Settings/Admin", "RootNode", Nothing)
            If OUPath <> Nothing Then
                ' The root node's key is the OU path, so Nodes.Find on that path locates it later.
                ' Only its direct OUs are added here, not its groups.
                Dim myNode As TreeNode = TreeView1.Nodes.Add(OUPath, RootNodeName, "World")
                Dim rootDE As New DirectoryEntry(OUPath)
                Dim dsTree As New DirectorySearcher(rootDE)
                dsTree.Filter = ("(objectClass=OrganizationalUnit)")
                dsTree.SearchScope = SearchScope.OneLevel
                For Each SingleResult As SearchResult In dsTree.FindAll
                    ' DirectoryEntry.Name is the relative name with its three-character prefix, so
                    ' Mid from position 4 keeps the rest: OU=Sales has length 8, giving Mid(name,
                    ' 4, 5) = Sales.
                    Dim strName As String = Mid(SingleResult.GetDirectoryEntry.Name, 4, SingleResult.GetDirectoryEntry.Name.Length - 3)
                    Dim node As TreeNode = myNode.Nodes.Add(SingleResult.GetDirectoryEntry.Path, strName, "OU", "OU")
                    ' The placeholder child makes the node expandable; TreeView1_BeforeExpand
                    ' recognises it as the only child with text Dummy and replaces it with the
                    ' real contents.
                    node.Nodes.Add("Dummy")
                Next
                myNode.Expand()
            Else
                StatusLabel.Text = "Admin needs to set Root Node first."
                ' Inserts TabPage2 and TabPage3 at positions 1 and 2, directly after the first
                ' tab.
                TabControl1.TabPages.Insert(1, TabPage2)
                TabControl1.TabPages.Insert(2, TabPage3)
                MessageBox.Show("No Root Node set...")
            End If
        Catch ex As Exception
            ' Any directory failure in this stage, including one while binding to the root path,
            ' only sets the status text.
            StatusLabel.Text = "Unable to connect to Domain"
        End Try

        '**********************  Populate User Printers  *****************************
        lbUserPrinters.Columns(0).Width = lbUserPrinters.Width - 25

        Try
            ' The name of the user attribute that lists the user's printer groups comes from
            ' settings. GetUserDomain is tried first and the Windows logon domain is the fallback.
            Dim strADPropertyName As String = Read_XML_Value(strXMLFile, "Settings/Client", "UserAttribute", "")
            Dim strDomain As String = GetUserDomain("")
            If strDomain.Length = 0 Then strDomain = System.Environment.UserDomainName
            If strADPropertyName <> "" Or strDomain.Length = 0 Then

                Dim entry As DirectoryEntry = New DirectoryEntry("LDAP://" & strDomain)
                ' Finds the logged-on user's account by SAMAccountName in that domain, loading
                ' just the configured attribute.
                Dim filter As String = "(SAMAccountName=" & System.Environment.UserName & ")"
                Dim searcher As DirectorySearcher = New DirectorySearcher(entry, filter)
                searcher.PropertiesToLoad.Add(strADPropertyName)
                Dim result As SearchResult = searcher.FindOne()

                If Not IsNothing(result) Then
                    ' CStr of an unset attribute gives Nothing, which the next check uses to skip
                    ' the whole list.
                    Dim strPrinters As String = CStr(result.GetDirectoryEntry.Properties(strADPropertyName).Value)
                    searcher.Dispose()
                    If Not IsNothing(strPrinters) Then
                        ' The attribute holds group GUIDs separated by |. Each piece must parse as
                        ' a GUID, so an empty or malformed piece throws and the outer Catch ends
                        ' the rest of the list.
                        Dim arrWords() As String = Split(strPrinters, "|")
                        For Each word In arrWords
                            Dim blnDefault As Boolean = False
                            Dim strDisabled As String = "False"
                            ' Default flag: under binary comparison a word contains its own
                            ' upper-case form only when it is already all upper case. An
                            ' upper-case GUID string therefore marks the default printer, while
                            ' the same GUID in lower case does not.
                            If InStr(word, word.ToUpper()) <> 0 Then
                                blnDefault = True
                            Else
                                blnDefault = False
                            End If
                            Dim objGUID As Guid = New Guid(word)
                            ' Guid.ToByteArray gives the byte order Active Directory stores in
                            ' objectGUID. ConvertToOctetString turns those bytes into the filter
                            ' text for an exact objectGUID match.
                            Dim arrGuid As Byte() = objGUID.ToByteArray()
                            Dim strFilter As String = "objectGUID=" & ConvertToOctetString(arrGuid, True, True)
                            arrGuid = Nothing

                            ' Each GUID is looked up as a Group object in RootNodeDomain, loading
                            ' GroupProperty. Its text carries the Description: and Disabled:
                            ' entries read by GetValue.
                            Dim entry1 As DirectoryEntry = New DirectoryEntry("LDAP://" & RootNodeDomain)
                            Dim filter1 As String = "(&(objectClass=Group)(" & strFilter & "))"
                            Dim searcher1 As DirectorySearcher = New DirectorySearcher(entry1, filter1)
                            searcher1.PropertiesToLoad.Add(GroupProperty)
                            Dim result1 As SearchResult = searcher1.FindOne()
                            ' A GUID with no matching group adds nothing to the list.
                            If Not IsNothing(result1) Then
                                Dim strData As String = result1.Properties.Item(GroupProperty)(0).ToString
                                Dim strPrinterDescription As String = GetValue(strData, "Description:")
                                strDisabled = GetValue(strData, "Disabled:")
                                ' Column 0 shows the description and column 1 the GUID. The item's
                                ' Name is the group's directory path.
                                Dim arrColumvalues(1) As String
                                arrColumvalues(0) = strPrinterDescription
                                arrColumvalues(1) = objGUID.ToString
                                Dim LvItem = New ListViewItem(arrColumvalues)
                                LvItem.Name = CStr(result1.Properties.Item("adspath").Item(0))
                                ' Image choice from the two flags: default and disabled gives
                                ' strDisabledDefaultPrinter, default alone strDefaultPrinter,
                                ' disabled alone strDisablePrinter, and neither strPrinter. The
                                ' default branch needs the exact text True, while the other
                                ' accepts any letter case.
                                If blnDefault = True Then
                                    If strDisabled = "True" Then
                                        LvItem.ImageKey = strDisabledDefaultPrinter
                                    Else
                                        LvItem.ImageKey = strDefaultPrinter
                                    End If
                                Else
                                    If UCase(strDisabled) = "TRUE" Then
                                        LvItem.ImageKey = strDisablePrinter
                                    Else
                                        LvItem.ImageKey = strPrinter
                                    End If
                                End If
                                lbUserPrinters.Items.Add(LvItem)
                                arrColumvalues = Nothing
                                objGUID = Nothing
                            End If
                            ' The per-GUID searcher and entry are released on each pass, whether
                            ' or not a group matched.
                            searcher1.Dispose()
                            entry1.Dispose()
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            If strShowErrors <> "False" Then MessageBox.Show(ex.Message, "Error getting User printers")
        End Try

        '**********************  Populate Computer Printers  *****************************
        lbCompPrinters.Columns(0).Width = lbUserPrinters.Width - 25

        Dim strValue As String = Nothing
        Try
            ' Same process as the user stage, but the attribute names come from PGProperties and
            ' the lookup is on this computer's account.
            Dim strADPropertyName As String = PGProperties.ComputerADAttribute
            Dim strLocationProperty As String = PGProperties.ComputerLocationAttribute
            Dim strDomain As String = GetComputerDomain()
            If strDomain.Length = 0 Then strDomain = System.Environment.UserDomainName
            If strADPropertyName <> "" Or strDomain.Length = 0 Then

                Dim entry As DirectoryEntry = New DirectoryEntry("LDAP://" + strDomain)
                ' A computer account's SAMAccountName is the machine name followed by $.
                Dim filter As String = "(SAMAccountName=" & System.Environment.MachineName & "$)"
                Dim searcher As DirectorySearcher = New DirectorySearcher(entry, filter)
                ' The location attribute is loaded only when one is configured. Its value is left
                ' in the strLocation field for the location stage.
                If strLocationProperty.Length <> 0 Then
                    searcher.PropertiesToLoad.Add(strLocationProperty)
                End If
                searcher.PropertiesToLoad.Add(strADPropertyName)
                Dim result As SearchResult = searcher.FindOne()

                If Not IsNothing(result) Then
                    strValue = CStr(result.GetDirectoryEntry.Properties(strADPropertyName).Value)
                    If strLocationProperty.Length <> 0 Then
                        strLocation = CStr(result.GetDirectoryEntry.Properties(strLocationProperty).Value)
                    End If
                    searcher.Dispose()

                    If Not IsNothing(strValue) Then
                        Dim arrWords() As String = Split(strValue, "|")
                        For Each word In arrWords
                            Dim blnDefault As Boolean = False
                            Dim strDisabled As String = "False"
                            If InStr(word, word.ToUpper()) <> 0 Then
                                blnDefault = True
                            Else
                                blnDefault = False
                            End If
                            ' Parsing, default flag, group lookup and image choice follow the user
                            ' stage; here groups are searched in the computer's domain.
                            Dim objGUID As Guid = New Guid(word)
                            Dim arrGuid As Byte() = objGUID.ToByteArray()
                            Dim strFilter As String = "objectGUID=" & ConvertToOctetString(arrGuid, True, True)

                            Dim entry1 As DirectoryEntry = New DirectoryEntry("LDAP://" + strDomain)
                            Dim filter1 As String = "(&(objectClass=Group)(" & strFilter & "))"
                            Dim searcher1 As DirectorySearcher = New DirectorySearcher(entry, filter1)
                            searcher1.PropertiesToLoad.Add(GroupProperty)
                            Dim result1 As SearchResult = searcher1.FindOne()
                            If Not IsNothing(result1) Then
                                Dim strData As String = result1.Properties.Item(GroupProperty)(0).ToString
                                Dim strPrinterDescription As String = GetValue(strData, "Description:")
                                strDisabled = GetValue(strData, "Disabled:")
                                Dim arrColumvalues(1) As String
                                arrColumvalues(0) = strPrinterDescription
                                arrColumvalues(1) = objGUID.ToString
                                Dim LvItem = New ListViewItem(arrColumvalues)
                                LvItem.Name = CStr(result1.Properties.Item("adspath").Item(0))
                                If blnDefault = True Then
                                    If strDisabled = "True" Then
                                        LvItem.ImageKey = strDisabledDefaultPrinter
                                    Else
                                        LvItem.ImageKey = strDefaultPrinter
                                    End If
                                Else
                                    If UCase(strDisabled) = "TRUE" Then
                                        LvItem.ImageKey = strDisablePrinter
                                    Else
                                        LvItem.ImageKey = strPrinter
                                    End If
                                End If
                                lbCompPrinters.Items.Add(LvItem)
                                arrColumvalues = Nothing
                                objGUID = Nothing
                            End If
                            searcher1.Dispose()
                            entry1.Dispose()
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            If strShowErrors <> "False" Then MessageBox.Show(ex.Message, "Error getting Computer printers")
        End Try

        Try
            ' A missing location becomes Not Set, which the next test treats as nothing to resolve
            ' and shows as is.
            If IsNothing(strLocation) Then strLocation = "Not Set"

            If strLocation <> "Not Set" Then
                Dim strLocationProperty As String = PGProperties.ComputerADAttribute
                Dim strDomain As String = GetComputerDomain()

                ' Otherwise the location value is taken as an OU's GUID. A value that is not a
                ' GUID throws, and the Catch below reports it together with the raw value when
                ' errors are shown.
                Dim objGUID1 As Guid = New Guid(strLocation)
                Dim arrGuid As Byte() = objGUID1.ToByteArray()
                Dim strFilter As String = "objectGUID=" & ConvertToOctetString(arrGuid, True, True)

                If strLocationProperty <> "" Or strDomain.Length = 0 Then
                    Dim entryOU As DirectoryEntry = New DirectoryEntry("LDAP://" & strDomain)
                    ' Looks up the OU with that objectGUID and shows its name, followed by a
                    ' space, in the second status label.
                    Dim filterOU As String = "(&(objectClass=OrganizationalUnit)(" & strFilter & "))"
                    Dim searcherOU As DirectorySearcher = New DirectorySearcher(entryOU, filterOU)
                    searcherOU.PropertiesToLoad.Add("name")
                    Dim resultOU As SearchResult = searcherOU.FindOne()
                    ' With no matching OU, StatusLabel1 keeps whatever text it already had.
                    If Not IsNothing(resultOU) Then
                        strLocation = CStr(resultOU.GetDirectoryEntry.Properties("name").Value)
                        If Not IsNothing(strLocation) Then
                            StatusLabel1.Text = strLocation & " "
                        Else
                            StatusLabel1.Text = "Not Set "
                        End If
                    End If
                    searcherOU.Dispose()
                    entryOU.Dispose()
                End If
            Else
                StatusLabel1.Text = strLocation & " "
            End If

        Catch ex As Exception
            If strShowErrors <> "False" Then MessageBox.Show(ex.Message & vbCrLf & vbCrLf & strLocation, "Error getting location")
        End Try

        '**********************  Populate Local Printers  *****************************
        lbAllPrinters.Items.Clear()

        Try
            lbAllPrinters.Columns(0).Width = lbAllPrinters.Width - 25
            ' A new PrinterSettings starts on the system default printer. Comparing its
            ' PrinterName with each installed printer marks the default with strDefaultPrinter;
            ' items are keyed by printer name.
            Dim PrinterSettings As New System.Drawing.Printing.PrinterSettings
            For Each strInstalledPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                If PrinterSettings.PrinterName = strInstalledPrinter Then
                    lbAllPrinters.Items.Add(strInstalledPrinter, strInstalledPrinter, strDefaultPrinter)
                Else
                    lbAllPrinters.Items.Add(strInstalledPrinter, strInstalledPrinter, strPrinter)
                End If
            Next
            ' Sizing the column to its content replaces the width set above.
            lbAllPrinters.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
        Catch ex As Exception
            If strShowErrors <> "False" Then MessageBox.Show(ex.Message, "Local Printers...")
        End Try

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Adds the OUs and containers directly under ADSPath as children of the tree node keyed by
    ''' that path, each with its own Dummy placeholder so it can be expanded later. It is called
    ''' from TreeView1_BeforeExpand before populateGroups, so sub-containers come before printer
    ''' groups under a node.
    ''' </summary>
    Private Sub populateOU(ByVal ADSPath As String)
        Dim searcher As DirectorySearcher

        Dim rootDE As New DirectoryEntry(ADSPath)
        searcher = New DirectorySearcher(rootDE)
        searcher.Filter = "(|(objectClass=organizationalUnit)(objectClass=container))"
        searcher.PropertiesToLoad.Add("name")
        searcher.PropertiesToLoad.Add("ADSPATH")
        searcher.SearchScope = SearchScope.OneLevel

        ' Nodes.Find searches the whole tree by key, which is the directory path given when each
        ' node was added; the first match is used.
        Dim searchTreeNode As TreeNode() = TreeView1.Nodes.Find(ADSPath, True)
        Dim treeNode As TreeNode
        Dim result As SearchResult
        If searchTreeNode.Count > 0 Then
            treeNode = searchTreeNode(0)
        Else
            treeNode = Nothing
        End If

        Try
            Dim results As SearchResultCollection = searcher.FindAll()
            For Each result In results
                Dim subNode As TreeNode = treeNode.Nodes.Add(CStr(result.Properties.Item("adspath").Item(0)), result.Properties.Item("name").Item(0).ToString, "OU", "OU")
                subNode.Nodes.Add("Dummy")
            Next
            ' The result collection and searcher are disposed only on success, while rootDE is
            ' disposed in the Finally either way.
            results.Dispose()
            searcher.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Getting OU's")
        Finally
            rootDE.Dispose()

            ' Only a node whose key is root is expanded here.
            If Not treeNode Is Nothing And treeNode.Name = "root" Then
                TreeView1.Nodes("root").Expand()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Adds the printer groups directly under ADSPath as leaf children of the tree node keyed by
    ''' that path, choosing each image from the Description:, default and Disabled: entries in
    ''' GroupProperty. Admins see every group, and those lacking GroupProperty are labelled Invalid
    ''' Values. Other users see only groups that have the property and are not disabled.
    ''' </summary>
    Private Sub populateGroups(ByVal ADSPath As String)
        Dim strValue As String = ""
        Dim strGroupName As String = ""
        Dim blnDisabled As Boolean = False
        Dim strPrinters As String = ""
        Dim strImageDefaultPrinter As String = strPrinter
        Try

            Dim searcher2 As DirectorySearcher

            Dim rootDE As DirectoryEntry = New DirectoryEntry(ADSPath)
            searcher2 = New DirectorySearcher(rootDE)
            searcher2.Filter = ("(objectCategory=Group)")

            searcher2.PropertiesToLoad.Add("name")
            searcher2.PropertiesToLoad.Add("ADSPATH")
            searcher2.PropertiesToLoad.Add(GroupProperty)
            searcher2.SearchScope = SearchScope.OneLevel

            Dim sr As SearchResult

            Dim result As TreeNode

            Dim searchTreeNode As TreeNode() = TreeView1.Nodes.Find(ADSPath, True)

            If searchTreeNode.Count > 0 Then
                result = searchTreeNode(0)
            Else
                result = Nothing
            End If

            Dim srclist2 As SearchResultCollection = searcher2.FindAll

            For Each sr In srclist2
                blnDisabled = False
                ' Groups without GroupProperty cannot be described, so they get the disabled image
                ' and appear only for admins.
                If sr.Properties.Contains(GroupProperty) Then
                    strValue = sr.Properties.Item(GroupProperty)(0).ToString
                    ' The image is reset for each group because strImageDefaultPrinter carries
                    ' over between iterations.
                    strImageDefaultPrinter = strPrinter
                    strGroupName = GetValue(strValue, "Description:")
                    ' The default flag is read using strDefaultPrinter itself as the GetValue key.
                    If GetValue(strValue, strDefaultPrinter) = "True" Then
                        strImageDefaultPrinter = strDefaultPrinter
                    End If
                    If GetValue(strValue, "Disabled:") = "True" Then
                        blnDisabled = True
                        strImageDefaultPrinter = strDisablePrinter
                    End If
                    ' The checks run in order, so a group that is both default and disabled ends
                    ' on strDisabledDefaultPrinter: default sets strDefaultPrinter, disabled
                    ' overwrites it with strDisablePrinter, and this line overwrites that.
                    If GetValue(strValue, "Disabled:") = "True" And GetValue(strValue, strDefaultPrinter) = "True" Then
                        strImageDefaultPrinter = strDisabledDefaultPrinter
                    End If
                    ' Group nodes are added without a placeholder, so they are leaves; the key is
                    ' the group's directory path.
                    If AdminGroup = True Then
                        result.Nodes.Add(CStr(sr.Properties.Item("adspath").Item(0)), strGroupName, strImageDefaultPrinter, strImageDefaultPrinter)
                    Else
                        If blnDisabled = False Then
                            result.Nodes.Add(CStr(sr.Properties.Item("adspath").Item(0)), strGroupName, strImageDefaultPrinter, strImageDefaultPrinter)
                        End If
                    End If
                Else
                    strImageDefaultPrinter = strDisablePrinter
                    If AdminGroup = True Then
                        result.Nodes.Add(CStr(sr.Properties.Item("adspath").Item(0)), "Invalid Values", strImageDefaultPrinter, strImageDefaultPrinter)
                    End If
                End If
            Next
            srclist2.Dispose()
            rootDE.Dispose()
            searcher2.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Getting Printers")
        End Try
    End Sub

    ''' <summary>
    ''' Loads a node's children on first expansion. A node whose only child is the Dummy placeholder
    ''' has not been filled yet, so the placeholder is removed and the OU's containers, then its
    ''' groups, are added using the node's key, its directory path. Once filled, the placeholder is
    ''' gone, so later expansions do not query again.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        Try
            Dim ExpandingNode As TreeNode = e.Node
            If ExpandingNode.Nodes.Count = 1 And ExpandingNode.Nodes(0).Text = "Dummy" Then
                ExpandingNode.Nodes(0).Remove()
                populateOU(e.Node.Name)
                populateGroups(e.Node.Name)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Populating Treeview")
        End Try

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

End Class
