' Shows the tree view's right-click menus and runs the location and printer actions they offer
' against Active Directory. The mouse-up handler first makes the clicked node the selection, then
' picks ContextMenuStrip1 or ContextMenuStrip2 from AdminGroup and adjusts items by the node's
' image key. The click handlers below all read TreeView1.SelectedNode, so they act on whatever
' node that handler selected. Tree nodes carry a directory path in Name and a display name in
' Text. Both the delete-location and set-location handlers bind DirectoryEntry objects from those
' paths. The default-printer toggle keeps each node's image keys and its WriteValue record in
' step.
Imports System.DirectoryServices
Imports System.Printing

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form


#Region "Right Click Menu Processing on Tree View"

    ''' <summary>
    ''' Menu item Enabled and Visible flags are never reset in one place. Each branch sets only some
    ''' of them, and any item a branch leaves alone keeps the state from the previous right-click.
    ''' </summary>
    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        Try
            ' Only the right button opens a menu; left and middle clicks fall through with no
            ' effect.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim mousePos As New System.Drawing.Point(e.X, e.Y)
                ' GetNodeAt returns Nothing when the click lands on empty space below or beside
                ' the nodes. In that case no menu is shown.
                Dim targetNode As TreeNode = TreeView1.GetNodeAt(mousePos)
                If Not targetNode Is Nothing Then
                    ' Selecting the node here is what lets every click handler later in this file
                    ' use TreeView1.SelectedNode as the target of the action.
                    TreeView1.SelectedNode = targetNode

                    ' Users outside AdminGroup get ContextMenuStrip1, and the b* flags gate its
                    ' items. Image keys not listed in this Select, such as disabled printers or
                    ' "World", show no menu for these users.
                    If Not AdminGroup Then
                        Select Case targetNode.ImageKey
                            Case "OU"
                                ' ConnectUser and ConnectComputer are only disabled here, not
                                ' hidden, so whether they appear depends on what the last printer
                                ' right-click left visible.
                                ContextMenuStrip1.Items("ConnectPrinter").Visible = False
                                ContextMenuStrip1.Items("ConnectUser").Enabled = False
                                ContextMenuStrip1.Items("ConnectComputer").Enabled = False
                                ' With bConnectPrinter set, the item is shown but greyed for a
                                ' location node. A location is not a printer to connect, yet the
                                ' user can still see that the option exists.
                                If bConnectPrinter = True Then
                                    ContextMenuStrip1.Items("ConnectPrinter").Visible = True
                                    ContextMenuStrip1.Items("ConnectPrinter").Enabled = False
                                    ContextMenuStrip1.Items("Separator2").Visible = True
                                End If
                                ' SetLocation is the only action enabled for a location node in
                                ' this menu. When it is not permitted, Separator2 is hidden too,
                                ' so no separator dangles with nothing under it.
                                If bSetLocation Then
                                    ContextMenuStrip1.Items("SetLocation").Visible = True
                                    ContextMenuStrip1.Items("SetLocation").Enabled = True
                                Else
                                    ContextMenuStrip1.Items("SetLocation").Enabled = False
                                    ContextMenuStrip1.Items("SetLocation").Visible = False
                                    ContextMenuStrip1.Items("Separator2").Visible = False
                                End If
                                ContextMenuStrip1.Show(TreeView1, mousePos)

                            ' Plain and default printers share one menu layout for these users.
                            ' Their items are the reverse of the location case: connect and assign
                            ' actions are enabled, and SetLocation is visible but disabled.
                            Case strPrinter, strDefaultPrinter
                                ' Separator1 follows ConnectUser's visibility, so the separator
                                ' disappears whenever the user-assignment item is hidden.
                                If bAssignUser Then
                                    ContextMenuStrip1.Items("ConnectUser").Visible = True
                                    ContextMenuStrip1.Items("ConnectUser").Enabled = True
                                    ContextMenuStrip1.Items("Separator1").Visible = True
                                Else
                                    ContextMenuStrip1.Items("ConnectUser").Visible = False
                                    ContextMenuStrip1.Items("Separator1").Visible = False

                                End If

                                If bAssignComputer = True Then
                                    ContextMenuStrip1.Items("ConnectComputer").Visible = True
                                    ContextMenuStrip1.Items("ConnectComputer").Enabled = True
                                Else
                                    ContextMenuStrip1.Items("ConnectComputer").Visible = False
                                End If
                                If bConnectPrinter = True Then
                                    ContextMenuStrip1.Items("ConnectPrinter").Visible = True
                                    ContextMenuStrip1.Items("ConnectPrinter").Enabled = True
                                    ContextMenuStrip1.Items("Separator2").Visible = True
                                End If
                                ' Here SetLocation is shown disabled rather than hidden. Hiding it
                                ' would also hide Separator2, which the bConnectPrinter block just
                                ' above may have made visible.
                                If bSetLocation Then
                                    ContextMenuStrip1.Items("SetLocation").Visible = True
                                    ContextMenuStrip1.Items("SetLocation").Enabled = False
                                Else
                                    ContextMenuStrip1.Items("SetLocation").Visible = False
                                    ContextMenuStrip1.Items("Separator2").Visible = False
                                End If
                                ContextMenuStrip1.Show(TreeView1, mousePos)

                        End Select
                    Else
                        ' Administrators get ContextMenuStrip2 for every node type. Items are
                        ' found by name key through Items(...) or through their designer fields
                        ' directly; both forms change the same objects.
                        Select Case targetNode.ImageKey
                            Case "OU"
                                ' The two check marks mirror the node's state. They are cleared
                                ' for a location so that no ticks remain from a printer that was
                                ' right-clicked before.
                                SetDefaultPrinterToolStripMenuItem.CheckState = CheckState.Unchecked
                                DisablePrinter.CheckState = CheckState.Unchecked

                                ' For a location node the structural actions (add or delete
                                ' location, add printer) are enabled, and the actions that need a
                                ' printer node are disabled.
                                ContextMenuStrip2.Items("AddLocation").Enabled = True     'Menu is for a OU
                                ContextMenuStrip2.Items("DeleteLocation").Enabled = True
                                ContextMenuStrip2.Items("AddPrinter").Enabled = True
                                ContextMenuStrip2.Items("DeletePrinter").Enabled = False
                                ' strDisablePrinter is used both as this menu item's name key and
                                ' as a node image key in the cases below.
                                ContextMenuStrip2.Items(strDisablePrinter).Enabled = False
                                ContextMenuStrip2.Items("SetDefaultPrinterToolStripMenuItem").Enabled = False
                                ContextMenuStrip2.Items("GetDetails").Enabled = False
                                ContextMenuStrip2.Items("DeleteLocation").Enabled = True
                                ContextMenuStrip2.Items("StdUserMenuToolStripMenuItem").Enabled = True
                                SetLocationToolStripMenuItem.Enabled = True
                                ConnectPrinterToolStripMenuItem.Enabled = False
                                AssignPrinterToUserToolStripMenuItem.Enabled = False
                                AssignPrinterToComputerToolStripMenuItem.Enabled = False
                                ContextMenuStrip2.Show(TreeView1, mousePos)

                            ' A plain printer: both check marks are off, and the printer-only
                            ' actions are enabled while the location actions are disabled.
                            Case strPrinter
                                SetDefaultPrinterToolStripMenuItem.CheckState = CheckState.Unchecked
                                DisablePrinter.CheckState = CheckState.Unchecked

                                ContextMenuStrip2.Items("AddPrinter").Enabled = False    'Menu is for a Printer
                                ContextMenuStrip2.Items("DeleteLocation").Enabled = False
                                ContextMenuStrip2.Items("AddLocation").Enabled = False
                                ContextMenuStrip2.Items(strDisablePrinter).Enabled = True
                                ContextMenuStrip2.Items("GetDetails").Enabled = True
                                ContextMenuStrip2.Items("SetDefaultPrinterToolStripMenuItem").Enabled = True
                                ContextMenuStrip2.Items("DeletePrinter").Enabled = True
                                ContextMenuStrip2.Items("StdUserMenuToolStripMenuItem").Enabled = True
                                ConnectPrinterToolStripMenuItem.Enabled = True
                                AssignPrinterToUserToolStripMenuItem.Enabled = True
                                AssignPrinterToComputerToolStripMenuItem.Enabled = True
                                SetLocationToolStripMenuItem.Enabled = False
                                ContextMenuStrip2.Show(TreeView1, mousePos)

                            ' A default printer differs from a plain printer only by the ticked
                            ' SetDefault item. That tick is what the SetDefault click handler
                            ' toggles off.
                            Case strDefaultPrinter
                                SetDefaultPrinterToolStripMenuItem.CheckState = CheckState.Checked
                                DisablePrinter.CheckState = CheckState.Unchecked

                                ContextMenuStrip2.Items("AddPrinter").Enabled = False    'Menu is for a default printer
                                ContextMenuStrip2.Items("DeleteLocation").Enabled = False
                                ContextMenuStrip2.Items("AddLocation").Enabled = False
                                ContextMenuStrip2.Items(strDisablePrinter).Enabled = True
                                ContextMenuStrip2.Items("GetDetails").Enabled = True
                                ContextMenuStrip2.Items("SetDefaultPrinterToolStripMenuItem").Enabled = True
                                ContextMenuStrip2.Items("DeletePrinter").Enabled = True
                                ContextMenuStrip2.Items("StdUserMenuToolStripMenuItem").Enabled = True
                                ConnectPrinterToolStripMenuItem.Enabled = True
                                AssignPrinterToUserToolStripMenuItem.Enabled = True
                                AssignPrinterToComputerToolStripMenuItem.Enabled = True
                                SetLocationToolStripMenuItem.Enabled = False
                                ContextMenuStrip2.Show(TreeView1, mousePos)

                            ' A disabled printer shows the Disable item ticked. The SetDefault
                            ' item stays enabled, so the printer can still be made the default
                            ' while disabled.
                            Case strDisablePrinter
                                DisablePrinter.CheckState = CheckState.Checked
                                SetDefaultPrinterToolStripMenuItem.CheckState = CheckState.Unchecked

                                ContextMenuStrip2.Items("DeleteLocation").Enabled = False    'Menu is for a disabled printer
                                ContextMenuStrip2.Items("AddLocation").Enabled = False
                                ContextMenuStrip2.Items(strDisablePrinter).Enabled = True
                                ContextMenuStrip2.Items("AddPrinter").Enabled = False
                                ContextMenuStrip2.Items("GetDetails").Enabled = True
                                ContextMenuStrip2.Items("SetDefaultPrinterToolStripMenuItem").Enabled = True
                                ContextMenuStrip2.Items("DeletePrinter").Enabled = True
                                ContextMenuStrip2.Items("StdUserMenuToolStripMenuItem").Enabled = True
                                ConnectPrinterToolStripMenuItem.Enabled = True
                                AssignPrinterToUserToolStripMenuItem.Enabled = True
                                AssignPrinterToComputerToolStripMenuItem.Enabled = True
                                SetLocationToolStripMenuItem.Enabled = False
                                ContextMenuStrip2.Show(TreeView1, mousePos)

                            ' A disabled default printer has both items ticked, matching the
                            ' combined image key that the SetDefault handler assigns.
                            Case strDisabledDefaultPrinter
                                DisablePrinter.CheckState = CheckState.Checked
                                SetDefaultPrinterToolStripMenuItem.CheckState = CheckState.Checked

                                ContextMenuStrip2.Items("AddLocation").Enabled = False    'Menu is for a disabled default printer
                                ContextMenuStrip2.Items("DeleteLocation").Enabled = False
                                ContextMenuStrip2.Items(strDisablePrinter).Enabled = True
                                ContextMenuStrip2.Items("GetDetails").Enabled = True
                                ContextMenuStrip2.Items("SetDefaultPrinterToolStripMenuItem").Enabled = True
                                ContextMenuStrip2.Items("DeletePrinter").Enabled = True
                                ContextMenuStrip2.Items("AddPrinter").Enabled = False
                                ContextMenuStrip2.Items("StdUserMenuToolStripMenuItem").Enabled = True
                                ConnectPrinterToolStripMenuItem.Enabled = True
                                AssignPrinterToUserToolStripMenuItem.Enabled = True
                                AssignPrinterToComputerToolStripMenuItem.Enabled = True
                                SetLocationToolStripMenuItem.Enabled = False
                                ContextMenuStrip2.Show(TreeView1, mousePos)

                            ' The root node cannot be deleted or used as a printer. AddLocation
                            ' and AddPrinter are not touched here, so they keep the state left by
                            ' the previous right-click.
                            Case "World"
                                SetDefaultPrinterToolStripMenuItem.CheckState = CheckState.Unchecked
                                DisablePrinter.CheckState = CheckState.Unchecked

                                ContextMenuStrip2.Items(strDisablePrinter).Enabled = False   'menu is for the base node
                                ContextMenuStrip2.Items("DeletePrinter").Enabled = False
                                ContextMenuStrip2.Items("SetDefaultPrinterToolStripMenuItem").Enabled = False
                                ContextMenuStrip2.Items("GetDetails").Enabled = False
                                ContextMenuStrip2.Items("DeleteLocation").Enabled = False
                                ContextMenuStrip2.Items("DeletePrinter").Enabled = False
                                ContextMenuStrip2.Items("StdUserMenuToolStripMenuItem").Enabled = False
                                ContextMenuStrip2.Show(TreeView1, mousePos)

                        End Select
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any failure while building the menu, such as a missing item key in Items(...), is
            ' reported here rather than left to escape the event handler.
            MessageBox.Show(ex.Message, "Error Right click...")

        End Try

    End Sub

    ''' <summary>
    ''' The add-location dialog is shown modally with this form as owner. It is not disposed after
    ''' closing.
    ''' </summary>
    Private Sub AddLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddLocation.Click

        Dim frmLocation As New frmAddLocation
        frmLocation.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Deletes the selected location's organizational unit, but only when no computer still refers
    ''' to the location and the OU contains no objects.
    ''' </summary>
    Private Sub DeleteLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteLocation.Click

        ' The check uses SelectedImageKey while the menu handler uses ImageKey. A node whose two
        ' keys differ is ignored here.
        If (TreeView1.SelectedNode.SelectedImageKey = "OU") Then

            Dim lReturn As Integer
            Dim strADsPath As String
            Dim bCheckForWorkstations As Boolean
            ' MessageBox.Show returns a DialogResult, which is stored as an Integer and compared
            ' with DialogResult.Yes; any other answer leaves the method without changes.
            lReturn = MessageBox.Show("Sure to Delete this Location" + vbCrLf + TreeView1.SelectedNode.Text, "Delete Location", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If lReturn = DialogResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                StatusLabel.Text = "Checking for computers at this location..."
                ' Computers linked to the location are checked before the directory is touched, so
                ' a location in use is never removed.
                bCheckForWorkstations = CheckForLocationPCs(TreeView1.SelectedNode.Name)
                If bCheckForWorkstations Then
                    Me.Cursor = Cursors.Default
                    StatusLabel.Text = "Computers still linked to this location."
                    MessageBox.Show("The Location is still linked to some Computers" + vbCrLf + "Use the 'Admin Tasks' to remove all computers before deleting the location.", "Location in Use", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' The Name of the parent node is its directory path. The OU is removed through the
                ' parent's Children collection, which is why the parent is bound rather than the
                ' OU itself.
                Dim ADPath As String = TreeView1.SelectedNode.Parent.Name    'get parent node path
                Dim entry As DirectoryEntry
                Try
                    entry = New DirectoryEntry(ADPath, PGProperties.ClientAccount, PGProperties.ClientPassword)
                    ' A DirectoryEntry binds lazily, so RefreshCache forces the bind now. A bad
                    ' path or bad credentials then fail in this Try instead of partway through the
                    ' delete.
                    entry.RefreshCache()
                Catch ex As Exception
                    Console.WriteLine("Error:   Bind failed.")
                    Me.Cursor = Cursors.Default
                    MessageBox.Show(ex.Message)
                    Exit Sub
                End Try
                ' The relative name is built from the node's display text. For example, a node
                ' showing "Floor2" gives "OU=Floor2", so the text must match the OU's name. If no
                ' such child exists, Find throws and the Catch below reports it.
                strADsPath = "OU=" + TreeView1.SelectedNode.Text   'gets the name of selected node

                Try
                    Dim dirEntryDel As DirectoryEntry
                    ' search for the object we want to delete
                    dirEntryDel = entry.Children.Find(strADsPath, "OrganizationalUnit")
                    ' Reading only the first child is enough to decide the OU is not empty. Exit
                    ' For stops the enumeration of a possibly large container.
                    Dim hasChildren As Boolean = False
                    For Each childEntry As DirectoryEntry In dirEntryDel.Children
                        hasChildren = True
                        Exit For
                    Next childEntry

                    ' The tree node is removed only after the directory delete has succeeded, so
                    ' the tree never loses a node the directory still holds.
                    If hasChildren = False Then
                        entry.Children.Remove(dirEntryDel)
                        TreeView1.SelectedNode.Remove()
                        StatusLabel.Text = "Location Deleted."
                    Else
                        Me.Cursor = Cursors.Default
                        StatusLabel.Text = "Can't delete location."
                        MessageBox.Show("Please remove all objects under this Location." + vbCrLf + vbCrLf + _
                                        "Locations cannot be deleted until all objects have been deleted first.", "Location Contains Child Objects", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                    ' Disposal runs on both the deleted and the refused paths, but not when an
                    ' exception jumps to the Catch.
                    entry.Dispose()
                    dirEntryDel.Dispose()
                Catch ex As Exception
                    Console.WriteLine("Error:   Delete failed.")
                    Me.Cursor = Cursors.Default
                    MessageBox.Show(ex.Message)
                    Exit Sub
                End Try
                Me.Cursor = Cursors.Default
            End If
        End If

    End Sub

    ''' <summary>
    ''' The add-printer dialog is disposed once ShowDialog returns, whatever the result.
    ''' </summary>
    Private Sub AddPrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPrinter.Click

        Dim frm As New frmAddPrinter
        frm.ShowDialog()
        frm.Dispose()

    End Sub

    ''' <summary>
    ''' The details dialog is opened modally with this form as owner. It relies on the node selected
    ''' by the right-click.
    ''' </summary>
    Private Sub GetDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetDetails.Click

        Dim frm As New frmPrinterDetails
        frm.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Toggles the default flag on the selected printer while keeping at most one default among its
    ''' siblings. Each change updates all three image keys of the node and records the flag through
    ''' WriteValue.
    ''' </summary>
    Private Sub SetDefaultPrinterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetDefaultPrinterToolStripMenuItem.Click
        Dim lReturn As Boolean
        Try
            ' A root node has no Parent, so Parent.Nodes throws and the Catch below shows the
            ' message.
            If Not IsNothing(TreeView1.SelectedNode) Then
                ' Each sibling is visited once, the selected node included. The selected node is
                ' told apart by comparing Name, so a sibling that shares its Name would be treated
                ' as selected too.
                For Each myNode As TreeNode In TreeView1.SelectedNode.Parent.Nodes
                    If Not myNode.Name = TreeView1.SelectedNode.Name Then
                        ' Any other default is demoted: a default printer becomes a plain printer
                        ' and a disabled default becomes disabled. Both write "False".
                        ' WriteValue's result in lReturn is not checked.
                        If myNode.SelectedImageKey = strDefaultPrinter Then
                            myNode.SelectedImageKey = strPrinter
                            myNode.StateImageKey = strPrinter
                            myNode.ImageKey = strPrinter
                            lReturn = WriteValue(myNode.Name, strDefaultPrinter, "False")
                        End If

                        If myNode.SelectedImageKey = strDisabledDefaultPrinter Then
                            myNode.SelectedImageKey = strDisablePrinter
                            myNode.StateImageKey = strDisablePrinter
                            myNode.ImageKey = strDisablePrinter
                            lReturn = WriteValue(myNode.Name, strDefaultPrinter, "False")
                        End If

                    Else

                        ' The selected node flips between plain and default, or between disabled
                        ' and disabled-default. For example, a plain printer becomes the default
                        ' and writes "True", while its former default sibling was set back to a
                        ' plain printer with "False" in the branch above.
                        Select Case TreeView1.SelectedNode.SelectedImageKey
                            Case = strPrinter 'if printer is a Printer then this one will be a default printer
                                TreeView1.SelectedNode.SelectedImageKey = strDefaultPrinter
                                TreeView1.SelectedNode.StateImageKey = strDefaultPrinter
                                TreeView1.SelectedNode.ImageKey = strDefaultPrinter
                                lReturn = WriteValue(TreeView1.SelectedNode.Name, strDefaultPrinter, "True")

                            Case = strDisablePrinter 'if printer is a disabled printer then this one will be a disabled default printer
                                TreeView1.SelectedNode.SelectedImageKey = strDisabledDefaultPrinter
                                TreeView1.SelectedNode.StateImageKey = strDisabledDefaultPrinter
                                TreeView1.SelectedNode.ImageKey = strDisabledDefaultPrinter
                                lReturn = WriteValue(TreeView1.SelectedNode.Name, strDefaultPrinter, "True")

                            ' Clicking a disabled default again clears only the default part and
                            ' keeps the disabled state, writing "False".
                            Case = strDisabledDefaultPrinter 'if printer is a disabled default printer then this one will be a disabled printer
                                TreeView1.SelectedNode.SelectedImageKey = strDisablePrinter
                                TreeView1.SelectedNode.StateImageKey = strDisablePrinter
                                TreeView1.SelectedNode.ImageKey = strDisablePrinter
                                lReturn = WriteValue(TreeView1.SelectedNode.Name, strDefaultPrinter, "False")

                            ' Clicking a default printer again turns it off, which leaves no
                            ' default among these siblings.
                            Case = strDefaultPrinter 'if printer is a Default Printer then this one will be set to a Printer
                                TreeView1.SelectedNode.SelectedImageKey = strPrinter
                                TreeView1.SelectedNode.StateImageKey = strPrinter
                                TreeView1.SelectedNode.ImageKey = strPrinter
                                lReturn = WriteValue(TreeView1.SelectedNode.Name, strDefaultPrinter, "False")
                        End Select
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Menu Error")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the selected location's GUID into the configured attribute of a computer account. It
    ''' then shows the location's full path on the form.
    ''' </summary>
    Private Sub SetLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetLocation.Click
        Dim strLocationGuid As String = ""
        Dim strLocationAttribute As String = PGProperties.ComputerLocationAttribute
        Dim strSearchName As String = ""
        ' An empty attribute name in PGProperties turns the whole action into a no-op.
        If strLocationAttribute.Length > 0 Then

            ' On TabPage2 the computer name typed into txtSearchName is used, and an empty box
            ' ends the action. On any other tab the local machine's name is used.
            If TabControl1.SelectedTab Is TabPage2 Then
                strSearchName = txtSearchName.Text
                If strSearchName = "" Then Exit Sub
            Else
                strSearchName = Environment.MachineName()  'Greb the Anme of the computer
            End If
            ' The location is taken from the selected node, so nothing happens without a
            ' selection.
            If IsNothing(TreeView1.SelectedNode) Then Exit Sub
            Try
                ' The node's Name is bound as a directory path only to read the object's GUID.
                Dim entry As New DirectoryEntry(TreeView1.SelectedNode.Name)

                ' The location attribute receives the GUID of the selected location object, not its
                ' path, and therefore keeps pointing at the same object if the
                ' location is renamed or moved.
                strLocationGuid = entry.Guid.ToString

                entry.Dispose()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error getting Location Info")
                Exit Sub
            End Try

            Try
                Me.Cursor = Cursors.WaitCursor

                ' The search starts at the domain root and runs across the whole subtree, so the
                ' computer is found wherever its account lives.
                Dim Domain As String = GetComputerDomain()
                Dim rootEntry As New DirectoryEntry("LDAP://" + Domain)
                Dim rootSearcher As New DirectorySearcher(rootEntry)
                ' Filter special characters are escaped as LDAP hex codes. The backslash goes
                ' first so the escapes added afterwards are not escaped again. For example,
                ' "PC(1)" becomes "PC\281\29".
                Dim strFilterName As String = strSearchName.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(Chr(0), "\00")
                ' Computer accounts' SAMAccountName ends in "$", so the name is matched with that
                ' suffix appended.
                rootSearcher.Filter = "(&(objectCategory=Computer)(SAMAccountName=" + strFilterName + "$))"
                rootSearcher.SearchScope = SearchScope.Subtree
                ' FindOne returns Nothing when no computer matches. Then no attribute is written,
                ' but the form is still updated below.
                Dim sr As SearchResult = rootSearcher.FindOne
                If Not IsNothing(sr) Then
                    rootEntry.Dispose()
                    ' The search entry is swapped for one bound to the found computer with the
                    ' client account. Only that account's binding is used for the write, and
                    ' CommitChanges sends it to the directory.
                    rootEntry = New DirectoryEntry(sr.Path, PGProperties.ClientAccount, PasswordText)
                    rootEntry.Properties(strLocationAttribute).Value = strLocationGuid
                    rootEntry.CommitChanges()
                End If
                rootEntry.Dispose()
                rootSearcher.Dispose()
                Dim treeLocationPath As String
                ' The path is rebuilt from the selected node for display. The node's Text is the
                ' short name shown in the status bar, and the full path serves as the tooltip.
                treeLocationPath = GetLocationFullPath(TreeView1.SelectedNode.Name)

                ' strLocationADSPath keeps the directory path of the location last assigned, for
                ' use by other members of this form.
                strLocationADSPath = TreeView1.SelectedNode.Name

                ' The result is shown on the same tab the computer name came from: the TabPage2
                ' text box, or the status bar for the local machine.
                If TabControl1.SelectedTab Is TabPage2 Then
                    txtHDLocation.Text = treeLocationPath
                Else
                    StatusLabel1.Text = TreeView1.SelectedNode.Text + " "
                    StatusLabel1.ToolTipText = treeLocationPath
                End If
                Me.Cursor = Cursors.Default
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MessageBox.Show(ex.Message, "Error Setting Location")
            End Try
        End If
    End Sub

#End Region


End Class
