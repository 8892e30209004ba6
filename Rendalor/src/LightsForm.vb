''' <summary>
''' Class whose only code is an empty handler for YellowOffPictureBox clicks, so clicking it does
''' nothing.
''' </summary>
Public Class LightsForm


    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YellowOffPictureBox.Click

    End Sub
End Class
