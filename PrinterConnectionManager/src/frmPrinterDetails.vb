' Lets the user edit one printer's settings, which are stored as a single delimited "Key:Value"
' string in the GroupProperty attribute of a directory object. The path to that object is the Name
' of the node selected in FrmMain.TreeView1, so a node must be selected before the form loads and
' when OK is clicked. Load parses the stored string with GetValue to fill the controls. OK
' rebuilds the whole string, writes it back and updates the node's text and icon to match.
Imports System.DirectoryServices

Public Class frmPrinterDetails
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim oldImage As String = ""
        Dim sDefaultPrinter As String
        Dim strImageKey As String
        Try
            Dim oEntry As DirectoryEntry
            oldImage = FrmMain.TreeView1.SelectedNode.SelectedImageKey
            strImageKey = ""
            sDefaultPrinter = "False"

            oEntry = New DirectoryEntry(FrmMain.TreeView1.SelectedNode.Name, PGProperties.ClientAccount, PasswordText)

            ' Appending "" turns an unset attribute into an empty string, so GetValue always
            ' receives a string.
            Dim strSettings As String = oEntry.Properties(GroupProperty).Value & ""
            ' The default-printer flag has no control on this form, so it is read back here to
            ' keep it in the rewritten value.
            If GetValue(strSettings, strDefaultPrinter) = "True" Then
                sDefaultPrinter = "True"
            Else
                sDefaultPrinter = "False"
            End If

            ' The whole attribute is replaced, so only these six keys are kept. CStr on a Boolean
            ' gives "True" or "False", which are the values Load compares against.
            oEntry.Properties(GroupProperty).Value = "Description:" + txtDescription.Text + Delimiter + "PrintServer:" + txtPrintServer.Text + Delimiter + "Share:" + txtShare.Text + Delimiter + "AutoConnect:" + CStr(chkReconnect.Checked) + Delimiter + "Disabled:" + CStr(chkDisabled.Checked) + Delimiter + "DefaultPrinter:" + sDefaultPrinter + Delimiter
            oEntry.CommitChanges()
            oEntry.Dispose()

            FrmMain.TreeView1.SelectedNode.Text = txtDescription.Text


            ' If the old icon key matches none of the four cases below, the node gets the plain
            ' printer icon.
            strImageKey = strPrinter

            ' Disabling keeps the default state, e.g. strDefaultPrinter becomes
            ' strDisabledDefaultPrinter.
            If chkDisabled.Checked = True Then
                Select Case oldImage
                    Case strPrinter
                        strImageKey = strDisablePrinter
                    Case strDefaultPrinter
                        strImageKey = strDisabledDefaultPrinter
                    Case strDisablePrinter
                        strImageKey = strDisablePrinter
                    Case strDisabledDefaultPrinter
                        strImageKey = strDisabledDefaultPrinter
                End Select
            End If

            ' Re-enabling maps each disabled icon back to its enabled form.
            If chkDisabled.Checked = False Then
                Select Case oldImage
                    Case strDisablePrinter
                        strImageKey = strPrinter
                    Case strDisabledDefaultPrinter
                        strImageKey = strDefaultPrinter
                    Case strPrinter
                        strImageKey = strPrinter
                    Case strDefaultPrinter
                        strImageKey = strDefaultPrinter
                End Select
            End If
            ' All three keys are set, so the icon is the same whether or not the node is selected.
            FrmMain.TreeView1.SelectedNode.SelectedImageKey = strImageKey
            FrmMain.TreeView1.SelectedNode.StateImageKey = strImageKey
            FrmMain.TreeView1.SelectedNode.ImageKey = strImageKey


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Saving Settings")
        End Try

        ' The dialog closes with OK whether or not the save succeeded.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmPrinterDetails_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oEntry As DirectoryEntry
        oEntry = New DirectoryEntry(FrmMain.TreeView1.SelectedNode.Name)
        Try
            If oEntry.Properties.Contains(GroupProperty) = True Then
                ' Only the attribute's first value is parsed.
                Dim strSettings As String = oEntry.Properties(GroupProperty)(0).ToString
                txtDescription.Text = GetValue(strSettings, Description)
                txtPrintServer.Text = GetValue(strSettings, PrintServer)
                txtShare.Text = GetValue(strSettings, PrintShare)

                ' Any stored value other than exactly "True" leaves the box unchecked.
                If GetValue(strSettings, AutoConnect) = "True" Then
                    chkReconnect.Checked = True
                Else
                    chkReconnect.Checked = False
                End If

                If GetValue(strSettings, DisabledPrinter) = "True" Then
                    chkDisabled.Checked = True
                Else
                    chkDisabled.Checked = False
                End If

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Getting Printers")
            ' The empty fields must not be saved over the stored settings.
            OK_Button.Enabled = False
        Finally
            ' The Finally block disposes the entry on both the success and error paths.
            oEntry.Dispose()
        End Try

    End Sub
End Class
