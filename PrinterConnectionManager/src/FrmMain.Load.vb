Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Imports System.Printing
Imports System.Security.Principal
Imports System.IO
Imports PrinterConnectionManager.PopulatePrinters
Imports PrinterConnectionManager.XML
Imports PrinterConnectionManager.GlobalVar
Imports System.Text.RegularExpressions

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim RootNode As String = ""
        Dim code As Integer = 0
        Dim Domain As String = ""
        Dim AdminGroupText As String = ""
        Dim HelpDeskText As String = ""
        Dim strDelimiter As String = ""


        Try
            'Check if File is UNC (Should only unless a http address is used)
            If Mid(strXMLFile, 2, 1) <> ":" Then strXMLFile = "\\" & strXMLFile

            PasswordText = ReadEncypt(Read_XML_Value(strXMLFile, "Settings/Admin", "Password", ""))
            AdminGroupText = ReadEncypt(Read_XML_Value(strXMLFile, "Settings/Admin", "AdminGroup", ""))
            HelpDeskText = ReadEncypt(Read_XML_Value(strXMLFile, "Settings/Admin", "HelpDeskGroup", ""))



            RichTextBox1.Text = vbCrLf & _
                                "                       Printer Connection Manager V" & My.Application.Info.Version.ToString & vbCrLf & vbCrLf & _
                                "              Copyright 2015 Example Vendor" & vbCrLf & vbCrLf & _
                                "                                   www.vendor.example"


            strDelimiter = Read_XML_Value(strXMLFile, "Settings/Admin", "GroupDelimiter", "vbCRLF")

            Delimiter = strDelimiter

            If UCase(strDelimiter) = "VBCRLF" Then Delimiter = vbCrLf
            If UCase(strDelimiter) = "VBTAB" Then Delimiter = vbTab

            'Remove hidden columns
            Dim col As ColumnHeader = lbCompPrinters.Columns(1)
            lbCompPrinters.Columns.Remove(col)
            col = lbUserPrinters.Columns(1)
            lbUserPrinters.Columns.Remove(col)

            'Check if the user is in the admin group
            If IsInGroup(AdminGroupText) Then
                AdminGroup = True
                'Is Helpdesk Team
            Else
                If IsInGroup(HelpDeskText) Then
                    HelpDesk = True
                End If
            End If

            'End Administrators

        Catch ex As Exception
            MessageBox.Show(ex.Message & " - " & ex.Source, "Error Starting")
        End Try

        '**************************
        '*** AUTOMATIC UPDATE ***
        'Only update if an update is entered in the XML file <UpdateFileVersion1>
        Try
            Dim XMLversion As String
            Dim strUpdateFileLocation As String
            Dim strUpdateFileVersion As String = ""

            XMLversion = Read_XML_Value(strXMLFile, "Settings/Admin", "UpdateFileVersion", "1.0")
            strUpdateFileLocation = Read_XML_Value(strXMLFile, "Settings/Admin", "UpdateFileLocation", "False")

            'Check if an updated setting file exisits
            If strUpdateFileLocation.Length > 6 Or strUpdateFileLocation <> "False" Then
                strUpdateFileVersion = Read_XML_Value(strUpdateFileLocation, "Settings/Admin", "UpdateFileVersion", "1.0")


                'check if there is a new file to replace the local one on the machine
                If XMLversion <> strUpdateFileVersion Then
                    'use the new xml file path and replace the current with it

                    If System.IO.File.Exists(strUpdateFileLocation) = True Then
                        System.IO.File.Copy(strUpdateFileLocation, strPath.Substring(6) & "\Settings.xml", True)

                        'make sure the xml version is not updated continuously
                        XMLversion = strUpdateFileVersion
                        'end error check for file location
                    End If
                    'end error check for version number
                End If
                'end error check for path name eror check
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Updating settings file")
        End Try


        'Set Font Size
        Try


            Dim strFontSizeCounter As String
            Dim AllPrintersText As String
            Dim UserPrintersText As String
            Dim ComputerPrintersText As String


            'get entry from xml file
            strFontSizeCounter = Read_XML_Value(strXMLFile, "Settings/Client", "FontSize", "8.5")

            'if no entry found, set to 8.5
            code = CInt(strFontSizeCounter)

            TreeView1.Font = New Font("Microsoft Sans Serif", code)
            lbUserPrinters.Font = New Font("Microsoft Sans Serif", code)
            lbCompPrinters.Font = New Font("Microsoft Sans Serif", code)
            lbAllPrinters.Font = New Font("Microsoft Sans Serif", code)

            'set the font toops dropdown menu to match the current fonts
            Select Case code
                Case 8
                    ToolStripComboBox1.Text = "8.25"
                Case 9
                    ToolStripComboBox1.Text = "9"
                Case 10
                    ToolStripComboBox1.Text = "10"
                Case 11
                    ToolStripComboBox1.Text = "11"
                Case 12
                    ToolStripComboBox1.Text = "12"
            End Select


            'Rename Tab Headings if entries have been made
            AllPrintersText = Read_XML_Value(strXMLFile, "Settings/Client", "AllPrintersText", "All Printers on Computer")

            If AllPrintersText.Trim(" "c).Length > 1 Then
                Label13.Text = AllPrintersText
            End If

            UserPrintersText = Read_XML_Value(strXMLFile, "Settings/Client", "UserPrintersText", "User Printers")

            If UserPrintersText.Trim(" "c).Length > 1 Then
                Label2.Text = UserPrintersText
            End If

            ComputerPrintersText = Read_XML_Value(strXMLFile, "Settings/Client", "ComputerPrintersText", "Computer Printers")

            If ComputerPrintersText.Trim(" "c).Length > 1 Then
                Label1.Text = ComputerPrintersText
            End If

            'Hide the whole toolbar
            Dim strToolBar As String = ""
            strToolBar = Read_XML_Value(strXMLFile, "Settings/Client/Toolbar", "HideToolbar", "False")

            If strToolBar = "True" Then
                ToolStrip1.Visible = False
            End If

            'Hide the Home button
            strToolBar = Read_XML_Value(strXMLFile, "Settings/Client/Toolbar", "HideHomeButton", "False")

            If strToolBar = "True" Then
                btnHome.Visible = False
            End If

            'Hide the search and search button
            strToolBar = Read_XML_Value(strXMLFile, "Settings/Client/Toolbar", "HideSearch", "False")

            If strToolBar = "True" Then
                SearchText.Visible = False
                btnsearchp.Visible = False
                ToolStripSeparator1.Visible = False
            End If

            'Hide font sizing
            strToolBar = Read_XML_Value(strXMLFile, "Settings/Client/Toolbar", "HideFontSize", "False")

            If strToolBar = "True" Then
                ToolStripLabel1.Visible = False
                ToolStripComboBox1.Visible = False
            End If


        Catch

        End Try



        Try
            'Check settings before continuing
            'get the server/domain to display
            RootNode = Read_XML_Value(strXMLFile, "Settings/Admin", "RootNode", Nothing)

            'XML contains the root note
            If RootNode <> Nothing Then

                Dim treenode As System.Windows.Forms.TreeNode
                Dim ChildNode As System.Windows.Forms.TreeNode
                'Set first node
                treenode = TreeView1.Nodes.Add(RootNode, RootNodeName, "World", "World")
                Dim root As DirectoryEntry = New DirectoryEntry(RootNode)
                Dim ds As DirectorySearcher = New DirectorySearcher(root)
                Dim sr As SearchResult

                'Get the Domain Name from Rootnode which is stripped for Printer search
                code = RootNode.ToUpper.IndexOf(",DC=")
                If code <> -1 Then
                    Domain = RootNode.Substring(code, (RootNode.Length - code))
                    Domain = Domain.Replace(",DC=", ".")
                    RootNodeDomain = Domain.Trim("."c)
                End If

                'Get all OU's Under Root Node
                ds.Filter = "(objectClass=OrganizationalUnit)"
                ds.SearchScope = SearchScope.OneLevel
                For Each sr In ds.FindAll

                    Dim strOU As String
                    strOU = Mid(sr.GetDirectoryEntry().Name, 4, sr.GetDirectoryEntry().Name.Length - 3)

                    ChildNode = treenode.Nodes.Add(sr.GetDirectoryEntry().Path, strOU, "OU", "OU")


                    ChildNode.Nodes.Add("Dummy")
                Next

                treenode.Expand()

                bDomainFound = True
            Else
                StatusLabel.Text = "Admin needs to set Root Node first."
                GetADSchema()
                bDomainFound = False
            End If


        Catch ex As Exception
            StatusLabel.Text = "Unable to connect to Domain/RootNode..."
            bDomainFound = False
            WriteToEventLog("Unable to connect to a Domain/Rootnode" & vbCrLf & RootNode, EventLogEntryType.Error)

        End Try


        'Load License Details to form
        TxtLicenseKey.Text = Read_XML_Value(strXMLFile, "Settings/Admin/License", "Key", "")
        txtLicenseName.Text = Read_XML_Value(strXMLFile, "Settings/Admin/License", "Name", "")
        TxtNumberPCs.Text = Read_XML_Value(strXMLFile, "Settings/Admin/License", "PCs", "")
        Me.Text = Read_XML_Value(strXMLFile, "Settings/Admin/License", "Title", "Printer Connection Manager")

        'Default is enabled
        If Read_XML_Value(strXMLFile, "Settings/Client", "AssignUser", "Enabled") = "Disabled" Then bAssignUser = False
        If Read_XML_Value(strXMLFile, "Settings/Client", "AssignComputer", "Enabled") = "Disabled" Then bAssignComputer = False
        If Read_XML_Value(strXMLFile, "Settings/Client", "SetLocation", "Enabled") = "Disabled" Then bSetLocation = False
        'Default is disbled
        If Read_XML_Value(strXMLFile, "Settings/Client", "ConnectPrinter", "Enabled") = "Enabled" Then bConnectPrinter = True

        'Show Error Box
        Dim stringshowerrors As String
        stringshowerrors = Read_XML_Value(strXMLFile, "Settings/Client", "ShowErrors", "False")

        'Setup GUI
        TabControl1.TabPages.Remove(TabPage5)
        TabControl1.TabPages.Remove(TabPage4)
        TabControl1.TabPages.Remove(TabPage3)
        TabControl1.TabPages.Remove(TabPage2)
        'Setup GUI depending on who has logged in 
        'Administrator
        If AdminGroupText = "" Then
            TabControl1.TabPages.Insert(1, TabPage2)
            TabControl1.TabPages.Insert(2, TabPage3)
            TabControl1.TabPages.Insert(3, TabPage4)
            TabControl1.TabPages.Insert(4, TabPage5)
            AdminGroup = True
            'Get the directory Schema for attirbutes
            GetADSchema()

        Else

            If AdminGroup = True Then
                TabControl1.TabPages.Insert(1, TabPage2)
                TabControl1.TabPages.Insert(2, TabPage3)
                TabControl1.TabPages.Insert(3, TabPage4)
                TabControl1.TabPages.Insert(4, TabPage5)
                'Get the directory Schema for attirbutes
                GetADSchema()
            Else
                If HelpDesk = True Then
                    TabControl1.TabPages.Insert(1, TabPage2)
                End If

            End If
        End If

        'Load the Property Grid for settings
        PropertyGrid1.SelectedObject = GlobalVar.PGProperties
        GlobalVar.UserAttributeAccessAccount = GlobalVar.AccountAccess.UseClientAccount
        'check type of account to use to access the user property.
        Try
            GlobalVar.UserAttributeAccessAccount = CInt(Read_XML_Value(strXMLFile, "Settings/Admin", "AccounttoAccessUserAttribute", "2"))
        Catch
        End Try

        'RESIZE LIST BOX TO FIT
        lbUserPrinters.Columns(0).Width = lbUserPrinters.Width - 25


        'Get User Printers
        Try

            Dim UserProperty As String
            Dim UserAttribute As String
            Dim DomainLDAP As String
            Dim objRoot As DirectoryEntry
            Dim strFilter As String
            Dim objSearcher As DirectorySearcher
            Dim objResults As SearchResult
            Dim PrinterGroups As String()
            Dim PrinterGroup As String
            Dim bDefault As Boolean
            Dim sDisabled As String
            Dim PrinterName As String

            Dim objRoot2 As DirectoryEntry
            Dim objSearcher2 As DirectorySearcher
            Dim objResults2 As SearchResult
            Dim strFilter2 As String
            Dim Values() As String


            'For each prneter found check the location of the printer and check if it exists in the current
            'If it does then add it to the user lookup list 
            objRoot = New DirectoryEntry

            UserAttribute = Read_XML_Value(strXMLFile, "Settings/Client", "UserAttribute", "")
            DomainLDAP = GetUserDomain("")

            'Check a property is set
            If UserAttribute <> "" And DomainLDAP.Length <> 0 Then
                strFilter = "(SAMAccountName=" & System.Environment.UserName & ")"
                objRoot = New DirectoryEntry("LDAP://" & DomainLDAP)
                objSearcher = New DirectorySearcher(objRoot, strFilter)

                objSearcher.PropertiesToLoad.Add(UserAttribute)
                objResults = objSearcher.FindOne()

                'If result is nothing then exit sub
                If Not IsNothing(objResults) Then

                    UserProperty = CStr(objResults.GetDirectoryEntry.Properties.Item(UserAttribute).Value)

                    'Get rid of the 
                    objSearcher.Dispose()

                    'Dispose the root if it is not being used 
                    If Not IsNothing(UserProperty) Then

                        PrinterGroups = Split(UserProperty, "|", , vbBinaryCompare)

                        'Now Search for the printer group object each time getting the ADsPath
                        For Each PrinterGroup In PrinterGroups

                            sDisabled = "False"

                            'VALIDATE THE GUID ON THE GROUP, IF INVALID ABORT CONVERT
                            'IE its changed to upper case so do not convert to guid

                            Dim objGuid As New System.Guid(PrinterGroup)
                            Dim arrGuid As Byte() = objGuid.ToByteArray()

                            If InStr(PrinterGroup, UCase(PrinterGroup)) <> 0 Then

                                bDefault = True

                            Else

                                bDefault = False
                            End If

                            'create strfilter including objectguid
                            strFilter2 = "objectGUID=" & ConvertToOctetString(arrGuid, True, True)

                            'clear the Object
                            arrGuid = Nothing
                            objRoot2 = New DirectoryEntry("LDAP://" & RootNodeDomain)

                            strFilter2 = "(&(objectClass=Group)(" & strFilter2 & "))"
                            objSearcher2 = New DirectorySearcher(objRoot2, strFilter2)
                            objSearcher2.PropertiesToLoad.Add(GroupProperty)
                            objResults2 = objSearcher2.FindOne

                            If Not IsNothing(objResults2) Then

                                PrinterName = objResults2.Properties().Item(GroupProperty).Item(0).ToString()

                                'Has the printer been disabled?
                                sDisabled = GetValue(PrinterName, "Disabled:")

                                Values = New String() {GetValue(PrinterName, "Description:"), objGuid.ToString()}

                                Dim Item As New ListViewItem(Values)
                                Item.Name = objResults2.Properties("adspath")(0)

                                'Select Correct icon for Selected/Unselected,default printers and disabled printers
                                If bDefault = True Then
                                    If sDisabled = "True" Then

                                        Item.ImageKey = GlobalVar.strDisabledDefaultPrinter

                                    Else

                                        Item.ImageKey = GlobalVar.strDefaultPrinter
                                    End If

                                Else
                                    If UCase(sDisabled) = "TRUE" Then
                                        Item.ImageKey = GlobalVar.strDisablePrinter

                                    Else
                                        Item.ImageKey = GlobalVar.strPrinter
                                    End If

                                End If

                                'set as the user Printer Name instead of the Objects
                                lbUserPrinters.Items.Add(Item)
                                Values = Nothing
                                objGuid = Nothing
                            End If

                            objRoot2.Dispose()
                            objSearcher2.Dispose()

                        Next

                    End If

                End If

            End If

            objRoot.Dispose()

        Catch ex As Exception

            If stringshowerrors <> "False" Then
                MessageBox.Show(ex.Message, "Error getting User printers")
            End If

        End Try

        'RESIZE LIST BOX TO FIT
        lbCompPrinters.Columns(0).Width = lbUserPrinters.Width - 25


        'Get Computer Printers
        Try


            Dim ComputerProperty As String
            Dim ComputerAttribute As String
            Dim LocationAttribute As String
            Dim DomainLDAP As String
            Dim objRoot As DirectoryEntry
            Dim strFilter As String
            Dim objSearcher As DirectorySearcher
            Dim objResults As SearchResult
            Dim PrinterGroups As String()
            Dim PrinterGroup As String
            Dim bDefault As Boolean
            Dim sDisabled As String
            Dim PrinterName As String

            Dim objRoot2 As DirectoryEntry
            Dim objSearcher2 As DirectorySearcher
            Dim objResults2 As SearchResult
            Dim strFilter2 As String

            'For each prneter found check the location of the printer and check if it exists in the current
            'If it does then add it to the user lookup list 
            ComputerAttribute = GlobalVar.PGProperties.ComputerADAttribute
            LocationAttribute = GlobalVar.PGProperties.ComputerLocationAttribute
            DomainLDAP = GetComputerDomain()

            'Check a property is set
            If ComputerAttribute <> "" And DomainLDAP.Length <> 0 Then

                'Set Up and instance of the directory entry 
                objRoot = New DirectoryEntry("LDAP://" & DomainLDAP)
                strFilter = "(SAMAccountName=" & System.Environment.MachineName & "$)"
                objSearcher = New DirectorySearcher(objRoot, strFilter)
                If LocationAttribute.Length <> 0 Then objSearcher.PropertiesToLoad.Add(LocationAttribute)
                objSearcher.PropertiesToLoad.Add(ComputerAttribute)
                objResults = objSearcher.FindOne()

                'If result is nothing then exit sub
                If Not IsNothing(objResults) Then

                    'Get the peroperty attribute (uid)

                    ComputerProperty = CStr(objResults.GetDirectoryEntry.Properties.Item(ComputerAttribute).Value)

                    If LocationAttribute.Length <> 0 Then
                        strLocation = CStr(objResults.GetDirectoryEntry.Properties.Item(LocationAttribute).Value)

                    End If


                    objSearcher.Dispose()

                    'Dispose the root if it is not being used 
                    If Not IsNothing(ComputerProperty) Then

                        PrinterGroups = Split(ComputerProperty, "|", , vbBinaryCompare)

                        'Now Search for the printer group object each time getting the ADsPath
                        For Each PrinterGroup In PrinterGroups

                            sDisabled = "False"

                            'VALIDATE THE GUID ON THE GROUP, IF INVALID ABORT CONVERT

                            Dim objGuid As New System.Guid(PrinterGroup)
                            Dim arrGuid As Byte() = objGuid.ToByteArray()


                            If InStr(PrinterGroup, UCase(PrinterGroup)) <> 0 Then

                                bDefault = True

                            Else

                                bDefault = False
                            End If


                            'create strfilter including objectguid
                            strFilter2 = "objectGUID=" & ConvertToOctetString(arrGuid, True, True)

                            DomainLDAP = RootNodeDomain
                            objRoot2 = New DirectoryEntry("LDAP://" & DomainLDAP)

                            strFilter2 = "(&(objectClass=Group)(" & strFilter2 & "))"
                            objSearcher2 = New DirectorySearcher(objRoot2, strFilter2)
                            objSearcher2.PropertiesToLoad.Add(GroupProperty)
                            objResults2 = objSearcher2.FindOne

                            If Not IsNothing(objResults2) Then

                                PrinterName = objResults2.Properties().Item(GroupProperty).Item(0).ToString()

                                'Has the printer been disabled?
                                sDisabled = GetValue(PrinterName, "Disabled:")

                                Dim Values() As String = New String() {GetValue(PrinterName, "Description:"), objGuid.ToString()}

                                Dim Item As New ListViewItem(Values)
                                Item.Name = objResults2.Properties("adspath")(0)

                                'Select Correct icon for Selected/Unselected,default printers and disabled printers
                                If bDefault = True Then
                                    If sDisabled = "True" Then


                                        Item.ImageKey = GlobalVar.strDisabledDefaultPrinter

                                    Else

                                        Item.ImageKey = GlobalVar.strDefaultPrinter

                                    End If

                                Else

                                    If UCase(sDisabled) = "TRUE" Then

                                        Item.ImageKey = GlobalVar.strDisablePrinter
                                    Else
                                        Item.ImageKey = GlobalVar.strPrinter
                                    End If


                                End If

                                'Add Printer to the computer list 
                                lbCompPrinters.Items.Add(Item)
                                Values = Nothing
                                objGuid = Nothing

                            End If

                            objRoot2.Dispose()
                            objSearcher2.Dispose()

                        Next

                    End If

                End If

            End If

        Catch ex As Exception

            If stringshowerrors <> "False" Then
                MessageBox.Show(ex.Message, "Error getting Computer printers")
            End If

        End Try


        'Write Location from XML
        Try


            If Not IsNothing(strLocation) And strLocation <> "Not Set" Then

                Dim sComputerADAttrib, sComputerADdomain As String
                Dim objRoot As DirectoryEntry
                Dim strFilter As String
                Dim pnGuid As System.Guid
                Dim pnGUIDArray As Byte()

                sComputerADAttrib = GlobalVar.PGProperties.ComputerADAttribute
                sComputerADdomain = GetComputerDomain()
                pnGuid = New System.Guid(strLocation)
                pnGUIDArray = pnGuid.ToByteArray()

                'Check a property is set
                strFilter = "objectGUID=" & ConvertToOctetString(pnGUIDArray, True, True)


                If sComputerADAttrib <> "" Or sComputerADdomain.Length = 0 Then

                    objRoot = New DirectoryEntry("LDAP://" & sComputerADdomain)
                    strFilter = "(&(objectClass=OrganizationalUnit)(" & strFilter & "))"

                    Dim objSearch As New DirectorySearcher(objRoot, strFilter)
                    objSearch.PropertiesToLoad.Add("name")
                    Dim objResult As SearchResult = objSearch.FindOne

                    If Not IsNothing(objResult) Then

                        strLocationADSPath = objResult.GetDirectoryEntry.Path

                        'Add tooltip showing full path 
                        StatusStrip1.ShowItemToolTips = True
                        StatusLabel1.ToolTipText = GetLocationFullPath(strLocationADSPath)

                        strLocation = objResult.GetDirectoryEntry.Properties("name").Value

                        If Not IsNothing(strLocation) Then

                            StatusLabel1.Text = strLocation & " "

                        Else

                            StatusLabel1.Text = "Not Set "

                            If GlobalVar.PGProperties.promptlogon Then

                                MessageBox.Show("Please Set a Location For This PC", "No Location Set For This PC", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                            End If

                        End If

                    End If

                    objSearch.Dispose()
                    objRoot.Dispose()

                End If

            Else

                If IsNothing(strLocation) Then
                    strLocation = "Not Set"
                End If

                StatusLabel1.Text = strLocation & " "

            End If

        Catch ex As Exception

            If stringshowerrors <> "False" Then
                MessageBox.Show(ex.Message)
            End If

        End Try

        Try

            'ADD AN OVERALL LIST OF ALL PRINTERS INSTALLED ON THE COMPUTER 
            lbAllPrinters.Columns(0).Width = lbAllPrinters.Width - 25
            Dim LocalprinterSettings As New System.Drawing.Printing.PrinterSettings

            For Each sPrinterList As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters

                If LocalprinterSettings.PrinterName = sPrinterList Then
                    lbAllPrinters.Items.Add(sPrinterList, sPrinterList, GlobalVar.strDefaultPrinter)
                Else
                    lbAllPrinters.Items.Add(sPrinterList, sPrinterList, GlobalVar.strPrinter)
                End If

            Next
            lbAllPrinters.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)


        Catch ex As Exception

            If stringshowerrors <> "False" Then
                MessageBox.Show(ex.Message, "Local Printers...")
            End If

        End Try

    End Sub

    Private Sub btnDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisconnect.Click
        'Logic for removing user printer assignment

        Try

            Cursor = Cursors.WaitCursor

            Dim bResult As Boolean
            Dim item As ListViewItem


            For Each item In lbUserPrinters.CheckedItems
                ' remove item from the user (3rd argument is false for correct attribute)
                bResult = RemoveAttrib(item.SubItems(1).Text, System.Environment.UserName, False)

                If bResult = True Then
                    lbUserPrinters.Items.Remove(item)
                End If
            Next


            For Each item In lbCompPrinters.CheckedItems
                ' remove item from the computer (3rd argument is true for correct attribute)
                bResult = RemoveAttrib(item.SubItems(1).Text, System.Environment.MachineName, True)

                If bResult = True Then
                    lbCompPrinters.Items.Remove(item)
                End If
            Next


            Cursor = Cursors.Default

        Catch ex As Exception
            Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "Error Disconnecting...")
        End Try

    End Sub

End Class
