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

        ' Size must equal the marshalled size of DsBrowseInfo, so keep it in step with any
        ' change to that structure.
        dsbi.Size = Marshal.SizeOf(GetType(Defs.DsBrowseInfo))
        dsbi.PathSize = 256
        dsbi.Caption = "Select Root OU"
        dsbi.Title = "Select a OU from the list."
        dsbi.ReturnFormat = 1
        dsbi.Flags = &H90000
        dsbi.Root = "LDAP:"
        dsbi.Path = New String(vbNullChar, 257)
        ' Owning the dialog by the main form keeps it above that window while it is open.
        dsbi.OwnerHandle = FrmMain.Handle

        ReturnVal = Defs.LibWrap.DsBrowseForContainerW(dsbi)

        ' Only a result of 1 replaces the value; otherwise the value passed in is returned
        ' unchanged.
        If ReturnVal = 1 Then
            value = dsbi.Path
        End If

        Return MyBase.EditValue(context, provider, value)
    End Function

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        ' Modal puts a button in the grid cell that opens the browser. Without a context the
        ' base style applies.
        If (Not context Is Nothing) AndAlso (Not context.Instance Is Nothing) Then
            Return UITypeEditorEditStyle.Modal
        Else
            Return MyBase.GetEditStyle(context)
        End If
    End Function

End Class
