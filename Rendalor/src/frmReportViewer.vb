Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' Shows a report.
''' </summary>
Public Class frmReportViewer

    Public Sub New(ByVal report As ReportDocument)
        InitializeComponent()
        ' The viewer displays whatever ReportDocument the caller built.
        CrystalReportViewer1.ReportSource = report
    End Sub

    Public Sub HideTreeView()
        ' None hides the side tool panel, so the report takes the whole viewer.
        CrystalReportViewer1.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
    End Sub

End Class
