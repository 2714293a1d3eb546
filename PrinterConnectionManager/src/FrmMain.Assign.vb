' Assigns directory printer objects to a user or computer account and manages the printer lists on
' the main form. The connect handlers read the selected tree node's directory path, get that
' printer object's GUID, and find the target account with a subtree search. They then rewrite a
' pipe-separated list of GUIDs in a configurable account attribute and add a matching row to the
' on-screen list. The standard lists are used unless TabPage2 is selected, in which case the
' help-desk list is used with a searched name. The other handlers toggle disabled or default
' markers, start an external program, check the licence when the form is shown, and fill the
' help-desk list.
Imports System.DirectoryServices
Imports System.Printing
Imports System.IO
Imports Microsoft.Win32

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Escapes the characters that have special meaning inside an LDAP filter value, and returns an
    ''' empty string for Nothing. Backslash is replaced first so the backslashes added by later
    ''' replacements are not escaped again. For example, "a*b(c)" becomes "a\2ab\28c\29".
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

    Private Sub ConnectUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectUser.Click
        Dim EncodedGuid As String = ""
        Dim lvi As ListViewItem
        Dim printerObj As DirectoryEntry
        Dim lvItem As ListViewItem
        Dim strAttribute As String = GlobalVar.PGProperties.UserADAttribute
        Dim dn As String = ""
        Dim StrUserName As String = ""
        Dim domain As String = ""
        Dim UserPrinter As String = ""
        Dim ObjAccount As DirectoryEntry
        Dim strPrinterList As String
        Dim arr() As String
        Dim arr2() As String
        Dim checkguid As Guid

        ' Container nodes have no printer GUID to assign, so they are ignored. Or evaluates both
        ' comparisons.
        If TreeView1.SelectedNode.SelectedImageKey = "OU" _
            Or TreeView1.SelectedNode.SelectedImageKey = "World" Then
            Exit Sub
        End If

        ' An empty attribute name in the settings leaves the button doing nothing.
        If strAttribute.Length > 0 Then
            Me.Cursor = Cursors.WaitCursor

            If Not TabControl1.SelectedTab Is TabPage2 Then

                'Check if Printer is already connected
                For Each lvItem In lbUserPrinters.Items


                    dn = lvItem.Name.Substring(lvItem.Name.ToUpper.IndexOf("CN="), lvItem.Name.Length - lvItem.Name.ToUpper.IndexOf("CN="))
                    If TreeView1.SelectedNode.Name.Contains(dn) Then
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                Next
                StrUserName = System.Environment.UserName
                ' On the standard tab the account is the logged-on user, so the domain lookup is
                ' given an empty name.
                domain = PopulatePrinters.GetUserDomain("")
            Else
                ' The help-desk search mode must be "User" for a user assignment. In "Computer"
                ' mode the click is ignored.
                If Me.ComboBox1.Text = "Computer" Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                For Each lvItem In Me.HelpDPrinters.Items

                    ' Drops the "No Printers Found." placeholder that btnSearch_Click adds to an
                    ' empty list, so the list holds only real rows. The loop stops there because
                    ' the placeholder is the only item in that case.
                    If lvItem.Text.Contains("No Printers") Then
                        lvItem.Remove()
                        Exit For
                    End If
                    dn = lvItem.Name.Substring(lvItem.Name.ToUpper.IndexOf("CN="), lvItem.Name.Length - lvItem.Name.ToUpper.IndexOf("CN="))
                    If TreeView1.SelectedNode.Name.Contains(dn) Then
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                Next
                domain = PopulatePrinters.GetUserDomain(Me.txtSearchName.Text)
                StrUserName = PopulatePrinters.GetUserName(Me.txtSearchName.Text)
                ' Names shorter than two characters are rejected before any directory search.
                If StrUserName.Length < 2 Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If


            'Get the GUID of the printer being installed
            Try
                ' The node's Name holds the printer's directory path. Only its GUID string is
                ' kept, and it is what gets stored on the account.
                printerObj = New DirectoryEntry(TreeView1.SelectedNode.Name)
                checkguid = printerObj.Guid
                EncodedGuid = checkguid.ToString
                printerObj.Dispose()
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MessageBox.Show(ex.Message, "Error Getting Group GUID")
                Exit Sub
            End Try

            Try
                ' The first bind to the domain root uses the process's own credentials and serves
                ' only to find the user. FindOne returns the first match from the subtree search.
                ' The entry is disposed and the variable reused for the user object.
                ObjAccount = New DirectoryEntry("LDAP://" & domain)
                Dim adSearch As New DirectorySearcher(ObjAccount)
                adSearch.Filter = "(&(objectCategory=User)(SAMAccountName=" & EscapeLdapFilterValue(StrUserName) & "))"
                adSearch.SearchScope = DirectoryServices.SearchScope.Subtree
                Dim userSearchResult As SearchResult = adSearch.FindOne()
                ObjAccount.Dispose()
                ' On TabPage2 the bind always uses ClientAccount with GlobalVar.PasswordText.
                ' Otherwise UserAttributeAccessAccount picks the credentials, and any value other
                ' than CurrentUser uses ClientAccount with ClientPassword.
                If TabControl1.SelectedTab Is TabPage2 Then
                    ObjAccount = New DirectoryEntry(userSearchResult.Path, GlobalVar.PGProperties.ClientAccount, GlobalVar.PasswordText)
                Else
                    Select Case GlobalVar.UserAttributeAccessAccount
                        Case GlobalVar.AccountAccess.CurrentUser
                            ObjAccount = New DirectoryEntry(userSearchResult.Path)
                        Case GlobalVar.AccountAccess.ClientAccount
                            ObjAccount = New DirectoryEntry(userSearchResult.Path, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)
                        Case Else
                            ObjAccount = New DirectoryEntry(userSearchResult.Path, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)
                    End Select
                End If

                ' When the attribute already has a value, only parts that parse as GUIDs are kept.
                ' For example, "a|junk|b" with a and b valid becomes "a|b", and the new GUID is
                ' appended to give "a|b|new". When nothing valid remains, "|new" is trimmed to
                ' "new".
                If Not IsNothing(ObjAccount.Properties(strAttribute).Value) Then

                    'Check for Clean up Duties
                    strPrinterList = ""
                    arr2 = Strings.Split(ObjAccount.Properties(strAttribute).Value, "|")
                    For Each t In arr2
                        If Guid.TryParse(t, checkguid) Then
                            strPrinterList &= t & "|"
                        End If
                    Next
                    UserPrinter = strPrinterList.Trim("|") & "|" & EncodedGuid
                    UserPrinter = UserPrinter.Trim("|")
                Else
                    UserPrinter = EncodedGuid
                End If
                ' The attribute is replaced as a whole. CommitChanges writes it to the directory,
                ' and only after that succeeds is the row added to the list.
                ObjAccount.Properties(strAttribute).Value = UserPrinter
                ObjAccount.CommitChanges()

                ' Column 1 holds the GUID string. btnDefault_Click reads that column to identify
                ' the printer.
                arr = New String() {TreeView1.SelectedNode.Text, EncodedGuid}
                lvi = New ListViewItem(arr)
                lvi.Name = TreeView1.SelectedNode.Name
                ' Only one of these four checks can match, since the node has a single key. A
                ' default marker is removed here, so a newly assigned printer always shows as
                ' plain or disabled, never as default.
                If TreeView1.SelectedNode.SelectedImageKey = GlobalVar.strPrinter Then lvi.ImageKey = GlobalVar.strPrinter
                If TreeView1.SelectedNode.SelectedImageKey = GlobalVar.strDefaultPrinter Then lvi.ImageKey = GlobalVar.strPrinter
                If TreeView1.SelectedNode.SelectedImageKey = GlobalVar.strDisabledDefaultPrinter Then lvi.ImageKey = GlobalVar.strDisablePrinter
                If TreeView1.SelectedNode.SelectedImageKey = GlobalVar.strDisablePrinter Then lvi.ImageKey = GlobalVar.strDisablePrinter
                If Not TabControl1.SelectedTab Is TabPage2 Then
                    lbUserPrinters.Items.Add(lvi)
                Else
                    ' Checkboxes are turned back on because btnSearch_Click turns them off when it
                    ' shows the placeholder.
                    HelpDPrinters.CheckBoxes = True
                    HelpDPrinters.Items.Add(lvi)
                End If
                arr = Nothing
                ObjAccount.Dispose()
                adSearch.Dispose()
                Me.Cursor = Cursors.Default
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MessageBox.Show(ex.Message, "Error Setting User Printer")
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Mirrors ConnectUser_Click for computer accounts. The differences are noted below.
    ''' </summary>
    Private Sub ConnectComputer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectComputer.Click
        Dim EncodedGuid As String = ""
        Dim lvi As ListViewItem
        Dim lvItem As ListViewItem
        Dim strAttribute As String = GlobalVar.PGProperties.ComputerADAttribute
        Dim dn As String = ""
        Dim compname As String = ""
        Dim computerPrinter As String = ""

        If TreeView1.SelectedNode.SelectedImageKey = "OU" _
          Or TreeView1.SelectedNode.SelectedImageKey = "World" Then
            Exit Sub
        End If
        If strAttribute.Length > 0 Then
            Try
                If Not TabControl1.SelectedTab Is TabPage2 Then
                    'Check if Printer is already connected
                    For Each lvItem In lbCompPrinters.Items


                        ' Same duplicate check as for users, against the computer list.
                        dn = lvItem.Name.Substring(lvItem.Name.ToUpper.IndexOf("CN="), lvItem.Name.Length - lvItem.Name.ToUpper.IndexOf("CN="))
                        If TreeView1.SelectedNode.Name.Contains(dn) Then
                            Exit Sub
                        End If
                    Next
                    ' On the standard tab the target is the local machine.
                    compname = System.Environment.MachineName
                Else
                    ' In the help-desk search mode "User", a computer assignment is ignored.
                    If Me.ComboBox1.Text = "User" Then Exit Sub
                    For Each lvItem In Me.HelpDPrinters.Items

                        If lvItem.Text.Contains("No Printers") Then
                            lvItem.Remove()
                            Exit For
                        End If
                        dn = lvItem.Name.Substring(lvItem.Name.ToUpper.IndexOf("CN="), lvItem.Name.Length - lvItem.Name.ToUpper.IndexOf("CN="))
                        If TreeView1.SelectedNode.Name.Contains(dn) Then
                            Exit Sub
                        End If
                    Next
                    compname = Me.txtSearchName.Text
                    If compname.Length < 2 Then
                        Exit Sub
                    End If
                End If

                ' The wait cursor is set only after the early exits above, so those exits need no
                ' reset.
                Me.Cursor = Cursors.WaitCursor
                'Get the GUID of the printer being installed
                Dim objPrinter As DirectoryEntry = New DirectoryEntry(TreeView1.SelectedNode.Name)
                Dim checkguid As Guid = objPrinter.Guid
                EncodedGuid = checkguid.ToString
                objPrinter.Dispose()
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MessageBox.Show(ex.Message, "Erro Getting Group GUID")
                Exit Sub
            End Try

            Try
                Dim domain As String = PopulatePrinters.GetComputerDomain()
                Dim ObjAccount As New DirectoryEntry("LDAP://" & domain)
                Dim adSearch As New DirectorySearcher(ObjAccount)
                ' A "$" is appended because a computer's SAMAccountName carries a trailing dollar
                ' sign in Active Directory.
                adSearch.Filter = "(&(objectCategory=Computer)(SAMAccountName=" & EscapeLdapFilterValue(compname) & "$))"
                adSearch.SearchScope = DirectoryServices.SearchScope.Subtree
                Dim compResult As SearchResult = adSearch.FindOne()
                If Not IsNothing(compResult) Then
                    ObjAccount.Dispose()
                    ' Unlike the user path, this bind always uses ClientAccount with
                    ' GlobalVar.PasswordText, whichever tab is selected.
                    ObjAccount = New DirectoryEntry(compResult.Path, GlobalVar.PGProperties.ClientAccount, GlobalVar.PasswordText)
                    If Not IsNothing(ObjAccount.Properties(strAttribute).Value) Then
                        'Check for Clean up Duties
                        Dim strPrinterList As String = ""
                        Dim arr2() As String
                        Dim checkguid As Guid
                        ' Same clean-up as for users: entries that do not parse as GUIDs are
                        ' dropped before the new GUID is appended.
                        arr2 = Strings.Split(ObjAccount.Properties(strAttribute).Value, "|")
                        For Each t In arr2
                            If Guid.TryParse(t, checkguid) Then
                                strPrinterList &= t & "|"
                            End If
                        Next

                        computerPrinter = strPrinterList.Trim("|") & "|" & EncodedGuid
                        computerPrinter = computerPrinter.Trim("|")
                    Else
                        computerPrinter = EncodedGuid
                    End If
                    ObjAccount.Properties(strAttribute).Value = computerPrinter
                    ObjAccount.CommitChanges()
                Else
                    ' Nothing was written, so the printer is not listed either.
                    Me.Cursor = Cursors.Default
                    ' The second Exit Sub path leaves ObjAccount and adSearch to the garbage
                    ' collector, while the normal path disposes them.
                    Exit Sub
                End If

                Dim arr() As String = {TreeView1.SelectedNode.Text, EncodedGuid}
                lvi = New ListViewItem(arr)
                lvi.Name = TreeView1.SelectedNode.Name
                If TreeView1.SelectedNode.SelectedImageKey = GlobalVar.strPrinter Then lvi.ImageKey = GlobalVar.strPrinter
                If TreeView1.SelectedNode.SelectedImageKey = GlobalVar.strDefaultPrinter Then lvi.ImageKey = GlobalVar.strPrinter
                If TreeView1.SelectedNode.SelectedImageKey = GlobalVar.strDisabledDefaultPrinter Then lvi.ImageKey = GlobalVar.strDisablePrinter
                If TreeView1.SelectedNode.SelectedImageKey = GlobalVar.strDisablePrinter Then lvi.ImageKey = GlobalVar.strDisablePrinter
                If Not TabControl1.SelectedTab Is TabPage2 Then
                    lbCompPrinters.Items.Add(lvi)
                Else
                    HelpDPrinters.CheckBoxes = True
                    HelpDPrinters.Items.Add(lvi)
                End If
                arr = Nothing
                ObjAccount.Dispose()
                adSearch.Dispose()
                Me.Cursor = Cursors.Default
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MessageBox.Show(ex.Message, "Error Setting Computer Printer")
            End Try
        End If
    End Sub
    Private Sub btnApplySettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplySettings.Click

        ' Drops the first six characters of GlobalVar.strPath, and the rest is the folder holding
        ' the executable.
        Dim strRemotePath As String = GlobalVar.strPath.Substring(6, GlobalVar.strPath.Length - 6)
        Try
            ' A path without a drive colon in the second position is treated as a network path.
            ' For example, "server\share" becomes "\\server\share", while "C:\Tools" is unchanged.
            If Not Mid(strRemotePath, 2, 1) = ":" Then strRemotePath = "\\" & strRemotePath
            Process.Start(strRemotePath & "\Printermanager.exe")
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & "File:" & strRemotePath & "\Printermanager.exe", "Error Running File...")
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the disabled state of the selected tree node and keeps any default marker. It swaps
    ''' all three image keys so the icon looks the same whether or not the node is selected. It then
    ''' stores "True" or "False" under GlobalVar.DisabledPrinter for the node's path through
    ''' PopulatePrinters.WriteValue.
    ''' </summary>
    Private Sub DisablePrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisablePrinter.Click
        Dim strCurrentState As String
        Dim b As Boolean
        Try
            ' Or evaluates both sides, so the Text comparison runs even when the first check is
            ' true.
            If IsNothing(TreeView1.SelectedNode.Text) Or TreeView1.SelectedNode.Text = GlobalVar.RootNodeName Then Exit Sub
            strCurrentState = TreeView1.SelectedNode.SelectedImageKey

            ' The current icon key serves as the state. A node whose key matches none of the four
            ' cases, such as an OU, is left untouched and nothing is written.
            Select Case strCurrentState

                Case GlobalVar.strPrinter
                    TreeView1.SelectedNode.SelectedImageKey = GlobalVar.strDisablePrinter
                    TreeView1.SelectedNode.StateImageKey = GlobalVar.strDisablePrinter
                    TreeView1.SelectedNode.ImageKey = GlobalVar.strDisablePrinter
                    ' The icon is changed before the value is written, and the Boolean result is
                    ' kept only in b.
                    b = PopulatePrinters.WriteValue(TreeView1.SelectedNode.Name, GlobalVar.DisabledPrinter, "True")
                Case GlobalVar.strDisablePrinter
                    TreeView1.SelectedNode.SelectedImageKey = GlobalVar.strPrinter
                    TreeView1.SelectedNode.StateImageKey = GlobalVar.strPrinter
                    TreeView1.SelectedNode.ImageKey = GlobalVar.strPrinter
                    b = PopulatePrinters.WriteValue(TreeView1.SelectedNode.Name, GlobalVar.DisabledPrinter, "False")
                Case GlobalVar.strDefaultPrinter
                    TreeView1.SelectedNode.SelectedImageKey = GlobalVar.strDisabledDefaultPrinter
                    TreeView1.SelectedNode.StateImageKey = GlobalVar.strDisabledDefaultPrinter
                    TreeView1.SelectedNode.ImageKey = GlobalVar.strDisabledDefaultPrinter
                    b = PopulatePrinters.WriteValue(TreeView1.SelectedNode.Name, GlobalVar.DisabledPrinter, "True")
                Case GlobalVar.strDisabledDefaultPrinter
                    TreeView1.SelectedNode.SelectedImageKey = GlobalVar.strDefaultPrinter
                    TreeView1.SelectedNode.StateImageKey = GlobalVar.strDefaultPrinter
                    TreeView1.SelectedNode.ImageKey = GlobalVar.strDefaultPrinter
                    b = PopulatePrinters.WriteValue(TreeView1.SelectedNode.Name, GlobalVar.DisabledPrinter, "False")
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Disable printer")
        End Try

    End Sub

    ''' <summary>
    ''' Toggles the default marker on exactly one checked printer across the computer and user
    ''' lists. PopulatePrinters.SetDefault receives the printer's GUID from column 1, with False for
    ''' the computer list and True for the user list.
    ''' </summary>
    Private Sub btnDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefault.Click
        Dim strImageKey As String
        Dim selectedPrinter As ListViewItem
        Dim strNewImageKey As String
        Dim UnSelectPrinter As ListViewItem
        Dim iSelect As Boolean = False
        strNewImageKey = ""

        Try
            Me.Cursor = Cursors.WaitCursor
            ' The two counts are added, so one checked in each list (1 + 1 = 2) is rejected just
            ' like none or several.
            If lbCompPrinters.CheckedItems.Count + lbUserPrinters.CheckedItems.Count <> 1 Then
                StatusLabel.Text = "Make sure only 1 Printer is selected when settng Default Printer."
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            If lbCompPrinters.CheckedItems.Count = 1 Then
                selectedPrinter = lbCompPrinters.CheckedItems(0)
                strImageKey = selectedPrinter.ImageKey
                ' The new key flips the default flag but keeps the disabled flag. For example, a
                ' disabled printer becomes a disabled default, and a default becomes plain. A key
                ' outside these four leaves strNewImageKey empty.
                If strImageKey = GlobalVar.strPrinter Then
                    strNewImageKey = GlobalVar.strDefaultPrinter
                ElseIf strImageKey = GlobalVar.strDefaultPrinter Then
                    strNewImageKey = GlobalVar.strPrinter
                ElseIf strImageKey = GlobalVar.strDisabledDefaultPrinter Then
                    strNewImageKey = GlobalVar.strDisablePrinter
                ElseIf strImageKey = GlobalVar.strDisablePrinter Then
                    strNewImageKey = GlobalVar.strDisabledDefaultPrinter
                End If

                iSelect = PopulatePrinters.SetDefault(selectedPrinter.SubItems.Item(1).Text, False)

                ' Icons change only if SetDefault reports success.
                If iSelect Then
                    ' Every default marker in the list is cleared first, including the selected
                    ' item's own. The selected item is then given its new key, so only one default
                    ' remains in the list.
                    For Each UnSelectPrinter In lbCompPrinters.Items
                        If UnSelectPrinter.ImageKey = GlobalVar.strDisabledDefaultPrinter Then
                            UnSelectPrinter.ImageKey = GlobalVar.strDisablePrinter
                        End If
                        If UnSelectPrinter.ImageKey = GlobalVar.strDefaultPrinter Then
                            UnSelectPrinter.ImageKey = GlobalVar.strPrinter
                        End If
                    Next
                    selectedPrinter.ImageKey = strNewImageKey
                End If
            End If
            If lbUserPrinters.CheckedItems.Count = 1 Then
                selectedPrinter = lbUserPrinters.CheckedItems(0)
                strImageKey = selectedPrinter.ImageKey
                If strImageKey = GlobalVar.strPrinter Then
                    strNewImageKey = GlobalVar.strDefaultPrinter
                ElseIf strImageKey = GlobalVar.strDefaultPrinter Then
                    strNewImageKey = GlobalVar.strPrinter
                ElseIf strImageKey = GlobalVar.strDisabledDefaultPrinter Then
                    strNewImageKey = GlobalVar.strDisablePrinter
                ElseIf strImageKey = GlobalVar.strDisablePrinter Then
                    strNewImageKey = GlobalVar.strDisabledDefaultPrinter
                End If

                ' Only one of the two branches can run, because exactly one item is checked in
                ' total.
                iSelect = PopulatePrinters.SetDefault(selectedPrinter.SubItems.Item(1).Text, True)

                If iSelect Then
                    For Each UnSelectPrinter In lbUserPrinters.Items
                        If UnSelectPrinter.ImageKey = GlobalVar.strDisabledDefaultPrinter Then
                            UnSelectPrinter.ImageKey = GlobalVar.strDisablePrinter
                        End If
                        If UnSelectPrinter.ImageKey = GlobalVar.strDefaultPrinter Then
                            UnSelectPrinter.ImageKey = GlobalVar.strPrinter
                        End If
                    Next
                    selectedPrinter.ImageKey = strNewImageKey
                    StatusLabel.Text = "Ready."
                End If
            End If
            StatusLabel.Text = "Ready."
            Me.Refresh()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Refresh()
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "Error Setting Default")
        End Try

    End Sub
    ''' <summary>
    ''' Runs once the form is visible, so the prompt and the licence result appear over the loaded
    ''' form.
    ''' </summary>
    Private Sub FrmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim strLicense As String = ""
        Try
            'MACHINE LOCATION
            If strLocation = "Not Set" And GlobalVar.PGProperties.promptlogon And bDomainFound Then

                MessageBox.Show("Please select a location for this computer." & vbCrLf & vbCrLf & _
                                "Locate your location in the Treeview, then right click on it" & vbCrLf & _
                                "and select 'Set Location' from the menu.", "Computer has no location set...", _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If


            ' The key and PC count typed in the text boxes are tried first.
            strLicense = PopulatePrinters.CheckLicense(TxtLicenseKey.Text, TxtNumberPCs.Text)
            If strLicense = "Invalid Key" Then
                Dim strKey As String = ""
                Dim strPCs As String = ""
                Dim iKeyIndex As Integer = 1
                ' If those fail, up to ten stored pairs under Settings/Admin/License1 to License10
                ' are tried in order. The loop stops at the first missing key (read back as "NO")
                ' or the first pair that returns "Valid Key". Pairs with an empty PC count are
                ' skipped.
                For iKeyIndex = 1 To 10
                    strKey = XML.Read_XML_Value(GlobalVar.strXMLFile, "Settings/Admin/License" & iKeyIndex.ToString, "Key", "NO")
                    If Not strKey = "NO" Then
                        strPCs = XML.Read_XML_Value(GlobalVar.strXMLFile, "Settings/Admin/License" & iKeyIndex.ToString, "PCs", "")
                        If Not strPCs = "" Then
                            strLicense = PopulatePrinters.CheckLicense(strKey, strPCs)
                            If strLicense = "Valid Key" Then
                                Exit For
                            End If
                        End If
                    Else
                        Exit For
                    End If

                Next

            End If
            ' Only the exact result "Invalid Key" clears bLicense. Any other string returned by
            ' CheckLicense counts as licensed.
            If strLicense = "Invalid Key" Then
                txtResult.Text = strLicense & " or Domain"
                bLicense = False
            Else
                bLicense = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error on User prompt for Location")

        End Try

    End Sub
    ''' <summary>
    ''' Fills the help-desk list for the computer or user typed in txtSearchName, according to
    ''' ComboBox1. An empty name leaves the list as it was.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            Me.HelpDPrinters.CheckBoxes = True
            If Me.ComboBox1.Text = "Computer" And Me.txtSearchName.Text.Length <> 0 Then
                Me.HelpDPrinters.Clear()
                ' The list is rebuilt with a single untitled column, 25 pixels narrower than the
                ' control.
                Me.HelpDPrinters.Columns.Add("")
                Me.HelpDPrinters.Columns(0).Width = Me.HelpDPrinters.Width - 25
                PopulatePrinters.GetPCLocation(Me.txtSearchName.Text)
                ' An empty result shows one placeholder row with checkboxes off. The connect
                ' handlers look for "No Printers" in an item's text and remove this row before
                ' adding real ones.
                If Me.HelpDPrinters.Items.Count = 0 Then
                    Me.HelpDPrinters.Items.Add("                      No Printers Found.")
                    Me.HelpDPrinters.CheckBoxes = False
                End If

            End If
            If Me.ComboBox1.Text = "User" And Me.txtSearchName.Text.Length <> 0 Then
                ' The location box is cleared only for user searches.
                Me.txtHDLocation.Clear()
                Me.HelpDPrinters.Clear()
                Me.HelpDPrinters.Columns.Add("")
                Me.HelpDPrinters.Columns(0).Width = Me.HelpDPrinters.Width - 25
                PopulatePrinters.GetUserHD(Me.txtSearchName.Text)
                If Me.HelpDPrinters.Items.Count = 0 Then
                    Me.HelpDPrinters.Items.Add("                      No Printers Found.")
                    Me.HelpDPrinters.CheckBoxes = False
                End If

            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "Error populating Help Desk Printers")
        End Try

    End Sub
End Class
