' Creates a new organizational unit under the OU selected in the main form's tree view, named from
' TextBox1 and bound with the stored client credentials. The handler binds to the selected node's
' path, creates and commits the child OU, then adds a tree node keyed by the new LDAP path so
' later selections can bind to it the same way.
Imports System.IO
Imports System.DirectoryServices


Public Class frmAddLocation


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        'This is where we add the new AD object...

        'Get the Path of the currently selected node in the TreeView
        Dim nodepath As String = FrmMain.TreeView1.SelectedNode.Name

        'Try binding to the current OU path
        Dim dirEntry As DirectoryEntry
        Dim newOU As DirectoryEntry
        Try
            dirEntry = New DirectoryEntry(nodepath, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)
            dirEntry.RefreshCache()
            ' Non-OU selections leave silently, with the dialog still open.
            If UCase(dirEntry.SchemaClassName) <> "ORGANIZATIONALUNIT" Then
                Exit Sub
            End If
        Catch ex As Exception
            Console.WriteLine("Error:   Bind failed.")
            Console.WriteLine("         {0}", ex.Message)
            Exit Sub
        End Try

        Dim ndename As String = TextBox1.Text

        Try
            FrmMain.TreeView1.SelectedNode.Expand()
            newOU = dirEntry.Children.Add("OU=" & ndename, "OrganizationalUnit")
            newOU.CommitChanges()
            Dim thePath As String = "LDAP://" & "OU=" & ndename & "," & Mid(dirEntry.Path, 8, dirEntry.Path.Length - 7)
            FrmMain.TreeView1.SelectedNode.Nodes.Add(thePath, ndename, "OU", "OU")
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Error Creating Location...")
            Exit Sub
        End Try

        ' OK is set only after the directory commit and tree update both succeed.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
