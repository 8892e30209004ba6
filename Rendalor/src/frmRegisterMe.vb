Imports System.IO

''' <summary>
''' Shown when the program finds no valid licence: tells where the licence file belongs and
''' installs a licence file the user chooses there. The licence is read at the next start.
''' </summary>
Public Class frmRegisterMe

    Private Sub frmRegisterMe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Register " & My.Settings.ProductName
        ' The message shows the same path that Register later copies to, so the user sees where
        ' the file will go.
        lblMessage.Text = My.Settings.ProductName & " is not registered on this computer." & vbCrLf & vbCrLf & _
                          "Choose the licence file you received and click Register. It is installed as " & License.GetLicenseFilePath() & _
                          " and read the next time the program starts."
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Using dlg As New OpenFileDialog
            dlg.Title = "Licence file"
            ' The .lf filter is listed first, so it is the one selected when the dialog opens.
            dlg.Filter = "Licence files (*.lf)|*.lf|All files (*.*)|*.*"
            If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                txtLicenseFile.Text = dlg.FileName
            End If
        End Using
    End Sub

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Dim source As String = txtLicenseFile.Text.Trim
        ' An empty, mistyped or missing path stops here with a message and changes nothing.
        If Not File.Exists(source) Then
            MsgBox("Please choose the licence file.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Dim target As String = License.GetLicenseFilePath()
        Try
            ' CreateDirectory creates any missing parent folders and does nothing if the folder
            ' already exists.
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            ' The True argument overwrites any licence file already at the target.
            File.Copy(source, target, True)
            WriteLog("Licence file installed: " & target, TraceEventType.Information)
            MsgBox("The licence file is installed. Please start " & My.Settings.ProductName & " again.", MsgBoxStyle.Information, Me.Text)
            ' OK is returned only after the copy succeeds. On any failure the dialog stays open so
            ' the user can try again.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ' The full exception goes to the log. The user sees only its message.
            WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Unable to install the licence file:" & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Please run as Administrator.", MsgBoxStyle.Critical, Me.Text)
        End Try
    End Sub

End Class
