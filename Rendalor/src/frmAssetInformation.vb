''' <summary>
''' Accepts an asset's serial number, model number, manufacturer and description only when all four
''' hold non-blank text. Each box checks itself when focus leaves it, and the OK handler checks all
''' four again before setting the dialog result.
''' </summary>
Public Class frmAssetInformation

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Trim makes a whitespace-only entry count as empty, so "   " fails the same as "".
        If (txtSerialNum.Text.Trim = String.Empty) Or _
            (txtModelNum.Text.Trim = String.Empty) Or _
            (txtManufacturer.Text.Trim = String.Empty) Or _
            (txtDescription.Text.Trim = String.Empty) Then

            MsgBox("Asset Serial Number, Model, Manufacturer and Description must be specified.", MsgBoxStyle.OkOnly)
        Else
            ' This is reached only when all four fields have text; on a form opened with
            ' ShowDialog it closes the form and returns OK.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub txtSerialNum_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSerialNum.Validating
        If txtSerialNum.Text.Trim = String.Empty Then
            MsgBox("Asset Serial Number must be specified.", MsgBoxStyle.OkOnly)
            ' Cancelling keeps focus in this box until a value is entered, and the other three
            ' handlers follow the same pattern.
            e.Cancel = True
        End If
    End Sub

    Private Sub txtModelNum_Validating1(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtModelNum.Validating
        If txtModelNum.Text.Trim = String.Empty Then
            MsgBox("Asset Model Number must be specified.", MsgBoxStyle.OkOnly)
            e.Cancel = True
        End If
    End Sub

    Private Sub txtManufacturer_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtManufacturer.Validating
        If txtManufacturer.Text.Trim = String.Empty Then
            MsgBox("Asset Manufacturer must be specified.", MsgBoxStyle.OkOnly)
            e.Cancel = True
        End If
    End Sub

    Private Sub txtDescription_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDescription.Validating
        If txtDescription.Text.Trim = String.Empty Then
            MsgBox("Asset Description must be specified.", MsgBoxStyle.OkOnly)
            e.Cancel = True
        End If
    End Sub
End Class
