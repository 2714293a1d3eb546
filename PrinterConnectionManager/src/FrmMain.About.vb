' Shows an About box on F1 with this program's name, file version and last write time, plus the
' same for Printermanager.exe in the startup folder.
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "Menu Toolbar Events"
    Private Sub FrmMain_KeyDown(ByVal sender As Object, _
 ByVal e As System.Windows.Forms.KeyEventArgs) _
 Handles Me.KeyDown
        Try
            ' Other keys return here, before any file is read.
            If e.KeyCode <> Keys.F1 Then Exit Sub

            Dim message As String = ""

            Dim strVersion As String = ""
            ' A missing file, or a FileVersion that is empty or not dotted numbers, throws and
            ' goes to the Catch.
            strVersion = "Version:" & Version.Parse(FileVersionInfo.GetVersionInfo(Application.StartupPath & "\" & "Printermanager.exe").FileVersion).ToString & vbCrLf & "Date: " & (System.IO.File.GetLastWriteTime(Application.StartupPath & "\" & "Printermanager.exe"))


            message = Application.ProductName & vbCrLf & "Version: " & Version.Parse(FileVersionInfo.GetVersionInfo(Application.ExecutablePath).FileVersion).ToString & _
            vbCrLf & "Date: " & (System.IO.File.GetLastWriteTime(Application.ExecutablePath))
            message = message & vbCrLf & vbCrLf & "PrintManager.exe" & vbCrLf & strVersion & vbCrLf & vbCrLf & "Copyright 2015 Contoso Ltd."
            If e.KeyCode = Keys.F1 Then
                MessageBox.Show(message, "About PCM", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' The failing call's message and source are joined by a dash, and no About box is
            ' shown.
            MessageBox.Show(ex.Message & " - " & ex.Source, "Error getting version info")
        End Try

    End Sub

#End Region


End Class
