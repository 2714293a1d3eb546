''' <summary>
''' Lists the toolbar search's matches and leaves the chosen printer's adspath in
''' strSelectedPrinter, or "" when cancelled.
''' </summary>
Public Class frmSearchResult

    Private Sub frmSearchResult_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        GlobalVar.strSelectedPrinter = ""
        ListBox1.Items.AddRange(GlobalVar.strSearchResults.ToArray())
        If ListBox1.Items.Count > 0 Then ListBox1.SelectedIndex = 0
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click, ListBox1.DoubleClick
        If ListBox1.SelectedItem IsNot Nothing Then
            'Each entry is "share | description | adspath"
            Dim strEntry As String = ListBox1.SelectedItem.ToString
            GlobalVar.strSelectedPrinter = strEntry.Substring(strEntry.LastIndexOf(" | ") + 3)
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        GlobalVar.strSelectedPrinter = ""
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
