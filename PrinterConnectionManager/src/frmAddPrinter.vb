' Creates a printer group in the directory container selected in the main form's tree, then adds a
' matching child node under it. The OK handler builds the group name from a configured pattern and
' stores the printer settings in one delimited group property. It binds with the client
' credentials held in GlobalVar and commits the group before touching the tree. Cancel only closes
' the form.
Imports System.DirectoryServices
Imports System.IO
Imports System.Xml

Public Class frmAddPrinter

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Dim GroupNameFormat As String = XML.Read_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "GroupNameFormat", "%Server%-%Share%-%xxx%")
        Dim AddGroup As String
        Dim AddGroup1 As String
        Dim GenRand As System.Random = New Random
        Dim RandString As String = ""
        Dim i As Integer
        ' Three random capitals from A to Z (codes 65 to 90) fill the %xxx% token.
        For i = 0 To 2
            RandString = RandString & ChrW(GenRand.Next(65, 91))
        Next

        AddGroup = GroupNameFormat.Replace("%Server%", txtServer.Text)
        AddGroup1 = AddGroup.Replace("%Share%", txtShare.Text)
        AddGroup = AddGroup1.Replace("%Description%", txtDescription.Text)
        AddGroup1 = AddGroup.Replace("%xxx%", RandString)
        ' For example, pattern "%Server%-%Share%-%xxx%" with server "PS1", share "Lab" and random
        ' "QKZ" gives "PS1-Lab-QKZ".
        GroupNameFormat = AddGroup1.Trim


        Try
            ' Only container nodes imaged "OU" or "World" get a group; other selections create
            ' nothing.
            If FrmMain.TreeView1.SelectedNode.SelectedImageKey = "OU" Or FrmMain.TreeView1.SelectedNode.SelectedImageKey = "World" Then
                FrmMain.TreeView1.SelectedNode.Expand()
                Dim objdirParent As New DirectoryEntry(FrmMain.TreeView1.SelectedNode.Name, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)
                Dim objdirChild As DirectoryEntry = objdirParent.Children.Add("cn=" & GroupNameFormat, "group")
                ' Each pair is written as key:value followed by the delimiter, and a new printer
                ' always starts with the default-printer flag set to False.
                objdirChild.Properties(GlobalVar.GroupProperty).Value = "Description:" & txtDescription.Text & GlobalVar.Delimiter & GlobalVar.PrintServer & ":" & txtServer.Text & GlobalVar.Delimiter & GlobalVar.PrintShare & ":" & txtShare.Text & GlobalVar.Delimiter & GlobalVar.AutoConnect & ":" & chkReconnect.Checked & GlobalVar.Delimiter & GlobalVar.strDefaultPrinter & ":False" & GlobalVar.Delimiter & GlobalVar.DisabledPrinter & ":" & chkDisabled.Checked & GlobalVar.Delimiter
                objdirChild.CommitChanges()

                If chkDisabled.Checked Then
                    ' The node is keyed by the new group's directory path, and its image shows
                    ' whether the printer is disabled.
                    FrmMain.TreeView1.SelectedNode.Nodes.Add(objdirChild.Path, txtDescription.Text, GlobalVar.strDisablePrinter, GlobalVar.strDisablePrinter)
                Else
                    FrmMain.TreeView1.SelectedNode.Nodes.Add(objdirChild.Path, txtDescription.Text, GlobalVar.strPrinter, GlobalVar.strPrinter)
                End If
            End If
        Catch ex As Exception
            ' Because the tree node is added after the commit, a failed commit leaves the tree
            ' unchanged.
            MessageBox.Show(ex.Message, "Error Adding New Printer")
        End Try
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
