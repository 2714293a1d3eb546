''' <summary>
''' Checks the printer manager's read-only directory views by starting its main form, driving
''' handlers by name and comparing tree nodes, list items, status text and grid cells against fixed
''' London and Paris locations and their printers. Some runs pass StartManager a setting path and a
''' value to change for that run. Handlers that open a dialog get a callback that fills the dialog
''' in and closes it. Click's result is checked to be empty or to hold a single item.
''' </summary>
Public Class DirectoryReadTests

    <Fact>
    Public Sub StartShowsLocationsPrintersAndLocationAndRefreshReloadsThem()
        Using form As Form = StartManager()
            ' The same checks run after start and again after btnRefresh_Click, so refresh has to
            ' rebuild the location tree and both printer lists rather than add to them; locations
            ' are sorted before comparing, but the user list must keep Paris 1 ahead of London
            ' Main.
            For Each pass As String In {"start", "btnRefresh_Click"}
                If pass <> "start" Then Click(form, pass)
                Assert.Equal({"London", "Paris"}, Tree(form).Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).OrderBy(Function(t) t))
                Assert.Equal({"Paris 1 [DefaultPrinter]", "London Main [Printer]"}, Items(form, "lbUserPrinters"))
                Assert.Equal({"London Main [Printer]"}, Items(form, "lbCompPrinters"))
            Next
            ' The status label shows only the last location level, Floor1 with a trailing space,
            ' and its tooltip shows the full path London/Floor1.
            Assert.Equal("Floor1 ", Status(form, "StatusLabel1").Text)
            Assert.Equal("London/Floor1", Status(form, "StatusLabel1").ToolTipText)
        End Using
        'A root node without a domain part: the domain itself
        Using form As Form = StartManager("Settings/Admin/RootNode", "LDAP://corp.example")
            ' Starting at the bare domain, the first tree level has to include the Printers
            ' container.
            Assert.Contains("Printers", Tree(form).Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        End Using
    End Sub

    <Fact>
    Public Sub ExpandingALocationLoadsItsLocationsAndPrintersDisabledOnesForAdminsOnly()
        Using form As Form = StartManager()
            ' Children of a location are compared unsorted: the sub-location Floor1 comes before
            ' the printer London Main.
            Assert.Equal({"Floor1", "London Main"}, Node(form, "London").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            ' ImageKey marks default, plain and disabled printers, and in this first run the
            ' disabled printer Off is listed.
            Assert.Equal({"London Floor 1 A [DefaultPrinter]", "London Floor 1 B [Printer]", "London Floor 1 Off [DisablePrinter]"},
                         Node(form, "London", "Floor1").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text & " [" & n.ImageKey & "]").OrderBy(Function(t) t))
        End Using
        ' The admin group setting is held encrypted, so the test encrypts a group name that does
        ' not exist with FrmMain's WriteEncrypt and starts with that; as a non-admin the user no
        ' longer sees the disabled printer.
        Dim group As String = CStr(Invoke(NewForm(Manager, "FrmMain"), "WriteEncrypt", [Enum].Parse(Module_("EncryptItem", Manager), "AdminGroup"), "no-such-group"))
        Using form As Form = StartManager("Settings/Admin/AdminGroup", group)
            Assert.Equal({"London Floor 1 A", "London Floor 1 B"}, Node(form, "London", "Floor1").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).OrderBy(Function(t) t))
        End Using
    End Sub

    <Fact>
    Public Sub ToolbarSearchSelectsTheMatchOrOffersAllAndHomeGoesToThisComputersLocation()
        'A printer directly under the root location
        WithChild("OU=Printers,DC=corp,DC=example", "CN=PRN-LOBBY", "group", {"sAMAccountName", "PRN-LOBBY", "info", "Description:Lobby Colour" & vbCrLf & "PrintServer:printsrv1" & vbCrLf & "Share:LOBBY" & vbCrLf}, Sub()
            Using form As Form = StartManager()
                DirectCast(Member(form, "SearchText"), ToolStripTextBox).Text = "PAR-1"
                Click(form, "btnsearchp_Click")
                Assert.Equal("Paris 1", Tree(form).SelectedNode.Text)
                ' A partial name with three matches opens a chooser; the callback records its
                ' ListBox1 items, picks the one starting LON-F1-B and presses OK, and the tree
                ' must then select London Floor 1 B.
                DirectCast(Member(form, "SearchText"), ToolStripTextBox).Text = "LON-F1"
                Dim offered As String() = Nothing
                Click(form, "btnsearchp_Click", Function(dialog)
                                                    Dim list As ListBox = DirectCast(Member(dialog, "ListBox1"), ListBox)
                                                    offered = list.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray()
                                                    list.SelectedIndex = Array.FindIndex(offered, Function(i) i.StartsWith("LON-F1-B"))
                                                    Invoke(dialog, "OK_Button_Click", dialog, EventArgs.Empty)
                                                    Return DialogResult.OK
                                                End Function)
                Assert.Equal(3, offered.Length)
                Assert.Equal("London Floor 1 B", Tree(form).SelectedNode.Text)
                ' The printer directly under the root location must be found with an empty Click
                ' result, and the form's cursor must be Default again afterwards.
                DirectCast(Member(form, "SearchText"), ToolStripTextBox).Text = "Lobby"
                Assert.Empty(Click(form, "btnsearchp_Click"))
                Assert.Equal(Cursors.Default, form.Cursor)
                'Home with the tree scrolled down to a location below the root
                Tree(form).SelectedNode = Tree(form).Nodes(0)
                Tree(form).TopNode = Node(form, "Paris")
                Assert.Equal("Paris", Tree(form).TopNode.Text)
                ' Home must select this computer's location, Floor1 under London, even with the
                ' root selected and Paris scrolled to the top.
                Click(form, "btnHome_Click")
                Assert.Equal("Floor1", Tree(form).SelectedNode.Text)
                Assert.Equal("London", Tree(form).SelectedNode.Parent.Text)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub ServiceDeskSearchListsAUsersOrComputersPrintersAndLocation()
        Using form As Form = StartManager()
            Dim location As TextBox = DirectCast(Member(form, "txtHDLocation"), TextBox)
            ' A user search lists both printers (sorted for the check), and a computer search
            ' lists its one printer and fills the location; names that match nothing put the Not
            ' Found text for their kind in the location box.
            SearchServiceDesk(form, "User", Environment.UserName)
            Assert.Equal({"London Main [Printer]", "Paris 1 [DefaultPrinter]"}, Items(form, "HelpDPrinters").OrderBy(Function(t) t))
            SearchServiceDesk(form, "Computer", Environment.MachineName)
            Assert.Equal({"London Main [Printer]"}, Items(form, "HelpDPrinters"))
            Assert.Equal("London/Floor1", location.Text)
            SearchServiceDesk(form, "Computer", "no-such-pc")
            Assert.Equal("Computer Not Found.", location.Text)
            SearchServiceDesk(form, "User", "no-such-user")
            Assert.Equal("User Not Found.", location.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AdminTasksFindHoldersOfAPrinterAndComputersAtALocationAndExportThem()
        Using form As Form = StartManager()
            Dim grid As DataGridView = DirectCast(Member(form, "DataGridView1"), DataGridView)
            ' rows reads column index 2 of every grid row, sorted, which must hold the user or
            ' computer name.
            Dim rows As Func(Of String()) = Function() grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)).OrderBy(Function(t) t).ToArray()
            ' Button1 lists holders of the selected tree node, of the kind set in ComboBox3: users
            ' of a printer first, then computers at a location.
            DirectCast(Member(form, "ComboBox3"), ComboBox).Text = "Users"
            Tree(form).SelectedNode = Node(form, "London", "London Main")
            Click(form, "Button1_Click")
            Assert.Equal({Environment.UserName}, rows())
            DirectCast(Member(form, "ComboBox3"), ComboBox).Text = "Computers"
            Tree(form).SelectedNode = Node(form, "London", "Floor1")
            Click(form, "Button1_Click")
            Assert.Equal({Environment.MachineName}, rows())
            ' Column 0 is the check box that select-all sets and clear-all clears.
            Click(form, "btnSelectAll_Click")
            Assert.True(CBool(grid.Rows(0).Cells(0).Value))
            Click(form, "brnClearAll_Click")
            Assert.False(CBool(grid.Rows(0).Cells(0).Value))
            Dim export As String = Path.Combine(Path.GetTempPath(), "pcm-export-" & Guid.NewGuid().ToString("N") & ".txt")
            ' The callback types the temp file name into the save dialog's chooser and clicks its
            ' save button; line index 1 of the file must then be the computer name and the column
            ' 3 value, each followed by a tab.
            Click(form, "btnExport_Click", Function(dialog)
                                               Dim chooser As Object = Member(dialog, "owner")
                                               DirectCast(Member(chooser, "fileNameComboBox"), ComboBox).Text = export
                                               DirectCast(Member(chooser, "openSaveButton"), Button).PerformClick()
                                               Return DialogResult.OK
                                           End Function)
            Assert.Equal(Environment.MachineName & vbTab & grid.Rows(0).Cells(3).Value & vbTab, File.ReadAllLines(export)(1))
            'A printer deleted since the tree loaded finds no one
            DirectCast(Member(form, "ComboBox3"), ComboBox).Text = "Users"
            Tree(form).SelectedNode = Gone(Node(form, "Paris"), "CN=PRN-GONE", "Printer")
            ' On that node Button1 must give exactly one item in Click's result and leave the grid
            ' empty.
            Assert.Single(Click(form, "Button1_Click"))
            Assert.Empty(rows())
        End Using
    End Sub

    <Fact>
    Public Sub AttributeDropDownsOfferTheSchemasSingleValuedStrings()
        Using form As Form = StartManager()
            For Each converter As String In {"clsADAttributes", "clsComputerAttributes"}
                ' Each converter is created by reflection and asked for its standard values with
                ' no context; comment, a single-valued string, must be offered, and the
                ' multi-valued memberOf must not be.
                Dim offered = DirectCast(Activator.CreateInstance(Module_(converter, Manager)), ComponentModel.TypeConverter).GetStandardValues(Nothing).Cast(Of String)()
                Assert.Contains("comment", offered)
                Assert.DoesNotContain("memberOf", offered)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ConnectPrinterReachesTheSpoolerBehindTheLicence()
        Dim store As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "printer-connections.txt")
        File.Delete(store)
        Using form As Form = StartManager()
            Tree(form).SelectedNode = Node(form, "Paris", "Paris 1")
            For Each menu As String In {"ConnectPrinter_Click", "ConnectPrinterToolStripMenuItem_Click"}
                ' The status text is cleared before each handler, so the second check cannot pass
                ' on the first handler's text.
                Status(form).Text = ""
                Assert.Empty(Click(form, menu))
                Assert.Equal("Printer Connected", Status(form).Text)
            Next
        End Using
        Assert.False(File.Exists(store))
    End Sub
End Class
