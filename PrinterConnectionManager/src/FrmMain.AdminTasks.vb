' Administrator actions on the main form that work against Active Directory through
' System.DirectoryServices: removing printer and location settings, connecting a printer, saving
' license details, searching a domain, changing fonts and jumping back to the computer's location
' in the tree. AdminSearch fills DataGridView1 with rows of checkbox, icon, name and path, and
' each icon carries a Tag of "User" or "Computer". The remove handlers then act on the checked
' rows, branch on that icon tag, pass the name column on and colour each name cell by the result.
' Every tree node's Name is used as an LDAP path, and its SelectedImageKey tells printer nodes
' apart from "OU" and "World" nodes.
Imports System.DirectoryServices

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "cmdRemovePrinter"
    ''' <summary>
    ''' Removes the selected printer from each checked user or computer in the grid. A printer is
    ''' identified to PopulatePrinters.RemoveAttrib by the GUID of its directory object, not by its
    ''' name.
    ''' </summary>
    Private Sub btnRemovePrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemovePrinter.Click


        Dim blnDone As Boolean = False
        Dim blnUserPrinter As Boolean = True
        Dim blnOU As Boolean = False
        Dim strGuidString As String
        Dim de As DirectoryEntry
        Dim objRow As Object
        Dim guidvar As Guid
        Dim intResult As Integer

        ' Any node whose key is neither "OU" nor "World" is taken to be a printer, so
        ' blnUserPrinter stays True only for printer nodes.
        If Me.TreeView1.SelectedNode.SelectedImageKey = "OU" Then
            blnUserPrinter = False
            blnOU = True
        End If

        If Me.TreeView1.SelectedNode.SelectedImageKey = "World" Then
            blnUserPrinter = False
            blnOU = False
        End If

        If Not blnUserPrinter Then
            Exit Sub
        Else
            intResult = MessageBox.Show("This will remove the printer: " & Me.TreeView1.SelectedNode.Text & vbNewLine & " from all selected Users/Computers", "Remove Printer...", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            Try
                ' Only OK goes on.
                If intResult = DialogResult.OK Then
                    'Remove the Printer
                    de = New DirectoryEntry(Me.TreeView1.SelectedNode.Name)
                    ' The GUID is read once and turned into a string, so the entry can be released
                    ' before the row loop.
                    guidvar = de.Guid
                    strGuidString = guidvar.ToString
                    de.Dispose()
                    For Each objRow In Me.DataGridView1.Rows
                        ' Column 0 is the checkbox added as False by AdminSearch, so only rows the
                        ' user ticked are changed.
                        If objRow.Cells(0).Value = True Then
                            ' Column 1 holds the icon bitmap whose Tag AdminSearch set, so "User"
                            ' sends False and any other tag sends True to RemoveAttrib.
                            If objRow.cells(1).value.tag = "User" Then
                                blnDone = PopulatePrinters.RemoveAttrib(strGuidString, objRow.cells(2).value, False)
                            Else
                                blnDone = PopulatePrinters.RemoveAttrib(strGuidString, objRow.cells(2).value, True)
                            End If
                            ' Green marks a row RemoveAttrib reported done and red marks one it
                            ' did not, so failures show per row while the loop carries on.
                            If blnDone Then
                                objRow.Cells(2).Style.ForeColor = Color.Green
                            Else
                                objRow.Cells(2).Style.ForeColor = Color.Red
                            End If
                        End If
                    Next
                    Me.StatusLabel.Text = "Printer removed."
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error removing printer.")
            End Try
        End If
    End Sub
#End Region

#Region "RemoveLocationSettings"
    ''' <summary>
    ''' Clears the location attribute on each checked row, and runs only when an "OU" node is
    ''' selected.
    ''' </summary>
    Private Sub btnRemoveSite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveSite.Click

        Dim blnDone As Boolean = False
        Dim blnUserPrinter As Boolean = True
        Dim blnOU As Boolean = False
        Dim objRow As Object
        Dim intResult As Integer

        If Me.TreeView1.SelectedNode.SelectedImageKey = "OU" Then
            blnUserPrinter = False
            blnOU = True
        End If

        If Me.TreeView1.SelectedNode.SelectedImageKey = "World" Then
            blnUserPrinter = False
            blnOU = False
        End If

        If Not blnOU Then
            Exit Sub
        Else
            intResult = MessageBox.Show("This will remove the location settings from all selected PC's", "Remove Location Setting...", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            Try
                If intResult = DialogResult.OK Then
                    'Remove the Site Info...
                    For Each objRow In Me.DataGridView1.Rows
                        If objRow.Cells(0).Value = True Then
                            ' Every checked row is passed with True, so user rows get the same
                            ' call as computer rows.
                            blnDone = PopulatePrinters.ClearPCAttribute(objRow.cells(2).value, True)
                            If blnDone Then
                                objRow.Cells(2).Style.ForeColor = Color.Green
                            Else
                                objRow.Cells(2).Style.ForeColor = Color.Red
                            End If
                        End If
                    Next
                    Me.StatusLabel.Text = "Location removed."
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error removing location settings")
            End Try
        End If

    End Sub
#End Region

#Region "InventoryPrinters"
    'Click link to open internet links...
    Private Sub RichTextBox1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RichTextBox1.LinkClicked
        ' Process.Start on the link text opens the link with the shell's default handler for that
        ' address.
        System.Diagnostics.Process.Start(e.LinkText)
    End Sub

    ''' <summary>
    ''' Reads the print server and share from the selected printer's directory object and connects
    ''' this machine to \\server\share.
    ''' </summary>
    Private Sub ConnectPrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectPrinter.Click
        Dim de As DirectoryEntry
        Dim oLocalPrintServer As System.Printing.LocalPrintServer
        Dim strPrintServer As String = ""
        Dim strPrintShare As String = ""

        Try
            Me.Cursor = Cursors.WaitCursor
            oLocalPrintServer = New System.Printing.LocalPrintServer
            de = New DirectoryEntry(Me.TreeView1.SelectedNode.Name)
            ' The GroupProperty value holds tagged settings, and GetValue pulls out the parts that
            ' follow "PrintServer:" and "Share:".
            If Not IsNothing(de.Properties(GroupProperty).Value) Then
                strPrintServer = PopulatePrinters.GetValue(de.Properties(GroupProperty).Value, "PrintServer:")
                strPrintShare = PopulatePrinters.GetValue(de.Properties(GroupProperty).Value, "Share:")
                ' The queue is connected only when bLicense is set, but the status text below is
                ' set either way.
                If bLicense Then
                    oLocalPrintServer.ConnectToPrintQueue("\\" & strPrintServer & "\" & strPrintShare)
                End If
                Me.StatusLabel.Text = "Printer Connected"
            Else
                Me.StatusLabel.Text = "Can't find Printer Settings"
            End If
            de.Dispose()
            oLocalPrintServer.Dispose()

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ' The message shows the UNC path built so far, and its parts are still empty if the
            ' error came before the settings were read.
            MessageBox.Show("Error Connecting to Printer:" & vbNewLine & "\\" & strPrintServer & "\" & strPrintShare & vbNewLine & vbNewLine & ex.Message, "Error Connecting Printer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region "LicenseKey"
    ''' <summary>
    ''' Saves name, key and PC count under Settings/Admin/License before the key is checked, so the
    ''' values are written even if the check fails.
    ''' </summary>
    Private Sub btnLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLicense.Click
        Try
            Write_XML_Value(strXMLFile, "Settings/Admin/License", "Name", Me.txtLicenseName.Text)
            Write_XML_Value(strXMLFile, "Settings/Admin/License", "Key", Me.TxtLicenseKey.Text)
            Write_XML_Value(strXMLFile, "Settings/Admin/License", "PCs", Me.TxtNumberPCs.Text)
            Dim strLicenseResult As String = PopulatePrinters.CheckLicense(Me.TxtLicenseKey.Text, Me.TxtNumberPCs.Text)
            ' Only the "Invalid Key" result is shown, with " or Domain" added, and any other
            ' result leaves txtResult as it was.
            If strLicenseResult = "Invalid Key" Then
                txtResult.Text = strLicenseResult & " or Domain"
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Saving License info")
        End Try

    End Sub
    ''' <summary>
    ''' Runs a subtree LDAP search of strSearchDomain with the given filter and adds one grid row
    ''' per hit. It returns True on success and False after showing the error.
    ''' </summary>
    Private Function AdminSearch(ByRef strSearchDomain As String, ByVal strfilter As String, ByVal bLocation As Boolean) As Boolean
        ' Search the Admin Domain for Computers
        Dim bmpComputer As Bitmap = Me.ImageList1.Images("Computer")
        bmpComputer.Tag = "Computer"
        Dim dSearcher As DirectorySearcher
        Dim de As DirectoryEntry
        Dim srcResults As SearchResultCollection
        Dim srcResult As SearchResult
        Dim bmpUser As Bitmap = Me.ImageList1.Images("User")
        bmpUser.Tag = "User"

        Try 'Search Domain 1
            de = New System.DirectoryServices.DirectoryEntry("LDAP://" & strSearchDomain)
            dSearcher = New System.DirectoryServices.DirectorySearcher(de)
            dSearcher.Filter = strfilter
            ' A PageSize of 100 makes FindAll fetch results in pages, so searches are not capped
            ' at the server's single-page size limit.
            dSearcher.PageSize = 100
            dSearcher.SearchScope = System.DirectoryServices.SearchScope.Subtree
            dSearcher.PropertiesToLoad.Add("name")
            srcResults = dSearcher.FindAll
            For Each srcResult In srcResults
                ' The schema class picks the icon, so any object that is not a computer, such as a
                ' group, is shown and later handled as a user.
                If srcResult.GetDirectoryEntry.SchemaClassName = "computer" Then
                    ' Substring(3) strips the three-character RDN prefix from the name, so
                    ' "CN=PC01" becomes "PC01", and this short name is what the remove handlers
                    ' pass on.
                    Me.DataGridView1.Rows.Add(False, bmpComputer, srcResult.GetDirectoryEntry.Name.Substring(3), srcResult.Path)
                Else
                    Me.DataGridView1.Rows.Add(False, bmpUser, srcResult.GetDirectoryEntry.Name.Substring(3), srcResult.Path)
                End If
            Next
            srcResults.Dispose()
            dSearcher.Dispose()
            de.Dispose()
            Return True
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("Error Searching " & strSearchDomain & vbNewLine & ex.Message, "Searching AD...")
            Return False
        End Try
    End Function

#End Region

#Region "FontSizeChange"
    Private Sub ToolStripComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        ' Changes Font sizing on forms...
        Try
            Dim intFontSize As Integer
            ' Only the five listed sizes are saved, so another number typed in changes the fonts
            ' but is not written to the settings file.
            Select Case ToolStripComboBox1.Text
                Case "8.25"
                    Write_XML_Value(strXMLFile, "Settings/Client", "FontSize", "8.25")
                Case "9"
                    Write_XML_Value(strXMLFile, "Settings/Client", "FontSize", "9")
                Case "10"
                    Write_XML_Value(strXMLFile, "Settings/Client", "FontSize", "10")
                Case "11"
                    Write_XML_Value(strXMLFile, "Settings/Client", "FontSize", "11")
                Case "12"
                    Write_XML_Value(strXMLFile, "Settings/Client", "FontSize", "12")
            End Select

            ' CInt rounds, so the "8.25" choice is saved as 8.25 but applied as size 8. A
            ' non-numeric entry throws, and the empty Catch leaves the fonts unchanged.
            intFontSize = CInt(ToolStripComboBox1.Text)
            Me.TreeView1.Font = New Font("Microsoft Sans Serif", intFontSize)
            Me.lbUserPrinters.Font = New Font("Microsoft Sans Serif", intFontSize)
            Me.lbCompPrinters.Font = New Font("Microsoft Sans Serif", intFontSize)
            Me.lbAllPrinters.Font = New Font("Microsoft Sans Serif", intFontSize)

        Catch

        End Try
    End Sub
#End Region

#Region "CurrentLocation"
    ''' <summary>
    ''' Expands the tree from the root down the OU chain in strLocationADSPath and selects the
    ''' deepest OU it can match.
    ''' </summary>
    Private Sub btnHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHome.Click
        ' Return to the current Location...
        Dim objVarNode As TreeNode
        Dim intLocationfound As Integer
        Dim intCount As Integer
        Dim intLocationCount As Integer
        Dim strNewLabel As String = ""
        Dim strCurrentLocationPath As String
        Dim strCurrentLocNode As String = ""
        Dim objParentNode As TreeNode


        intLocationfound = 0
        intCount = 0
        intLocationCount = 0
        strCurrentLocationPath = ""

        ' Ensure we have a Location set and Valid....
        Try
            strCurrentLocationPath = TreeView1.Nodes(0).Name.Substring(7)
            If strLocation = "Not Set" Then
                Me.StatusLabel.Text = "Location not set for this computer"
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            'Determine if the Node is present in the level you are in.
            If Not strLocationADSPath = "" Then
                Me.Cursor = Cursors.WaitCursor
                Me.TreeView1.CollapseAll()
                Me.TreeView1.Nodes(0).Expand()

                ' Strip off the server node...
                intLocationfound = strLocationADSPath.IndexOf("OU=")
                strCurrentLocNode = strLocationADSPath.Substring(intLocationfound)
                intLocationfound = InStr(strCurrentLocNode, Me.TreeView1.Nodes(0).Name.Substring(7), CompareMethod.Text)
                ' InStr is 1-based, so subtracting 2 also drops the comma before the domain DN.
                ' For example, "OU=Floor1,OU=Sites,DC=corp,DC=local" with root "DC=corp,DC=local"
                ' gives InStr 20 and keeps "OU=Floor1,OU=Sites".
                strCurrentLocNode = strCurrentLocNode.Substring(0, intLocationfound - 2)
                Dim LocationPath() As String = Split(strCurrentLocNode, ",")
                ' The DN lists the deepest OU first, so reversing it gives the order from the root
                ' down, here "OU=Sites" then "OU=Floor1".
                Array.Reverse(LocationPath)
                ' Do not search for current Domain Name (taken care of above). Already found in root node.
                If Me.TreeView1.Nodes(0).Name.Substring(7) = strCurrentLocNode Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                'Once we have the OU path. Build the Tree...
                objParentNode = Me.TreeView1.Nodes(0)
                ' Each pass looks for LocationPath(intCount) among the current parent's children.
                ' intCount moves on only after a match, so if one level is missing, later passes
                ' retry that same level and go no deeper.
                For intLocationCount = 0 To UBound(LocationPath)
                    For Each objVarNode In objParentNode.Nodes
                        intLocationfound = String.Compare(LocationPath(intCount) & "," & strCurrentLocationPath, objVarNode.Name.Substring(7), True)
                        If intLocationfound = 0 Then
                            'Found matching location, build it..
                            'Need to rebuild full node name...
                            strCurrentLocationPath = LocationPath(intCount) & "," & strCurrentLocationPath
                            ' After a match the node becomes the new parent and is expanded and
                            ' selected, so the last match is the node left selected.
                            intCount = intCount + 1
                            objParentNode = objVarNode
                            objParentNode.EnsureVisible()
                            objParentNode.Expand()
                            Me.TreeView1.SelectedNode = objParentNode
                            Exit For
                        End If
                    Next
                Next
                Me.TreeView1.Select()
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

End Class
