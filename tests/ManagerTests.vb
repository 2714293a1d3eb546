Imports System.Reflection
Imports System.ComponentModel

Public Class ManagerTests

    ''' <summary>A changed row of the settings grid, as the grid hands it to PropertyValueChanged.</summary>
    Private Class ChangedRow
        Inherits GridItem
        Private ReadOnly rowLabel As String
        Private ReadOnly rowValue As Object
        Public Sub New(ByVal label As String, ByVal value As Object)
            rowLabel = label
            rowValue = value
        End Sub
        Public Overrides ReadOnly Property Label As String
            Get
                Return rowLabel
            End Get
        End Property
        Public Overrides ReadOnly Property Value As Object
            Get
                Return rowValue
            End Get
        End Property
        ''' <summary>
        ''' Label and Value carry the row. The remaining overrides return Nothing, False or
        ''' Property.
        ''' </summary>
        Public Overrides ReadOnly Property GridItems As GridItemCollection
            Get
                Return Nothing
            End Get
        End Property
        Public Overrides ReadOnly Property GridItemType As GridItemType
            Get
                Return GridItemType.Property
            End Get
        End Property
        Public Overrides ReadOnly Property Parent As GridItem
            Get
                Return Nothing
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyDescriptor As PropertyDescriptor
            Get
                Return Nothing
            End Get
        End Property
        Public Overrides Function [Select]() As Boolean
            Return False
        End Function
    End Class

    Private Shared Sub ChangeInGrid(ByVal form As Form, ByVal label As String, ByVal value As Object)
        ' The old value is passed as Nothing. Assert.Empty requires that saving the change shows
        ' nothing that Answering collects.
        Assert.Empty(Answering(Sub() Invoke(form, "PropertyGrid1_PropertyValueChanged", form, New PropertyValueChangedEventArgs(New ChangedRow(label, value), Nothing))))
    End Sub

    <Fact>
    Public Sub FontSizeChoiceIsSavedBesideTheOtherSettings()
        Using form As Form = StartManager()
            ' Choosing a size saves at once. The RootNode check shows the save keeps the other
            ' settings in the file.
            DirectCast(Member(form, "ToolStripComboBox1"), ToolStripComboBox).SelectedItem = "10"
        End Using
        Assert.Equal("10", Setting("Settings/Client/FontSize"))
        Assert.Equal("LDAP://OU=Printers,DC=corp,DC=example", Setting("Settings/Admin/RootNode"))
    End Sub

    <Fact>
    Public Sub GridChangesAreSavedUnderTheKeysTheNextStartReads()
        UseSettings(False)
        Using form As Form = NewForm(Manager, "FrmMain")
            ChangeInGrid(form, "Hide Tool bar", True)
            Assert.False(DirectCast(Member(form, "ToolStrip1"), ToolStrip).Visible)
            ' Each grid label maps to its own key: "Hide Tool bar" to Toolbar/HideToolbar and the
            ' prompt to SetLocationPrompt.
            ChangeInGrid(form, "Prompt users to set location", False)
        End Using
        Assert.Equal("True", Setting("Settings/Client/Toolbar/HideToolbar"))
        Assert.Equal("False", Setting("Settings/Client/SetLocationPrompt"))
        ' A new clsProperties reads the saved file the way the next start would, so its Toolbar
        ' and promptlogon must match the changes.
        Dim nextStart As Object = Activator.CreateInstance(Module_("clsProperties", Manager))
        Assert.True(CBool(Member(nextStart, "Toolbar")))
        Assert.False(CBool(Member(nextStart, "promptlogon")))
    End Sub

    <Fact>
    Public Sub SavedPasswordAndGroupsDecryptAtTheNextStart()
        UseSettings(False)
        Dim populate As Type = Module_("PopulatePrinters", Manager)
        Using form As Form = NewForm(Manager, "FrmMain")
            ' Every EncryptItem value is tried. WriteEncrypt's output must differ from the plain
            ' text, and ReadEncypt must return the plain text again.
            For Each item As Object In [Enum].GetValues(Module_("EncryptItem", Manager))
                Dim saved As String = CStr(Invoke(form, "WriteEncrypt", item, "S3cret!"))
                Assert.NotEqual("S3cret!", saved)
                Assert.Equal("S3cret!", Invoke(populate, "ReadEncypt", saved))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ApplyChangesStartsPrintermanagerFromTheSameFolder()
        UseSettings(False, "Settings/Client/SetLocationPrompt", "False")
        Dim log As String = NewEventLog()
        ' MONO_PATH points at the test folder so the started program can find its libraries.
        Environment.SetEnvironmentVariable("MONO_PATH", Folder)
        Using form As Form = NewForm(Manager, "FrmMain")
            Invoke(form, "btnApplySettings_Click", form, EventArgs.Empty)
        End Using
        Dim started As Boolean = False
        ' Waits up to about 30 seconds, checking every 500 ms for the started program's log line.
        For i As Integer = 1 To 60
            started = Logged(log, "Printer Connections will not be modified.").Any()
            If started Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.True(started)
    End Sub
    <Fact>
    Public Sub F1ShowsTheVersionsOfBothPrograms()
        UseSettings(False)
        Using form As Form = NewForm(Manager, "FrmMain")
            ' F1 must yield exactly one message, the about text.
            Dim about As String = Answering(Sub() Invoke(form, "FrmMain_KeyDown", form, New KeyEventArgs(Keys.F1))).Single()
            Assert.StartsWith("About PCM: Printer Connection Manager" & vbCrLf & "Version: ", about)
            ' The second program's version comes from the logon assembly's own name, so the text
            ' tracks its build.
            Assert.Contains("PrintManager.exe" & vbCrLf & "Version:" & Logon.GetName().Version.ToString() & vbCrLf & "Date: ", about)
        End Using
    End Sub
End Class
