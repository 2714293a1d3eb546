Public Class LogonTests

    <Fact>
    Public Sub SettingsFileUpdatesItselfWhenTheVersionDiffers()
        Dim update As String = Path.Combine(Path.GetTempPath(), "pcm-update-" & Guid.NewGuid().ToString("N") & ".xml")
        UseSettings(False, "Settings/Admin/UpdateFileVersion", "2.0", "Settings/Client/SetLocationPrompt", "False")
        File.Copy(SettingsFile, update)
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
        UseSettings(True, "Settings/Client/SetLocationPrompt", "False")
        Using form As Form = NewForm(Logon, "Form1")
            Invoke(form, "Form1_Load", form, EventArgs.Empty)
            Invoke(form, "Form1_Shown", form, EventArgs.Empty)
            Dim listed As String() = DirectCast(Member(form, "ListView1"), ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
            Assert.Contains("Connected \\printsrv1\LON-MAIN", listed)
            Assert.Contains("Connected \\printsrv2\PAR-1", listed)
            Assert.DoesNotContain(listed, Function(t) t.Contains("LON-F1"))
            Assert.Contains("No Valid License...    No Printers were changed.", listed)
        End Using
    End Sub
End Class
