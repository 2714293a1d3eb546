' Holds the program's settings as one object whose properties are shaped for a PropertyGrid. Each
' field is filled from the settings XML when an instance is constructed, and the attributes on
' each property give the grid its category, label, help text, default, editor or converter. Field
' initializers call Read_XML_Value with strXMLFile, a section path, a key and a last string
' argument that matches the DefaultValue on many properties; some results pass through
' Convert.ToBoolean or ReadEncypt before being stored. Getters and setters only move values in and
' out of these fields, so nothing here writes back to the XML. clsRemovePrinter supplies the
' True/False drop-down for DoNotRemoveAnyPrinters.
Imports PrinterConnectionManager.XML
''' <summary>
''' Receives properties from the treeview control.
''' </summary>
''' <remarks></remarks>
Public Class clsProperties
#Region "Properties"
    'Create local variables
    Private bPromptLogon As Boolean = Convert.ToBoolean(Read_XML_Value(strXMLFile, "Settings/Client", "SetLocationPrompt", "True"))
    ''' <summary>
    ''' Field initializers run in declaration order each time a clsProperties is created, so each
    ''' new instance reads the file again, and strXMLFile must already hold its value by then.
    ''' UserAccount is stored as read, while Password, AdminGroup and HelpDeskGroup go through
    ''' ReadEncypt before being stored.
    ''' </summary>
    Private _ClientAccount As String = Read_XML_Value(strXMLFile, "Settings/Admin", "UserAccount", "")
    Private _ClientPassword As String = ReadEncypt(Read_XML_Value(strXMLFile, "Settings/Admin", "Password", ""))
    Private _AdminGroup As String = ReadEncypt(Read_XML_Value(strXMLFile, "Settings/Admin", "AdminGroup", ""))
    Private _Servicedeskgroup As String = ReadEncypt(Read_XML_Value(strXMLFile, "Settings/Admin", "HelpDeskGroup", ""))
    Private _UserDomain As String = Read_XML_Value(strXMLFile, "Settings/Admin", "UserDomain", "")
    Private _ComputerDomain As String = Read_XML_Value(strXMLFile, "Settings/Admin", "ComputerDomain", "")
    Private _RootOU As String = Read_XML_Value(strXMLFile, "Settings/Admin", "RootNode", "")
    Private _UserADAttribute As String = Read_XML_Value(strXMLFile, "Settings/Client", "UserAttribute", "")
    Private _ComputerADAttribute As String = Read_XML_Value(strXMLFile, "Settings/Client", "ComputerAttribute", "")
    Private _ComputerLocationAttribute As String = Read_XML_Value(strXMLFile, "Settings/Client", "LocationAttribute", "")
    ''' <summary>
    ''' Convert.ToBoolean accepts only "True" or "False" in any letter case. Any other text under
    ''' these keys, or under SetLocationPrompt and ShowErrors, raises FormatException while the
    ''' object is being constructed.
    ''' </summary>
    Private _Toolbar As Boolean = Convert.ToBoolean(Read_XML_Value(strXMLFile, "Settings/Client/Toolbar", "HideToolbar", "False"))
    Private _homebutton As Boolean = Convert.ToBoolean(Read_XML_Value(strXMLFile, "Settings/Client/Toolbar", "HideHomeButton", "False"))
    Private _search As Boolean = Convert.ToBoolean(Read_XML_Value(strXMLFile, "Settings/Client/Toolbar", "HideSearch", "False"))
    Private _fontsize As Boolean = Convert.ToBoolean(Read_XML_Value(strXMLFile, "Settings/Client/Toolbar", "HideFontSize", "False"))
    ''' <summary>
    ''' These four are text, not Boolean. The grid's choices come from clsEnableDisable, and the
    ''' field holds whatever string the file or the grid supplied, with "Enabled" passed as the last
    ''' argument.
    ''' </summary>
    Private _ConnectPrinter As String = Read_XML_Value(strXMLFile, "Settings/Client", "ConnectPrinter", "Enabled")
    Private _AssignUser As String = Read_XML_Value(strXMLFile, "Settings/Client", "AssignUser", "Enabled")
    Private _AssignComputer As String = Read_XML_Value(strXMLFile, "Settings/Client", "AssignComputer", "Enabled")
    Private _SetLocation As String = Read_XML_Value(strXMLFile, "Settings/Client", "SetLocation", "Enabled")
    Private _RootNodeDisplayName As String = Read_XML_Value(strXMLFile, "Settings/Admin", "RootNodeName", "Locations")
    Private _ListboxlabelUserPrinters As String = Read_XML_Value(strXMLFile, "Settings/Client", "UserPrintersText", "User Printers")
    Private _ListboxlabelComputerPrinters As String = Read_XML_Value(strXMLFile, "Settings/Client", "ComputerPrintersText", "Computer Printers")
    Private _ListboxlabelAllPrinters As String = Read_XML_Value(strXMLFile, "Settings/Client", "AllPrintersText", "All Printers on Computer")
    ''' <summary>
    ''' The font size is kept as text such as "8.25"; nothing here parses it, so non-numeric text is
    ''' stored as given.
    ''' </summary>
    Private _DefaultFontSize As String = Read_XML_Value(strXMLFile, "Settings/Client", "FontSize", "8.25")
    ''' <summary>
    ''' These two are not read from the file, so every new instance starts with empty strings until
    ''' a setter runs.
    ''' </summary>
    Private _UpdateFileLocation As String = ""
    Private _FileVersion As String = ""
    Private _DoNotRemove As String = Read_XML_Value(strXMLFile, "Settings/Client", "DoNotRemove", "")
    ''' <summary>
    ''' Kept as String, unlike ShowErrors, so it can hold any text the non-exclusive
    ''' clsRemovePrinter drop-down lets through, not only True or False.
    ''' </summary>
    Private _DoNotRemoveAnyPrinters As String = Read_XML_Value(strXMLFile, "Settings/Client", "DoNotRemovePrinters", "False")
    Private _ShowErrors As Boolean = Convert.ToBoolean(Read_XML_Value(strXMLFile, "Settings/Client", "ShowErrors", "False"))
    ''' <summary>
    ''' Read from UserAccountDomains as one string; the MultiDomain property describes its format.
    ''' </summary>
    Private _MultiDomain As String = Read_XML_Value(strXMLFile, "Settings/Admin", "UserAccountDomains", "")
    Private _AppTitle As String = Read_XML_Value(strXMLFile, "Settings/Admin/License", "Title", "Printer Connection Manager")


    'Set properties that are required on the control
    '----------------------Catagory Configuartion-------------------------------------------------

    <System.ComponentModel.DefaultValue(True),
        System.ComponentModel.Category("1 - Configuration"),
        System.ComponentModel.DisplayName("Prompt users to set location"),
        System.ComponentModel.Description("Prompts user at logon time to set location if its not set.")> _
    Public Property promptlogon() As Boolean
        Get
            ' DefaultValue(True) matches the "True" passed when reading SetLocationPrompt. The
            ' grid shows the value in bold when it differs from True, and its Reset command sets
            ' it back to True.
            Return bPromptLogon
        End Get
        Set(ByVal Value As Boolean)
            bPromptLogon = Value
        End Set
    End Property

    ''' <summary>
    ''' User Account Name
    ''' </summary>
    <System.ComponentModel.Category("1 - Configuration"),
        System.ComponentModel.DisplayName("Client account"),
        System.ComponentModel.Description("Account used to read/write to Active Directory - Domain\Username")> _
    Public Property ClientAccount() As String
        Get
            ' Stored exactly as read from UserAccount, with no ReadEncypt step, unlike the
            ' password and the two group fields.
            Return _ClientAccount
        End Get
        Set(ByVal Value As String)
            _ClientAccount = Value
        End Set
    End Property

    ''' <summary>
    ''' PasswordPropertyText makes the grid mask the value with password characters; the getter
    ''' still returns the field unchanged.
    ''' </summary>
    <System.ComponentModel.PasswordPropertyText(True),
    System.ComponentModel.Category("1 - Configuration"),
    System.ComponentModel.DisplayName("Client account password"),
    System.ComponentModel.Description("Account Password")> _
    Public Property ClientPassword() As String
        Get
            Return _ClientPassword
        End Get
        Set(ByVal Value As String)
            _ClientPassword = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts as the text ReadEncypt returned for AdminGroup. The setter stores new text directly,
    ''' without passing it through ReadEncypt.
    ''' </summary>
    <System.ComponentModel.Category("1 - Configuration"),
    System.ComponentModel.DisplayName("Group - PCM Admin"),
    System.ComponentModel.Description("Admin group - Users in this group get all Tabs")> _
    Public Property AdminGroup() As String
        Get
            Return _AdminGroup
        End Get
        Set(ByVal Value As String)
            _AdminGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' Handled the same way as AdminGroup, but read from the HelpDeskGroup key.
    ''' </summary>
    <System.ComponentModel.Category("1 - Configuration"),
    System.ComponentModel.DisplayName("Group - Service Desk"),
    System.ComponentModel.Description("Service Desk group - Users in this group get Service Desk Tab")> _
    Public Property ServiceDeskgroup() As String
        Get
            Return _Servicedeskgroup
        End Get
        Set(ByVal Value As String)
            _Servicedeskgroup = Value
        End Set
    End Property

    ''' <summary>
    ''' Category names start with a number, so the grid, which sorts categories alphabetically,
    ''' lists them in the order 1 to 5.
    ''' </summary>
    <System.ComponentModel.Category("1 - Configuration"),
    System.ComponentModel.DisplayName("Domain - User"),
    System.ComponentModel.Description("User Domain - Used if users are in a different domain from computers")> _
    Public Property UserDomain() As String
        Get
            Return _UserDomain
        End Get
        Set(ByVal Value As String)
            _UserDomain = Value
        End Set
    End Property

    <System.ComponentModel.Category("1 - Configuration"),
    System.ComponentModel.DisplayName("Domain - Computer"),
    System.ComponentModel.Description("Computer Domain - Used if computers are in a different domain from users")> _
    Public Property ComputerDomain() As String
        Get
            Return _ComputerDomain
        End Get
        Set(ByVal Value As String)
            _ComputerDomain = Value
        End Set
    End Property

    ''' <summary>
    ''' The domains are one comma-separated string as typed. Nothing here splits, trims or
    ''' checks the names.
    ''' </summary>
    <System.ComponentModel.Category("1 - Configuration"),
    System.ComponentModel.DisplayName("Multi Domain - Domain names"),
    System.ComponentModel.Description("Multi Domain - Used if user accounts are in more than one domain" & vbCrLf & "Format: DomainA.com,DomainB.com,DomainC.com")> _
    Public Property MultiDomain() As String
        Get
            Return _MultiDomain
        End Get
        Set(ByVal Value As String)
            _MultiDomain = Value
        End Set
    End Property

    ''' <summary>
    ''' The OU where the program will pull the printer info from.
    ''' </summary>
    <System.ComponentModel.Category("1 - Configuration"),
    System.ComponentModel.DisplayName("Active Directory OU"),
    System.ComponentModel.Description("Enter the OU location, Where PCM stores the printer info - eg: LDAP://OU=Printers,DC=Test,DC=Domain"),
    System.ComponentModel.Editor(GetType(clsDSBrowse), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property RootOU() As String
        Get
            ' Editing in the grid goes through clsDSBrowse, registered as a UITypeEditor. The
            ' setter itself accepts any string, so typed text is not checked against the LDAP path
            ' form shown in the description.
            Return _RootOU
        End Get
        Set(ByVal Value As String)
            _RootOU = Value
        End Set
    End Property
    ''' <summary>
    ''' User AD Attribute for user printers property.
    ''' </summary>
    <System.ComponentModel.Category("1 - Configuration"),
    System.ComponentModel.DisplayName("AD Attribute - User"),
    System.ComponentModel.Description("AD Attribute to use for user info"),
    System.ComponentModel.TypeConverter(GetType(clsADAttributes))> _
    Public Property UserADAttribute() As String
        Get
            ' Falls back to the first entry of Defs.ADAttributeList only when the field is
            ' Nothing; an empty string is not Nothing and is returned as is. Example: a field of
            ' "" returns "". A field of Nothing with the list holding "description" and "info"
            ' returns "description". A field of Nothing with an empty list throws
            ' ArgumentOutOfRangeException.
            Dim s As String = ""
            If IsNothing(_UserADAttribute) Then
                s = Defs.ADAttributeList.Item(0)
            Else
                s = _UserADAttribute
            End If

            Return s
        End Get
        Set(ByVal Value As String)
            _UserADAttribute = Value
        End Set
    End Property

    <System.ComponentModel.Category("1 - Configuration"),
    System.ComponentModel.DisplayName("AD Attribute - Computer"),
    System.ComponentModel.Description("AD Attribute to use for computer info"),
    System.ComponentModel.TypeConverter(GetType(clsComputerAttributes))> _
    Public Property ComputerADAttribute() As String
        Get
            Dim s As String = ""
            If IsNothing(_ComputerADAttribute) Then
                ' Same fallback as UserADAttribute, but from Defs.ADComputerAttributeList.
                s = Defs.ADComputerAttributeList.Item(0)
            Else
                s = _ComputerADAttribute
            End If

            Return s
        End Get
        Set(ByVal Value As String)
            _ComputerADAttribute = Value
        End Set
    End Property

    <System.ComponentModel.Category("1 - Configuration"),
    System.ComponentModel.DisplayName("AD Attribute - Location"),
    System.ComponentModel.Description("AD Attribute to use for computer location"),
    System.ComponentModel.TypeConverter(GetType(clsComputerAttributes))> _
    Public Property ComputerLocationAttribute() As String
        Get
            ' Uses the same converter type and the same fallback list as ComputerADAttribute, so
            ' when both fields are Nothing they return the same first entry.
            Dim s As String = ""
            If IsNothing(_ComputerLocationAttribute) Then
                s = Defs.ADComputerAttributeList.Item(0)
            Else
                s = _ComputerLocationAttribute
            End If

            Return s
        End Get
        Set(ByVal Value As String)
            _ComputerLocationAttribute = Value
        End Set
    End Property
    '---------------Catagory UI display options---------------------------------------------------
    ''' <summary>
    ''' Show or hide the toolbar
    ''' </summary>
    <System.ComponentModel.Category("2 - UI display options"),
        System.ComponentModel.DisplayName("Hide Tool bar"),
        System.ComponentModel.Description("Hide/Show entire toolbar"),
         System.ComponentModel.DefaultValueAttribute(False)> _
    Public Property Toolbar() As Boolean
        Get
            ' The value is read from the HideToolbar key and labelled "Hide Tool bar", so True
            ' stands for hidden even though the property is named Toolbar. The same holds for
            ' homebutton, search and fontsize.
            Return _Toolbar
        End Get
        Set(ByVal Value As Boolean)
            _Toolbar = Value
        End Set
    End Property

    <System.ComponentModel.Category("2 - UI display options"),
        System.ComponentModel.DisplayName("Hide Home button"),
        System.ComponentModel.Description("Hide/Show Home button"),
         System.ComponentModel.DefaultValueAttribute(False)> _
    Public Property homebutton() As Boolean
        Get
            Return _homebutton
        End Get
        Set(ByVal Value As Boolean)
            _homebutton = Value
        End Set
    End Property

    <System.ComponentModel.Category("2 - UI display options"),
        System.ComponentModel.DisplayName("Hide Search function button"),
        System.ComponentModel.Description("Hide/Show Search"),
         System.ComponentModel.DefaultValueAttribute(False)> _
    Public Property search() As Boolean
        Get
            Return _search
        End Get
        Set(ByVal Value As Boolean)
            _search = Value
        End Set
    End Property

    <System.ComponentModel.Category("2 - UI display options"),
        System.ComponentModel.DisplayName("Hide Font Size button"),
        System.ComponentModel.Description("Hide/Show Font size button"),
         System.ComponentModel.DefaultValueAttribute(False)> _
    Public Property fontsize() As Boolean
        Get
            Return _fontsize
        End Get
        Set(ByVal Value As Boolean)
            _fontsize = Value
        End Set
    End Property

    ''' <summary>
    ''' Treeview display name for the root node.
    ''' </summary>
    <System.ComponentModel.Category("2 - UI display options"),
        System.ComponentModel.DisplayName("Treeview Root Node Display Name"),
        System.ComponentModel.Description("Display name for the root Node in the treeview"),
        System.ComponentModel.DefaultValueAttribute("Locations")> _
    Public Property RootNodeDisplayName() As String
        Get
            ' The "Locations" default here matches the last argument passed when reading
            ' RootNodeName, so the grid shows a value read with that fallback as not changed.
            Return _RootNodeDisplayName
        End Get
        Set(ByVal Value As String)
            _RootNodeDisplayName = Value
        End Set
    End Property

    <System.ComponentModel.Category("2 - UI display options"),
        System.ComponentModel.DisplayName("Listbox label - User Printers"),
        System.ComponentModel.Description("Listbox label - User Printers"),
        System.ComponentModel.DefaultValueAttribute("User Printers")> _
    Public Property Listboxlabeluserprinters() As String
        Get
            ' The three label properties hold display text only. Each one's DefaultValueAttribute
            ' repeats the text passed when its key is read.
            Return _ListboxlabelUserPrinters
        End Get
        Set(ByVal Value As String)
            _ListboxlabelUserPrinters = Value
        End Set
    End Property

    <System.ComponentModel.Category("2 - UI display options"),
        System.ComponentModel.DisplayName("Listbox label - Computer Printers"),
        System.ComponentModel.Description("Listbox label - Computer Printers"),
        System.ComponentModel.DefaultValueAttribute("Computer Printers")> _
    Public Property ListboxlabelComputerprinters() As String
        Get
            Return _ListboxlabelComputerPrinters
        End Get
        Set(ByVal Value As String)
            _ListboxlabelComputerPrinters = Value
        End Set
    End Property

    <System.ComponentModel.Category("2 - UI display options"),
        System.ComponentModel.DisplayName("Listbox label - All Printers"),
        System.ComponentModel.Description("Listbox label - All Printers"),
        System.ComponentModel.DefaultValueAttribute("All Printers on Computer")> _
    Public Property ListboxlabelAllprinters() As String
        Get
            Return _ListboxlabelAllPrinters
        End Get
        Set(ByVal Value As String)
            _ListboxlabelAllPrinters = Value
        End Set
    End Property

    <System.ComponentModel.Category("2 - UI display options"),
        System.ComponentModel.DisplayName("Application Title"),
        System.ComponentModel.Description("Application title"),
        System.ComponentModel.DefaultValueAttribute("Printer Connection Manager")> _
    Public Property Apptitle() As String
        Get
            ' Read from the License section under Settings/Admin, unlike the other UI texts, which
            ' come from Settings/Client.
            Return _AppTitle
        End Get
        Set(ByVal Value As String)
            _AppTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' Set the default font size of the treeview control.
    ''' </summary>
    <System.ComponentModel.Category("2 - UI display options"),
        System.ComponentModel.DisplayName("Font Default Size"),
        System.ComponentModel.Description("Set default font size"),
        System.ComponentModel.TypeConverter(GetType(clsFontSize)),
        System.ComponentModel.DefaultValueAttribute("8.25")> _
    Public Property defaultFontSize() As String
        Get
            ' The default is the string "8.25", matching the field's String type, and the grid
            ' converts through clsFontSize.
            Return _DefaultFontSize
        End Get
        Set(ByVal Value As String)
            _DefaultFontSize = Value
        End Set
    End Property

    '-----------------Catagory User right click menu options-----------------------------
    <System.ComponentModel.Category("3 - User right click menu options"),
        System.ComponentModel.DisplayName("Connect Printer"),
        System.ComponentModel.Description("Enable to allow users connect printers - just for current logged on session"),
        System.ComponentModel.DefaultValueAttribute("Enabled"),
        System.ComponentModel.TypeConverter(GetType(clsEnableDisable)),
    System.ComponentModel.DesignOnly(False)> _
    Public Property connectprinter() As String
        Get
            ' DesignOnly(False) is that attribute's normal value, so this entry appears in the
            ' grid like the other three menu options.
            Return _ConnectPrinter
        End Get
        Set(ByVal Value As String)
            _ConnectPrinter = Value
        End Set
    End Property

    <System.ComponentModel.Category("3 - User right click menu options"),
        System.ComponentModel.DisplayName("Assign User"),
        System.ComponentModel.Description("Enable to allow users to assign printers to there user account"),
        System.ComponentModel.DefaultValueAttribute("Enabled"),
        System.ComponentModel.TypeConverter(GetType(clsEnableDisable))> _
    Public Property AssignUser() As String
        Get
            Return _AssignUser
        End Get
        Set(ByVal Value As String)
            _AssignUser = Value
        End Set
    End Property

    <System.ComponentModel.Category("3 - User right click menu options"),
        System.ComponentModel.DisplayName("Assign Printer"),
        System.ComponentModel.Description("Enable to allow users assign printers to a computer"),
        System.ComponentModel.DefaultValueAttribute("Enabled"),
        System.ComponentModel.TypeConverter(GetType(clsEnableDisable))> _
    Public Property AssignComputer() As String
        Get
            Return _AssignComputer
        End Get
        Set(ByVal Value As String)
            _AssignComputer = Value
        End Set
    End Property

    <System.ComponentModel.Category("3 - User right click menu options"),
        System.ComponentModel.DisplayName("Set Location"),
        System.ComponentModel.Description("Allow users to set location for computers"),
        System.ComponentModel.DefaultValueAttribute("Enabled"),
        System.ComponentModel.TypeConverter(GetType(clsEnableDisable))> _
    Public Property SetLocation() As String
        Get
            ' All four menu options carry DefaultValueAttribute("Enabled"), so only values other
            ' than "Enabled" show in bold.
            Return _SetLocation
        End Get
        Set(ByVal Value As String)
            _SetLocation = Value
        End Set
    End Property
    '------------------Catagory Update xml file-----------------------------------------
    <System.ComponentModel.Category("4 - Update xml file"),
        System.ComponentModel.DisplayName("File location"),
        System.ComponentModel.Description("Network location of xml file (used to update setting.xml if no other management tool is used eg: Altiris,SCCM...) format:\\server\share\settings.xml"),
        System.ComponentModel.DefaultValueAttribute("")> _
    Public Property UpdateFileLocation() As String
        Get
            ' Empty on every new instance because the field is not read from the file. A value set
            ' here lasts only as long as this object unless other code stores it.
            Return _UpdateFileLocation
        End Get
        Set(ByVal Value As String)
            _UpdateFileLocation = Value
        End Set
    End Property

    <System.ComponentModel.Category("4 - Update xml file"),
        System.ComponentModel.DisplayName("File Version"),
        System.ComponentModel.Description("When version number is changed PCM will copy new version to local PC"),
        System.ComponentModel.DefaultValueAttribute("")> _
    Public Property FileVersion() As String
        Get
            Return _FileVersion
        End Get
        Set(ByVal Value As String)
            _FileVersion = Value
        End Set
    End Property
    '------------------Catagory Misc-----------------------------------------
    <System.ComponentModel.Category("5 - Misc"),
        System.ComponentModel.DisplayName("Do not remove printers list"),
        System.ComponentModel.Description("These printers will not be removed at logon time - Format \\Serrver\Printer;\\Server\Printer2;..."),
        System.ComponentModel.DefaultValueAttribute("")> _
    Public Property DoNotRemove() As String
        Get
            ' Kept as one string; nothing here splits it on semicolons or checks the printer
            ' paths.
            Return _DoNotRemove
        End Get
        Set(ByVal Value As String)
            _DoNotRemove = Value
        End Set
    End Property

    <System.ComponentModel.Category("5 - Misc"),
        System.ComponentModel.DisplayName("Do not remove any printers"),
        System.ComponentModel.Description("Printers will not be removed at logon time"),
            System.ComponentModel.TypeConverter(GetType(clsRemovePrinter)),
         System.ComponentModel.DefaultValueAttribute("False")> _
    Public Property DoNotRemoveAnyPrinters() As String
        Get
            ' The grid offers True and False from clsRemovePrinter, but because that list is not
            ' exclusive it also accepts typed text, which is stored unchanged.
            Return _DoNotRemoveAnyPrinters
        End Get
        Set(ByVal Value As String)
            _DoNotRemoveAnyPrinters = Value
        End Set
    End Property

    <System.ComponentModel.Category("5 - Misc"),
        System.ComponentModel.DisplayName("Show errors on startup"),
        System.ComponentModel.Description("Show errors on startup - Used for debugging errors at run time"),
        System.ComponentModel.DefaultValueAttribute(False)> _
    Public Property ShowErrors() As Boolean
        Get
            ' Stored as Boolean, so the grid offers its own True/False choice without a custom
            ' converter.
            Return _ShowErrors
        End Get
        Set(ByVal Value As Boolean)
            _ShowErrors = Value
        End Set
    End Property
#End Region

End Class

''' <summary>
''' Gives the DoNotRemoveAnyPrinters entry a drop-down of "True" and "False". As a StringConverter
''' it converts to and from String without change, so the chosen text goes straight into the
''' property.
''' </summary>
Public Class clsRemovePrinter
    Inherits System.ComponentModel.StringConverter

    ''' <summary>
    ''' Adds the values to the combo
    ''' </summary>
    ''' <param name="context"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>  
    Public Overloads Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        ' Builds a new list from SHList on each call and wraps it as the grid's standard values.
        Return New System.ComponentModel.TypeConverter.StandardValuesCollection(SHList)
    End Function

    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        ' Returning True makes the grid show the standard values as a drop-down.
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        ' False keeps the value editable, so text other than True and False can be typed and
        ' stored.
        Return False
    End Function

    Private Function SHList() As System.Collections.IList
        ' A Visual Basic Collection implements IList, so it can be returned as the standard
        ' values. Add with Nothing for key, before and after appends each item at the end, giving
        ' the order True then False.
        Dim objList As New Collection
        With objList
            .Add("True", Nothing, Nothing, Nothing)
            .Add("False", Nothing, Nothing, Nothing)
        End With
        Return (objList)
    End Function

End Class
