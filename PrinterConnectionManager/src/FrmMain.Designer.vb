Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnDefault = New System.Windows.Forms.Button()
        Me.btnDisconnect = New System.Windows.Forms.Button()
        Me.lbUserPrinters = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lbCompPrinters = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lbAllPrinters = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnSetHDDefault = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.btnClearAtt = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtHDLocation = New System.Windows.Forms.TextBox()
        Me.HelpDPrinters = New System.Windows.Forms.ListView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.txtSearchName = New System.Windows.Forms.TextBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.brnClearAll = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.btnRemoveSite = New System.Windows.Forms.Button()
        Me.btnRemovePrinter = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TxtNumberPCs = New System.Windows.Forms.TextBox()
        Me.btnLicense = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TxtLicenseKey = New System.Windows.Forms.TextBox()
        Me.txtLicenseName = New System.Windows.Forms.TextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ConnectPrinter = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ConnectUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectComputer = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SetLocation = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddPrinter = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeletePrinter = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.DisablePrinter = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetDefaultPrinterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetDetails = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddLocation = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteLocation = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.StdUserMenuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectPrinterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AssignPrinterToUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AssignPrinterToComputerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetLocationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnApplySettings = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnHome = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SearchText = New System.Windows.Forms.ToolStripTextBox()
        Me.btnsearchp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "ROOT")
        Me.ImageList1.Images.SetKeyName(1, "OU")
        Me.ImageList1.Images.SetKeyName(2, "Printer")
        Me.ImageList1.Images.SetKeyName(3, "DisablePrinter")
        Me.ImageList1.Images.SetKeyName(4, "DefaultPrinter")
        Me.ImageList1.Images.SetKeyName(5, "Exit")
        Me.ImageList1.Images.SetKeyName(6, "Refresh")
        Me.ImageList1.Images.SetKeyName(7, "Save")
        Me.ImageList1.Images.SetKeyName(8, "Delete")
        Me.ImageList1.Images.SetKeyName(9, "DisabledDefaultPrinter")
        Me.ImageList1.Images.SetKeyName(10, "Search")
        Me.ImageList1.Images.SetKeyName(11, "Blank")
        Me.ImageList1.Images.SetKeyName(12, "User")
        Me.ImageList1.Images.SetKeyName(13, "Computer")
        '
        'TreeView1
        '
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.Location = New System.Drawing.Point(12, 27)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(282, 440)
        Me.TreeView1.TabIndex = 7
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(300, 27)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(545, 440)
        Me.TabControl1.TabIndex = 8
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnDefault)
        Me.TabPage1.Controls.Add(Me.btnDisconnect)
        Me.TabPage1.Controls.Add(Me.lbUserPrinters)
        Me.TabPage1.Controls.Add(Me.lbCompPrinters)
        Me.TabPage1.Controls.Add(Me.lbAllPrinters)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(537, 414)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "User & Computer Printers"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnDefault
        '
        Me.btnDefault.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDefault.ImageKey = "DefaultPrinter"
        Me.btnDefault.ImageList = Me.ImageList1
        Me.btnDefault.Location = New System.Drawing.Point(225, 231)
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.Size = New System.Drawing.Size(146, 29)
        Me.btnDefault.TabIndex = 16
        Me.btnDefault.Text = "Set Default Printer"
        Me.ToolTip1.SetToolTip(Me.btnDefault, "Sets/UnSets Default Printer")
        Me.btnDefault.UseVisualStyleBackColor = True
        '
        'btnDisconnect
        '
        Me.btnDisconnect.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDisconnect.ImageKey = "Delete"
        Me.btnDisconnect.ImageList = Me.ImageList1
        Me.btnDisconnect.Location = New System.Drawing.Point(29, 231)
        Me.btnDisconnect.Name = "btnDisconnect"
        Me.btnDisconnect.Size = New System.Drawing.Size(172, 29)
        Me.btnDisconnect.TabIndex = 15
        Me.btnDisconnect.Text = "Remove Selected Printers"
        Me.ToolTip1.SetToolTip(Me.btnDisconnect, "Removes the Printers that have been selected." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Checkbox has tick)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.btnDisconnect.UseVisualStyleBackColor = True
        '
        'lbUserPrinters
        '
        Me.lbUserPrinters.CheckBoxes = True
        Me.lbUserPrinters.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader5})
        Me.lbUserPrinters.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lbUserPrinters.Location = New System.Drawing.Point(29, 24)
        Me.lbUserPrinters.Name = "lbUserPrinters"
        Me.lbUserPrinters.Size = New System.Drawing.Size(464, 88)
        Me.lbUserPrinters.SmallImageList = Me.ImageList1
        Me.lbUserPrinters.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.lbUserPrinters, "These Printers Roam with the user")
        Me.lbUserPrinters.UseCompatibleStateImageBehavior = False
        Me.lbUserPrinters.View = System.Windows.Forms.View.Details
        '
        'lbCompPrinters
        '
        Me.lbCompPrinters.CheckBoxes = True
        Me.lbCompPrinters.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader4})
        Me.lbCompPrinters.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lbCompPrinters.Location = New System.Drawing.Point(29, 135)
        Me.lbCompPrinters.Name = "lbCompPrinters"
        Me.lbCompPrinters.Size = New System.Drawing.Size(464, 90)
        Me.lbCompPrinters.SmallImageList = Me.ImageList1
        Me.lbCompPrinters.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.lbCompPrinters, "All User who logon to this PC get these printers")
        Me.lbCompPrinters.UseCompatibleStateImageBehavior = False
        Me.lbCompPrinters.View = System.Windows.Forms.View.Details
        '
        'lbAllPrinters
        '
        Me.lbAllPrinters.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lbAllPrinters.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lbAllPrinters.Location = New System.Drawing.Point(29, 282)
        Me.lbAllPrinters.MultiSelect = False
        Me.lbAllPrinters.Name = "lbAllPrinters"
        Me.lbAllPrinters.ShowItemToolTips = True
        Me.lbAllPrinters.Size = New System.Drawing.Size(464, 111)
        Me.lbAllPrinters.SmallImageList = Me.ImageList1
        Me.lbAllPrinters.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lbAllPrinters.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.lbAllPrinters, "All Printers available on this PC")
        Me.lbAllPrinters.UseCompatibleStateImageBehavior = False
        Me.lbAllPrinters.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 460
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(26, 266)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(119, 13)
        Me.Label13.TabIndex = 11
        Me.Label13.Text = "All Printers on Computer"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "User Printers"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 119)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Computer Printers"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnSetHDDefault)
        Me.TabPage2.Controls.Add(Me.btnRemove)
        Me.TabPage2.Controls.Add(Me.Label21)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.ComboBox1)
        Me.TabPage2.Controls.Add(Me.btnClearAtt)
        Me.TabPage2.Controls.Add(Me.Label20)
        Me.TabPage2.Controls.Add(Me.txtHDLocation)
        Me.TabPage2.Controls.Add(Me.HelpDPrinters)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.btnSearch)
        Me.TabPage2.Controls.Add(Me.txtSearchName)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(537, 414)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Service Desk"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'btnSetHDDefault
        '
        Me.btnSetHDDefault.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSetHDDefault.ImageKey = "DefaultPrinter"
        Me.btnSetHDDefault.ImageList = Me.ImageList1
        Me.btnSetHDDefault.Location = New System.Drawing.Point(338, 227)
        Me.btnSetHDDefault.Name = "btnSetHDDefault"
        Me.btnSetHDDefault.Size = New System.Drawing.Size(152, 28)
        Me.btnSetHDDefault.TabIndex = 13
        Me.btnSetHDDefault.Text = "Set Default printer"
        Me.ToolTip1.SetToolTip(Me.btnSetHDDefault, "Set Default Printer")
        Me.btnSetHDDefault.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRemove.ImageKey = "Delete"
        Me.btnRemove.ImageList = Me.ImageList1
        Me.btnRemove.Location = New System.Drawing.Point(338, 260)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(152, 28)
        Me.btnRemove.TabIndex = 12
        Me.btnRemove.Text = "Remove Selected Printers"
        Me.btnRemove.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnRemove, "Remove Prnters")
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(33, 117)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(45, 13)
        Me.Label21.TabIndex = 11
        Me.Label21.Text = "Printers:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(33, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Select:"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"User", "Computer"})
        Me.ComboBox1.Location = New System.Drawing.Point(33, 77)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(79, 21)
        Me.ComboBox1.TabIndex = 9
        '
        'btnClearAtt
        '
        Me.btnClearAtt.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearAtt.ImageKey = "Blank"
        Me.btnClearAtt.ImageList = Me.ImageList1
        Me.btnClearAtt.Location = New System.Drawing.Point(338, 293)
        Me.btnClearAtt.Name = "btnClearAtt"
        Me.btnClearAtt.Size = New System.Drawing.Size(152, 28)
        Me.btnClearAtt.TabIndex = 8
        Me.btnClearAtt.Text = "Clear Settings"
        Me.ToolTip1.SetToolTip(Me.btnClearAtt, "Clear Active Directory Attribute")
        Me.btnClearAtt.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(38, 335)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(51, 13)
        Me.Label20.TabIndex = 7
        Me.Label20.Text = "Location:"
        '
        'txtHDLocation
        '
        Me.txtHDLocation.Enabled = False
        Me.txtHDLocation.Location = New System.Drawing.Point(36, 351)
        Me.txtHDLocation.Name = "txtHDLocation"
        Me.txtHDLocation.ReadOnly = True
        Me.txtHDLocation.Size = New System.Drawing.Size(295, 20)
        Me.txtHDLocation.TabIndex = 6
        '
        'HelpDPrinters
        '
        Me.HelpDPrinters.CheckBoxes = True
        Me.HelpDPrinters.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.HelpDPrinters.Location = New System.Drawing.Point(33, 133)
        Me.HelpDPrinters.Name = "HelpDPrinters"
        Me.HelpDPrinters.Size = New System.Drawing.Size(299, 188)
        Me.HelpDPrinters.SmallImageList = Me.ImageList1
        Me.HelpDPrinters.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.HelpDPrinters.TabIndex = 5
        Me.HelpDPrinters.UseCompatibleStateImageBehavior = False
        Me.HelpDPrinters.View = System.Windows.Forms.View.Details
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(124, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Name:"
        '
        'btnSearch
        '
        Me.btnSearch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSearch.ImageKey = "Search"
        Me.btnSearch.ImageList = Me.ImageList1
        Me.btnSearch.Location = New System.Drawing.Point(304, 73)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(69, 28)
        Me.btnSearch.TabIndex = 2
        Me.btnSearch.Text = "Search"
        Me.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnSearch, "Enter name of user/computer to search for")
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'txtSearchName
        '
        Me.txtSearchName.Location = New System.Drawing.Point(127, 77)
        Me.txtSearchName.Name = "txtSearchName"
        Me.txtSearchName.Size = New System.Drawing.Size(171, 20)
        Me.txtSearchName.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.PropertyGrid1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(537, 414)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Admin Setup"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid1.LineColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.PropertyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(537, 414)
        Me.PropertyGrid1.TabIndex = 19
        Me.PropertyGrid1.UseCompatibleTextRendering = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox8)
        Me.TabPage4.Controls.Add(Me.brnClearAll)
        Me.TabPage4.Controls.Add(Me.btnSelectAll)
        Me.TabPage4.Controls.Add(Me.btnRemoveSite)
        Me.TabPage4.Controls.Add(Me.btnRemovePrinter)
        Me.TabPage4.Controls.Add(Me.btnExport)
        Me.TabPage4.Controls.Add(Me.DataGridView1)
        Me.TabPage4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(537, 414)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Admin Tasks"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.ComboBox3)
        Me.GroupBox8.Controls.Add(Me.Button1)
        Me.GroupBox8.Location = New System.Drawing.Point(317, 348)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(214, 60)
        Me.GroupBox8.TabIndex = 26
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Search..."
        '
        'ComboBox3
        '
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Items.AddRange(New Object() {"", "Users", "Computers"})
        Me.ComboBox3.Location = New System.Drawing.Point(6, 25)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(115, 21)
        Me.ComboBox3.TabIndex = 26
        '
        'Button1
        '
        Me.Button1.Image = Global.PrinterConnectionManager.My.Resources.Resources.Search
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(128, 22)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(79, 24)
        Me.Button1.TabIndex = 25
        Me.Button1.Text = "Search..."
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = True
        '
        'brnClearAll
        '
        Me.brnClearAll.Image = Global.PrinterConnectionManager.My.Resources.Resources.Checkbox
        Me.brnClearAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.brnClearAll.Location = New System.Drawing.Point(84, 306)
        Me.brnClearAll.Name = "brnClearAll"
        Me.brnClearAll.Size = New System.Drawing.Size(75, 25)
        Me.brnClearAll.TabIndex = 22
        Me.brnClearAll.Text = "Clear All"
        Me.brnClearAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.brnClearAll.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Image = Global.PrinterConnectionManager.My.Resources.Resources.CheckboxChecked
        Me.btnSelectAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectAll.Location = New System.Drawing.Point(3, 306)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(75, 25)
        Me.btnSelectAll.TabIndex = 21
        Me.btnSelectAll.Text = "Select All"
        Me.btnSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnRemoveSite
        '
        Me.btnRemoveSite.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRemoveSite.ImageKey = "Delete"
        Me.btnRemoveSite.ImageList = Me.ImageList1
        Me.btnRemoveSite.Location = New System.Drawing.Point(9, 387)
        Me.btnRemoveSite.Name = "btnRemoveSite"
        Me.btnRemoveSite.Size = New System.Drawing.Size(121, 21)
        Me.btnRemoveSite.TabIndex = 20
        Me.btnRemoveSite.Text = "Remove Location"
        Me.btnRemoveSite.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnRemoveSite, "Remove Location From the Selected Computers")
        Me.btnRemoveSite.UseVisualStyleBackColor = True
        '
        'btnRemovePrinter
        '
        Me.btnRemovePrinter.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRemovePrinter.ImageKey = "Delete"
        Me.btnRemovePrinter.ImageList = Me.ImageList1
        Me.btnRemovePrinter.Location = New System.Drawing.Point(9, 360)
        Me.btnRemovePrinter.Name = "btnRemovePrinter"
        Me.btnRemovePrinter.Size = New System.Drawing.Size(121, 21)
        Me.btnRemovePrinter.TabIndex = 19
        Me.btnRemovePrinter.Text = "Remove Printer    "
        Me.btnRemovePrinter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnRemovePrinter, "Remove Printer From Selected Users/Computers")
        Me.btnRemovePrinter.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Image = Global.PrinterConnectionManager.My.Resources.Resources.Export
        Me.btnExport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExport.Location = New System.Drawing.Point(136, 387)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(121, 21)
        Me.btnExport.TabIndex = 18
        Me.btnExport.Text = "Export Results"
        Me.ToolTip1.SetToolTip(Me.btnExport, "Exports Search Results to Tab Delimited File")
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4})
        Me.DataGridView1.Location = New System.Drawing.Point(6, 6)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(525, 294)
        Me.DataGridView1.TabIndex = 1
        '
        'Column1
        '
        Me.Column1.HeaderText = ""
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column1.Width = 20
        '
        'Column2
        '
        Me.Column2.HeaderText = ""
        Me.Column2.Image = Global.PrinterConnectionManager.My.Resources.Resources.Search
        Me.Column2.Name = "Column2"
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column2.Width = 30
        '
        'Column3
        '
        Me.Column3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column3.FillWeight = 50.0!
        Me.Column3.HeaderText = "Name"
        Me.Column3.Name = "Column3"
        '
        'Column4
        '
        Me.Column4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column4.HeaderText = "ADS Path"
        Me.Column4.Name = "Column4"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.RichTextBox1)
        Me.TabPage5.Controls.Add(Me.GroupBox5)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(537, 414)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Register Software"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'RichTextBox1
        '
        Me.RichTextBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.RichTextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextBox1.Location = New System.Drawing.Point(21, 227)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.Size = New System.Drawing.Size(326, 159)
        Me.RichTextBox1.TabIndex = 4
        Me.RichTextBox1.Text = resources.GetString("RichTextBox1.Text")
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label23)
        Me.GroupBox5.Controls.Add(Me.Label22)
        Me.GroupBox5.Controls.Add(Me.TxtNumberPCs)
        Me.GroupBox5.Controls.Add(Me.btnLicense)
        Me.GroupBox5.Controls.Add(Me.txtResult)
        Me.GroupBox5.Controls.Add(Me.Label17)
        Me.GroupBox5.Controls.Add(Me.Label16)
        Me.GroupBox5.Controls.Add(Me.TxtLicenseKey)
        Me.GroupBox5.Controls.Add(Me.txtLicenseName)
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(21, 18)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(326, 179)
        Me.GroupBox5.TabIndex = 3
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Register Software"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(240, 77)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(80, 13)
        Me.Label23.TabIndex = 8
        Me.Label23.Text = "Number of PC's"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(24, 120)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(104, 13)
        Me.Label22.TabIndex = 7
        Me.Label22.Text = "Support Expiry Date:"
        '
        'TxtNumberPCs
        '
        Me.TxtNumberPCs.Location = New System.Drawing.Point(238, 93)
        Me.TxtNumberPCs.Name = "TxtNumberPCs"
        Me.TxtNumberPCs.Size = New System.Drawing.Size(69, 20)
        Me.TxtNumberPCs.TabIndex = 6
        '
        'btnLicense
        '
        Me.btnLicense.Location = New System.Drawing.Point(238, 134)
        Me.btnLicense.Name = "btnLicense"
        Me.btnLicense.Size = New System.Drawing.Size(69, 22)
        Me.btnLicense.TabIndex = 5
        Me.btnLicense.Text = "Enter"
        Me.btnLicense.UseVisualStyleBackColor = True
        '
        'txtResult
        '
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(24, 136)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(123, 20)
        Me.txtResult.TabIndex = 4
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(24, 80)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(65, 13)
        Me.Label17.TabIndex = 3
        Me.Label17.Text = "License Key"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(24, 34)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(74, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Domain Name"
        '
        'TxtLicenseKey
        '
        Me.TxtLicenseKey.Location = New System.Drawing.Point(24, 93)
        Me.TxtLicenseKey.Name = "TxtLicenseKey"
        Me.TxtLicenseKey.Size = New System.Drawing.Size(197, 20)
        Me.TxtLicenseKey.TabIndex = 1
        '
        'txtLicenseName
        '
        Me.txtLicenseName.Location = New System.Drawing.Point(24, 50)
        Me.txtLicenseName.Name = "txtLicenseName"
        Me.txtLicenseName.Size = New System.Drawing.Size(197, 20)
        Me.txtLicenseName.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConnectPrinter, Me.Separator1, Me.ConnectUser, Me.ConnectComputer, Me.Separator2, Me.SetLocation})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(219, 104)
        '
        'ConnectPrinter
        '
        Me.ConnectPrinter.Name = "ConnectPrinter"
        Me.ConnectPrinter.Size = New System.Drawing.Size(218, 22)
        Me.ConnectPrinter.Text = "Connect Printer"
        Me.ConnectPrinter.ToolTipText = "Will Connect Printer." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Setting will not be saved."
        Me.ConnectPrinter.Visible = False
        '
        'Separator1
        '
        Me.Separator1.Name = "Separator1"
        Me.Separator1.Size = New System.Drawing.Size(215, 6)
        '
        'ConnectUser
        '
        Me.ConnectUser.Name = "ConnectUser"
        Me.ConnectUser.Size = New System.Drawing.Size(218, 22)
        Me.ConnectUser.Text = "Assign Printer to User"
        Me.ConnectUser.ToolTipText = "Printer assigned to User." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Printer will follow User at ne" & _
    "xt login"
        '
        'ConnectComputer
        '
        Me.ConnectComputer.Name = "ConnectComputer"
        Me.ConnectComputer.Size = New System.Drawing.Size(218, 22)
        Me.ConnectComputer.Text = "Assign Printer to Computer"
        Me.ConnectComputer.ToolTipText = "Printer Assigned to Computer" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Logins to this Computer will ge" & _
    "t this Printer"
        '
        'Separator2
        '
        Me.Separator2.Name = "Separator2"
        Me.Separator2.Size = New System.Drawing.Size(215, 6)
        '
        'SetLocation
        '
        Me.SetLocation.Name = "SetLocation"
        Me.SetLocation.Size = New System.Drawing.Size(218, 22)
        Me.SetLocation.Text = "Set Location"
        Me.SetLocation.ToolTipText = "Will set the Location for this PC"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddPrinter, Me.DeletePrinter, Me.ToolStripSeparator4, Me.DisablePrinter, Me.SetDefaultPrinterToolStripMenuItem, Me.GetDetails, Me.ToolStripSeparator2, Me.AddLocation, Me.DeleteLocation, Me.ToolStripSeparator3, Me.StdUserMenuToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(170, 198)
        '
        'AddPrinter
        '
        Me.AddPrinter.Name = "AddPrinter"
        Me.AddPrinter.Size = New System.Drawing.Size(169, 22)
        Me.AddPrinter.Text = "Add Printer"
        '
        'DeletePrinter
        '
        Me.DeletePrinter.Name = "DeletePrinter"
        Me.DeletePrinter.Size = New System.Drawing.Size(169, 22)
        Me.DeletePrinter.Text = "Delete Printer"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(166, 6)
        '
        'DisablePrinter
        '
        Me.DisablePrinter.CheckOnClick = True
        Me.DisablePrinter.Name = "DisablePrinter"
        Me.DisablePrinter.Size = New System.Drawing.Size(169, 22)
        Me.DisablePrinter.Text = "Disable Printer"
        '
        'SetDefaultPrinterToolStripMenuItem
        '
        Me.SetDefaultPrinterToolStripMenuItem.CheckOnClick = True
        Me.SetDefaultPrinterToolStripMenuItem.Name = "SetDefaultPrinterToolStripMenuItem"
        Me.SetDefaultPrinterToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.SetDefaultPrinterToolStripMenuItem.Text = "Set Default Printer"
        '
        'GetDetails
        '
        Me.GetDetails.Name = "GetDetails"
        Me.GetDetails.Size = New System.Drawing.Size(169, 22)
        Me.GetDetails.Text = "Get Printer Details"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(166, 6)
        '
        'AddLocation
        '
        Me.AddLocation.Name = "AddLocation"
        Me.AddLocation.Size = New System.Drawing.Size(169, 22)
        Me.AddLocation.Text = "Add Location"
        '
        'DeleteLocation
        '
        Me.DeleteLocation.Name = "DeleteLocation"
        Me.DeleteLocation.Size = New System.Drawing.Size(169, 22)
        Me.DeleteLocation.Text = "Delete Location"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(166, 6)
        '
        'StdUserMenuToolStripMenuItem
        '
        Me.StdUserMenuToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConnectPrinterToolStripMenuItem, Me.AssignPrinterToUserToolStripMenuItem, Me.AssignPrinterToComputerToolStripMenuItem, Me.SetLocationToolStripMenuItem})
        Me.StdUserMenuToolStripMenuItem.Name = "StdUserMenuToolStripMenuItem"
        Me.StdUserMenuToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.StdUserMenuToolStripMenuItem.Text = "Std User Menu"
        '
        'ConnectPrinterToolStripMenuItem
        '
        Me.ConnectPrinterToolStripMenuItem.Name = "ConnectPrinterToolStripMenuItem"
        Me.ConnectPrinterToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.ConnectPrinterToolStripMenuItem.Text = "Connect Printer"
        '
        'AssignPrinterToUserToolStripMenuItem
        '
        Me.AssignPrinterToUserToolStripMenuItem.Name = "AssignPrinterToUserToolStripMenuItem"
        Me.AssignPrinterToUserToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.AssignPrinterToUserToolStripMenuItem.Text = "Assign Printer To User"
        '
        'AssignPrinterToComputerToolStripMenuItem
        '
        Me.AssignPrinterToComputerToolStripMenuItem.Name = "AssignPrinterToComputerToolStripMenuItem"
        Me.AssignPrinterToComputerToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.AssignPrinterToComputerToolStripMenuItem.Text = "Assign Printer To Computer"
        '
        'SetLocationToolStripMenuItem
        '
        Me.SetLocationToolStripMenuItem.Name = "SetLocationToolStripMenuItem"
        Me.SetLocationToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.SetLocationToolStripMenuItem.Text = "Set Location"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel, Me.ToolStripStatusLabel1, Me.StatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 509)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(861, 24)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 13
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(737, 19)
        Me.StatusLabel.Spring = True
        Me.StatusLabel.Text = "Ready."
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(56, 19)
        Me.ToolStripStatusLabel1.Text = "Location:"
        '
        'StatusLabel1
        '
        Me.StatusLabel1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.StatusLabel1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.StatusLabel1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatusLabel1.ForeColor = System.Drawing.Color.Blue
        Me.StatusLabel1.Name = "StatusLabel1"
        Me.StatusLabel1.Size = New System.Drawing.Size(53, 19)
        Me.StatusLabel1.Text = "Not Set "
        Me.StatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnApplySettings
        '
        Me.btnApplySettings.Location = New System.Drawing.Point(656, 473)
        Me.btnApplySettings.Name = "btnApplySettings"
        Me.btnApplySettings.Size = New System.Drawing.Size(106, 25)
        Me.btnApplySettings.TabIndex = 15
        Me.btnApplySettings.Text = "Apply Changes"
        Me.ToolTip1.SetToolTip(Me.btnApplySettings, "Will Disconnect and Reconnect all printers")
        Me.btnApplySettings.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.ImageKey = "Refresh"
        Me.btnRefresh.ImageList = Me.ImageList1
        Me.btnRefresh.Location = New System.Drawing.Point(12, 473)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(85, 25)
        Me.btnRefresh.TabIndex = 12
        Me.btnRefresh.Text = "Refesh"
        Me.ToolTip1.SetToolTip(Me.btnRefresh, "Refresh all Lists")
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExit.ImageKey = "Exit"
        Me.btnExit.ImageList = Me.ImageList1
        Me.btnExit.Location = New System.Drawing.Point(779, 473)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(66, 25)
        Me.btnExit.TabIndex = 9
        Me.btnExit.Text = "E&xit"
        Me.ToolTip1.SetToolTip(Me.btnExit, "Exit Application")
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnHome, Me.ToolStripSeparator1, Me.SearchText, Me.btnsearchp, Me.ToolStripSeparator5, Me.ToolStripLabel1, Me.ToolStripComboBox1})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(861, 25)
        Me.ToolStrip1.TabIndex = 17
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnHome
        '
        Me.btnHome.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnHome.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnHome.Image = CType(resources.GetObject("btnHome.Image"), System.Drawing.Image)
        Me.btnHome.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnHome.Name = "btnHome"
        Me.btnHome.Size = New System.Drawing.Size(23, 22)
        Me.btnHome.Text = "Location"
        Me.btnHome.ToolTipText = "Computer home location"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'SearchText
        '
        Me.SearchText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SearchText.ForeColor = System.Drawing.Color.Silver
        Me.SearchText.Name = "SearchText"
        Me.SearchText.Size = New System.Drawing.Size(100, 25)
        Me.SearchText.Text = "Search"
        Me.SearchText.ToolTipText = "Enter printer name"
        '
        'btnsearchp
        '
        Me.btnsearchp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnsearchp.Image = CType(resources.GetObject("btnsearchp.Image"), System.Drawing.Image)
        Me.btnsearchp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnsearchp.Name = "btnsearchp"
        Me.btnsearchp.Size = New System.Drawing.Size(23, 22)
        Me.btnsearchp.Text = "ToolStripButton1"
        Me.btnsearchp.ToolTipText = "Search for Printer"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(54, 22)
        Me.ToolStripLabel1.Text = "Font Size"
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.AutoSize = False
        Me.ToolStripComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox1.DropDownWidth = 25
        Me.ToolStripComboBox1.Items.AddRange(New Object() {"8.25", "9", "10", "11", "12"})
        Me.ToolStripComboBox1.MaxLength = 3
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(50, 23)
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(861, 533)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnApplySettings)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Printer Connection Manager"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
