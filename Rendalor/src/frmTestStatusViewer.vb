' Status window whose Close button disposes the form rather than only closing it.
Imports System.Windows.Forms

Public Class frmTestStatusViewer

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Dispose()
    End Sub

End Class
