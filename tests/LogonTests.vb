''' <summary>
''' Runs the logon program's Form1 in-process and reads back what it lists. Printermanager.exe is
''' also launched as a separate process to check the settings file's self-update, hidden runs and
''' the start of Printer Connection Manager. LogonRun is the shared path: it turns off
''' SetLocationPrompt, appends the caller's setting pairs, calls Form1_Load then Form1_Shown, and
''' returns ListView1's item texts. Other tests read their results from the settings file, an event
''' log, /proc command lines or the print-connection store file.
''' </summary>
Public Class LogonTests

    ''' <summary>
    ''' Any exception yields "", so a /proc entry that cannot be read counts as no match instead of
    ''' failing the scan.
    ''' </summary>
    Private Shared Function Try_(ByVal read As Func(Of String)) As String
        Try
            Return read()
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>The logon run against the directory stand-in, in-process; returns its progress list.</summary>
    Private Shared Function LogonRun(ParamArray settings As String()) As String()
        UseSettings(True, {"Settings/Client/SetLocationPrompt", "False"}.Concat(settings).ToArray())
        Using form As Form = NewForm(Logon, "Form1")
            Invoke(form, "Form1_Load", form, EventArgs.Empty)
            Invoke(form, "Form1_Shown", form, EventArgs.Empty)
            Return DirectCast(Member(form, "ListView1"), ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub SettingsFileUpdatesItselfWhenTheVersionDiffers()
        ' A fresh GUID in the name keeps each run's update file apart.
        Dim update As String = Path.Combine(Path.GetTempPath(), "pcm-update-" & Guid.NewGuid().ToString("N") & ".xml")
        UseSettings(False, "Settings/Admin/UpdateFileVersion", "2.0", "Settings/Client/SetLocationPrompt", "False")
        File.Copy(SettingsFile, update)
        ' The copy carries version 2.0. The local file is rewritten as 1.0 pointing at it, so the
        ' program should replace itself and read back 2.0.
        UseSettings(False, "Settings/Admin/UpdateFileVersion", "1.0", "Settings/Admin/UpdateFileLocation", update, "Settings/Client/SetLocationPrompt", "False")
        RunProgram("Printermanager.exe", 60)
        Assert.Equal("2.0", Setting("Settings/Admin/UpdateFileVersion"))
    End Sub

    <Fact>
    Public Sub GroupDelimiterIsReadFromItsOwnSetting()
        UseSettings(False, "Settings/Admin/GroupDelimiter", ";")
        Using form As Form = NewForm(Logon, "Form1")
            Assert.Equal(";", Member(form, "GroupDelimiter"))
        End Using
    End Sub

    <Fact>
    Public Sub LogonRunListsComputerAndUserPrintersBehindTheLicence()
        Dim listed As String() = LogonRun()
        Assert.Contains("Connected \\printsrv1\LON-MAIN", listed)
        Assert.Contains("Connected \\printsrv2\PAR-1", listed)
        Assert.DoesNotContain(listed, Function(t) t.Contains("LON-F1"))
        Assert.Contains("No Valid License...    No Printers were changed.", listed)
    End Sub
    <Fact>
    Public Sub HiddenRunStartsOnceAndEndsByItself()
        UseSettings(True, "Settings/Client/SetLocationPrompt", "False")
        Dim log As String = NewEventLog()
        Assert.True(RunProgram("Printermanager.exe", 30, "/HIDE"))
        Assert.Single(Logged(log, "Printer Connection Manager Starting..."))
    End Sub
    <Fact>
    Public Sub RunOnAComputerWithoutLocationStartsPrinterConnectionManager()
        UseSettings(False)
        Environment.SetEnvironmentVariable("MONO_PATH", Folder)
        RunProgram("Printermanager.exe", 60)
        'Mono names a program's process "mono", so it is found by its command line
        Dim started As String() = {}
        ' Polls up to 60 times, 500 ms apart, so the program gets about 30 seconds to appear.
        For i As Integer = 1 To 60
            started = Directory.GetDirectories("/proc").Where(Function(d) IsNumeric(Path.GetFileName(d)) AndAlso
                          Try_(Function() File.ReadAllText(Path.Combine(d, "cmdline"))).Contains("Printer Connection Manager.exe")).ToArray()
            If started.Length > 0 Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.NotEmpty(started)
        For Each p As String In started
            ' Every matching process is killed so none outlives the test.
            Process.GetProcessById(CInt(Path.GetFileName(p))).Kill()
        Next
    End Sub
    <Fact>
    Public Sub LogonRunFindsTheDefaultAmongTheSpoolersQueuesAndResolvesTheKeepGroupBehindTheLicence()
        Dim store As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "printer-connections.txt")
        File.Delete(store)
        Call New System.Printing.LocalPrintServer().ConnectToPrintQueue("\\printsrv2\PAR-1")
        ' The store is read after the connection is made. The logon run must leave it unchanged,
        ' because the run reports no valid licence.
        Dim before As String = File.ReadAllText(store)
        Dim listed As String() = LogonRun("Settings/Client/DoNotRemovePrinters", "PCM-KeepPrinters")
        Assert.Contains("Connected \\printsrv2\PAR-1 - Set To Default   ", listed)
        Assert.Contains("No Valid License...    No Printers were changed.", listed)
        Assert.Equal(before, File.ReadAllText(store))
        File.Delete(store)
        Dim modules As Type = Module_("Modules", Logon)
        ' Membership in the keep group is true, while the printer group PRN-PAR-1 is not treated
        ' as one of the user's groups.
        Assert.True(CBool(Invoke(modules, "IsInGroup", "PCM-KeepPrinters")))
        Assert.False(CBool(Invoke(modules, "IsInGroup", "PRN-PAR-1")))
    End Sub
End Class
