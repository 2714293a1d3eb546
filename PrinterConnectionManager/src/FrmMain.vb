' Declares the main window's controls, its disposal and the class-level state flags, while its
' other partial part builds and lays out the controls through InitializeComponent. The constructor
' must call InitializeComponent before any control field is used, because until then every control
' field is Nothing.
Imports Microsoft.Win32

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The component container is disposed only on an explicit Dispose call (disposing
            ' True) and only if it was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form still releases its handle and child controls
            ' even if disposing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The WithEvents declarations let event handlers declared with Handles clauses bind to these
    ''' controls once InitializeComponent assigns them.
    ''' </summary>
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TxtNumberPCs As System.Windows.Forms.TextBox
    Friend WithEvents btnLicense As System.Windows.Forms.Button
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TxtLicenseKey As System.Windows.Forms.TextBox
    Friend WithEvents txtLicenseName As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents brnClearAll As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnRemoveSite As System.Windows.Forms.Button
    Friend WithEvents btnRemovePrinter As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ConnectPrinter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ConnectPrinterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnHome As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents btnsearchp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SearchText As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    ''' <summary>
    ''' These are DataGridView column fields: one check box column, one image column and two text
    ''' columns.
    ''' </summary>
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn

    'access levels
    Dim AdminGroup As Boolean = False
    ''' <summary>
    ''' Both access flags start False, so no elevated access is assumed until something sets them.
    ''' </summary>
    Dim HelpDesk As Boolean = False

    ''' <summary>
    ''' "Not Set" is the placeholder location text until a real location is assigned.
    ''' </summary>
    Dim strLocation As String = "Not Set"

    Dim strLocationADSPath As String = ""

    ''' <summary>
    ''' This starts False until a domain has been found.
    ''' </summary>
    Dim bDomainFound As Boolean = False

    'user settings
    Dim bAssignComputer As Boolean = True
    ''' <summary>
    ''' Assigning to the computer, the user and the location is on by default, while connecting a
    ''' printer is off.
    ''' </summary>
    Dim bAssignUser As Boolean = True
    Dim bSetLocation As Boolean = True
    Dim bConnectPrinter As Boolean = False

    'License
    Dim bLicense As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
