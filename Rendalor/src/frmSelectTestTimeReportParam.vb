''' <summary>
''' Parameters of the test time report: the models (checked) and the shipping date range.
''' </summary>
Public Class frmSelectTestTimeReportParam
    Private adapter As DatabaseLibrary.Adapter

    Public Sub New(ByRef execAdapter As DatabaseLibrary.Adapter)
        InitializeComponent()
        adapter = execAdapter
    End Sub

    Private Sub frmSelectTestTimeReportParam_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim models As New DataTable
        If Not adapter.GetProductModels(models) Then
            MsgBox("Failed to get Model list from Product table!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            ' On failure the form stays open with an empty model list, and the dates keep their
            ' designer values.
            Return
        End If
        For Each row As DataRow In models.Rows
            ' Only the descriptions are listed, so a checked item is identified by its text alone.
            chkListModel.Items.Add(CStr(row("ModelDescription")))
        Next
        ' The range defaults to one month back through today. AddMonths uses the month's last day
        ' when the current day does not exist there.
        dateFrom.Value = Date.Today.AddMonths(-1)
        dateTo.Value = Date.Today
    End Sub

End Class
