' Lets a property grid pick an OU through the Windows directory-service container browser and
' returns the chosen path as the property value. GetEditStyle requests a modal editor when the
' grid passes a context with an instance. EditValue then fills the DsBrowseInfo structure held in
' a field and calls DsBrowseForContainerW. It keeps the incoming value unless the browse reports
' BrowseOk.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Runtime.InteropServices

Public Class clsDSBrowse : Inherits UITypeEditor

    Private dsbi As Defs.DsBrowseInfo

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object

        Dim ReturnVal As Integer

        If (Not context Is Nothing) AndAlso (Not context.Instance Is Nothing) AndAlso (Not provider Is Nothing) Then
            If CStr(value) <> "" Then
                dsbi.Path = CStr(value)

            End If
        End If

        ' The native call reads Size to recognise the structure, so it must be the marshalled size
        ' rather than the managed one.
        dsbi.Size = Marshal.SizeOf(GetType(Defs.DsBrowseInfo))
        dsbi.PathSize = Defs.DsBrowseInfo.MAX_PATH
        dsbi.Caption = "Select Root OU"
        dsbi.Title = "Select a OU from the list."
        dsbi.ReturnFormat = Defs.LibWrap.ADS_FORMAT_WINDOWS
        dsbi.Flags = Defs.LibWrap.DSBI_ENTIREDIRECTORY
        dsbi.Root = "LDAP:"
        ' This preallocates a null-filled buffer that the dialog writes the selected path into.
        dsbi.Path = New String(vbNullChar, 257)
        ' Owning the dialog by the main form's window keeps it modal to that form.
        dsbi.OwnerHandle = FrmMain.Handle

        ReturnVal = Defs.LibWrap.DsBrowseForContainerW(dsbi)

        ' Only BrowseOk replaces the value; otherwise the value passed in is returned unchanged.
        If ReturnVal = Defs.LibWrap.BrowseStatus.BrowseOk Then
            value = dsbi.Path
        End If

        ' The base UITypeEditor.EditValue returns the value it is given, so this yields the chosen
        ' or original path.
        Return MyBase.EditValue(context, provider, value)
    End Function

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        If (Not context Is Nothing) AndAlso (Not context.Instance Is Nothing) Then
            Return UITypeEditorEditStyle.Modal
        Else
            Return MyBase.GetEditStyle(context)
        End If
    End Function

End Class
