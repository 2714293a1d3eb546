' Connects network printers for the signed-in user from Active Directory and reports each step in
' a list on a small status window. Load checks licence keys from the settings XML and places the
' window. Shown then does everything in one pass on the UI thread: it refreshes the settings file
' from an update copy, then gathers printer groups linked to the computer account, to the
' computer's location OU (only when the computer gave none) and to the user account. After that it
' removes existing network connections, connects the collected printers and sets the default. Each
' printer travels as a "\\server\share" string, prefixed with "D" when it should become the
' default. The License flag set in Load gates every real connect, disconnect and default change,
' while the list reports the steps either way.
Imports System.DirectoryServices
Imports System.Drawing.Printing
Imports System.Printing

Public Class Form1
    ''' <summary>
    ''' Set from the /HIDE switch in New and read in Shown, which makes the form invisible once it
    ''' has been shown.
    ''' </summary>
    Private hideForm As Boolean
    ''' <summary>
    ''' Decided once in Load. When False, Shown still walks every step and lists it, but skips each
    ''' connect, disconnect and default-printer call.
    ''' </summary>
    Private License As Boolean
    ''' <summary>
    ''' Name of the directory attribute read from each printer group. Its first value holds labelled
    ''' entries such as "PrintServer:", "Share:" and "Disabled:", separated by GroupDelimiter. The
    ''' default is "info".
    ''' </summary>
    Private GroupProperty As String = XML.Read_XML_Value(strXMLFile, "Settings/Admin", "GroupProperty", "info")
    ''' <summary>
    ''' Read as text. Load replaces the tokens "vbCRLF" and "vbTab" (any case) with the real
    ''' characters, and any other text is used literally as the separator.
    ''' </summary>
    Public GroupDelimiter As String = XML.Read_XML_Value(strXMLFile, "Settings/Admin", "GroupDelimiter", "vbCRLF")

    ''' <summary>
    ''' Reads the /HIDE switch before the window exists, so the form starts minimised and off the
    ''' taskbar.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        For Each arg As String In My.Application.CommandLineArgs
            ' UCase lets the switch match in any letter case, e.g. "/hide".
            If UCase(arg) = "/HIDE" Then
                hideForm = True
                WindowState = System.Windows.Forms.FormWindowState.Minimized
                ShowInTaskbar = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sizes the list, reads the delimiter and checks the licence before
    ''' Shown does any printer work.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The starting value does not matter, because the fallback loop below assigns the counter
        ' before it is used.
        Dim intCount As Integer = 1
        Try
            With ListView1
                Dim ColumnHeader As ColumnHeader = ListView1.Columns.Add("Header")
                ColumnHeader.Width = ListView1.Width - 25
                ListView1.Height = Me.Height - StatusStrip1.Height - 37
            End With

            If UCase(GroupDelimiter) = "VBCRLF" Then GroupDelimiter = vbCrLf
            If UCase(GroupDelimiter) = "VBTAB" Then GroupDelimiter = vbTab

            WriteToEventLog("Printer Connection Manager Starting...", EventLogEntryType.Information)
            ' The unnumbered License section is tried first. A blank Key or PCs value counts as no
            ' licence without calling CheckLicense.
            Dim strKey As String = XML.Read_XML_Value(strXMLFile, "Settings/Admin/License", "Key", "")
            Dim strPCs As String = XML.Read_XML_Value(strXMLFile, "Settings/Admin/License", "PCs", "")
            If strKey = "" Or strPCs = "" Then
                License = False
            Else
                License = CheckLicense(strKey, strPCs)
            End If
            If License = False Then
                ' Fallback sections License1 to License10 are read in order. The loop stops at the
                ' first section with no Key (read back as the default "NO") or at the first one
                ' that passes, and a section with a Key but empty PCs is skipped. For example, if
                ' License1 fails and License2 has no Key, License3 is never read.
                For intCount = 1 To 10
                    strKey = XML.Read_XML_Value(strXMLFile, "Settings/Admin/License" & intCount.ToString, "Key", "NO")
                    If strKey <> "NO" Then
                        strPCs = XML.Read_XML_Value(strXMLFile, "Settings/Admin/License" & intCount.ToString, "PCs", "")
                        If strPCs <> "" Then
                            License = CheckLicense(strKey, strPCs)
                            If License = True Then Exit For
                        End If
                    Else
                        Exit For
                    End If
                Next
            End If
            Dim rect As Rectangle
            rect = Screen.GetWorkingArea(Me)
            ' Placing the window against the right and bottom edges of the working area puts it in
            ' the bottom-right corner, clear of the taskbar.
            Me.Location = New Point(rect.Right - Me.Width, rect.Bottom - Me.Height)

        Catch ex As Exception
            ' Any exception in Load, including one from the licence checks, leaves the licence
            ' invalid, so no printers are changed later.
            WriteToEventLog("Error Loading Form" & vbNewLine & vbNewLine & ex.Message, EventLogEntryType.Error)
            License = False
        End Try

        ' The licence outcome becomes the first entry in the list.
        If License = False Then
            ListView1.Items.Add("Software license is Invalid.")
            ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "NoLicense"
            WriteToEventLog("Invalid License" & vbNewLine & "Printer Connections will not be modified.", EventLogEntryType.Warning)
        Else
            ListView1.Items.Add("Software license - Checked")
            ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "Green"
        End If
    End Sub

    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' With /HIDE the form was already minimised and kept off the taskbar in New. Hiding it
        ' here, after it is shown, keeps it out of sight.
        If hideForm = True Then Me.Visible = False

        ' "Not Set" is a sentinel tested later. This variable first receives the location
        ' attribute from the computer account (a GUID string), then the name of the OU that GUID
        ' identifies.
        Dim strUserLocation As String = "Not Set"
        ' LDAP path of the location OU. It stays empty unless the OU lookup succeeds, and the
        ' location-printer search only runs when it is set.
        Dim strUserLocationPath As String = ""
        Dim SetDefault As Boolean = False
        ' Location-based printers, kept separately so the user-printer step can skip entries
        ' already present here.
        Dim EstablishedPrinters As New List(Of String)
        Dim strComputerPrinter As String
        Dim strUserPrinter As String
        ' Default-printer target is kept as "\\server" plus a share name, the form compared with
        ' PrintQueue.HostingPrintServer.Name and ShareName later. When several printers are
        ' flagged as default, the last one found wins.
        Dim strDefaultServer As String = ""
        Dim strDefaultPrinter As String = ""
        Dim strDefaultShare As String = ""
        ' Holds computer-assigned and user-assigned printers; both are connected in the "Add
        ' User's Printers" loop.
        Dim strNewPrinterArray As New List(Of String)
        Dim NewPrinterCount As Integer = 0
        ' Counts computer printers and location groups. A non-zero value suppresses the location
        ' lookup and, together with NewPrinterCount, allows the removal step.
        Dim EstablishedPrinterCount As Integer = 0

        ' All connection, removal and default changes go through this local print server for the
        ' current user.
        Dim ps As New LocalPrintServer()

        ' ----------------------------------
        '   Check for updates to settings file
        ' ----------------------------------

        ToolStripStatusLabel1.Text = "Checking for file update..."
        ' The whole handler runs on the UI thread without returning, so explicit Refresh calls are
        ' what let each status change appear.
        Me.Refresh()

        ' With no UpdateFileLocation, the update check is skipped entirely.
        Dim UpdateFilePath As String = XML.Read_XML_Value(strXMLFile, "Settings/Admin", "UpdateFileLocation", "")
        If UpdateFilePath.Length <> 0 Then
            Me.Refresh()
            Try
                ListView1.Items.Add("Checking Settings.xml Version...")
                ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "Cog"
                If IO.File.Exists(UpdateFilePath) = True Then
                    Dim CurrentFileVersion As String = XML.Read_XML_Value(strXMLFile, "Settings/Admin", "UpdateFileVersion", "")
                    Dim NewFileVersion As String = XML.Read_XML_Value(UpdateFilePath, "Settings/Admin", "UpdateFileVersion", "")
                    ' Any difference in version text, newer or not, overwrites the local settings
                    ' file with the update copy. Every setting below is read after this step.
                    If CurrentFileVersion <> NewFileVersion Then
                        ToolStripStatusLabel1.Text = "Updating File.."
                        IO.File.Copy(UpdateFilePath, strXMLFile, True)
                        ToolStripStatusLabel1.Text = "Settings File Updated"
                        ListView1.Items.Add("Settings.xml File Updated.")
                        ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "Green"
                    Else
                        ' With equal versions, the "Checking" entry is just marked green.
                        ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "Green"
                    End If
                Else
                    ' Reuses the "Checking" entry rather than adding a new one.
                    ListView1.Items(ListView1.Items.Count() - 1).Text = "Settings.xml File Not Found."
                    ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "NoLicense"
                    WriteToEventLog("Settings.xml file not found." & vbNewLine & vbNewLine & UpdateFilePath, EventLogEntryType.Warning)
                End If
            Catch ex As Exception
                ToolStripStatusLabel1.Text = "Error Updating settings file..."
                ListView1.Items.Add("Error Updating Settings.xml File.")
                ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "NoLicense"
                WriteToEventLog("Error updating File Settings.xml." & vbNewLine & vbNewLine & ex.Message, EventLogEntryType.Warning)
            End Try
        End If
        Me.Refresh()

        ' ----------------------------------
        '   Get Ini Variables
        ' ----------------------------------

        Dim UserAttribute As String = XML.Read_XML_Value(strXMLFile, "Settings/Client", "UserAttribute", "")
        ' Both the XML default and the blank check below fall back to the user's own domain name.
        Dim Domain As String = XML.Read_XML_Value(strXMLFile, "Settings/Admin", "UserDomain", Environment.UserDomainName)
        Dim ComputerAttribute As String = XML.Read_XML_Value(strXMLFile, "Settings/Client", "ComputerAttribute", "")
        Dim LocationAttribute As String = XML.Read_XML_Value(strXMLFile, "Settings/Client", "LocationAttribute", "")
        Dim CompDomain As String = XML.Read_XML_Value(strXMLFile, "Settings/Admin", "ComputerDomain", Environment.UserDomainName)
        Dim RootNode As String = XML.Read_XML_Value(strXMLFile, "Settings/Admin", "RootNode", Environment.UserDomainName)
        ' Three forms are accepted: "False" removes network printers, "True" keeps them, and any
        ' other text is resolved through IsInGroup before the removal step.
        Dim DoNotRemovePrinters As String = XML.Read_XML_Value(strXMLFile, "Settings/Client", "DoNotRemovePrinters", "False")
        Dim DoNotRemove As String = XML.Read_XML_Value(strXMLFile, "Settings/Client", "DoNotRemove", "None")

        If Domain.Length = 0 Then Domain = Environment.UserDomainName
        If CompDomain.Length = 0 Then CompDomain = Environment.UserDomainName
        ' A trailing ";" lets each entry be matched as "name;" in the removal loop, including the
        ' last one.
        If Not DoNotRemove.EndsWith(";") Then DoNotRemove = DoNotRemove & ";"
        RootNode = RootNode.Replace("LDAP://", "")

        Try
            ' Any exception inside this Try, such as an unreachable directory or a malformed GUID
            ' in the attribute, reaches the Catch that ends the program.
            If ComputerAttribute <> "" Or Domain.Length = 0 Then
                ' ----------------------------------
                '   Get Computer Based Printers
                ' ----------------------------------
                ToolStripStatusLabel1.Text = "Getting Computer Based Printers..."
                Me.Refresh()
                Dim deComputer As New DirectoryEntry("LDAP://" & CompDomain)
                ' Computer accounts are stored under the machine name followed by "$".
                Dim strComputerFilter As String = "(SAMAccountName=" & Environment.MachineName & "$)"
                Dim srComputer As New DirectorySearcher(deComputer, strComputerFilter)

                If ComputerAttribute.Length <> 0 Then srComputer.PropertiesToLoad.Add(ComputerAttribute)
                If LocationAttribute.Length <> 0 Then srComputer.PropertiesToLoad.Add(LocationAttribute)
                Dim scComputer As SearchResult = srComputer.FindOne
                Me.Refresh()
                If Not IsNothing(scComputer) Then
                    ' The attribute holds group GUIDs separated by "|"; for example "guidA|guidB"
                    ' gives two group lookups.
                    strComputerPrinter = scComputer.GetDirectoryEntry.Properties(ComputerAttribute).Value
                    If LocationAttribute.Length <> 0 Then strUserLocation = scComputer.GetDirectoryEntry.Properties(LocationAttribute).Value
                    srComputer.Dispose()
                    If Not IsNothing(strComputerPrinter) Then
                        Dim arrSplit As String() = Split(strComputerPrinter, "|")
                        For Each strGuid As String In arrSplit
                            ' Guid.ToByteArray gives the byte order in which the directory stores
                            ' objectGUID. Converted to an octet string, it lets the filter match
                            ' the binary attribute.
                            Dim objectGUID As New Guid(strGuid)
                            Dim guidByteArray As Byte() = objectGUID.ToByteArray()

                            Dim objectGUIDOctet As String = "objectGUID=" & ConvertToOctetString(guidByteArray, True, True)
                            Dim strComputerByGUIDFilter As String = "(&(objectClass=Group)(" & objectGUIDOctet & "))"
                            Dim srComputerByGUID As New DirectorySearcher(deComputer, strComputerByGUIDFilter)

                            srComputerByGUID.PropertiesToLoad.Add(GroupProperty)
                            Dim scComputerByGUID As SearchResult = srComputerByGUID.FindOne
                            Me.Refresh()

                            If Not IsNothing(scComputerByGUID) Then
                                ' Only the first value of the property is parsed.
                                Dim PrinterInfo As String = scComputerByGUID.Properties(GroupProperty)(0).ToString
                                Dim strPrintServer As String = GetValue(PrinterInfo, "PrintServer:", GroupDelimiter)
                                Dim strShare As String = GetValue(PrinterInfo, "Share:", GroupDelimiter)
                                Dim Disabled As String = GetValue(PrinterInfo, "Disabled:", GroupDelimiter)
                                strDefaultPrinter = GetValue(PrinterInfo, "DefaultPrinter:", GroupDelimiter)

                                ' Concatenating both values detects "Value Not Found" in either
                                ' the server or the share result with a single test.
                                If InStr(strPrintServer & strShare, "Value Not Found") = 0 Then
                                    If Disabled <> "True" Then
                                        ' With binary text comparison, this is non-zero only when
                                        ' the GUID text equals its upper-case form. A GUID written
                                        ' entirely in capitals therefore marks that printer as the
                                        ' default.
                                        If InStr(strGuid, strGuid.ToUpper) <> 0 Then
                                            ' Computer printers go into the user list but count as
                                            ' established, so they block the location lookup
                                            ' further down.
                                            strNewPrinterArray.Add("D\\" & strPrintServer & "\" & strShare)
                                            strDefaultServer = "\\" & strPrintServer
                                            strDefaultShare = strShare
                                            EstablishedPrinterCount += 1
                                        Else
                                            strNewPrinterArray.Add("\\" & strPrintServer & "\" & strShare)
                                            EstablishedPrinterCount += 1
                                        End If
                                    End If
                                Else
                                    ToolStripStatusLabel1.Text = "Value Missing From Printer Info..."
                                    Me.Refresh()
                                    WriteToEventLog("Printer Info invalid:" & vbNewLine & vbNewLine & "Server:" & strPrintServer & vbNewLine & "Share:" & strShare, EventLogEntryType.Warning)
                                    ' The pause keeps the warning visible on screen for a second.
                                    Threading.Thread.Sleep(1000)
                                End If
                            End If
                        Next
                    End If
                End If

            End If

        Catch ex As Exception
            ' Reached on any failure in the computer step. The message stays up for five seconds,
            ' then Close and End terminate the process, so nothing below runs.
            ListView1.Items.Add("Unable to Connect to Domain - Exiting..")
            ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "RED"
            ToolStripStatusLabel1.Text = "Domain not Found."
            WriteToEventLog("Unable to connect to Domain:" & Domain & vbNewLine & vbNewLine & ex.Message, EventLogEntryType.Warning)
            Me.Refresh()
            Threading.Thread.Sleep(5000)
            Me.Close()
            End
        End Try

        Me.Refresh()
        ' ----------------------------------
        '   get Computer Location
        ' ----------------------------------
        Try
            ' The OU lookup only runs when a location value was read. An unparsable value throws
            ' here, and the Catch below just logs it.
            If strUserLocation <> "Not Set" Then
                Dim objectGUID As New Guid(strUserLocation)
                Dim guidByteArray As Byte() = objectGUID.ToByteArray()
                ToolStripStatusLabel1.Text = "Getting Location...."
                Me.Refresh()
                Dim objectGUIDOctet As String = "objectGUID=" & ConvertToOctetString(guidByteArray, True, True)
                If ComputerAttribute <> "" Or CompDomain.Length = 0 Then
                    Dim deUserByGUID As New DirectoryEntry("LDAP://" & RootNode)
                    ' Searches under RootNode for the organizational unit whose objectGUID equals
                    ' the location GUID.
                    Dim strUserByGUIDFilter As String = "(&(objectClass=OrganizationalUnit)(" & objectGUIDOctet & "))"
                    Dim srUserByGUID As New DirectorySearcher(deUserByGUID, strUserByGUIDFilter)
                    srUserByGUID.PropertiesToLoad.Add("name")
                    Dim scUserByGUID As SearchResult = srUserByGUID.FindOne
                    Me.Refresh()
                    If Not IsNothing(scUserByGUID) Then
                        ' The OU name replaces the GUID in strUserLocation, and the path feeds the
                        ' location-printer search.
                        strUserLocation = scUserByGUID.GetDirectoryEntry.Properties("name").Value
                        strUserLocationPath = scUserByGUID.GetDirectoryEntry.Path
                        If Not IsNothing(strUserLocation) Then
                            ToolStripStatusLabel1.ForeColor = Color.Blue
                            ToolStripStatusLabel1.Text = "PC Location: " & strUserLocation
                        Else
                            ToolStripStatusLabel1.ForeColor = Color.Red
                            ToolStripStatusLabel1.Text = "PC Location: Not Set"
                        End If
                    End If
                    srUserByGUID.Dispose()
                    deUserByGUID.Dispose()
                End If
            End If
        Catch ex As Exception
            ToolStripStatusLabel1.Text = "Error Getting Location...."
            WriteToEventLog("Error getting location details" & vbNewLine & vbNewLine & ex.Message, EventLogEntryType.Error)
        End Try
        Me.Refresh()
        ' ----------------------------------
        '   Run Printer Connection Manager
        ' ----------------------------------
        Try
            ' IsNothing covers an empty location attribute or an OU with no name, since
            ' PropertyValueCollection.Value returns Nothing when no value is stored.
            If IsNothing(strUserLocation) Or strUserLocation = "Not Set" Then
                WriteToEventLog("PC Printer Location Not Set", EventLogEntryType.Warning)
                Dim SetLocationPrompt As Boolean = Convert.ToBoolean(XML.Read_XML_Value(strXMLFile, "Settings/Client", "SetLocationPrompt", "True"))
                ListView1.Items.Add("No Location Set...", "RED")
                Me.Refresh()
                If SetLocationPrompt = True Then
                    Dim strPathToEXE As String = strPath.Substring(6, strPath.Length - 6) 'Remove file:\ To get Network Path
                    ' After the six-character prefix is removed, a drive path keeps ":" as its
                    ' second character, e.g. "C:\Apps". Any other result is taken as a server path
                    ' and gets "\\" in front, so "server\apps" becomes "\\server\apps".
                    If Mid(strPathToEXE, 2, 1) <> ":" Then
                        strPathToEXE = "\\" & strPathToEXE
                    End If
                    ' The location tool is only started when the check for that title returns
                    ' False.
                    If IsApplicationRunning("Printer Connection Manager") = False Then
                        Process.Start(strPathToEXE & "\Printer Connection Manager.exe")
                    End If
                End If
            End If
        Catch ex As Exception
            WriteToEventLog("Error Running Printer Connection Manager - Location Prompt" & vbNewLine & vbNewLine & ex.Message, EventLogEntryType.Error)
        End Try

        Try
            ' ----------------------------------
            '   Get Location Based Printers
            ' ----------------------------------
            If EstablishedPrinterCount = 0 And strUserLocationPath <> "" Then
                ToolStripStatusLabel1.Text = "Getting Location Based Printers..."
                Me.Refresh()
                Dim deLocationByName As New DirectoryEntry(strUserLocationPath)
                Dim strLocationByNameFilter As String = "(objectClass=Group)"
                Dim srLocationByName As New DirectorySearcher(deLocationByName, strLocationByNameFilter)
                srLocationByName.PropertiesToLoad.Add(GroupProperty)
                ' OneLevel limits the search to groups directly inside the OU, not in child OUs.
                srLocationByName.SearchScope = SearchScope.OneLevel
                Dim scLocationByName As SearchResultCollection = srLocationByName.FindAll
                Me.Refresh()
                Dim strPrintServer As String = ""
                Dim strShare As String = ""
                Dim Disabled As String = ""
                If scLocationByName.Count <> 0 Then
                    For Each scLocationByNameItem As SearchResult In scLocationByName
                        ' Groups without the property are skipped and not counted.
                        If scLocationByNameItem.Properties.Contains(GroupProperty) Then
                            Dim PrinterInfo As String = scLocationByNameItem.Properties(GroupProperty)(0).ToString
                            strPrintServer = GetValue(PrinterInfo, "PrintServer:", GroupDelimiter)
                            strShare = GetValue(PrinterInfo, "Share:", GroupDelimiter)
                            strDefaultPrinter = GetValue(PrinterInfo, "DefaultPrinter:", GroupDelimiter)
                            ' Here the labels are passed without a trailing colon, unlike the
                            ' computer and user steps.
                            Disabled = GetValue(PrinterInfo, "Disabled", GroupDelimiter)
                            If InStr(strPrintServer & strShare, "Value Not Found") = 0 Then
                                ' A location group is connected only when it is not disabled and
                                ' its AutoConnect value is TRUE, in any case.
                                If Disabled.ToUpper() <> "TRUE" And GetValue(PrinterInfo, "AutoConnect", GroupDelimiter).ToUpper = "TRUE" Then
                                    ' In this step the default comes from the group's
                                    ' DefaultPrinter value, not from the case of a GUID.
                                    If strDefaultPrinter.ToUpper = "TRUE" Then
                                        EstablishedPrinters.Add("D\\" & strPrintServer & "\" & strShare)
                                        strDefaultServer = "\\" & strPrintServer
                                        strDefaultShare = strShare
                                    Else
                                        EstablishedPrinters.Add("\\" & strPrintServer & "\" & strShare)
                                    End If
                                End If
                            Else
                                ToolStripStatusLabel1.Text = "Value Missing From Printer Info..."
                                Me.Refresh()
                                WriteToEventLog("Printer Info invalid:" & vbNewLine & vbNewLine & "Server:" & strPrintServer & vbNewLine & "Share:" & strShare, EventLogEntryType.Warning)
                                Threading.Thread.Sleep(1000)
                            End If
                            ' The counter rises for every group carrying the property, including
                            ' disabled or invalid ones. So any such group enables the removal
                            ' step.
                            EstablishedPrinterCount += 1
                        End If
                    Next
                End If

            End If
        Catch ex As Exception
            WriteToEventLog("Error Using Location Printers" & vbNewLine & vbNewLine & ex.Message, EventLogEntryType.Error)
        End Try
        Me.Refresh()
        ' ----------------------------------
        '   Get User Based Printers
        ' ----------------------------------
        Try
            ' Runs only when a user attribute is configured. The user account is found by plain
            ' SAMAccountName, without the "$" used for computers.
            If UserAttribute <> "" Or Domain.Length = 0 Then
                Dim deUser As New DirectoryEntry("LDAP://" & Domain)
                Dim strUserFilter As String = "(SAMAccountName=" & Environment.UserName & ")"
                Dim srUser As New DirectorySearcher(deUser, strUserFilter)
                srUser.PropertiesToLoad.Add(UserAttribute)
                Dim scUser As SearchResult = srUser.FindOne
                If Not IsNothing(scUser) Then
                    strUserPrinter = scUser.GetDirectoryEntry.Properties(UserAttribute).Value
                    srUser.Dispose()
                    If Not IsNothing(strUserPrinter) Then
                        Dim arrSplit As String() = Split(strUserPrinter, "|")
                        For Each strGuid As String In arrSplit
                            ' Reset for each GUID so that one match does not carry over to the
                            ' next.
                            Dim PrinterExists As Boolean = False

                            Dim objectGUID As New Guid(strGuid)
                            Dim guidByteArray As Byte() = objectGUID.ToByteArray()

                            Dim objectGUIDOctet As String = "objectGUID=" & ConvertToOctetString(guidByteArray, True, True)
                            ' Erase releases the byte array once its octet string has been built.
                            Erase guidByteArray
                            Dim strUserByGUIDFilter As String = "(&(objectClass=Group)(" & objectGUIDOctet & "))"
                            Dim srUserByGUID As New DirectorySearcher(deUser, strUserByGUIDFilter)

                            srUserByGUID.PropertiesToLoad.Add(GroupProperty)
                            Dim scUserByGUID As SearchResult = srUserByGUID.FindOne
                            If Not IsNothing(scUserByGUID) Then
                                Dim PrinterInfo As String = scUserByGUID.Properties(GroupProperty)(0).ToString
                                Dim strPrintServer As String = GetValue(PrinterInfo, "PrintServer:", GroupDelimiter)
                                Dim strShare As String = GetValue(PrinterInfo, "Share:", GroupDelimiter)
                                Dim strDisabled As String = GetValue(PrinterInfo, "Disabled:", GroupDelimiter)

                                If InStr(strPrintServer & strShare, "Value Not Found") = 0 Then
                                    If strDisabled.ToUpper <> "TRUE" Then
                                        ' TrimStart("D"c) removes the default marker, so a printer
                                        ' listed as "D\\srv\q" still matches "\\srv\q". Only the
                                        ' location list is checked, and it is filled only when the
                                        ' computer supplied no printers.
                                        For Each Printer As String In EstablishedPrinters
                                            If Printer.TrimStart("D"c) = "\\" & strPrintServer & "\" & strShare Then
                                                PrinterExists = True
                                                Exit For
                                            End If
                                        Next
                                        If PrinterExists = False Then
                                            ' Same capital-GUID rule as the computer step: an
                                            ' all-upper-case GUID makes this printer the default.
                                            If InStr(strGuid, strGuid.ToUpper) <> 0 Then
                                                strNewPrinterArray.Add("D\\" & strPrintServer & "\" & strShare)
                                                strDefaultServer = "\\" & strPrintServer
                                                strDefaultShare = strShare
                                                NewPrinterCount += 1
                                            Else
                                                strNewPrinterArray.Add("\\" & strPrintServer & "\" & strShare)
                                                NewPrinterCount += 1
                                            End If
                                        End If
                                    End If
                                Else
                                    ToolStripStatusLabel1.Text = "Value Missing From Printer Info..."
                                    Me.Refresh()
                                    WriteToEventLog("Printer Info invalid:" & vbNewLine & vbNewLine & "Server:" & strPrintServer & vbNewLine & "Share:" & strShare, EventLogEntryType.Warning)
                                    Threading.Thread.Sleep(1000)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            WriteToEventLog("Error Getting User Printers" & vbNewLine & vbNewLine & ex.Message, EventLogEntryType.Error)
        End Try

        ' Existing connections are removed only when at least one printer was found, so an empty
        ' lookup leaves the user's printers alone.
        If EstablishedPrinterCount <> 0 Or NewPrinterCount <> 0 Then
            ' ----------------------------------
            '   Remove Printers
            ' ----------------------------------

            If DoNotRemovePrinters <> "False" And DoNotRemovePrinters <> "True" Then
                If IsInGroup(DoNotRemovePrinters) = True Then
                    DoNotRemovePrinters = "True"
                Else
                    DoNotRemovePrinters = "False"
                End If
            End If


            ' Removal happens before connecting, so printers connected below are not removed
            ' again.
            If DoNotRemovePrinters = "False" Then
                Try
                    ToolStripStatusLabel1.Text = "Removing Network Printers..."
                    Me.Refresh()
                    ' Only names beginning with "\\" (network connections) are touched; local
                    ' printers are never removed here.
                    For Each strPrinter As String In PrinterSettings.InstalledPrinters
                        If strPrinter.StartsWith("\\") Then
                            ' Case-insensitive whole-entry match. For example, with DoNotRemove
                            ' "\\srv\p1;" the printer "\\SRV\P1" becomes "\\SRV\P1;", which is
                            ' contained, so it stays.
                            If UCase(DoNotRemove).Contains(UCase(strPrinter) & ";") = False Then
                                ListView1.Items.Add("Removing " & strPrinter, "Cog")
                                ListView1.EnsureVisible(ListView1.Items.Count() - 1)
                                ListView1.Refresh()
                                ' Without a licence the entry is still marked done, but nothing is
                                ' disconnected.
                                If License = True Then ps.DisconnectFromPrintQueue(strPrinter)
                                ListView1.Items(ListView1.Items.Count() - 1).ForeColor = Color.DimGray
                                ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "Green"
                                Me.Refresh()
                            End If
                        End If

                    Next
                Catch ex As Exception
                    WriteToEventLog("Error Removing Local Printers" & vbNewLine & vbNewLine & ex.Message, EventLogEntryType.Error)
                End Try
            End If
        End If

        ToolStripStatusLabel1.Text = "Connecting Printers..."
        Me.Refresh()
        ' DoEvents lets pending window messages run before the long connect loops.
        Application.DoEvents()

        ' ----------------------------------
        '   Add Location Printers
        ' ----------------------------------
        For Each strPrinter As String In EstablishedPrinters
            ' The "D" marker is stripped before connecting. Only these entries go on to the
            ' default-printer check.
            If strPrinter.StartsWith("D") Then
                strPrinter = strPrinter.Remove(0, 1)
                ListView1.Items.Add("Connecting " & strPrinter, "Cog")
                ListView1.EnsureVisible(ListView1.Items.Count() - 1)
                Me.Refresh()
                Try
                    If License = True Then ps.ConnectToPrintQueue(strPrinter)
                    ListView1.Items(ListView1.Items.Count() - 1).ForeColor = Color.DimGray
                    ListView1.Items(ListView1.Items.Count() - 1).Text = "Connected " & strPrinter
                    ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "Green"
                    Me.Refresh()
                Catch ex As Exception
                    ListView1.Items(ListView1.Items.Count() - 1).ForeColor = Color.Crimson
                    ListView1.Items(ListView1.Items.Count() - 1).Text = "Failed " & strPrinter
                    ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "Red"
                    WriteToEventLog("Error Connecting Printer:" & strPrinter & vbNewLine & vbNewLine & ex.Message, EventLogEntryType.Error)
                    Me.Refresh()
                End Try

                Try
                    ' Only connection and shared queues are enumerated, which covers the network
                    ' printer just connected.
                    Dim _printQueueFilters() As EnumeratedPrintQueueTypes = {EnumeratedPrintQueueTypes.Connections, EnumeratedPrintQueueTypes.Shared}
                    For Each pq As PrintQueue In ps.GetPrintQueues(_printQueueFilters)

                        ' Matches on share name plus "\\server". Because strDefaultServer and
                        ' strDefaultShare hold the last default found, each "D" entry sets that
                        ' same printer once it is connected.
                        If pq.ShareName = strDefaultShare And pq.HostingPrintServer.Name = strDefaultServer Then
                            If License = True Then
                                ' Commit is needed for the new default to be stored.
                                ps.DefaultPrintQueue = pq
                                ps.Commit()
                            End If
                            ' Relabels the entry for the printer just connected, even when the
                            ' queue matched is a different default printer.
                            ListView1.Items(ListView1.Items.Count() - 1).Text = "Connected " & strPrinter & " - Set To Default   " 'Extra Space To line Up Because default Font does cut off
                            ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "Green"
                            Me.Refresh()
                        End If
                    Next
                Catch ex As Exception
                    WriteToEventLog("Error Setting Default Printer" & vbNewLine & vbNewLine & ex.Message, EventLogEntryType.Error)
                End Try
            Else
                ' Non-default location printers are connected and listed without any default
                ' check.
                ListView1.Items.Add("Connecting " & strPrinter, "Cog")
                ListView1.EnsureVisible(ListView1.Items.Count() - 1)
                Me.Refresh()
                Try
                    If License = True Then ps.ConnectToPrintQueue(strPrinter)
                    ListView1.Items(ListView1.Items.Count() - 1).ForeColor = Color.DimGray
                    ListView1.Items(ListView1.Items.Count() - 1).Text = "Connected " & strPrinter
                    ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "Green"
                    Me.Refresh()
                Catch ex As Exception
                    ListView1.Items(ListView1.Items.Count() - 1).ForeColor = Color.Crimson
                    ListView1.Items(ListView1.Items.Count() - 1).Text = "Failed " & strPrinter
                    ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "Red"
                    WriteToEventLog("Error Connecting Printer:" & strPrinter & vbNewLine & vbNewLine & ex.Message, EventLogEntryType.Error)
                    ListView1.Refresh()
                End Try
            End If
        Next
        Me.Refresh()
        Application.DoEvents()
        ' ----------------------------------
        '   Add User's Printers
        ' ----------------------------------
        For Each strNewPrinter As String In strNewPrinterArray
            ' Same handling as the location loop: strip the marker, connect, then look for the
            ' stored default queue.
            If strNewPrinter.StartsWith("D") Then
                strNewPrinter = strNewPrinter.Remove(0, 1)
                ListView1.Items.Add("Connecting " & strNewPrinter, "Cog")
                ListView1.EnsureVisible(ListView1.Items.Count() - 1)
                ListView1.Refresh()
                Try
                    If License = True Then ps.ConnectToPrintQueue(strNewPrinter)
                    ListView1.Items(ListView1.Items.Count() - 1).ForeColor = Color.DimGray
                    ListView1.Items(ListView1.Items.Count() - 1).Text = "Connected " & strNewPrinter
                    ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "Green"
                    ListView1.Refresh()
                Catch ex As Exception
                    ListView1.Items(ListView1.Items.Count() - 1).ForeColor = Color.Crimson
                    ListView1.Items(ListView1.Items.Count() - 1).Text = "Failed " & strNewPrinter
                    ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "Red"
                    WriteToEventLog("Error Connecting Printer:" & strNewPrinter & vbNewLine & vbNewLine & ex.Message, EventLogEntryType.Error)
                    ListView1.Refresh()
                End Try
                Me.Refresh()
                Application.DoEvents()
                Try
                    Dim _printQueueFilters() As EnumeratedPrintQueueTypes = {EnumeratedPrintQueueTypes.Connections, EnumeratedPrintQueueTypes.Shared}
                    For Each pq As PrintQueue In ps.GetPrintQueues(_printQueueFilters)

                        ' Compares against the last default found in any step, so a location
                        ' default can be set from here if this entry is flagged.
                        If pq.ShareName = strDefaultShare And pq.HostingPrintServer.Name = strDefaultServer Then
                            If License = True Then
                                ps.DefaultPrintQueue = pq
                                ps.Commit()
                            End If
                            ListView1.Items(ListView1.Items.Count() - 1).Text = "Connected " & strNewPrinter & " - Set To Default   " 'Extra Space To line Up Because default Font does cut off
                            ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "Green"
                            ListView1.Refresh()
                        End If

                    Next

                Catch ex As Exception
                    WriteToEventLog("Error Setting User Default Printer" & vbNewLine & vbNewLine & ex.Message, EventLogEntryType.Error)
                End Try

            Else
                ' Unflagged entries are only connected and listed.
                ListView1.Items.Add("Connecting " & strNewPrinter, "Cog")

                ListView1.EnsureVisible(ListView1.Items.Count() - 1)
                ListView1.Refresh()
                Try
                    If License = True Then ps.ConnectToPrintQueue(strNewPrinter)
                    ListView1.Items(ListView1.Items.Count() - 1).ForeColor = Color.DimGray
                    ListView1.Items(ListView1.Items.Count() - 1).Text = "Connected " & strNewPrinter
                    ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "Green"
                    ListView1.Refresh()
                Catch ex As Exception
                    ListView1.Items(ListView1.Items.Count() - 1).ForeColor = Color.Crimson
                    ListView1.Items(ListView1.Items.Count() - 1).Text = "Failed " & strNewPrinter
                    ListView1.Items(ListView1.Items.Count() - 1).ImageKey = "Red"
                    WriteToEventLog("Error Connecting Printer:" & strNewPrinter & vbNewLine & vbNewLine & ex.Message, EventLogEntryType.Error)
                    ListView1.Refresh()
                End Try
            End If
        Next
        Me.Refresh()
        ' Without a licence, the notice stays on screen for eight seconds before the completion
        ' message.
        If License = False Then
            ListView1.Items.Add("No Valid License...    No Printers were changed.")
            ListView1.Items.Add("")
            ListView1.EnsureVisible(ListView1.Items.Count() - 1)
            Me.Refresh()
            Threading.Thread.Sleep(8000)
        End If
        ListView1.Items.Add("Printer Setup Complete.")
        ListView1.EnsureVisible(ListView1.Items.Count() - 1)
        ToolStripStatusLabel1.Text = "Finished."
        ListView1.Refresh()
        Me.Refresh()
        Threading.Thread.Sleep(3000)
        ' The form closes itself after a three-second pause, so a run needs no user action.
        Me.Close()
    End Sub
End Class
