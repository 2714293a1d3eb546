' Holds state shared across the program: string constants, two module-level lists of Active
' Directory attribute names, and the interop declarations for the directory container browser in
' dsuiext.dll. The constants' text matches labels used on settings in clsProperties. The attribute
' getters in clsProperties fall back on the first entry of these lists. A caller fills a
' DsBrowseInfo, passes it by reference to LibWrap.DsBrowseForContainerW, and compares the integer
' it returns with BrowseStatus.
Imports System.Runtime.InteropServices

''' <summary>
''' This will handle all of the global constants.
''' </summary>
Module Defs
    ''' <summary>
    ''' Each constant's text equals a DisplayName (or, for ADUserAttrib, a Description) on a
    ''' clsProperties property. For example, Client_Account and the ClientAccount property both read
    ''' "Client account", so renaming one side alone makes them stop matching.
    ''' </summary>
    Public Const Root_OU As String = "Active Directory OU"
    Public Const ADUserAttrib As String = "AD Attribute to use for user info"
    Public Const RCSet_Location As String = "Set Location"
    Public Const RCAssignComputer As String = "Assign Printer"
    Public Const RCAssignUser As String = "Assign User"
    Public Const RCConnectPrinter As String = "Connect Printer"
    Public Const Client_Account As String = "Client account"
    Public Const Client_Password As String = "Client account password"
    Public Const Home_Button As String = "Hide Home button"
    Public Const Hide_Toolbar As String = "Hide Tool bar"
    Public Const Hide_Search As String = "Hide Search function button"
    Public Const Hide_Font As String = "Hide Font Size button"
    Public Const TreeViewDisplayName As String = "Treeview Root Node Display Name"
    Public Const Domain_User As String = "Domain - User"
    Public Const Domain_Computer As String = "Domain - Computer"
    Public Const ADAttributeUser As String = "AD Attribute - User"
    Public Const ADAttributeComputer As String = "AD Attribute - Computer"
    Public Const ADAttributeLocation As String = "AD Attribute - Location"
    Public Const ListboxAllPrinters As String = "Listbox label - All Printers"
    Public Const ListBoxComputerPrinters As String = "Listbox label - Computer Printers"
    Public Const ListBoxUserPrinters As String = "Listbox label - User Printers"
    Public Const DFontSize As String = "Font Default Size"
    Public Const UpdateFile As String = "File location"
    Public Const sFileVersion As String = "File Version"
    Public Const Admin_Group As String = "Group - PCM Admin"
    Public Const ServiceDesk_Group As String = "Group - Service Desk"
    Public Const DoNotRemovePrinter As String = "Do not remove printers list"
    Public Const DoNotRemoveAny As String = "Do not remove any printers"
    Public Const Show_Errors As String = "Show errors on startup"
    Public Const Multi_Domain As String = "Multi Domain - Domain names"
    Public Const App_Title As String = "Application Title"
    ''' <summary>
    ''' These lists are shared by the whole program. When an attribute field is Nothing,
    ''' clsProperties reads Item(0): UserADAttribute reads the first list, and the computer and
    ''' location getters read the second. Each list must hold at least one name before such a getter
    ''' runs, or Item(0) throws ArgumentOutOfRangeException.
    ''' </summary>
    Public ADAttributeList As New List(Of String)
    Public ADComputerAttributeList As New List(Of String)

    ''' <summary>
    ''' Class for pulling data from AD for root OU
    ''' </summary>
    ''' <remarks></remarks>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure DsBrowseInfo
        ''' <summary>
        ''' A Const takes no space in the structure, so it does not change the marshaled layout. The
        ''' fields below are laid out in declaration order, and that order is what the native call
        ''' sees, with each String marshaled as a UTF-16 pointer.
        ''' </summary>
        Public Const MAX_PATH As Integer = 256
        Public Size As Integer
        Public OwnerHandle As IntPtr
        Public Caption As String
        Public Title As String
        Public Root As String
        Public Path As String
        Public PathSize As Integer
        Public Flags As Integer
        Public Callback As IntPtr
        Public Param As Integer
        Public ReturnFormat As Integer
        Public UserName As String
        ' * only set by function if not null
        Public Password As String
        ' * only set by function if not null
        Public ObjectClass As String
        Public ObjectClassSize As Integer
    End Structure

    ''' <summary>
    ''' Browser.  
    ''' </summary>
    Public Class LibWrap
        ''' <summary>
        ''' 1 and 2 are the Win32 dialog result codes for OK and Cancel, and -1 marks failure.
        ''' </summary>
        Public Enum BrowseStatus As Integer
            BrowseError = -1
            BrowseOk = 1
            BrowseCancel = 2
        End Enum
        Public Const DSBI_ENTIREDIRECTORY As Integer = &H90000
        Public Const ADS_FORMAT_WINDOWS As Integer = 1

        ''' <summary>
        ''' ByRef passes a pointer to the marshaled structure, so fields the native call writes are
        ''' copied back into info.
        ''' </summary>
        Public Declare Unicode Function DsBrowseForContainerW Lib "dsuiext.dll" (ByRef info As DsBrowseInfo) As Integer
    End Class

End Module
