' Implements the service-desk and admin actions of the main form against directory objects. These
' actions include clearing printer attributes on a user or computer, connecting and deleting
' printers, setting a default printer, removing assignments, exporting search results and
' searching for accounts linked to a printer or location. Tree nodes carry the directory path of
' their object in Name and their kind in SelectedImageKey. Most handlers read these values, then
' bind a DirectoryEntry to that path. ComboBox1 picks whether txtSearchName holds a user or a
' computer, and HelpDPrinters lists the printers found for it. Results land in StatusLabel, and
' the cursor is reset on every exit path.
Imports System.IO
Imports System.Xml
Imports System.DirectoryServices.ActiveDirectory
Imports System.DirectoryServices
Imports System.Printing


Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    Private Sub btnClearAtt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAtt.Click
        Dim bResult As Boolean
        Dim iResult As Integer
        Try
            ' The user and computer branches are separate Ifs keyed on the combo text, so at most
            ' one runs; any other text does nothing.
            If ComboBox1.Text = "Computer" Then
                iResult = MessageBox.Show("This will clear the Attribute from the Computer Object." & vbCrLf & "All printers " & _
                                          "and location data will be removed for this PC", "Clear Computer Settings", MessageBoxButtons.OKCancel, _
                                          MessageBoxIcon.Warning)
                ' Cancel clears nothing.
                If iResult = DialogResult.OK Then
                    ' ClearPCAttribute reports success as a Boolean. The list and location box are
                    ' emptied only when it returns True, so on failure the form still shows what
                    ' was loaded.
                    bResult = ClearPCAttribute(txtSearchName.Text, False)
                    If bResult = True Then
                        HelpDPrinters.Clear()
                        ' Only the computer path clears the location box; users carry printer data
                        ' but no location.
                        txtHDLocation.Clear()
                        StatusLabel.Text = "PC Attributes Cleared."
                    Else
                        StatusLabel.Text = "Error Clearing Attribute - Check Computer Name."
                    End If
                End If
            End If

            If ComboBox1.Text = "User" Then
                iResult = MessageBox.Show("This will clear the Attribute from the User Object." & vbCrLf & "All printer data will be removed for this User", "Clear User Settings", MessageBoxButtons.OKCancel, _
                                          MessageBoxIcon.Warning)
                ' Only OK clears the user attribute.
                If iResult = DialogResult.OK Then
                    ' On failure the list is left intact and the status asks the operator to check
                    ' the name typed in txtSearchName.
                    bResult = ClearUserAttribute(txtSearchName.Text)
                    If bResult = True Then
                        HelpDPrinters.Clear()
                        StatusLabel.Text = "User Attribute Cleared."
                    Else
                        StatusLabel.Text = "Error Clearing Attribute - Check User Name."
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any exception from either branch ends here, after the confirmation dialog, so
            ' nothing in the list has been cleared yet unless the clear call itself succeeded.
            MessageBox.Show(ex.Message, "Error Clear Attributte")

        End Try
    End Sub

    Private Sub SetLocationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetLocationToolStripMenuItem.Click
        ' Each menu item raises the matching button's Click, so the work lives in one handler per
        ' action and the menu and button stay in step.
        SetLocation.PerformClick()
    End Sub

    Private Sub AssignPrinterToUserToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignPrinterToUserToolStripMenuItem.Click
        ConnectUser.PerformClick()
    End Sub

    Private Sub AssignPrinterToComputerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignPrinterToComputerToolStripMenuItem.Click
        ConnectComputer.PerformClick()
    End Sub

    ''' <summary>
    ''' Connects the selected printer node's queue to the local machine for the current user, using
    ''' the server and share stored on the printer's directory object.
    ''' </summary>
    Private Sub ConnectPrinterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectPrinterToolStripMenuItem.Click
        Dim strPrintServer As String = ""
        Dim strShare As String = ""
        Dim objPrinter As DirectoryServices.DirectoryEntry
        Dim objPrintServer As LocalPrintServer
        Try
            Me.Cursor = Cursors.WaitCursor
            objPrintServer = New LocalPrintServer
            ' The node's Name is the directory path of the printer object, so the node must be a
            ' printer for the property lookup below to find settings.
            objPrinter = New DirectoryServices.DirectoryEntry(TreeView1.SelectedNode.Name)
            If Not IsNothing(objPrinter.Properties(GroupProperty).Value) Then
                ' GetValue pulls the text after each tag out of the single stored value. For
                ' example, server PS1 and share HP4 give the queue path \\PS1\HP4.
                strPrintServer = GetValue(CStr(objPrinter.Properties(GroupProperty).Value), "PrintServer:")
                strShare = GetValue(CStr(objPrinter.Properties(GroupProperty).Value), "Share:")
                ' The queue is only added when bLicense is True; the status line below is set
                ' either way.
                If bLicense = True Then objPrintServer.ConnectToPrintQueue("\\" & strPrintServer & "\" & strShare)
                StatusLabel.Text = "Printer Connected"
            Else
                StatusLabel.Text = "Can't find Printer Settings"
            End If
            objPrinter.Dispose()
            objPrintServer.Dispose()
        Catch ex As Exception
            ' The cursor is reset here before the dialog so the error is not shown under a wait
            ' cursor. The default-cursor line after End Try also covers the success path.
            Me.Cursor = Cursors.Default
            ' strPrintServer and strShare start as empty strings, so a failure before parsing
            ' shows a bare "\\\" path.
            MessageBox.Show("Error Connecting to Printer:" & vbCrLf & "\\" & strPrintServer & "\" & strShare & vbCrLf & vbCrLf & _
                            ex.Message, "Error Connecting Printer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Bumps the settings file version by 0.01 (for example 1.05 becomes 1.06) and saves it with
    ''' the update location in the local XML. If the network copy's version then differs, it
    ''' overwrites the network copy with the local Settings.xml.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim FileVersion As Decimal
        Dim fileCheck As String
        Dim netCheck As String
        Dim FileNet As String
        FileVersion = PGProperties.FileVersion
        FileVersion += 0.01
        XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "UpdateFileLocation", PGProperties.UpdateFileLocation)
        ' Convert.ToString on a Decimal uses the current culture, so the stored text follows the
        ' machine's decimal separator.
        XML.Write_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "UpdateFileVersion", Convert.ToString(FileVersion))
        PGProperties.FileVersion = FileVersion
        Try
            ' The comparison is between strings, so "1.1" and "1.10" count as different versions.
            fileCheck = XML.Read_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "UpdateFileVersion", "1.0")
            FileNet = XML.Read_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "UpdateFileLocation", "False")
            netCheck = ""
            ' FileNet is the path read from the local settings; when the network file has no
            ' version, the default "1.0" is compared instead.
            netCheck = XML.Read_XML_Value(FileNet, "Settings/Admin", "UpdateFileVersion", "1.0")
            If fileCheck <> netCheck Then
                ' Substring(6) drops the first six characters of strPath to form the folder
                ' holding Settings.xml. The copy is skipped silently if that file is absent.
                If File.Exists(strPath.Substring(6) & "\Settings.xml") Then
                    File.Copy(strPath.Substring(6) & "\Settings.xml", FileNet, True)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Unable to copy file, Please manually update the network location" & vbCrLf & vbCrLf & _
                            ex.Message, "Error Updating settings file")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected printer's directory object, but only after confirmation, a check that
    ''' no user or computer is still assigned and a check that the object has no members.
    ''' </summary>
    Private Sub DeletePrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeletePrinter.Click
        Dim Result As Integer
        Dim bResult As Boolean
        Dim Parent_ADObject As DirectoryServices.DirectoryEntry
        Dim Child_ADObject As DirectoryServices.DirectoryEntry
        Dim strParent As String
        ' OU nodes are containers, not printers, so they are never offered for deletion.
        If TreeView1.SelectedNode.SelectedImageKey <> "OU" Then
            Result = MessageBox.Show("Sure to Delete this Printer" & vbCrLf & TreeView1.SelectedNode.Text, "Delete Printer", MessageBoxButtons.YesNo, _
                                      MessageBoxIcon.Question)
            ' Any answer other than Yes leaves the printer alone.
            If Result = DialogResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                StatusLabel.Text = "Checking if printer assigned..."
                ' Refresh repaints the status text before the assignment check, which can take a
                ' while.
                Me.Refresh()
                ' CheckForPrinterUsers returning True stops the delete so no account is left
                ' pointing at a missing printer.
                bResult = CheckForPrinterUsers(TreeView1.SelectedNode.Name)
                If bResult = True Then
                    Me.Cursor = Cursors.Default
                    StatusLabel.Text = "Printer still assigned."
                    MessageBox.Show("The printer is still linked to some Users/Computers" & vbCrLf & _
                                    "Use the Admin Tasks to remove all users/computers before deleting the Printer.", "Printer in Use", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                strParent = TreeView1.SelectedNode.Parent.Name
                Try
                    ' The parent is bound with the configured client account. RefreshCache forces
                    ' the bind now, so a bad path or bad credentials fail here, before anything is
                    ' removed.
                    Parent_ADObject = New DirectoryServices.DirectoryEntry(strParent, PGProperties.ClientAccount, PGProperties.ClientPassword)
                    Parent_ADObject.RefreshCache()
                Catch ex As Exception
                    Me.Cursor = Cursors.Default
                    MessageBox.Show(ex.Message, "Error Binding to Printer")
                    Exit Sub
                End Try
                Child_ADObject = New DirectoryServices.DirectoryEntry(TreeView1.SelectedNode.Name, PGProperties.ClientAccount, PGProperties.ClientPassword)
                ' The printer is a group object, and a group with entries in its member attribute
                ' is refused; both entries are released before returning.
                If Child_ADObject.Properties("member").Count <> 0 Then
                    Me.Cursor = Cursors.Default
                    StatusLabel.Text = "Printer Not Removed."
                    MessageBox.Show("Cannot delete the group " & _
                                    Child_ADObject.Name & " as it has members" & vbCrLf & vbCrLf & _
                                    "Groups must be empty before deleting.", "Group Not Empty")
                    Child_ADObject.Dispose()
                    Parent_ADObject.Dispose()
                Else
                    Try
                        ' The directory object is removed first and the tree node only after that
                        ' succeeds, so a failed removal leaves the tree still showing the printer.
                        Parent_ADObject.Children.Remove(Child_ADObject)
                        TreeView1.SelectedNode.Remove()
                        Child_ADObject.Dispose()
                        Parent_ADObject.Dispose()
                        StatusLabel.Text = "Printer Deleted."
                        Me.Cursor = Cursors.Default
                    Catch ex As Exception
                        Console.WriteLine("Error:   Delete Printer failed.")
                        Me.Cursor = Cursors.Default
                        MessageBox.Show(ex.Message)
                    End Try
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes the single checked printer the default for the loaded account and updates the icons so
    ''' at most one item shows a default image.
    ''' </summary>
    Private Sub btnSetHDDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetHDDefault.Click
        Dim l As ListViewItem
        Dim bOK As Boolean = False
        Dim strStatus As String = ""
        Dim item As ListViewItem
        Dim img As String
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Exactly one checked item is required, because a user or computer can only have one
            ' default printer.
            If HelpDPrinters.CheckedItems.Count <> 1 Then
                StatusLabel.Text = "Make sure only 1 Printer is selected when settng Default Printer."
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            If HelpDPrinters.CheckedItems.Count = 1 Then
                item = HelpDPrinters.CheckedItems(0)
                img = item.ImageKey
                ' The new image is chosen from the current one: a normal printer becomes default
                ' and a default reverts to normal. The disabled pair swaps the same way, so
                ' choosing the current default again toggles it off.
                If img = strPrinter Then
                    strStatus = strDefaultPrinter
                ElseIf img = strDefaultPrinter Then
                    strStatus = strPrinter
                ElseIf img = strDisabledDefaultPrinter Then
                    strStatus = strDisablePrinter
                ElseIf img = strDisablePrinter Then
                    strStatus = strDisabledDefaultPrinter
                End If
                ' SubItems(1) holds the printer name passed to SetDefaultHD; icons change only if
                ' it returns True.
                bOK = SetDefaultHD(item.SubItems(1).Text)
                If bOK = True Then
                    ' Every default icon, including the chosen item's, is first demoted to its
                    ' plain form. The chosen item then takes the status worked out before the
                    ' loop.
                    For Each l In HelpDPrinters.Items
                        If l.ImageKey = strDisabledDefaultPrinter Then
                            l.ImageKey = strDisablePrinter
                        End If
                        If l.ImageKey = strDefaultPrinter Then
                            l.ImageKey = strPrinter
                        End If
                    Next
                    item.ImageKey = strStatus
                End If
            End If
            StatusLabel.Text = "Ready."
            Me.Refresh()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Refresh()
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "Error Setting Default Printer")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the assignment of each checked printer from the user or computer named in
    ''' txtSearchName, and drops the list row only for removals that succeed.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim bComp As Boolean
        Dim bResult As Boolean
        Try
            Me.Cursor = Cursors.WaitCursor
            For Each item As ListViewItem In HelpDPrinters.CheckedItems
                ' Any combo text other than "User" is treated as a computer.
                If ComboBox1.Text = "User" Then
                    bComp = False
                Else
                    bComp = True
                End If
                ' Failed removals keep their row, so what stays in the list is what is still
                ' assigned.
                bResult = PopulatePrinters.RemoveAttrib(item.SubItems(1).Text, txtSearchName.Text, bComp)
                If bResult = True Then
                    HelpDPrinters.Items.Remove(item)
                End If
            Next
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "Error Disconnecting...")
        End Try

    End Sub

    ''' <summary>
    ''' Saves the search grid as tab-separated text, skipping the first two columns (column 0 is the
    ''' selection checkbox).
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim colCount As Int16
        Dim y As Int16
        Dim strData As String = ""
        Dim dgr As DataGridViewRow
        Dim objSaveFileDialog As New SaveFileDialog
        objSaveFileDialog.Filter = "Text Files | *.txt"
        objSaveFileDialog.DefaultExt = "txt"
        If objSaveFileDialog.ShowDialog() = DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            colCount = DataGridView1.Columns.Count
            Try

                Using sw As New StreamWriter(objSaveFileDialog.FileName)
                    ' The header names only columns 2 and 3, while each row writes every column
                    ' from 2 to the last. With 5 columns a row holds cells 2, 3 and 4, each
                    ' followed by a tab.
                    sw.WriteLine(DataGridView1.Columns(2).HeaderText & vbTab & DataGridView1.Columns(3).HeaderText & vbTab)
                    For Each dgr In DataGridView1.Rows
                        For y = 2 To colCount - 1
                            strData = strData & dgr.Cells(y).Value & Chr(9)
                        Next
                        sw.WriteLine(strData)
                        ' Setting strData to Nothing resets the row buffer; VB concatenation
                        ' treats Nothing as an empty string on the next row.
                        strData = Nothing
                    Next
                End Using

            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MessageBox.Show(ex.Message)
                StatusLabel.Text = "Error Saving File."
                ' Using has already closed the writer; Exit Sub keeps the "Saved" status from
                ' replacing the error.
                Exit Sub
            End Try
            Me.Cursor = Cursors.Default
            StatusLabel.Text = "File " & objSaveFileDialog.FileName & " Saved."
        End If

    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim MaxIndex As Integer
        Dim i As Integer
        Try
            ' Count - 1 with no rows gives -1, so the loop runs zero times. Errors are swallowed,
            ' so a failed tick leaves the rest unchanged.
            MaxIndex = DataGridView1.Rows.Count - 1
            For i = 0 To MaxIndex
                DataGridView1.Rows.Item(i).Cells(0).Value = True
            Next
        Catch
        End Try
    End Sub

    Private Sub brnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles brnClearAll.Click
        Dim MaxIndex As Integer
        Dim i As Integer
        Try
            ' Mirrors Select All, writing False into the checkbox column of every row.
            MaxIndex = DataGridView1.Rows.Count - 1
            For i = 0 To MaxIndex
                DataGridView1.Rows.Item(i).Cells(0).Value = False
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Searches the directory for accounts linked to the selected tree node. A printer node matches
    ''' users, computers or both whose printer attribute contains the printer object's GUID. An OU
    ''' node matches computers whose location attribute contains the OU's GUID. Results are added by
    ''' AdminSearch.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim strFoundFilter As String = ""
        Dim strUserProp As String
        Dim strComputerLocAttrib As String
        Dim strComputerProp As String
        Dim strParam As String = ""
        Dim strLocationCode As String = ""
        Dim strLocation As String = ""
        Dim bFound As Boolean
        Dim bLoc As Boolean = False
        Dim iCounter As Integer = 1
        Dim addSearchDomain As Boolean = True
        Dim strDomains As String
        Dim strUserDomain As String = ""
        Dim col As New System.Collections.Specialized.StringCollection
        Dim objUser As Bitmap
        Dim objComputer As Bitmap
        objComputer = ImageList1.Images.Item("Computer")
        objComputer.Tag = "Computer"
        objUser = ImageList1.Images.Item("User")
        objUser.Tag = "User"
        DataGridView1.Rows.Clear()
        Me.Cursor = Cursors.WaitCursor
        strUserProp = XML.Read_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "UserAttribute", "")
        strComputerProp = PGProperties.ComputerADAttribute
        strComputerLocAttrib = PGProperties.ComputerLocationAttribute
        ' UserAccountDomains is a comma-separated list; when it is set, the user search runs once
        ' per listed domain instead of once for the current domain.
        strDomains = XML.Read_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "UserAccountDomains", "")
        If strDomains <> "" Then col.AddRange(Split(strDomains, ",", , CompareMethod.Binary))
        ' The node kind picks the search. "OU" means a location search, "World" means neither kind
        ' of search, and any other kind is taken to be a printer. A "World" node leaves the filter
        ' empty, so the method exits below.
        If TreeView1.SelectedNode.SelectedImageKey = "OU" Then
            addSearchDomain = False
            bLoc = True
        End If
        If TreeView1.SelectedNode.SelectedImageKey = "World" Then
            addSearchDomain = False
            bLoc = False
        End If
        Try
            If addSearchDomain Then
                ' The GUID string from the printer object is the value stored in account
                ' attributes, so it becomes the substring to match.
                Dim oU As New DirectoryEntry(TreeView1.SelectedNode.Name)
                Dim gu As Guid = oU.Guid
                strParam = gu.ToString()
                oU.Dispose()
            End If
            If bLoc Then
                Dim oU As New DirectoryEntry(TreeView1.SelectedNode.Name)
                Dim gu As Guid = oU.Guid
                strLocationCode = gu.ToString()
                oU.Dispose()
            End If
        Catch ex As Exception
            ' Without the GUID the filter would match every account that has the attribute set.
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "Error Getting Group GUID")
            Exit Sub
        End Try
        Try
            Select Case ComboBox3.Text
                Case "Users"
                    strUserDomain = GetUserDomain("")
                    ' The SearchDomains element named after the domain may map it to another name
                    ' to search; when the element is absent, the name itself is used.
                    strUserDomain = XML.Read_XML_Value(GlobalVar.strXMLFile, "Settings/Admin/SearchDomains", strUserDomain, strUserDomain)
                    If addSearchDomain Then
                        StatusLabel.Text = "Searching For Users with printer: " & TreeView1.SelectedNode.Text & " in " & strUserDomain & " Domain..."
                        Me.Refresh()
                        ' The filter uses *GUID* wildcards, giving
                        ' (&(objectCategory=person)(objectClass=user)(attr=*GUID*)), so the GUID
                        ' can sit anywhere within a longer attribute value.
                        strFoundFilter = "(&(objectCategory=person)(objectClass=user)" & "(" & strUserProp & "=*" & strParam & "*))"
                    End If
                Case "Computers"
                    strUserDomain = GetComputerDomain()
                    If addSearchDomain Then
                        StatusLabel.Text = "Searching For Computers with printer: " & TreeView1.SelectedNode.Text
                        strFoundFilter = "(&(objectCategory=computer)(" & strComputerProp & "=*" & strParam & "*))"
                    End If
                    ' For an OU node the computer filter matches the location attribute instead.
                    ' This is the only combo choice that can search by location; "Users" or "Both"
                    ' with an OU node leave the filter empty.
                    If bLoc Then
                        StatusLabel.Text = "Searching For Computers at location: " & TreeView1.SelectedNode.Text
                        strFoundFilter = "(&(objectCategory=computer)(" & strComputerLocAttrib & "=*" & strLocationCode & "*))"
                    End If
                    Me.Refresh()
                Case "Both"
                    strUserDomain = Environment.UserDomainName
                    If addSearchDomain Then
                        StatusLabel.Text = "Search For Computers and Users with printer: " & TreeView1.SelectedNode.Text
                        ' OR-joins the computer and user filters so one query returns both kinds
                        ' of account.
                        strFoundFilter = "(|" & "(&(objectCategory=computer)(" & strComputerProp & "=*" & strParam & "*))" & _
                        "(&(objectCategory=person)(objectClass=user)" & "(" & strUserProp & "=*" & strParam & "*)))"
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error...")

        End Try
        ' An empty filter means no search applies to this node and combo choice, so the method
        ' returns without touching the directory.
        If strFoundFilter = "" Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        Me.Refresh()
        Try
            If ComboBox3.Text = "Users" Then
                ' The single-domain search runs only when no domain list is configured; otherwise
                ' the loop below covers every listed domain and this call is skipped.
                If strDomains = "" Then bFound = AdminSearch(strUserDomain, strFoundFilter, bLoc)

                ' strUserDomain is reused as the loop variable, and each listed name is passed
                ' through the SearchDomains mapping before searching. bFound holds only the last
                ' search's result.
                For Each strUserDomain In col
                    StatusLabel.Text = "Searching For Users with printer: " & TreeView1.SelectedNode.Text & " in " & strUserDomain & " Domain..."
                    Me.Refresh()
                    strUserDomain = XML.Read_XML_Value(GlobalVar.strXMLFile, "Settings/Admin/SearchDomains", strUserDomain, strUserDomain)
                    bFound = AdminSearch(strUserDomain, strFoundFilter, bLoc)
                Next

            Else
                bFound = AdminSearch(strUserDomain, strFoundFilter, bLoc)
            End If
            ' bLoc tells a location search from a printer search, so the status names the right
            ' kind of result.
            If bLoc = False Then
                StatusLabel.Text = "Search Results For printer: " & TreeView1.SelectedNode.Text

            Else
                StatusLabel.Text = "Search Results For Computers at location: " & TreeView1.SelectedNode.Text
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Seaching...")

        End Try
        Me.Cursor = Cursors.Default

    End Sub

End Class
