' Searches the directory for printer groups from the toolbar search box and saves admin settings
' edited in the property grid. The search handler builds an LDAP filter from the box's text and
' queries group objects under the configured root OU. In exact mode it picks the group whose share
' name equals the text; otherwise it fills the shared GlobalVar.strSearchResults list and, if
' several match, opens a result dialog that returns the choice in GlobalVar.strSelectedPrinter.
' The chosen group's path then drives a walk down TreeView1, matching each OU level against node
' names with their first seven characters skipped. Each property grid edit is written to the XML
' settings file, and some also update visible controls at once.
Imports System.DirectoryServices


Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "Toolbar button Search for Printer"

    Private Sub btnsearchp_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles btnsearchp.Click

        Dim adsPath As String
        ' Kept as text and converted with CBool at each use, so the stored value must be text
        ' CBool accepts, such as "True" or "False"; anything else throws into the Catch below.
        Dim exactvalue As String = XML.Read_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "SearchMatchExactText", "False")
        Dim strFilter As String = ""
        Dim sPrinter As String = SearchText.Text
        Dim msgNoPrinter As String

        ' Empty text and the placeholder "Search" set by SearchText_LostFocus are ignored, so
        ' pressing Enter on an untouched box does nothing.
        If sPrinter = "" Or sPrinter = "Search" Then
            Exit Sub
        End If

        adsPath = ""
        msgNoPrinter = ""


        Try
            Dim Root As System.DirectoryServices.DirectoryEntry
            Dim Searcher As System.DirectoryServices.DirectorySearcher
            Dim SearchResults As System.DirectoryServices.SearchResultCollection
            Dim ldapComputerName As String
            Dim ldapUserName As String

            StatusLabel.Text = "Ready."
            Me.Cursor = Cursors.WaitCursor

            Root = New System.DirectoryServices.DirectoryEntry(GlobalVar.PGProperties.RootOU)
            ldapUserName = GlobalVar.PGProperties.UserADAttribute
            ldapComputerName = GlobalVar.PGProperties.ComputerADAttribute

            ' Backslash is escaped first so the backslashes added by the later escapes are not
            ' escaped again; the stars on both sides make this a substring match. For "PR(1)" the
            ' value part becomes "*PR\281\29*".
            strFilter = "(&(objectClass=Group)(" & GlobalVar.GroupProperty & "=*" & sPrinter.Replace("\", "\5c").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00") & "*))"

            Searcher = New System.DirectoryServices.DirectorySearcher(Root, strFilter)
            Searcher.PropertiesToLoad.Add(GlobalVar.GroupProperty)
            SearchResults = Searcher.FindAll

            ' Searcher and Root are disposed in both branches before the results are read; the
            ' results collection is disposed separately further down.
            If IsNothing(SearchResults) Then
                Searcher.Dispose()
                Root.Dispose()
                TreeView1.CollapseAll()
                StatusLabel.Text = "Printer " & sPrinter & " not found."
            Else
                Searcher.Dispose()
                Root.Dispose()


                ' Exit Sub skips the cursor reset near the end of the Try, so the cursor is
                ' restored here.
                If SearchResults.Count = 0 Then
                    TreeView1.CollapseAll()
                    StatusLabel.Text = "Printer " & sPrinter & " not found."
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If

                ' Cleared on each search so the dialog lists only this search's hits, each stored
                ' as "share | description | adspath".
                GlobalVar.strSearchResults.Clear()
                msgNoPrinter = "Printer " & SearchText.Text & " not found."

                For Each searchResult As System.DirectoryServices.SearchResult In SearchResults

                    'Exact match

                    If CBool(exactvalue) Then
                        If String.Compare(PopulatePrinters.GetValue(searchResult.Properties(GlobalVar.GroupProperty)(0), GlobalVar.PrintShare).ToUpper(), sPrinter.ToUpper()) = 0 Then
                            adsPath = CStr(searchResult.Properties("adspath")(0))
                            msgNoPrinter = "Printer " & SearchText.Text & " found."
                        End If

                    Else

                        GlobalVar.strSearchResults.Add(PopulatePrinters.GetValue(searchResult.Properties(GlobalVar.GroupProperty)(0), GlobalVar.PrintShare) & " | " & PopulatePrinters.GetValue(searchResult.Properties(GlobalVar.GroupProperty)(0), GlobalVar.Description) & " | " & searchResult.Properties("adspath")(0))

                        ' A single non-exact hit is taken directly, without the dialog.
                        If SearchResults.Count = 1 Then
                            adsPath = CStr(searchResult.Properties("adspath")(0))
                            msgNoPrinter = "Printer " & SearchText.Text & " found."
                        End If

                    End If


                Next searchResult

                ' A multi-match in non-exact mode opens the dialog. An empty strSelectedPrinter
                ' afterwards means nothing was chosen, and the tree is left alone.
                If SearchResults.Count > 1 And Not CBool(exactvalue) Then
                    StatusLabel.Text = SearchResults.Count.ToString & " printers match."
                    Dim Search As New frmSearchResult()
                    Search.ShowDialog(Me)
                    Search.Dispose()
                    StatusLabel.Text = "Ready."

                    ' The dialog's choice is used as adsPath as it stands, so it must use the same
                    ' path form as the adspath values above for the tree walk to find it.
                    If GlobalVar.strSelectedPrinter <> "" Then
                        adsPath = GlobalVar.strSelectedPrinter
                    Else
                        adsPath = ""
                    End If
                Else
                    ' Reached in exact mode or with one non-exact hit. msgNoPrinter still reads
                    ' "not found" unless a match above replaced it.
                    StatusLabel.Text = msgNoPrinter
                End If
                SearchResults.Dispose()


                Dim nextnode As String = ""
                Dim pos As Integer = 0
                Dim x As Integer = 0
                Dim i As Integer = 0

                ' Distinguished name of the root node, which grows by one OU component for each
                ' level matched in the walk below.
                Dim OUName As String = TreeView1.Nodes(0).Name.Substring(7)

                If adsPath <> "" Then
                    TreeView1.CollapseAll()
                    TreeView1.Nodes(0).Expand()

                    ' Drops everything before the first "OU=", which removes the group's own CN.
                    ' For a path containing "CN=PR1,OU=Floor2,OU=Bldg,DC=corp,DC=com", nextnode
                    ' becomes "OU=Floor2,OU=Bldg,DC=corp,DC=com".
                    pos = adsPath.IndexOf("OU=")
                    nextnode = adsPath.Substring(pos)

                    Dim node As TreeNode

                    ' The group sits directly in the root OU, so the only change is the root node
                    ' being expanded.
                    If TreeView1.Nodes(0).Name.Substring(7) = nextnode Then
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    Else
                        ' InStr is 1-based and ignores case. With root "OU=Bldg,DC=corp,DC=com" in
                        ' the example above it returns 11, and Substring(0, 9) keeps "OU=Floor2",
                        ' dropping the comma before the root part.
                        pos = InStr(nextnode, TreeView1.Nodes(0).Name.Substring(7), CompareMethod.Text)
                        nextnode = nextnode.Substring(0, pos - 2)

                        Dim arrOUnames() As String = Split(nextnode, ",")
                        ' Reversed so the walk starts at the OU nearest the root and moves down
                        ' toward the group.
                        Array.Reverse(arrOUnames)

                        node = TreeView1.Nodes(0)
                        ' i only counts passes, while x advances just on a match. A level with no
                        ' matching child leaves node and x unchanged, and the following passes
                        ' retry the same name against the same children.
                        For i = 0 To UBound(arrOUnames)
                            For Each SingleNode As TreeNode In node.Nodes
                                ' pos is reused for the compare result. The candidate DN is
                                ' rebuilt from the current level plus the path matched so far, and
                                ' compared without regard to case.
                                pos = String.Compare(arrOUnames(x) & "," & OUName, SingleNode.Name.Substring(7), True)

                                If pos = 0 Then
                                    OUName = arrOUnames(x) & "," & OUName
                                    x += 1

                                    node = SingleNode

                                    node.EnsureVisible()
                                    node.Expand()
                                    TreeView1.SelectedNode = node
                                    Exit For
                                End If
                            Next
                        Next

                        ' Gives the tree focus so the selected node is highlighted.
                        TreeView1.Select()


                        ' node is the deepest OU reached. Its children are matched on their full
                        ' Name against adsPath, with no prefix skipped and case counted.
                        For Each SingleNode As TreeNode In node.Nodes
                            If String.Compare(SingleNode.Name, adsPath) = 0 Then
                                TreeView1.SelectedNode = SingleNode
                            End If
                        Next
                    End If
                End If

            End If


            Me.Cursor = Cursors.Default


        Catch ex As Exception

            Me.Cursor = Cursors.Default
            ' The caption names the search text, so the failing search can be seen.
            MessageBox.Show(ex.Message, "Error searching for Printer: " & sPrinter)
        End Try

    End Sub

    Private Sub SearchText_Click(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) Handles SearchText.Click


        Try

            ' The placeholder is cleared only when the box still shows "Search". Typed text is
            ' kept, and the regular black font replaces the italic gray one.
            If SearchText.Text = "Search" Then
                SearchText.Clear()
                Dim fontstandard As New System.Drawing.Font("Segoe UI", 9, FontStyle.Regular)
                SearchText.Font = fontstandard
                SearchText.ForeColor = Color.Black
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & " - " & ex.Source, "Error search text")
        End Try

    End Sub

    Private Sub SearchText_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SearchText.KeyDown


        Try
            If e.KeyCode = Keys.Enter Then
                ' Enter reuses the toolbar button handler, so both take the same search path.
                btnsearchp_Click(Me, EventArgs.Empty)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & " - " & ex.Source, "Error - Search")
        End Try

    End Sub

    Private Sub SearchText_LostFocus(ByVal sender As Object, _
                                     ByVal e As System.EventArgs) Handles SearchText.LostFocus

        Try

            ' Restores the placeholder style and text whenever the box is left empty;
            ' btnsearchp_Click treats this text as no search.
            If SearchText.Text = "" Then
                Dim fontitalic As New System.Drawing.Font("Segoe UI", 9, FontStyle.Italic)
                SearchText.Font = fontitalic
                SearchText.ForeColor = Color.Gray
                SearchText.Text = "Search"
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & " - " & ex.Source, "Error search lost focus")
        End Try

    End Sub
#End Region

    Private Sub PropertyGrid1_PropertyValueChanged(ByVal s As Object, _
                                                   ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGrid1.PropertyValueChanged

        Dim changeditem As String
        Dim tn As TreeNode

        Try

            ' Settings are chosen by the grid's display label. A label matching no case below is
            ' neither saved nor applied.
            changeditem = e.ChangedItem.Label

            Select Case changeditem

                Case Defs.Root_OU
                    ' Every value is stored through ToString, so Boolean properties are saved as
                    ' "True" or "False". The visibility cases below compare against that text.
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "RootNode", e.ChangedItem.Value.ToString)

                Case Defs.Client_Account
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "UserAccount", e.ChangedItem.Value.ToString)

                Case Defs.Client_Password
                    ' The password and the two group names pass through WriteEncrypt with their
                    ' own EncryptItem before being stored, unlike every other setting here.
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "Password", WriteEncrypt(GlobalVar.EncryptItem.Password, e.ChangedItem.Value.ToString))

                Case Defs.Hide_Toolbar
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client/Toolbar", "HideToolbar", e.ChangedItem.Value.ToString)

                    If e.ChangedItem.Value.ToString = "True" Then
                        ToolStrip1.Visible = False
                    Else
                        ToolStrip1.Visible = True
                    End If

                Case Defs.Home_Button
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client/Toolbar", "HideHomeButton", e.ChangedItem.Value.ToString)

                    If e.ChangedItem.Value.ToString = "True" Then
                        btnHome.Visible = False
                    Else
                        btnHome.Visible = True
                    End If

                Case Defs.Hide_Search
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client/Toolbar", "HideSearch", e.ChangedItem.Value.ToString)

                    ' The search box, its button and its separator are shown or hidden together.
                    If e.ChangedItem.Value.ToString = "True" Then
                        SearchText.Visible = False
                        btnsearchp.Visible = False
                        ToolStripSeparator1.Visible = False
                    Else
                        SearchText.Visible = True
                        btnsearchp.Visible = True
                        ToolStripSeparator1.Visible = True
                    End If

                Case Defs.Hide_Font
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client/Toolbar", "HideFontSize", e.ChangedItem.Value.ToString)

                    If e.ChangedItem.Value.ToString = "True" Then
                        ToolStripLabel1.Visible = False
                        ToolStripComboBox1.Visible = False
                    Else
                        ToolStripLabel1.Visible = True
                        ToolStripComboBox1.Visible = True
                    End If

                Case Defs.TreeViewDisplayName
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "RootNodeName", e.ChangedItem.Value.ToString)
                    ' Only the root node's Text changes. Its Name, which the search walk relies
                    ' on, stays the same.
                    tn = TreeView1.Nodes(0)
                    tn.Text = e.ChangedItem.Value.ToString

                Case Defs.Domain_User
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "UserDomain", e.ChangedItem.Value.ToString)

                Case Defs.Domain_Computer
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "ComputerDomain", e.ChangedItem.Value.ToString)

                Case Defs.ADAttributeComputer
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "ComputerAttribute", e.ChangedItem.Value.ToString)

                Case Defs.ADAttributeLocation
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "LocationAttribute", e.ChangedItem.Value.ToString)

                Case Defs.ADAttributeUser
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "UserAttribute", e.ChangedItem.Value.ToString)

                ' Matched on literal label text rather than a Defs constant, so the grid label
                ' must read exactly this.
                Case "Prompt users to set location"
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "SetLocationPrompt", e.ChangedItem.Value.ToString)

                Case Defs.RCSet_Location
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "SetLocation", e.ChangedItem.Value.ToString)

                Case Defs.RCAssignComputer
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "AssignComputer", e.ChangedItem.Value.ToString)

                Case Defs.RCAssignUser
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "AssignUser", e.ChangedItem.Value.ToString)

                Case Defs.RCConnectPrinter
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "ConnectPrinter", e.ChangedItem.Value.ToString)

                Case Defs.ListboxAllPrinters
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "AllPrintersText", e.ChangedItem.Value.ToString())
                    Label13.Text = e.ChangedItem.Value.ToString()

                Case Defs.ListBoxUserPrinters
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "UserPrintersText", e.ChangedItem.Value.ToString())
                    Label2.Text = e.ChangedItem.Value.ToString()

                Case Defs.ListBoxComputerPrinters
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "ComputerPrintersText", e.ChangedItem.Value.ToString())
                    Label1.Text = e.ChangedItem.Value.ToString()

                Case Defs.DFontSize
                    ' Only saved; this handler updates no control for it.
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "FontSize", e.ChangedItem.Value.ToString())

                Case Defs.UpdateFile
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "UpdateFileLocation", e.ChangedItem.Value.ToString)

                Case Defs.sFileVersion
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "UpdateFileVersion", e.ChangedItem.Value.ToString)

                Case Defs.Admin_Group
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "AdminGroup", WriteEncrypt(GlobalVar.EncryptItem.AdminGroup, e.ChangedItem.Value.ToString))

                Case Defs.ServiceDesk_Group
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "HelpDeskGroup", WriteEncrypt(GlobalVar.EncryptItem.ServiceDeskGroup, e.ChangedItem.Value.ToString))

                Case Defs.DoNotRemovePrinter
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "DoNotRemove", e.ChangedItem.Value.ToString())

                Case Defs.DoNotRemoveAny
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "DoNotRemovePrinters", e.ChangedItem.Value.ToString())

                Case Defs.Show_Errors
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "ShowErrors", e.ChangedItem.Value.ToString())

                Case Defs.Multi_Domain
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "UserAccountDomains", e.ChangedItem.Value.ToString)

                Case Defs.App_Title
                    XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Admin/License", "Title", e.ChangedItem.Value.ToString)
                    ' The new title also replaces the window caption at once.
                    Me.Text = e.ChangedItem.Value.ToString

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message & " - " & ex.Source, "Error Saving Settings")
        End Try

    End Sub

End Class
