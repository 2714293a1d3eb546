Imports System.IO

''' <summary>
''' Values shared by the forms and modules of Printer Connection Manager.
''' </summary>
Module GlobalVar
    Public Enum EncryptItem
        Password
        AdminGroup
        ServiceDeskGroup
    End Enum

    Public Enum AccountAccess
        CurrentUser
        ClientAccount
        UseClientAccount
    End Enum

    Public strPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.CodeBase)
    Public strXMLFile As String = strPath.Substring(6, strPath.Length - 6) & "\Settings.xml"
    Public xmlString As String
    Public PGProperties As New clsProperties
    Public Delimiter As String = vbCrLf
    Public GroupProperty As String = Read_XML_Value(strXMLFile, "Settings/Admin", "GroupProperty", "info")
    Public RootNodeName As String = PGProperties.RootNodeDisplayName
    Public RootNodeDomain As String = ""
    Public PasswordText As String = ""
    Public UserAttributeAccessAccount As AccountAccess = AccountAccess.UseClientAccount

    'Image keys of ImageList1, and the heading of the default mark
    Public Const strPrinter As String = "Printer"
    Public Const strDefaultPrinter As String = "DefaultPrinter"
    Public Const strDisablePrinter As String = "DisablePrinter"
    Public Const strDisabledDefaultPrinter As String = "DisabledDefaultPrinter"

    'Headings of the printer group's settings
    Public Const Description As String = "Description"
    Public Const PrintServer As String = "PrintServer"
    Public Const PrintShare As String = "Share"
    Public Const AutoConnect As String = "AutoConnect"
    Public Const DisabledPrinter As String = "Disabled"

    'Toolbar search: "share | description | adspath" entries and the one chosen
    Public strSearchResults As New List(Of String)
    Public strSelectedPrinter As String = ""
End Module
