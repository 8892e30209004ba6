''' <summary>
''' A message box for a test set-up prompt that shows the set-up's picture above the prompt.
''' ShowDialog returns OK or Cancel.
''' </summary>
Public Class PictureMsgBox

    Public Sub New(ByVal prompt As String, ByVal title As String, ByVal picture As PictureBox)
        InitializeComponent()
        lblPrompt.Text = prompt
        Me.Text = title
        If picture IsNot Nothing Then
            picSetup.Image = picture.Image
        End If
    End Sub

End Class
