' Lets the user pick the verification kit data file, either by searching every ready removable
' drive for VerKitInfo.ini or through an open-file dialog, and puts the chosen path in txtPath.
Imports System.IO

Public Class frmVNAKitData
    Private lastDirectory As String = "C:\"
    Private Sub btnAuto_Click(sender As Object, e As EventArgs) Handles btnAuto.Click

        For Each USB_Type As DriveInfo In System.IO.DriveInfo.GetDrives
            If USB_Type.DriveType = DriveType.Removable And USB_Type.IsReady Then
                ' Drives are checked in GetDrives order, and the first match ends the scan; with
                ' no ready removable drive, txtPath keeps its earlier text, so the message appears
                ' only if it was empty.
                txtPath.Text = SearchFolder(USB_Type.ToString(), "VerKitInfo.ini")
                If txtPath.Text <> String.Empty Then Return
            End If
        Next

        If txtPath.Text = String.Empty Then
            MsgBox("Failed to find verification kit data file.")
        End If
    End Sub

    ''' <summary>
    ''' The search is depth-first, checking a folder's files before its subfolders; an access-denied
    ''' folder yields an empty result, and its parent continues with the next subfolder.
    ''' </summary>
    Private Function SearchFolder(folder As String, filename As String) As String

        Try
        Dim successFiles As String() = Directory.GetFiles(folder, filename)
        If (successFiles.Length > 0) Then
            Return successFiles(0)
        End If

        Dim folders As String() = Directory.GetDirectories(folder)
        For Each navFolder As String In folders
            Dim result As String = SearchFolder(navFolder, filename)
            If result <> String.Empty Then
                Return result
            End If
        Next

        Catch ex As UnauthorizedAccessException
        End Try

        Return String.Empty
    End Function
    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Using openFileDlg As New OpenFileDialog

        openFileDlg.Filter = "Verification Kit |VerKitInfo.ini|INI File |*.ini|All files (*.*)|*.*"
        ' lastDirectory persists for the life of the form, so the dialog reopens in the folder of
        ' the last chosen file.
        openFileDlg.InitialDirectory = lastDirectory
        Dim result As Integer = openFileDlg.ShowDialog()
        If openFileDlg.FileName <> String.Empty Then
            lastDirectory = Path.GetDirectoryName(openFileDlg.FileName)
        End If

        If result <> Windows.Forms.DialogResult.OK Then
            Return
        End If

        txtPath.Text = openFileDlg.FileName
        End Using
    End Sub

End Class
