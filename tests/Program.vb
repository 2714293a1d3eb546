Imports System.Reflection

''' <summary>
''' Reaches the programs' forms and modules as they are built, and the Settings.xml beside them.
''' </summary>
Module Program
    Public ReadOnly Folder As String = Path.GetDirectoryName(New Uri(GetType(Program).Assembly.CodeBase).LocalPath)
    Public ReadOnly SettingsFile As String = Path.Combine(Folder, "Settings.xml")
    Public ReadOnly Manager As Assembly = Assembly.LoadFrom(Path.Combine(Folder, "Printer Connection Manager.exe"))
    Public ReadOnly Logon As Assembly = Assembly.LoadFrom(Path.Combine(Folder, "Printermanager.exe"))
    Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>Writes Settings.xml from the shipped file (or the directory stand-in's) with the given values.</summary>
    Public Sub UseSettings(ByVal directory As Boolean, ParamArray values As String())
        'The programs find Settings.xml relative to "/", their working directory
        Environment.CurrentDirectory = "/"
        Dim doc As New System.Xml.XmlDocument
        doc.Load(Path.Combine(Folder, "..", "..", "..", "..", If(directory, "stubs/ad", "PrinterConnectionManager/src"), "Settings.xml"))
        For i As Integer = 0 To values.Length - 1 Step 2
            doc.SelectSingleNode(values(i)).InnerText = values(i + 1)
        Next
        doc.Save(SettingsFile)
        Module_("GlobalVar", Manager).GetField("xmlString", Flags).SetValue(Nothing, Nothing)
        'Each start of the manager puts "\\" before the file name, once per process
        Dim file As FieldInfo = Module_("GlobalVar", Manager).GetField("strXMLFile", Flags)
        file.SetValue(Nothing, CStr(file.GetValue(Nothing)).TrimStart("\"c))
        Module_("Modules", Logon).GetField("xmlString", Flags).SetValue(Nothing, Nothing)
    End Sub

    ''' <summary>Settings of the directory stand-in, read again as a new start of the manager reads them.</summary>
    Public Sub UseDirectory(ParamArray values As String())
        UseSettings(True, values)
        Dim globals As Type = Module_("GlobalVar", Manager)
        globals.GetField("PGProperties", Flags).SetValue(Nothing, Activator.CreateInstance(Module_("clsProperties", Manager)))
        globals.GetField("RootNodeDomain", Flags).SetValue(Nothing, "corp.example")
    End Sub

    Public Function Setting(ByVal xpath As String) As String
        Dim doc As New System.Xml.XmlDocument
        doc.Load(SettingsFile)
        Return doc.SelectSingleNode(xpath)?.InnerText
    End Function

    Public Function Module_(ByVal name As String, ByVal program As Assembly) As Type
        Return program.GetTypes().First(Function(t) t.Name = name)
    End Function

    Public Function Member(ByVal target As Object, ByVal name As String) As Object
        Dim t As Type = If(TypeOf target Is Type, DirectCast(target, Type), target.GetType())
        Dim p As PropertyInfo = t.GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(If(TypeOf target Is Type, Nothing, target))
        While t.GetField(name, Flags) Is Nothing
            t = t.BaseType
        End While
        Return t.GetField(name, Flags).GetValue(If(TypeOf target Is Type, Nothing, target))
    End Function

    Public Function Invoke(ByVal target As Object, ByVal name As String, ParamArray args As Object()) As Object
        Dim t As Type = If(TypeOf target Is Type, DirectCast(target, Type), target.GetType())
        Return t.GetMethod(name, Flags).Invoke(If(TypeOf target Is Type, Nothing, target), args)
    End Function

    ''' <summary>A new default instance of the form (My.Forms), the one the program's modules reach.</summary>
    Public Function NewForm(ByVal program As Assembly, ByVal name As String) As Form
        Dim forms As Object = Member(Module_("MyProject", program), "Forms")
        forms.GetType().GetProperty(name).SetValue(forms, Nothing)
        Return DirectCast(Member(forms, name), Form)
    End Function

    ''' <summary>Runs work as a user clicks through it: each modal dialog it opens takes the next answer
    ''' (OK when none is left). Returns the message boxes shown, as "caption: text".</summary>
    Public Function Answering(ByVal work As Action, ParamArray answers As Func(Of Form, DialogResult)()) As List(Of String)
        Dim shown As New List(Of String)
        Dim seen As New HashSet(Of Form)
        Dim pending As New Queue(Of Func(Of Form, DialogResult))(answers)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal AndAlso seen.Add(f)).ToArray()
                                           Dim text As Object = dialog.GetType().GetField("msgbox_text", Flags)?.GetValue(dialog)
                                           If text IsNot Nothing Then shown.Add(dialog.Text & ": " & CStr(text))
                                           'Answered once the tick is over, so that a dialog the answer opens is answered in turn
                                           Dim answer As Func(Of Form, DialogResult) = If(pending.Count > 0, pending.Dequeue(), Function(f) DialogResult.OK)
                                           dialog.BeginInvoke(Sub() dialog.DialogResult = answer(dialog))
                                       Next
                                   End Sub
            timer.Start()
            work()
        End Using
        Return shown
    End Function

    ''' <summary>Starts the manager's main form against the directory stand-in, as its start does.</summary>
    Public Function StartManager(ParamArray settings As String()) As Form
        UseDirectory(settings)
        Dim form As Form = NewForm(Manager, "FrmMain")
        Answering(Sub() form.Show())
        Return form
    End Function

    Public Function Items(ByVal form As Form, ByVal list As String) As String()
        Return DirectCast(Member(form, list), ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " [" & i.ImageKey & "]").ToArray()
    End Function

    Public Function Click(ByVal form As Form, ByVal handler As String, ParamArray answers As Func(Of Form, DialogResult)()) As List(Of String)
        Return Answering(Sub() Invoke(form, handler, form, EventArgs.Empty), answers)
    End Function

    Public ReadOnly UserDn As String = "CN=" & Environment.UserName & ",CN=Users,DC=corp,DC=example"
    Public ReadOnly ComputerDn As String = "CN=" & Environment.MachineName & ",CN=Computers,DC=corp,DC=example"

    ''' <summary>A directory object bound with the client account of the stand-in's Settings.xml.</summary>
    Public Function Entry(ByVal dn As String) As DirectoryServices.DirectoryEntry
        Return New DirectoryServices.DirectoryEntry("LDAP://" & dn, "CORP\pcmclient", "Cl1entPass!word")
    End Function

    Public Function Value(ByVal dn As String, ByVal attribute As String) As String
        Using found As DirectoryServices.DirectoryEntry = Entry(dn)
            Return CStr(found.Properties(attribute).Value)
        End Using
    End Function

    Public Function GuidOf(ByVal dn As String) As String
        Using found As DirectoryServices.DirectoryEntry = Entry(dn)
            Return found.Guid.ToString()
        End Using
    End Function

    ''' <summary>Runs work, then puts back the printers and location of this user and computer and the
    ''' printer groups' settings as they were.</summary>
    Public Sub KeepingDirectory(ByVal work As Action)
        Dim kept As New List(Of Tuple(Of String, String, String))
        For Each attribute As String In {"comment", "location"}
            kept.Add(Tuple.Create(UserDn, attribute, Value(UserDn, attribute)))
            kept.Add(Tuple.Create(ComputerDn, attribute, Value(ComputerDn, attribute)))
        Next
        Using root As DirectoryServices.DirectoryEntry = Entry("OU=Printers,DC=corp,DC=example")
            For Each group As DirectoryServices.SearchResult In New DirectoryServices.DirectorySearcher(root, "(objectClass=group)").FindAll()
                Dim dn As String = CStr(group.Properties("distinguishedname")(0))
                kept.Add(Tuple.Create(dn, "info", Value(dn, "info")))
            Next
        End Using
        Try
            work()
        Finally
            For Each saved As Tuple(Of String, String, String) In kept
                Using found As DirectoryServices.DirectoryEntry = Entry(saved.Item1)
                    If saved.Item3 Is Nothing Then found.Properties(saved.Item2).Clear() Else found.Properties(saved.Item2).Value = saved.Item3
                    found.CommitChanges()
                End Using
            Next
        End Try
    End Sub

    ''' <summary>Runs work with a directory object added under parent, its properties given as name and
    ''' value pairs, and deletes the object after.</summary>
    Public Sub WithChild(ByVal parent As String, ByVal name As String, ByVal schemaClass As String, ByVal properties As String(), ByVal work As Action)
        Using container As DirectoryServices.DirectoryEntry = Entry(parent), added As DirectoryServices.DirectoryEntry = container.Children.Add(name, schemaClass)
            For i As Integer = 0 To properties.Length - 1 Step 2
                added.Properties(properties(i)).Value = properties(i + 1)
            Next
            added.CommitChanges()
        End Using
        Try
            work()
        Finally
            Using container As DirectoryServices.DirectoryEntry = Entry(parent)
                container.Children.Remove(Entry(name & "," & parent))
            End Using
        End Try
    End Sub

    ''' <summary>A node of the tree for a location or printer that was deleted after the tree loaded.</summary>
    Public Function Gone(ByVal parent As TreeNode, ByVal rdn As String, ByVal image As String) As TreeNode
        Return parent.Nodes.Add("LDAP://" & rdn & "," & parent.Name.Substring("LDAP://".Length), "Gone", image, image)
    End Function

    Public Function Tree(ByVal form As Form) As TreeView
        Return DirectCast(Member(form, "TreeView1"), TreeView)
    End Function

    Public Function Node(ByVal form As Form, ByVal ParamArray names As String()) As TreeNode
        Dim found As TreeNode = Tree(form).Nodes(0)
        For Each name As String In names
            found.Expand()
            found = found.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = name)
        Next
        found.Expand()
        Return found
    End Function

    Public Function Status(ByVal form As Form, Optional ByVal label As String = "StatusLabel") As ToolStripStatusLabel
        Return DirectCast(Member(form, label), ToolStripStatusLabel)
    End Function

    ''' <summary>Searches a user or a computer on the service desk tab.</summary>
    Public Sub SearchServiceDesk(ByVal form As Form, ByVal kind As String, ByVal name As String)
        DirectCast(Member(form, "TabControl1"), TabControl).SelectedTab = DirectCast(Member(form, "TabPage2"), TabPage)
        DirectCast(Member(form, "ComboBox1"), ComboBox).Text = kind
        DirectCast(Member(form, "txtSearchName"), TextBox).Text = name
        Click(form, "btnSearch_Click")
    End Sub

    ''' <summary>Runs a program as a user does, from the working directory "/", and waits for it; False
    ''' when it had to be ended.</summary>
    Public Function RunProgram(ByVal exe As String, ByVal seconds As Integer, ParamArray args As String()) As Boolean
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Folder, exe) & """ " & String.Join(" ", args)) With {.WorkingDirectory = "/", .UseShellExecute = False}
        Using p As Process = Process.Start(info)
            RunProgram = p.WaitForExit(seconds * 1000)
            If Not RunProgram Then p.Kill()
        End Using
    End Function

    ''' <summary>Sends the event log of the programs started from here to a new folder, and returns it.</summary>
    Public Function NewEventLog() As String
        Dim log As String = Path.Combine(Path.GetTempPath(), "pcm-eventlog-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & log)
        Return log
    End Function

    ''' <summary>The entries of that event log that hold the text.</summary>
    Public Function Logged(ByVal log As String, ByVal text As String) As String()
        If Not Directory.Exists(log) Then Return {}
        Return Directory.GetFiles(log, "*", SearchOption.AllDirectories).Where(Function(f) File.ReadAllText(f).Contains(text)).ToArray()
    End Function
End Module
