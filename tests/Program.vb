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
        doc.Load(Path.Combine(Folder, "..", "..", "..", "..", If(directory, "stubs/ad", "002_PrinterConnectionManager/src"), "Settings.xml"))
        For i As Integer = 0 To values.Length - 1 Step 2
            doc.SelectSingleNode(values(i)).InnerText = values(i + 1)
        Next
        doc.Save(SettingsFile)
        Module_("GlobalVar", Manager).GetField("xmlString", Flags).SetValue(Nothing, Nothing)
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
        Return t.GetField(name, Flags).GetValue(If(TypeOf target Is Type, Nothing, target))
    End Function

    Public Function Invoke(ByVal target As Object, ByVal name As String, ParamArray args As Object()) As Object
        Dim t As Type = If(TypeOf target Is Type, DirectCast(target, Type), target.GetType())
        Return t.GetMethod(name, Flags).Invoke(If(TypeOf target Is Type, Nothing, target), args)
    End Function

    Public Function NewForm(ByVal program As Assembly, ByVal name As String) As Form
        Return DirectCast(Activator.CreateInstance(program.GetTypes().First(Function(t) t.Name = name)), Form)
    End Function

    ''' <summary>Runs a program as a user does, from the working directory "/", and waits for it.</summary>
    Public Sub RunProgram(ByVal exe As String, ByVal seconds As Integer, ParamArray args As String())
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Folder, exe) & """ " & String.Join(" ", args)) With {.WorkingDirectory = "/", .UseShellExecute = False}
        Using p As Process = Process.Start(info)
            If Not p.WaitForExit(seconds * 1000) Then p.Kill()
        End Using
    End Sub
End Module
