Imports System.Reflection

Public Class DirectoryWriteTests
    ''' <summary>
    ''' Distinguished name of the printers root. London and Floor1 below are built by prefixing
    ''' their OU onto it, so Floor1 is the full path Floor1, London, Printers.
    ''' </summary>
    Const Printers As String = "OU=Printers,DC=corp,DC=example"
    Const London As String = "OU=London," & Printers
    Const Floor1 As String = "OU=Floor1," & London
    ''' <summary>
    ''' GUID strings of three printer groups, computed once. The tests join them with "|" to build
    ''' the exact comment values they expect the user and computer accounts to hold.
    ''' </summary>
    Shared ReadOnly Paris1 As String = GuidOf("CN=PRN-PAR-1,OU=Paris," & Printers)
    Shared ReadOnly LondonMain As String = GuidOf("CN=PRN-LON-MAIN," & London)
    Shared ReadOnly Floor1B As String = GuidOf("CN=PRN-LON-F1-B," & Floor1)

    Private Shared Sub Check(ByVal form As Form, ByVal list As String, ByVal text As String)
        ' First throws when no row's text equals the given text exactly, so a mistyped or missing
        ' printer name fails the test here instead of quietly checking nothing.
        DirectCast(Member(form, list), ListView).Items.Cast(Of ListViewItem).First(Function(i) i.Text = text).Checked = True
    End Sub

    Private Shared Function Answer(ByVal result As DialogResult) As Func(Of Form, DialogResult)
        ' The returned handler ignores the dialog it receives and always reports the fixed result.
        ' This is how the tests answer Yes, OK or Cancel to prompts.
        Return Function(dialog) result
    End Function

    ''' <summary>Fills a dialog's controls by name (text boxes take text, check boxes True) and clicks its OK.</summary>
    Private Shared Function Fill(ByVal ParamArray values As Object()) As Func(Of Form, DialogResult)
        Return Function(dialog)
                   ' Values come as name and value pairs, hence the step of 2. An odd count would
                   ' make values(i + 1) run past the end of the array.
                   For i As Integer = 0 To values.Length - 1 Step 2
                       Dim control As Object = Member(dialog, CStr(values(i)))
                       ' A check box takes CBool of its value and any other control takes the
                       ' value as its Text. So ("chkDisabled", True) ticks a box and ("txtShare",
                       ' "PAR-2") types a share name.
                       If TypeOf control Is CheckBox Then DirectCast(control, CheckBox).Checked = CBool(values(i + 1)) Else DirectCast(control, Control).Text = CStr(values(i + 1))
                   Next
                   ' The dialog's OK handler is invoked directly, so whatever the dialog does on
                   ' OK has already run before DialogResult.OK is handed back.
                   Invoke(dialog, "OK_Button_Click", dialog, EventArgs.Empty)
                   Return DialogResult.OK
               End Function
    End Function

    <Fact>
    Public Sub AssigningAPrinterToMeAndMyComputerAddsItsGuidOnceAndDropsOtherEntries()
        KeepingDirectory(Sub()
                             Using user As DirectoryServices.DirectoryEntry = Entry(UserDn)
                                 ' Seeds three pipe-separated entries: Paris 1's GUID in upper
                                 ' case, London Main's GUID and a value that is not a GUID. The
                                 ' final check expects the non-GUID entry to be gone, the
                                 ' upper-cased one kept as it is and Floor 1 B added at the end.
                                 user.Properties("comment").Value = Paris1.ToUpper() & "|" & LondonMain & "|junk"
                                 user.CommitChanges()
                             End Using
                             Using form As Form = StartManager()
                                 Tree(form).SelectedNode = Node(form, "London", "Floor1", "London Floor 1 B")
                                 ' Floor 1 B reaches the user twice, through ConnectUser and again
                                 ' through the assign menu item, yet the expected comment holds
                                 ' its GUID only once.
                                 Click(form, "ConnectUser_Click")
                                 Click(form, "AssignPrinterToUserToolStripMenuItem_Click")
                                 Click(form, "AssignPrinterToComputerToolStripMenuItem_Click")
                                 Assert.Contains("London Floor 1 B [Printer]", Items(form, "lbUserPrinters"))
                                 Assert.Contains("London Floor 1 B [Printer]", Items(form, "lbCompPrinters"))
                                 ' This node under Paris is named after a PRN-GONE printer.
                                 ' Connecting it must yield exactly one message, starting with the
                                 ' GUID error, and must not add a row to the user's list.
                                 Tree(form).SelectedNode = Gone(Node(form, "Paris"), "CN=PRN-GONE", "Printer")
                                 Assert.StartsWith("Error Getting Group GUID", Click(form, "ConnectUser_Click").Single())
                                 Assert.DoesNotContain("Gone [Printer]", Items(form, "lbUserPrinters"))
                             End Using
                             ' Order is kept: Paris 1 stays upper case, then London Main, then the
                             ' newly added Floor 1 B. The computer gets Floor 1 B after the London
                             ' Main it already held.
                             Assert.Equal(Paris1.ToUpper() & "|" & LondonMain & "|" & Floor1B, Value(UserDn, "comment"))
                             Assert.Equal(LondonMain & "|" & Floor1B, Value(ComputerDn, "comment"))
                         End Sub)
    End Sub

    <Fact>
    Public Sub DisconnectingTheCheckedPrintersRemovesTheirGuidsToTheLast()
        KeepingDirectory(Sub()
                             Using form As Form = StartManager()
                                 ' Paris 1 is checked only in the user list and London Main only
                                 ' in the computer list, so one click disconnects from both
                                 ' accounts at once.
                                 Check(form, "lbUserPrinters", "Paris 1")
                                 Check(form, "lbCompPrinters", "London Main")
                                 Click(form, "btnDisconnect_Click")
                                 Assert.Equal({"London Main [Printer]"}, Items(form, "lbUserPrinters"))
                                 Assert.Empty(Items(form, "lbCompPrinters"))
                             End Using
                             Assert.Equal(LondonMain, Value(UserDn, "comment"))
                             ' Removing the computer's last GUID leaves the attribute with no
                             ' value at all, not an empty string.
                             Assert.Null(Value(ComputerDn, "comment"))
                         End Sub)
    End Sub

    <Fact>
    Public Sub SetDefaultNeedsExactlyOneCheckedPrinterAndMakesItTheOnlyUpperCaseGuid()
        KeepingDirectory(Sub()
                             Using form As Form = StartManager()
                                 ' With nothing checked, the click is refused with a status
                                 ' message. It is refused again below when the same printer is
                                 ' checked in both lists, because that makes two checked rows.
                                 Click(form, "btnDefault_Click")
                                 Assert.StartsWith("Make sure only 1 Printer", Status(form).Text)
                                 Check(form, "lbUserPrinters", "London Main")
                                 Check(form, "lbCompPrinters", "London Main")
                                 Click(form, "btnDefault_Click")
                                 Assert.StartsWith("Make sure only 1 Printer", Status(form).Text)
                                 ' Items(0) is taken to be the London Main row checked above.
                                 ' Unchecking it leaves exactly one checked printer, so the third
                                 ' click succeeds.
                                 DirectCast(Member(form, "lbCompPrinters"), ListView).Items(0).Checked = False
                                 Click(form, "btnDefault_Click")
                                 Assert.Equal({"Paris 1 [Printer]", "London Main [DefaultPrinter]"}, Items(form, "lbUserPrinters"))
                             End Using
                             ' Upper case marks the default: London Main's GUID is stored
                             ' upper-cased and Paris 1's in its ordinary case, matching the
                             ' [DefaultPrinter] tag shown above.
                             Assert.Equal(Paris1 & "|" & LondonMain.ToUpper(), Value(UserDn, "comment"))
                         End Sub)
    End Sub

    <Fact>
    Public Sub SettingThisComputersLocationStoresTheLocationsGuid()
        KeepingDirectory(Sub()
                             Using form As Form = StartManager()
                                 Tree(form).SelectedNode = Node(form, "Paris")
                                 Click(form, "SetLocationToolStripMenuItem_Click")
                                 ' The status label text carries a trailing space, and the
                                 ' comparison is exact.
                                 Assert.Equal("Paris ", Status(form, "StatusLabel1").Text)
                                 Tree(form).SelectedNode = Gone(Node(form, "Paris"), "OU=Gone", "OU")
                                 ' Choosing a node for an OU named Gone must give exactly one
                                 ' message and leave both the status label and the stored location
                                 ' on Paris.
                                 Assert.Single(Click(form, "SetLocationToolStripMenuItem_Click"))
                                 Assert.Equal("Paris ", Status(form, "StatusLabel1").Text)
                             End Using
                             ' The location attribute holds the OU's GUID, not its name.
                             Assert.Equal(GuidOf("OU=Paris," & Printers), Value(ComputerDn, "location"))
                         End Sub)
    End Sub

    <Fact>
    Public Sub LocationsAreAddedAndDeletedOnlyWhenNoComputerUsesThemAndTheyAreEmpty()
        ' Unlike the other tests, this one is not wrapped in KeepingDirectory. It deletes the Lyon
        ' location it creates, and the last check confirms the directory holds no Lyon.
        Using form As Form = StartManager()
            Tree(form).SelectedNode = Node(form, "Paris")
            ' Fill types Lyon into the dialog and presses OK. The new OU is created under the
            ' selected Paris node, and its ou attribute reads Lyon.
            Click(form, "AddLocation_Click", Fill("TextBox1", "Lyon"))
            Assert.Equal("Lyon", Value("OU=Lyon,OU=Paris," & Printers, "ou"))
            Tree(form).SelectedNode = Node(form, "London", "Floor1")
            ' Even with Yes answered, Floor1 is refused because an account uses it as its
            ' location. Last takes the final message of the click.
            Assert.StartsWith("Location in Use", Click(form, "DeleteLocation_Click", Answer(DialogResult.Yes)).Last())
            Tree(form).SelectedNode = Node(form, "Paris")
            ' Paris is refused for a different reason: it still holds the Paris 1 printer and the
            ' new Lyon OU.
            Assert.StartsWith("Location Contains Child Objects", Click(form, "DeleteLocation_Click", Answer(DialogResult.Yes)).Last())
            Tree(form).SelectedNode = Node(form, "Paris", "Lyon")
            'A computer domain that cannot be searched keeps the location
            Dim properties As Object = Member(Module_("GlobalVar", Manager), "PGProperties")
            ' PGProperties is typed as Object, so ComputerDomain is set late-bound on the shared
            ' object held by GlobalVar.
            properties.ComputerDomain = "nosuch.invalid"
            Assert.StartsWith("Location in Use", Click(form, "DeleteLocation_Click", Answer(DialogResult.Yes)).Last())
            ' The domain is restored before the real delete. If it stayed unsearchable, the next
            ' delete would be refused as well.
            properties.ComputerDomain = "corp.example"
            ' Lyon holds nothing and no computer uses it, so the delete goes through and the click
            ' returns a single item.
            Assert.Single(Click(form, "DeleteLocation_Click", Answer(DialogResult.Yes)))
            Assert.Equal("Location Deleted.", Status(form).Text)
            ' This checks the tree. The block after the form checks the directory itself.
            Assert.DoesNotContain("Lyon", Node(form, "Paris").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        End Using
        Using paris As DirectoryServices.DirectoryEntry = Entry("OU=Paris," & Printers)
            Assert.DoesNotContain(paris.Children.Cast(Of DirectoryServices.DirectoryEntry), Function(c) c.Name = "OU=Lyon")
        End Using
    End Sub
    <Fact>
    Public Sub PrintersAreAddedAndDeletedOnlyWhenNoAccountHoldsThemAndTheyHaveNoMembers()
        Using form As Form = StartManager()
            Tree(form).SelectedNode = Node(form, "Paris")
            ' Setting chkDisabled to True makes the new printer start disabled, which the node's
            ' image key then shows.
            Click(form, "AddPrinter_Click", Fill("txtServer", "printsrv2", "txtShare", "PAR-2", "txtDescription", "Paris 2", "chkDisabled", True))
            Dim added As TreeNode = Node(form, "Paris", "Paris 2")
            Assert.Equal("DisablePrinter", added.ImageKey)
            ' The node's Name carries text before the DN, so the DN is cut from the first "CN=",
            ' matched regardless of case.
            Dim dn As String = added.Name.Substring(added.Name.IndexOf("CN=", StringComparison.OrdinalIgnoreCase))
            ' The regex is case-sensitive. The group's RDN is written as lower-case "cn=",
            ' followed by server, share and three upper-case letters, for example
            ' cn=printsrv2-PAR-2-QXZ.
            Assert.Matches("^cn=printsrv2-PAR-2-[A-Z]{3},", dn)
            ' Each key is read from the group's info attribute with a trailing colon. AutoConnect
            ' and DefaultPrinter, which Fill left untouched, come out False, and Disabled comes
            ' out True from the check box.
            Assert.Equal("Paris 2|printsrv2|PAR-2|False|False|True",
                         String.Join("|", {"Description", "PrintServer", "Share", "AutoConnect", "DefaultPrinter", "Disabled"}.Select(Function(k) Invoke(Module_("PopulatePrinters", Manager), "GetValue", Value(dn, "info"), k & ":"))))
            'A user domain that cannot be searched keeps the printer
            Tree(form).SelectedNode = added
            UseSettings(True, "Settings/Admin/UserAccountDomains", "nosuch.invalid")
            Assert.StartsWith("Printer in Use", Click(form, "DeletePrinter_Click", Answer(DialogResult.Yes)).Last())
            ' The unsearchable domain is dropped again, so the remaining refusals come from the
            ' printers' own state.
            UseSettings(True)
            Tree(form).SelectedNode = Node(form, "London", "London Main")
            ' London Main is named in account comments, so it is refused as in use.
            Assert.StartsWith("Printer in Use", Click(form, "DeletePrinter_Click", Answer(DialogResult.Yes)).Last())
            Using group As DirectoryServices.DirectoryEntry = Entry(dn)
                ' Making a computer a member of the new group produces the other refusal:
                ' membership, which is separate from account comments naming the GUID.
                group.Properties("member").Value = ComputerDn
                group.CommitChanges()
            End Using
            Tree(form).SelectedNode = added
            Assert.StartsWith("Group Not Empty", Click(form, "DeletePrinter_Click", Answer(DialogResult.Yes)).Last())
            Using group As DirectoryServices.DirectoryEntry = Entry(dn)
                ' Membership is cleared so the final delete can proceed.
                group.Properties("member").Clear()
                group.CommitChanges()
            End Using
            Assert.Single(Click(form, "DeletePrinter_Click", Answer(DialogResult.Yes)))
            Assert.Equal("Printer Deleted.", Status(form).Text)
            Assert.DoesNotContain("Paris 2", Node(form, "Paris").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        End Using
        Using paris As DirectoryServices.DirectoryEntry = Entry("OU=Paris," & Printers)
            ' Only the seeded Paris 1 group remains under Paris.
            Assert.Equal({"CN=PRN-PAR-1"}, paris.Children.Cast(Of DirectoryServices.DirectoryEntry).Select(Function(c) c.Name))
        End Using
    End Sub

    <Fact>
    Public Sub PrinterDetailsShowAndSaveTheGroupsSettingsKeepingItsDefaultMark()
        KeepingDirectory(Sub()
                             Using form As Form = StartManager()
                                 Tree(form).SelectedNode = Node(form, "London", "Floor1", "London Floor 1 A")
                                 Dim shown As String = Nothing
                                 ' The handler first records what the details dialog shows. It
                                 ' then hands the dialog to Fill, which changes only the
                                 ' description and presses OK.
                                 Click(form, "GetDetails_Click", Function(dialog)
                                                                     shown = String.Join("|", {"txtDescription", "txtPrintServer", "txtShare", "chkReconnect", "chkDisabled"}.Select(
                                                                         Function(c) If(TypeOf Member(dialog, c) Is CheckBox, CStr(DirectCast(Member(dialog, c), CheckBox).Checked), DirectCast(Member(dialog, c), Control).Text)))
                                                                     Return Fill("txtDescription", "London Floor 1 Colour")(dialog)
                                                                 End Function)
                                 Assert.Equal("London Floor 1 A|printsrv1|LON-F1-A|True|False", shown)
                                 ' Saving renames the tree node to the new description.
                                 Assert.Equal("London Floor 1 Colour", Tree(form).SelectedNode.Text)
                             End Using
                             Dim info As String = Value("CN=PRN-LON-F1-A," & Floor1, "info")
                             Assert.Contains("Description:London Floor 1 Colour" & vbCrLf, info)
                             ' The new description is saved without losing the group's
                             ' DefaultPrinter:True line. Every setting line ends with CRLF.
                             Assert.Contains("DefaultPrinter:True" & vbCrLf, info)
                         End Sub)
        ' A group with only a sAMAccountName appears in the tree as "Invalid Values". Saving its
        ' details writes a fresh info whose first three lines are Description, PrintServer and
        ' Share, in that order.
        WithChild("OU=Paris," & Printers, "CN=PRN-PAR-NEW", "group", {"sAMAccountName", "PRN-PAR-NEW"}, Sub()
            Using form As Form = StartManager()
                Tree(form).SelectedNode = Node(form, "Paris", "Invalid Values")
                Assert.Empty(Click(form, "GetDetails_Click", Fill("txtDescription", "Paris 2", "txtPrintServer", "printsrv2", "txtShare", "PAR-2")))
            End Using
            Assert.StartsWith("Description:Paris 2" & vbCrLf & "PrintServer:printsrv2" & vbCrLf & "Share:PAR-2" & vbCrLf, Value("CN=PRN-PAR-NEW,OU=Paris," & Printers, "info"))
        End Sub)
    End Sub

    <Fact>
    Public Sub DisablingTogglesAndALocationsDefaultPrinterIsItsOnlyOne()
        KeepingDirectory(Sub()
                             'Settings separated by a one-character GroupDelimiter
                             Dim paris As String = "CN=PRN-PAR-1,OU=Paris," & Printers
                             Using group As DirectoryServices.DirectoryEntry = Entry(paris)
                                 ' The trailing empty string makes the value end with a tab too,
                                 ' so Disabled:False sits between two tabs like the other
                                 ' settings.
                                 group.Properties("info").Value = String.Join(vbTab, "Description:Paris 1", "PrintServer:printsrv2", "Share:PAR-1", "Disabled:False", "")
                                 group.CommitChanges()
                             End Using
                             ' The delimiter setting is given as the text "vbTAB". The check below
                             ' shows it is applied as a tab character.
                             Using form As Form = StartManager("Settings/Admin/GroupDelimiter", "vbTAB")
                                 Tree(form).SelectedNode = Node(form, "Paris", "Paris 1")
                                 Click(form, "DisablePrinter_Click")
                             End Using
                             ' The toggle rewrites Disabled in place and keeps the tab delimiters
                             ' on both sides.
                             Assert.Contains(vbTab & "Disabled:True" & vbTab, Value(paris, "info"))
                             Using form As Form = StartManager()
                                 Dim b As TreeNode = Node(form, "London", "Floor1", "London Floor 1 B")
                                 Tree(form).SelectedNode = b
                                 ' Each click flips the setting: False to True here, then back to
                                 ' False.
                                 Click(form, "DisablePrinter_Click")
                                 Assert.Contains("Disabled:True", Value("CN=PRN-LON-F1-B," & Floor1, "info"))
                                 Click(form, "DisablePrinter_Click")
                                 Assert.Contains("Disabled:False", Value("CN=PRN-LON-F1-B," & Floor1, "info"))
                                 ' Floor 1 A held the default before this click. Afterwards B
                                 ' carries the DefaultPrinter image and info line, while A reverts
                                 ' to Printer and DefaultPrinter:False, so the location keeps a
                                 ' single default.
                                 Click(form, "SetDefaultPrinterToolStripMenuItem_Click")
                                 Assert.Equal("DefaultPrinter", b.ImageKey)
                                 Assert.Equal("Printer", Node(form, "London", "Floor1", "London Floor 1 A").ImageKey)
                             End Using
                             Assert.Contains("DefaultPrinter:True", Value("CN=PRN-LON-F1-B," & Floor1, "info"))
                             Assert.Contains("DefaultPrinter:False", Value("CN=PRN-LON-F1-A," & Floor1, "info"))
                         End Sub)
        WithChild("OU=Paris," & Printers, "CN=PRN-PAR-NEW", "group", {"sAMAccountName", "PRN-PAR-NEW"}, Sub()
            Using form As Form = StartManager()
                Tree(form).SelectedNode = Node(form, "Paris", "Invalid Values")
                ' For a group without settings, DisablePrinter shows no message.
                Assert.Empty(Click(form, "DisablePrinter_Click"))
            End Using
            ' Its info is then exactly one line, Disabled:False followed by CRLF.
            Assert.Equal("Disabled:False" & vbCrLf, Value("CN=PRN-PAR-NEW,OU=Paris," & Printers, "info"))
        End Sub)
    End Sub

    <Fact>
    Public Sub ServiceDeskChangesTheSearchedUsersPrinters()
        KeepingDirectory(Sub()
                             Using form As Form = StartManager()
                                 ' The service desk buttons act on the account the search found,
                                 ' here the current user.
                                 SearchServiceDesk(form, "User", Environment.UserName)
                                 Check(form, "HelpDPrinters", "Paris 1")
                                 Click(form, "btnRemove_Click")
                                 Assert.Equal(LondonMain, Value(UserDn, "comment"))
                                 Check(form, "HelpDPrinters", "London Main")
                                 ' Setting the checked London Main as default upper-cases its
                                 ' GUID.
                                 Click(form, "btnSetHDDefault_Click")
                                 Assert.Equal(LondonMain.ToUpper(), Value(UserDn, "comment"))
                                 Tree(form).SelectedNode = Node(form, "London", "Floor1", "London Floor 1 B")
                                 ' Connecting from the tree appends Floor 1 B after the
                                 ' upper-cased default.
                                 Click(form, "ConnectUser_Click")
                                 Assert.Equal(LondonMain.ToUpper() & "|" & Floor1B, Value(UserDn, "comment"))
                                 ' Cancel leaves the attribute in place. OK then clears it to no
                                 ' value.
                                 Click(form, "btnClearAtt_Click", Answer(DialogResult.Cancel))
                                 Assert.NotNull(Value(UserDn, "comment"))
                                 Click(form, "btnClearAtt_Click", Answer(DialogResult.OK))
                                 Assert.Equal("User Attribute Cleared.", Status(form).Text)
                                 Assert.Null(Value(UserDn, "comment"))
                                 ' Searching for a computer that does not exist means the connect
                                 ' click must not list the printer.
                                 SearchServiceDesk(form, "Computer", "no-such-pc")
                                 Click(form, "ConnectComputer_Click")
                                 Assert.DoesNotContain("London Floor 1 B [Printer]", Items(form, "HelpDPrinters"))
                             End Using
                         End Sub)
    End Sub

    <Fact>
    Public Sub ServiceDeskSetsTheSearchedComputersLocationAndClearsIt()
        KeepingDirectory(Sub()
                             Using form As Form = StartManager()
                                 SearchServiceDesk(form, "Computer", Environment.MachineName)
                                 Tree(form).SelectedNode = Node(form, "Paris")
                                 ' The selected OU's GUID is stored on the searched computer. The
                                 ' text box shows the location's name without the trailing space
                                 ' the main status label has.
                                 Click(form, "SetLocation_Click")
                                 Assert.Equal(GuidOf("OU=Paris," & Printers), Value(ComputerDn, "location"))
                                 Assert.Equal("Paris", DirectCast(Member(form, "txtHDLocation"), TextBox).Text)
                                 ' Clearing with OK removes both the comment and the location from
                                 ' the computer.
                                 Click(form, "btnClearAtt_Click", Answer(DialogResult.OK))
                                 Assert.Equal("PC Attributes Cleared.", Status(form).Text)
                             End Using
                             Assert.Null(Value(ComputerDn, "comment"))
                             Assert.Null(Value(ComputerDn, "location"))
                         End Sub)
    End Sub

    <Fact>
    Public Sub AdminTasksRemoveThePrinterOrLocationFromTheCheckedRows()
        'A second computer holding London Main, of which only the row is checked
        Const Other As String = "CN=PCB,CN=Computers,DC=corp,DC=example"
        ' PCB holds London Main in its comment, as the account computer does.
        WithChild("CN=Computers,DC=corp,DC=example", "CN=PCB", "computer", {"sAMAccountName", "PCB$", "comment", LondonMain}, Sub()
            KeepingDirectory(Sub()
                                 Using form As Form = StartManager()
                                     Dim grid As DataGridView = DirectCast(Member(form, "DataGridView1"), DataGridView)
                                     ' Each pass sets the search type, picks the tree node,
                                     ' searches and selects every row. It then removes the printer
                                     ' from users or the location from computers, and expects the
                                     ' first row's third cell in green.
                                     For Each search As String() In {New String() {"Users", "London", "London Main"}, New String() {"Computers", "London", "Floor1"}}
                                         DirectCast(Member(form, "ComboBox3"), ComboBox).Text = search(0)
                                         Tree(form).SelectedNode = Node(form, search(1), search(2))
                                         Click(form, "Button1_Click")
                                         Click(form, "btnSelectAll_Click")
                                         Click(form, If(search(0) = "Users", "btnRemovePrinter_Click", "btnRemoveSite_Click"), Answer(DialogResult.OK))
                                         Assert.Equal(Drawing.Color.Green, grid.Rows(0).Cells(2).Style.ForeColor)
                                     Next
                                     ' ComboBox3 still says Computers from the last pass, so this
                                     ' search lists the computers holding London Main.
                                     Tree(form).SelectedNode = Node(form, "London", "London Main")
                                     Click(form, "Button1_Click")
                                     ' Only PCB's row is ticked: cell 2 holds the computer name
                                     ' and cell 0 the check box.
                                     grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(2).Value) = "PCB").Cells(0).Value = True
                                     Click(form, "btnRemovePrinter_Click", Answer(DialogResult.OK))
                                 End Using
                                 ' The user lost London Main and keeps Paris 1. The computer lost
                                 ' its location but kept London Main because its row was not
                                 ' ticked, and PCB has no comment left.
                                 Assert.Equal(Paris1.ToUpper(), Value(UserDn, "comment"))
                                 Assert.Null(Value(ComputerDn, "location"))
                                 Assert.Equal(LondonMain, Value(ComputerDn, "comment"))
                                 Assert.Null(Value(Other, "comment"))
                             End Sub)
        End Sub)
    End Sub

    <Fact>
    Public Sub PrinterSettingsAreWrittenBackToTheConfiguredAttribute()
        UseDirectory()
        Dim globals As Type = Module_("GlobalVar", Manager)
        Dim path As String = "LDAP://CN=PRN-PAR-1,OU=Paris,OU=Printers,DC=corp,DC=example"
        Using group As DirectoryServices.DirectoryEntry = Entry(path.Substring("LDAP://".Length))
            group.Properties("adminDescription").Value = "Description:Paris 1" & vbCrLf & "Disabled:False" & vbCrLf
            group.CommitChanges()
        End Using
        ' Pointing GlobalVar's shared GroupProperty at adminDescription makes WriteValue write the
        ' settings there instead of info.
        globals.GetField("GroupProperty", BindingFlags.Static Or BindingFlags.Public).SetValue(Nothing, "adminDescription")
        Try
            ' WriteValue takes the full LDAP path, a key and a value, and reports success as a
            ' Boolean.
            Assert.True(CBool(Invoke(Module_("PopulatePrinters", Manager), "WriteValue", path, "Disabled", "True")))
        Finally
            ' The field is reset in Finally, so a failed write cannot leave later tests using
            ' adminDescription.
            globals.GetField("GroupProperty", BindingFlags.Static Or BindingFlags.Public).SetValue(Nothing, "info")
        End Try
        Using group As New System.DirectoryServices.DirectoryEntry(path)
            Assert.Contains("Disabled:True", CStr(group.Properties("adminDescription").Value))
            ' Only adminDescription changed; info still reads Disabled:False.
            Assert.Contains("Disabled:False", CStr(group.Properties("info").Value))
        End Using
    End Sub
End Class
