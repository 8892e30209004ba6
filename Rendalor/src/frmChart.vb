' Shows one unit's measurement results as a chart beside a raw-data list, and hands drawing,
' scaling, markers, printing and saving to a Charting object built over chartResult and lvRawData.
' Each constructor overload follows the same order: designer setup, a caption made from the model
' and serial numbers, creating Charting, InitializeChart, then the title, series, data and
' optional limit lines. The menu and toolbar handlers act on chartResult and mostly do nothing
' when it has no series. The mouse handlers link chart points to list rows and let the first
' series be dragged out and dropped as a new line series.
Imports System.ComponentModel


Public Class frmChart
    ' Form Level Variables ----------------------------------------------------------
    Dim m_ModelNumber As String
    Dim m_SerialNumber As String

    ' Form Objects ------------------------------------------------------------------
    Dim m_Charting As Charting

    ' Form Variables ----------------------------------------------------------------
    Private isMouseDown As Boolean = False

    ' Form Events -------------------------------------------------------------------
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Disposing closes the form and releases its controls, so neither the form nor its
        ' Charting can be used again.
        Me.Dispose()
    End Sub

    ' Form Methods ------------------------------------------------------------------
    Public Sub New(ByVal modelNumber As String, ByVal serialNumber As String, ByVal chartTitle As String, ByVal seriesName As String, ByVal xValue As Double, ByVal yValue As Double, Optional ByVal upperLimitSeriesName As String = "Upper Limit", Optional ByVal upperLimitValue As Double = 999, Optional ByVal lowerLimitSeriesName As String = "Lower Limit", Optional ByVal lowerLimitValue As Double = -999)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = modelNumber + " S/N: " + serialNumber
        m_ModelNumber = modelNumber
        m_SerialNumber = serialNumber

        ' Charting is given the designer's chart and list controls, so it has to be created after
        ' InitializeComponent; before that call those fields are still Nothing.
        m_Charting = New Charting(chartResult, lvRawData)

        m_Charting.InitializeChart()
        ' The series is created by name before data is added under the same name.
        m_Charting.AddSeries(seriesName)
        m_Charting.SetChartTitle(chartTitle)
        ' Both limits are always passed on. When the caller leaves them out, Charting receives the
        ' defaults 999 and -999.
        m_Charting.AddSingleData(seriesName, xValue, yValue, upperLimitSeriesName, upperLimitValue, lowerLimitSeriesName, lowerLimitValue)
    End Sub

    Public Sub New(ByVal modelNumber As String, ByVal serialNumber As String, ByVal chartTitle As String, ByVal seriesName As String, ByVal xValue() As Double, ByVal yValue() As Double, Optional ByVal upperLimitSeriesName As String = "Upper Limit", Optional ByVal upperLimitValue() As Double = Nothing, Optional ByVal lowerLimitSeriesName As String = "Lower Limit", Optional ByVal lowerLimitValue() As Double = Nothing)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = modelNumber + " S/N: " + serialNumber
        m_ModelNumber = modelNumber
        m_SerialNumber = serialNumber

        m_Charting = New Charting(chartResult, lvRawData)

        m_Charting.InitializeChart()
        m_Charting.AddSeries(seriesName)
        m_Charting.SetChartTitle(chartTitle)
        ' Numeric-array overload: the data goes in first, and then each limit that was supplied.
        m_Charting.AddArrayData(seriesName, xValue, yValue)
        ' A limit array left as Nothing adds no limit series. A given limit reuses the data's x
        ' array, so limit value i sits at the same x as data point i.
        If Not upperLimitValue Is Nothing Then m_Charting.AddArrayLimit(upperLimitSeriesName, xValue, upperLimitValue)
        If Not lowerLimitValue Is Nothing Then m_Charting.AddArrayLimit(lowerLimitSeriesName, xValue, lowerLimitValue)
    End Sub

    Public Sub New(ByVal modelNumber As String, ByVal serialNumber As String, ByVal chartTitle As String, ByVal seriesName As String, ByVal xValue() As String, ByVal yValue() As String, Optional ByVal upperLimitSeriesName As String = "Upper Limit", Optional ByVal upperLimitValue() As String = Nothing, Optional ByVal lowerLimitSeriesName As String = "Lower Limit", Optional ByVal lowerLimitValue() As String = Nothing)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = modelNumber + " S/N: " + serialNumber
        m_ModelNumber = modelNumber
        m_SerialNumber = serialNumber

        m_Charting = New Charting(chartResult, lvRawData)

        m_Charting.InitializeChart()
        m_Charting.AddSeries(seriesName)
        m_Charting.SetChartTitle(chartTitle)
        ' Same steps as the Double overload, but the string arrays go to Charting's string-based
        ' overloads.
        m_Charting.AddArrayData(seriesName, xValue, yValue)
        If Not upperLimitValue Is Nothing Then m_Charting.AddArrayLimit(upperLimitSeriesName, xValue, upperLimitValue)
        If Not lowerLimitValue Is Nothing Then m_Charting.AddArrayLimit(lowerLimitSeriesName, xValue, lowerLimitValue)
    End Sub

    Public Sub New(ByVal modelNumber As String, ByVal serialNumber As String, ByVal chartTitle As String, ByVal seriesName1 As String, ByVal xValue1() As String, ByVal yValue1() As String, ByVal seriesName2 As String, ByVal xValue2() As String, ByVal yValue2() As String, Optional ByVal upperLimitSeriesName As String = "Upper Limit", Optional ByVal upperLimitValue() As String = Nothing, Optional ByVal lowerLimitSeriesName As String = "Lower Limit", Optional ByVal lowerLimitValue() As String = Nothing)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = modelNumber + " S/N: " + serialNumber
        m_ModelNumber = modelNumber
        m_SerialNumber = serialNumber

        m_Charting = New Charting(chartResult, lvRawData)

        m_Charting.InitializeChart()
        ' Two-series overload: the title is set first, and each series is created just before its
        ' own data is added.
        m_Charting.SetChartTitle(chartTitle)
        m_Charting.AddSeries(seriesName1)
        m_Charting.AddArrayData(seriesName1, xValue1, yValue1)
        m_Charting.AddSeries(seriesName2)
        m_Charting.AddArrayData(seriesName2, xValue2, yValue2)
        ' Both limit lines are placed on the first series' x values, so they follow xValue1 even
        ' when xValue2 differs.
        If Not upperLimitValue Is Nothing Then m_Charting.AddArrayLimit(upperLimitSeriesName, xValue1, upperLimitValue)
        If Not lowerLimitValue Is Nothing Then m_Charting.AddArrayLimit(lowerLimitSeriesName, xValue1, lowerLimitValue)
    End Sub

    Public Sub New(ByVal modelNumber As String, ByVal serialNumber As String, ByVal chartTitle As String, ByVal xValue() As String, ByVal yValues As String(,), Optional ByVal upperLimitSeriesName As String = "Upper Limit", Optional ByVal upperLimitValue() As String = Nothing, Optional ByVal lowerLimitSeriesName As String = "Lower Limit", Optional ByVal lowerLimitValue() As String = Nothing)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = modelNumber + " S/N: " + serialNumber
        m_ModelNumber = modelNumber
        m_SerialNumber = serialNumber

        m_Charting = New Charting(chartResult, lvRawData)

        m_Charting.InitializeChart()
        m_Charting.SetChartTitle(chartTitle)
        ' Matrix overload: no AddSeries call is made here, because Charting builds the series from
        ' xValue and yValues itself.
        m_Charting.AddArrayData(xValue, yValues)
        ' The legend is turned on only in this overload, where several series come from one
        ' matrix.
        m_Charting.ShowLegend(True)
        If Not upperLimitValue Is Nothing Then m_Charting.AddArrayLimit(upperLimitSeriesName, xValue, upperLimitValue)
        If Not lowerLimitValue Is Nothing Then m_Charting.AddArrayLimit(lowerLimitSeriesName, xValue, lowerLimitValue)
    End Sub

    Private Sub MinimumStartToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinimumStartToolStripMenuItem.Click
        Dim rslt As String

        ' Without a series there is nothing to scale, so no prompt is shown.
        If Not chartResult.Series.Count = 0 Then
            ' The prompt opens with the current minimum of the first chart area. Typing "10" sets
            ' AxisX.Minimum to 10.
            rslt = InputBox("Enter Minimum X Scale: ", "X-Axis Scale", chartResult.ChartAreas(0).AxisX.Minimum.ToString)

            ' Cancel or an empty entry returns "", and text that is not numeric is also ignored,
            ' so the axis stays as it was.
            If Not rslt = "" Then
                If IsNumeric(rslt) Then
                    chartResult.ChartAreas(0).AxisX.Minimum = CDbl(rslt)
                End If
            End If
        End If
    End Sub

    Private Sub MaximumStopToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaximumStopToolStripMenuItem.Click
        Dim rslt As String

        If Not chartResult.Series.Count = 0 Then
            ' Same prompt, check and apply steps as the X minimum, applied to the X maximum.
            rslt = InputBox("Enter Maximum X Scale: ", "X-Axis Scale", chartResult.ChartAreas(0).AxisX.Maximum.ToString)

            If Not rslt = "" Then
                If IsNumeric(rslt) Then
                    chartResult.ChartAreas(0).AxisX.Maximum = CDbl(rslt)
                End If
            End If
        End If
    End Sub

    Private Sub MaximumTopToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaximumTopToolStripMenuItem.Click
        Dim rslt As String

        If Not chartResult.Series.Count = 0 Then
            ' Same pattern for the top of the Y axis.
            rslt = InputBox("Enter Maximum Y Scale (Top): ", "Y-Axis Scale", chartResult.ChartAreas(0).AxisY.Maximum.ToString)

            If Not rslt = "" Then
                If IsNumeric(rslt) Then
                    chartResult.ChartAreas(0).AxisY.Maximum = CDbl(rslt)
                End If
            End If
        End If
    End Sub

    Private Sub MinimumBottomToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinimumBottomToolStripMenuItem.Click
        Dim rslt As String

        If Not chartResult.Series.Count = 0 Then
            ' Same pattern for the bottom of the Y axis.
            rslt = InputBox("Enter Minimum Y Scale (Bottom): ", "Y-Axis Scale", chartResult.ChartAreas(0).AxisY.Minimum.ToString)

            If Not rslt = "" Then
                If IsNumeric(rslt) Then
                    chartResult.ChartAreas(0).AxisY.Minimum = CDbl(rslt)
                End If
            End If
        End If
    End Sub

    Private Sub AutoScaleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoScaleToolStripMenuItem.Click
        If Not chartResult.Series.Count = 0 Then
            ' Undoes any manual limits set through the axis prompts above.
            m_Charting.AutoScaleChart()
        End If
    End Sub

    Private Sub btnAutoScale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoScale.Click
        If Not chartResult.Series.Count = 0 Then
            ' The toolbar button does the same thing as the context-menu Auto Scale item.
            m_Charting.AutoScaleChart()
        End If
    End Sub

    Private Sub btnZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoom.Click
        ' With an empty chart the button is unchecked and zoom is switched off, so the button's
        ' state always matches the chart.
        If chartResult.Series.Count = 0 Then
            btnZoom.Checked = False
            m_Charting.ZoomChart(False)
        Else
            ' The button's check state, already toggled by the click, decides whether zoom is
            ' turned on or off.
            m_Charting.ZoomChart(btnZoom.Checked)
        End If
    End Sub

    Private Sub MarkerToPeakToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkerToPeakToolStripMenuItem.Click
        ' With no series the menu check is cleared again, so the item cannot show as active on an
        ' empty chart.
        If chartResult.Series.Count = 0 Then
            MarkerToPeakToolStripMenuItem.Checked = False
        Else
            m_Charting.SetMarkerToPeak(MarkerToPeakToolStripMenuItem.Checked)
        End If
    End Sub

    Private Sub MarkerToValleyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkerToValleyToolStripMenuItem.Click
        If chartResult.Series.Count = 0 Then
            MarkerToValleyToolStripMenuItem.Checked = False
        Else
            m_Charting.SetMarkerToValley(MarkerToValleyToolStripMenuItem.Checked)
        End If
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' The stored identifiers are copied onto Charting right before printing, because
        ' PrintChart reads them from there.
        m_Charting.ModelNumber = m_ModelNumber
        m_Charting.SerialNumber = m_SerialNumber
        m_Charting.PrintChart()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' In order to have the menu item drop down work 
        ' correctly we add the ShowDropDown method
        btnSave.ShowDropDown()
    End Sub

    Private Sub SaveDataMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveDataMenuItem.Click
        m_Charting.SaveData()
    End Sub

    Private Sub SaveChartMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveChartMenuItem.Click
        m_Charting.SaveChart()
    End Sub

    Private Sub lvRawData_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvRawData.MouseClick
        ' Old markers and the peak and valley checks are cleared first, so only the marker for the
        ' clicked row is left and the menu matches it.
        m_Charting.ClearAllMarkers()
        MarkerToPeakToolStripMenuItem.Checked = False
        MarkerToValleyToolStripMenuItem.Checked = False
        ' The first selected row index is passed on as the point index, which assumes list rows
        ' are in the same order as the points.
        m_Charting.SetMarker(lvRawData.SelectedIndices(0))
    End Sub

    Private Sub chartResult_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chartResult.MouseDown
        ' The hit test decides whether the press lands on a data point, an axis or an axis label.
        Dim ht As DataVisualization.Charting.HitTestResult = chartResult.HitTest(e.X, e.Y)
        If ht.ChartElementType = DataVisualization.Charting.ChartElementType.DataPoint Then
            lvRawData.Select()
            ' The hit point is mapped to the list row with the same index. Focusing the list first
            ' makes the selection show as active.
            lvRawData.Items(ht.PointIndex).Selected = True
        ElseIf ht.ChartElementType = DataVisualization.Charting.ChartElementType.Axis Or ht.ChartElementType = DataVisualization.Charting.ChartElementType.AxisLabels Then
            ' Show a context menu for just the axes
            Me.ContextMenuStrip1.Show(Me.chartResult, e.X, e.Y)
        End If

        ' This is set on every press, including axis hits that open the context menu, so a move
        ' before release still starts a drag.
        isMouseDown = True
    End Sub

    Private Sub chartResult_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chartResult.MouseUp
        ' Releasing without moving cancels the pending drag.
        isMouseDown = False
    End Sub

    Private Sub btnHideChart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHideChart.Click
        ' When checked, this collapses the second panel of the split container; unchecking brings
        ' it back.
        SplitContainer1.Panel2Collapsed = btnHideChart.Checked
    End Sub

    Private Sub chartResult_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles chartResult.DragDrop
        Dim s As DataVisualization.Charting.Series
        ' The dragged data is the point collection that chartResult_MouseMove hands to DoDragDrop.
        Dim dataPoints As DataVisualization.Charting.DataPointCollection = CType(e.Data.GetData(GetType(DataVisualization.Charting.DataPointCollection)), DataVisualization.Charting.DataPointCollection)
        ' The name uses the current series count, so with two series present the new one is named
        ' "New Series 2".
        s = New DataVisualization.Charting.Series("New Series " & chartResult.Series.Count)
        s.ChartType = DataVisualization.Charting.SeriesChartType.Line
        For Each dp As DataVisualization.Charting.DataPoint In dataPoints
            ' Only X and the first Y value of each point are copied, into a new series this chart
            ' owns.
            s.Points.AddXY(dp.XValue, dp.YValues(0))
        Next
        chartResult.Series.Add(s)
        ' Invalidate makes the chart redraw with the added series.
        chartResult.Invalidate()
    End Sub

    Private Sub chartResult_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles chartResult.DragEnter
        ' Only a DataPointCollection is accepted; any other data gets a message box and a no-drop
        ' effect.
        If e.Data.GetDataPresent(GetType(DataVisualization.Charting.DataPointCollection)) Then
            e.Effect = DragDropEffects.Copy
        Else
            MsgBox("No, it's not a series")
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub chartResult_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chartResult.MouseMove
        If isMouseDown Then
            ' A drag always carries the points of the first series, whatever point was pressed.
            Dim series As DataVisualization.Charting.Series = chartResult.Series(0)
            ' DoDragDrop blocks until the drop ends, so the flag below is cleared only after the
            ' drag finishes.
            chartResult.DoDragDrop(series.Points, DragDropEffects.Copy)
        End If
        ' Cleared on every move, so holding the button down and moving again does not start
        ' another drag.
        isMouseDown = False
    End Sub

End Class
