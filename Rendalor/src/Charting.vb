Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Diagnostics

''' <summary>
''' Wraps a chart and a list view given by the caller: every plotted point also becomes a list view
''' row keyed by its index, and limit values are added to that row as extra columns.
''' </summary>
Public Class Charting
    Public Const DEFAULT_UPPER_LIMIT_NAME As String = "Upper Limit"
    Public Const DEFAULT_LOWER_LIMIT_NAME As String = "Lower Limit"
    ''' <summary>
    ''' These two values mean "no limit": a limit passed as exactly 999 or -999 adds no limit series
    ''' and no column.
    ''' </summary>
    Public Const DEFAULT_UPPER_LIMIT_VALUE As Double = 999
    Public Const DEFAULT_LOWER_LIMIT_VALUE As Double = -999
    ''' <summary>
    ''' Values are rounded before being plotted, listed or shown in tooltips, e.g. 2.718281 becomes
    ''' 2.7183, so the chart, table and CSV all show the same number.
    ''' </summary>
    Private Const X_ROUNDED_DIGITS As Integer = 4
    Private Const Y_ROUNDED_DIGITS As Integer = 4

    Private m_Chart As Chart
    Private m_ListViewData As ListView
    Private m_ModelNumber As String
    Private m_SerialNumber As String

    Public Property ModelNumber() As String
        Get
            Return m_ModelNumber
        End Get
        Set(ByVal value As String)
            m_ModelNumber = value
        End Set
    End Property

    Public Property SerialNumber() As String
        Get
            Return m_SerialNumber
        End Get
        Set(ByVal value As String)
            m_SerialNumber = value
        End Set
    End Property

    ''' <summary>
    ''' The controls are kept, not copied, so every call below changes the caller's chart and list
    ''' view.
    ''' </summary>
    Public Sub New(ByRef chartObject As Chart, ByRef listViewData As ListView)
        m_Chart = chartObject
        m_ListViewData = listViewData
    End Sub

    'used to add a chart title
    Public Sub SetChartTitle(chartTitle As String)
        ' Needs at least one title already defined on the chart.
        m_Chart.Titles.Item(0).Text = chartTitle
    End Sub

    'used to show/hide the legend
    Public Sub ShowLegend(showLegend As Boolean)
        ' Needs at least one legend already defined on the chart.
        m_Chart.Legends.Item(0).Enabled = showLegend
    End Sub

    ''' <summary>
    ''' Series names must be unique within the chart, so adding a name that already exists fails.
    ''' </summary>
    Public Sub AddSeries(seriesName As String)
        'add a new series for the chart type name
        m_Chart.Series.Add(seriesName)
        '--e.g. could have two lines: Gain and Loss -- or could have two different chart types: Frequency vs. GainTable, Input vs. Output

        'by default, add new chart type
        m_Chart.Series.Item(seriesName).ChartType = DataVisualization.Charting.SeriesChartType.Line
    End Sub

    'used to add single values
    Public Sub AddSingleData(dataSeriesName As String, xValue As Double, yValue As Double, Optional upperLimitSeriesName As String = DEFAULT_UPPER_LIMIT_NAME, Optional upperLimitValue As Double = DEFAULT_UPPER_LIMIT_VALUE, Optional lowerLimitSeriesName As String = DEFAULT_LOWER_LIMIT_NAME, Optional lowerLimitValue As Double = DEFAULT_LOWER_LIMIT_VALUE)
        'add data to the series
        Dim i As Integer
        If Not m_ListViewData.Columns.ContainsKey(dataSeriesName) Then
            m_ListViewData.Columns.Add(dataSeriesName, dataSeriesName, 60)
        End If
        ' AddXY returns the index of the new point; it is used as the list view row key and to
        ' find the point for its tooltip.
        i = m_Chart.Series.Item(dataSeriesName).Points.AddXY(Math.Round(xValue, X_ROUNDED_DIGITS), Math.Round(yValue, Y_ROUNDED_DIGITS))
        m_ListViewData.Items.Add(i.ToString, FormatFrequency(Math.Round(xValue, X_ROUNDED_DIGITS)), "")
        ' Items.Item finds the row by key, so the value column follows the X column that holds the
        ' item text.
        m_ListViewData.Items.Item(i.ToString).SubItems.Add(Math.Round(yValue, Y_ROUNDED_DIGITS).ToString)

        'add limit data
        If Not upperLimitValue = DEFAULT_UPPER_LIMIT_VALUE Then
            ' The limit series is created only when the "UL" column is missing. InitializeChart
            ' and InitializeListView must therefore be called together, or the column and the
            ' series get out of step.
            If Not m_ListViewData.Columns.ContainsKey("UL") Then
                m_ListViewData.Columns.Add("UL", upperLimitSeriesName, 60)
                AddSeries(upperLimitSeriesName)
                m_Chart.Series(upperLimitSeriesName).Color = Color.Red
                m_Chart.Series(upperLimitSeriesName).BorderWidth = 2
            End If
            m_Chart.Series.Item(upperLimitSeriesName).Points.AddXY(Math.Round(xValue, X_ROUNDED_DIGITS), Math.Round(upperLimitValue, Y_ROUNDED_DIGITS))
            m_ListViewData.Items.Item(i.ToString).SubItems.Add(Math.Round(upperLimitValue, Y_ROUNDED_DIGITS).ToString)
        End If
        If Not lowerLimitValue = DEFAULT_LOWER_LIMIT_VALUE Then
            If Not m_ListViewData.Columns.ContainsKey("LL") Then
                m_ListViewData.Columns.Add("LL", lowerLimitSeriesName, 60)
                AddSeries(lowerLimitSeriesName)
                m_Chart.Series(lowerLimitSeriesName).Color = Color.Red
                m_Chart.Series(lowerLimitSeriesName).BorderWidth = 2
            End If
            m_Chart.Series.Item(lowerLimitSeriesName).Points.AddXY(Math.Round(xValue, X_ROUNDED_DIGITS), Math.Round(lowerLimitValue, Y_ROUNDED_DIGITS))
            m_ListViewData.Items.Item(i.ToString).SubItems.Add(Math.Round(lowerLimitValue, Y_ROUNDED_DIGITS).ToString)
        End If

        'set the tooltip for the data point
        m_Chart.Series(dataSeriesName).Points(i).ToolTip = Math.Round(xValue, X_ROUNDED_DIGITS).ToString & ", " & Math.Round(yValue, Y_ROUNDED_DIGITS).ToString
        'set tag of chart control to the current series name for use in the tooltip behavior
        m_Chart.Tag = dataSeriesName
    End Sub

    Public Sub AddSingleData(dataSeriesName As String, xValue As String, yValue As Double, Optional upperLimitSeriesName As String = DEFAULT_UPPER_LIMIT_NAME, Optional upperLimitValue As Double = DEFAULT_UPPER_LIMIT_VALUE, Optional lowerLimitSeriesName As String = DEFAULT_LOWER_LIMIT_NAME, Optional lowerLimitValue As Double = DEFAULT_LOWER_LIMIT_VALUE)
        'add data to the series
        Dim i As Integer
        If Not m_ListViewData.Columns.ContainsKey(dataSeriesName) Then
            m_ListViewData.Columns.Add(dataSeriesName, dataSeriesName, 60)
        End If
        ' The string X value is plotted as given and is not rounded.
        i = m_Chart.Series.Item(dataSeriesName).Points.AddXY(xValue, Math.Round(yValue, Y_ROUNDED_DIGITS))
        m_ListViewData.Items.Add(i.ToString, xValue, "")
        m_ListViewData.Items.Item(i.ToString).SubItems.Add(Math.Round(yValue, Y_ROUNDED_DIGITS).ToString)

        'add limit data
        If Not upperLimitValue = DEFAULT_UPPER_LIMIT_VALUE Then
            If Not m_ListViewData.Columns.ContainsKey("UL") Then
                m_ListViewData.Columns.Add("UL", upperLimitSeriesName, 60)
                AddSeries(upperLimitSeriesName)
                m_Chart.Series(upperLimitSeriesName).Color = Color.Red
                m_Chart.Series(upperLimitSeriesName).BorderWidth = 2
            End If
            m_Chart.Series.Item(upperLimitSeriesName).Points.AddXY(xValue, Math.Round(upperLimitValue, Y_ROUNDED_DIGITS))
            m_ListViewData.Items.Item(i.ToString).SubItems.Add(Math.Round(upperLimitValue, Y_ROUNDED_DIGITS).ToString)
        End If
        If Not lowerLimitValue = DEFAULT_LOWER_LIMIT_VALUE Then
            If Not m_ListViewData.Columns.ContainsKey("LL") Then
                m_ListViewData.Columns.Add("LL", lowerLimitSeriesName, 60)
                AddSeries(lowerLimitSeriesName)
                m_Chart.Series(lowerLimitSeriesName).Color = Color.Red
                m_Chart.Series(lowerLimitSeriesName).BorderWidth = 2
            End If
            m_Chart.Series.Item(lowerLimitSeriesName).Points.AddXY(xValue, Math.Round(lowerLimitValue, Y_ROUNDED_DIGITS))
            m_ListViewData.Items.Item(i.ToString).SubItems.Add(Math.Round(lowerLimitValue, Y_ROUNDED_DIGITS).ToString)
        End If

        'set the tooltip for the data point
        m_Chart.Series(dataSeriesName).Points(i).ToolTip = xValue.ToString & ", " & Math.Round(yValue, Y_ROUNDED_DIGITS).ToString
        'set tag of chart control to the current series name for use in the tooltip behavior
        m_Chart.Tag = dataSeriesName
    End Sub

    'used to add arrays of doubles - most likely frequency vs some power/gain/attn type value
    Public Sub AddArrayData(dataSeriesName As String, xValue() As Double, yValue() As Double)


        Dim j As Integer
        If Not m_ListViewData.Columns.ContainsKey(dataSeriesName) Then
            m_ListViewData.Columns.Add(dataSeriesName, dataSeriesName, 60)
        End If

        'user may traverse in either direction (either because the test was setup in a different direction OR
        '  user has clicked the reverse data button
        Dim startLoop As Integer
        Dim endLoop As Integer
        Dim stepIncrement As Integer
        ' Points are always added in ascending X order. Equal first and last values, including a
        ' single element, take the descending branch. An empty array fails here.
        If xValue(0) < xValue(xValue.Length - 1) Then
            startLoop = 0
            endLoop = xValue.Length - 1
            stepIncrement = 1
        Else
            startLoop = xValue.Length - 1
            endLoop = 0
            stepIncrement = -1
        End If

        'loop through data
        For i = startLoop To endLoop Step stepIncrement
            '  add values to series
            If Not m_ListViewData.Items.ContainsKey(i.ToString) Then
                m_ListViewData.Items.Add(i.ToString, FormatFrequency(Math.Round(xValue(i), X_ROUNDED_DIGITS)), "")
            End If
            m_ListViewData.Items.Item(i.ToString).SubItems.Add(Math.Round(yValue(i), Y_ROUNDED_DIGITS).ToString)
            j = m_Chart.Series.Item(dataSeriesName).Points.AddXY(Math.Round(xValue(i), X_ROUNDED_DIGITS), Math.Round(yValue(i), Y_ROUNDED_DIGITS))

            'set the tooltip for the data point
            m_Chart.Series(dataSeriesName).Points(j).ToolTip = Math.Round(xValue(i), X_ROUNDED_DIGITS).ToString & ", " & Math.Round(yValue(i), Y_ROUNDED_DIGITS).ToString
        Next

        ' force the x-axis min and max based on data values - top and bottom of the chart will start with data
        m_Chart.ChartAreas(0).AxisX.Minimum = m_Chart.Series(dataSeriesName).Points(0).XValue
        m_Chart.ChartAreas(0).AxisX.Maximum = m_Chart.Series(dataSeriesName).Points(m_Chart.Series(dataSeriesName).Points.Count - 1).XValue

        'set tag of chart control to the current series name for use in the tooltip behavior
        m_Chart.Tag = dataSeriesName
    End Sub

    'used to add string arrays - most likely pass/fail on monotonic mode
    Public Sub AddArrayData(dataSeriesName As String, xValue() As String, yValue() As String)
        Dim j As Integer
        If Not m_ListViewData.Columns.ContainsKey(dataSeriesName) Then
            m_ListViewData.Columns.Add(dataSeriesName, dataSeriesName, 60)
        End If

        '--user may traverse in either direction (either because the test was setup in a different direction OR
        '  user has clicked the reverse data button
        Dim startLoop As Integer
        Dim endLoop As Integer
        Dim stepIncrement As Integer
        ' Val reads only the leading numeric part and ignores the culture, e.g. "12.5MHz" gives
        ' 12.5 and "abc" gives 0. IsNumeric below decides whether a row is kept.
        If Val(xValue(0)) < Val(xValue(xValue.Length - 1)) Then
            startLoop = 0
            endLoop = xValue.Length - 1
            stepIncrement = 1
        Else
            startLoop = xValue.Length - 1
            endLoop = 0
            stepIncrement = -1
        End If

        'loop through data
        For i = startLoop To endLoop Step stepIncrement
            '--  make sure data is numeric and add value to the series
            If IsNumeric(xValue(i)) And IsNumeric(yValue(i)) Then
                If Not m_ListViewData.Items.ContainsKey(i.ToString) Then
                    m_ListViewData.Items.Add(i.ToString, FormatFrequency(Math.Round(Val(xValue(i)), X_ROUNDED_DIGITS)), "")
                End If
                m_ListViewData.Items.Item(i.ToString).SubItems.Add(Math.Round(Val(yValue(i)), Y_ROUNDED_DIGITS).ToString)
                j = m_Chart.Series.Item(dataSeriesName).Points.AddXY(Math.Round(Val(xValue(i)), X_ROUNDED_DIGITS), Math.Round(Val(yValue(i)), Y_ROUNDED_DIGITS))

                'set the tooltip for the data point
                m_Chart.Series(dataSeriesName).Points(j).ToolTip = Math.Round(Val(xValue(i)), X_ROUNDED_DIGITS).ToString & ", " & Math.Round(Val(yValue(i)), Y_ROUNDED_DIGITS).ToString
            End If
        Next

        'force the x-axis min and max based on data values - top and bottom of the chart will start with data
        m_Chart.ChartAreas(0).AxisX.Minimum = m_Chart.Series(dataSeriesName).Points(0).XValue
        m_Chart.ChartAreas(0).AxisX.Maximum = m_Chart.Series(dataSeriesName).Points(m_Chart.Series(dataSeriesName).Points.Count - 1).XValue

        'set tag of chart control to the current series name for use in the tooltip behavior
        m_Chart.Tag = dataSeriesName
    End Sub

    Public Sub AddArrayData(dataSeriesName As String, xValue() As String, yValue() As Double)
        Dim j As Integer
        If Not m_ListViewData.Columns.ContainsKey(dataSeriesName) Then
            m_ListViewData.Columns.Add(dataSeriesName, dataSeriesName, 60)
        End If

        'user may traverse in either direction (either because the test was setup in a different direction OR
        '  user has clicked the reverse data button
        Dim startLoop As Integer
        Dim endLoop As Integer
        Dim stepIncrement As Integer
        If Val(xValue(0)) < Val(xValue(xValue.Length - 1)) Then
            startLoop = 0
            endLoop = xValue.Length - 1
            stepIncrement = 1
        Else
            startLoop = xValue.Length - 1
            endLoop = 0
            stepIncrement = -1
        End If

        'loop through data
        For i = startLoop To endLoop Step stepIncrement
            '  make sure data is numeric and add value to the series
            If IsNumeric(xValue(i)) And IsNumeric(yValue(i)) Then
                If Not m_ListViewData.Items.ContainsKey(i.ToString) Then
                    m_ListViewData.Items.Add(i.ToString, FormatFrequency(Math.Round(Val(xValue(i)), X_ROUNDED_DIGITS)), "")
                End If
                m_ListViewData.Items.Item(i.ToString).SubItems.Add(Math.Round(Val(yValue(i)), Y_ROUNDED_DIGITS).ToString)
                j = m_Chart.Series.Item(dataSeriesName).Points.AddXY(Math.Round(Val(xValue(i)), X_ROUNDED_DIGITS), Math.Round(Val(yValue(i)), Y_ROUNDED_DIGITS))

                'set the tooltip for the data point
                m_Chart.Series(dataSeriesName).Points(j).ToolTip = Math.Round(Val(xValue(i)), X_ROUNDED_DIGITS).ToString & ", " & Math.Round(Val(yValue(i)), Y_ROUNDED_DIGITS).ToString
            End If
        Next

        'force the x-axis min and max based on data values - top and bottom of the chart will start with data
        m_Chart.ChartAreas(0).AxisX.Minimum = m_Chart.Series(dataSeriesName).Points(0).XValue
        m_Chart.ChartAreas(0).AxisX.Maximum = m_Chart.Series(dataSeriesName).Points(m_Chart.Series(dataSeriesName).Points.Count - 1).XValue

        'set tag of chart control to the current series name for use in the tooltip behavior
        m_Chart.Tag = dataSeriesName
    End Sub

    'used to add array of arrays (e.g., S-Parameter, amplitude vs. freq. at various attens)
    Public Sub AddArrayData(xValue() As String, yValues(,) As String)
        Dim seriesName As String
        Dim i As Integer
        Dim j As Integer, pointIndex As Integer

        'first dimension is the data series, second dimension is the x value (freq) or series name if no index used
        'loop through all the series and add series
        ' The callers size the first dimension one past the last series and leave that row empty.
        For yValueIndex As Integer = 0 To yValues.GetUpperBound(0) - 1
            ' If the first X entry is numeric, series are named by index. Otherwise column 0 of
            ' yValues holds the series names, and xValue(0) is a header.
            If IsNumeric(xValue(0)) Then
                'assign series name of the Y values
                seriesName = "Data Series " & yValueIndex.ToString
            Else
                'use the first-dimension value (index 0) as series name of the Y values
                seriesName = yValues(yValueIndex, 0)
            End If
            AddSeries(seriesName)
            m_ListViewData.Columns.Add(seriesName, seriesName, 60)
        Next

        'loop through data
        For i = 0 To xValue.Length - 1
            '  make sure data is numeric and add value to the series

            If IsNumeric(xValue(i)) Then
                m_ListViewData.Items.Add(i.ToString, FormatFrequency(Math.Round(Val(xValue(i)), X_ROUNDED_DIGITS)), "")
                For j = 0 To yValues.GetUpperBound(0) - 1
                    m_ListViewData.Items.Item(i.ToString).SubItems.Add(Math.Round(Val(yValues(j, i)), Y_ROUNDED_DIGITS).ToString)

                    If IsNumeric(xValue(0)) Then
                        'assign series name of the Y values
                        seriesName = "Data Series " & j.ToString
                    Else
                        'set the series name as the first value returned from the Y values
                        seriesName = yValues(j, 0)
                    End If

                    'set the tooltip for the data point
                    pointIndex = m_Chart.Series(seriesName).Points.AddXY(Math.Round(Val(xValue(i)), X_ROUNDED_DIGITS), Math.Round(Val(yValues(j, i)), Y_ROUNDED_DIGITS))
                    m_Chart.Series(seriesName).Points(pointIndex).ToolTip = Math.Round(Val(xValue(i)), X_ROUNDED_DIGITS).ToString & ", " & Math.Round(Val(yValues(j, i)), Y_ROUNDED_DIGITS).ToString
                Next
            End If
        Next

        'force the x-axis min and max based on data values - top and bottom of the chart will start with data
        Dim firstSeriesName As String = If(IsNumeric(xValue(0)), "Data Series 0", yValues(0, 0))
        m_Chart.ChartAreas(0).AxisX.Minimum = m_Chart.Series(firstSeriesName).Points(0).XValue
        m_Chart.ChartAreas(0).AxisX.Maximum = m_Chart.Series(firstSeriesName).Points(m_Chart.Series(firstSeriesName).Points.Count - 1).XValue

        'set tag of chart control to the current series name for use in the tooltip behavior
        m_Chart.Tag = firstSeriesName
    End Sub

    ''' <summary>
    ''' Adds a limit curve to rows that AddArrayData already created. The limit arrays must use the
    ''' same indexes as the data arrays, because rows are found by array index.
    ''' </summary>
    Public Sub AddArrayLimit(limitSeriesName As String, xValue() As Double, yValue() As Double)
        Dim j As Integer

        'add the limit series if the multimarker column does not exist--need to add this one
        If Not m_ListViewData.Columns.ContainsKey(limitSeriesName) Then
            m_ListViewData.Columns.Add(limitSeriesName, limitSeriesName, 60)
            AddSeries(limitSeriesName)
            m_Chart.Series(limitSeriesName).Color = Color.Red
            m_Chart.Series(limitSeriesName).BorderWidth = 2
        End If


        'user may traverse in either direction (either because the test was setup in a different direction OR
        '  user has clicked the reverse data button
        Dim startLoop As Integer
        Dim endLoop As Integer
        Dim stepIncrement As Integer
        If xValue(0) < xValue(xValue.Length - 1) Then
            startLoop = 0
            endLoop = xValue.Length - 1
            stepIncrement = 1
        Else
            startLoop = xValue.Length - 1
            endLoop = 0
            stepIncrement = -1
        End If

        'loop through data
        For i = startLoop To endLoop Step stepIncrement
            '  add values to series
            m_ListViewData.Items.Item(i.ToString).SubItems.Add(Math.Round(yValue(i), Y_ROUNDED_DIGITS).ToString)
            j = m_Chart.Series.Item(limitSeriesName).Points.AddXY(Math.Round(xValue(i), X_ROUNDED_DIGITS), Math.Round(yValue(i), Y_ROUNDED_DIGITS))
            m_Chart.Series(limitSeriesName).Points(j).ToolTip = Math.Round(xValue(i), X_ROUNDED_DIGITS).ToString & ", " & Math.Round(yValue(i), Y_ROUNDED_DIGITS).ToString

        Next
    End Sub

    Public Sub AddArrayLimit(limitSeriesName As String, xValue() As String, yValue() As String)
        Dim j As Integer

        'add the limit series if the multimarker column does not exist--need to add this one
        If Not m_ListViewData.Columns.ContainsKey(limitSeriesName) Then
            m_ListViewData.Columns.Add(limitSeriesName, limitSeriesName, 60)
            AddSeries(limitSeriesName)
            m_Chart.Series(limitSeriesName).Color = Color.Red
            m_Chart.Series(limitSeriesName).BorderWidth = 2
        End If


        'user may traverse in either direction (either because the test was setup in a different direction OR
        '  user has clicked the reverse data button
        Dim startLoop As Integer
        Dim endLoop As Integer
        Dim stepIncrement As Integer
        If Val(xValue(0)) < Val(xValue(xValue.Length - 1)) Then
            startLoop = 0
            endLoop = xValue.Length - 1
            stepIncrement = 1
        Else
            startLoop = xValue.Length - 1
            endLoop = 0
            stepIncrement = -1
        End If

        'loop through data
        For i = startLoop To endLoop Step stepIncrement
            'make sure data is numeric and add value to the series
            If IsNumeric(xValue(i)) And IsNumeric(yValue(i)) Then
                'add values to series
                m_ListViewData.Items.Item(i.ToString).SubItems.Add(Math.Round(Val(yValue(i)), Y_ROUNDED_DIGITS).ToString)
                j = m_Chart.Series.Item(limitSeriesName).Points.AddXY(Math.Round(Val(xValue(i)), X_ROUNDED_DIGITS), Math.Round(Val(yValue(i)), Y_ROUNDED_DIGITS))
                m_Chart.Series(limitSeriesName).Points(j).ToolTip = Math.Round(Val(xValue(i)), X_ROUNDED_DIGITS).ToString & ", " & Math.Round(Val(yValue(i)), Y_ROUNDED_DIGITS).ToString
            End If
        Next
    End Sub

    Public Sub AddArrayLimit(limitSeriesName As String, xValue() As String, yValue() As Double)
        Dim j As Integer

        'add the limit series if the multimarker column does not exist--need to add this one
        If Not m_ListViewData.Columns.ContainsKey(limitSeriesName) Then
            m_ListViewData.Columns.Add(limitSeriesName, limitSeriesName, 60)
            AddSeries(limitSeriesName)
            m_Chart.Series(limitSeriesName).Color = Color.Red
            m_Chart.Series(limitSeriesName).BorderWidth = 2
        End If


        'user may traverse in either direction (either because the test was setup in a different direction OR
        '  user has clicked the reverse data button
        Dim startLoop As Integer
        Dim endLoop As Integer
        Dim stepIncrement As Integer
        If Val(xValue(0)) < Val(xValue(xValue.Length - 1)) Then
            startLoop = 0
            endLoop = xValue.Length - 1
            stepIncrement = 1
        Else
            startLoop = xValue.Length - 1
            endLoop = 0
            stepIncrement = -1
        End If

        'loop through data
        For i = startLoop To endLoop Step stepIncrement
            'make sure data is numeric and add value to the series
            If IsNumeric(xValue(i)) And IsNumeric(yValue(i)) Then
                'add values to series
                m_ListViewData.Items.Item(i.ToString).SubItems.Add(Math.Round(Val(yValue(i)), Y_ROUNDED_DIGITS).ToString)
                j = m_Chart.Series.Item(limitSeriesName).Points.AddXY(Math.Round(Val(xValue(i)), X_ROUNDED_DIGITS), Math.Round(Val(yValue(i)), Y_ROUNDED_DIGITS))
                m_Chart.Series(limitSeriesName).Points(j).ToolTip = Math.Round(Val(xValue(i)), X_ROUNDED_DIGITS).ToString & ", " & Math.Round(Val(yValue(i)), Y_ROUNDED_DIGITS).ToString
            End If
        Next
    End Sub

    '--Clears any data out of the chart control. Should be called at the start of every datalog statement.
    Public Sub InitializeChart()
        'removes any data series that might be running in the chart
        m_Chart.Series.Clear()

        'set vertical/horizontal cusror lines to black
        m_Chart.ChartAreas(0).CursorX.LineColor = Color.Black
        m_Chart.ChartAreas(0).CursorY.LineColor = Color.Black
    End Sub

    '--Clears any data out of the listview control. Should be called at the start of every datalog statement.
    Public Sub InitializeListView()
        m_ListViewData.Items.Clear()
        m_ListViewData.Columns.Clear()

        'always add the X data column to the listview
        m_ListViewData.Columns.Add("X", "X", 50)
    End Sub

    'used to reset zoom and pan if any 
    Public Sub AutoScaleChart()
        'turn off zoom mode and reset the x and y axis zoom back to defaults
        ZoomChart(False)
        ' Passing 0 resets every stacked zoom step, not just the last one.
        m_Chart.ChartAreas(0).AxisX.ScaleView.ZoomReset(0)
        m_Chart.ChartAreas(0).AxisY.ScaleView.ZoomReset(0)

        'force the x-axis min and max back to their defaults after auto-scale
        m_Chart.ChartAreas(0).AxisX.Minimum = Double.NaN
        m_Chart.ChartAreas(0).AxisX.Maximum = Double.NaN
        m_Chart.ChartAreas(0).AxisY.Minimum = Double.NaN
        m_Chart.ChartAreas(0).AxisY.Maximum = Double.NaN
    End Sub

    '--Pan and Zoom
    Public Sub ZoomChart(enabled As Boolean)
        If enabled = True Then
            ' Enable range selection and zooming end user interface
            m_Chart.ChartAreas(0).CursorX.LineDashStyle = ChartDashStyle.Solid
            m_Chart.ChartAreas(0).CursorX.IsUserEnabled = True
            m_Chart.ChartAreas(0).CursorX.IsUserSelectionEnabled = True
            m_Chart.ChartAreas(0).AxisX.ScaleView.Zoomable = True
            m_Chart.ChartAreas(0).AxisX.ScrollBar.IsPositionedInside = True

            m_Chart.ChartAreas(0).CursorY.LineDashStyle = ChartDashStyle.Solid
            m_Chart.ChartAreas(0).CursorY.IsUserEnabled = True
            m_Chart.ChartAreas(0).CursorY.IsUserSelectionEnabled = True
            m_Chart.ChartAreas(0).AxisY.ScaleView.Zoomable = True
            m_Chart.ChartAreas(0).AxisY.ScrollBar.IsPositionedInside = True
        Else
            ' Disable range selection and zooming end user interface
            m_Chart.ChartAreas(0).CursorX.LineDashStyle = ChartDashStyle.NotSet
            m_Chart.ChartAreas(0).CursorX.IsUserEnabled = False
            m_Chart.ChartAreas(0).CursorX.IsUserSelectionEnabled = False
            m_Chart.ChartAreas(0).AxisX.ScaleView.Zoomable = False
            m_Chart.ChartAreas(0).AxisX.ScrollBar.IsPositionedInside = False

            m_Chart.ChartAreas(0).CursorY.LineDashStyle = ChartDashStyle.NotSet
            m_Chart.ChartAreas(0).CursorY.IsUserEnabled = False
            m_Chart.ChartAreas(0).CursorY.IsUserSelectionEnabled = False
            m_Chart.ChartAreas(0).AxisY.ScaleView.Zoomable = False
            m_Chart.ChartAreas(0).AxisY.ScrollBar.IsPositionedInside = False
        End If
    End Sub

    '--Print Chart
    Public Sub PrintChart()
        ' A new document is created on each call, so the PrintPage handler is attached only once
        ' per print.
        m_Chart.Printing.PrintDocument = New PrintDocument
        AddHandler m_Chart.Printing.PrintDocument.PrintPage, AddressOf PrintPage
        ' Margins are in hundredths of an inch, so 50 is half an inch.
        m_Chart.Printing.PrintDocument.DefaultPageSettings.Margins.Left = 50
        m_Chart.Printing.PrintDocument.DefaultPageSettings.Margins.Right = 50
        m_Chart.Printing.PrintDocument.DefaultPageSettings.Margins.Top = 50
        m_Chart.Printing.PrintDocument.DefaultPageSettings.Margins.Bottom = 50
        m_Chart.Printing.PrintPreview()
    End Sub

    '--Save Chart Image
    Public Sub SaveChart()
        Dim fileDialog As SaveFileDialog = New SaveFileDialog
        Dim imageType As ChartImageFormat

        fileDialog.Filter = "JPEG (*.jpg)|*.jpg|GIF (*.gif)|*.gif|TIFF (*.tif)|*.tif"
        ' FilterIndex starts at 1, so 2 preselects GIF.
        fileDialog.FilterIndex = 2
        fileDialog.RestoreDirectory = True
        If fileDialog.ShowDialog() = DialogResult.OK Then
            'assign the image type enum after getting the file type
            imageType = ChartImageFormat.Bmp
            If fileDialog.FileName.EndsWith("jpg", StringComparison.OrdinalIgnoreCase) Then
                imageType = ChartImageFormat.Jpeg
            ElseIf fileDialog.FileName.EndsWith("gif", StringComparison.OrdinalIgnoreCase) Then
                imageType = ChartImageFormat.Gif
            ElseIf fileDialog.FileName.EndsWith("tif", StringComparison.OrdinalIgnoreCase) Then
                imageType = ChartImageFormat.Tiff
            End If

            m_Chart.SaveImage(fileDialog.FileName, imageType)
        End If
        fileDialog.Dispose()
    End Sub

    '--Save Data as CSV Format
    Public Sub SaveData()
        Dim fileDialog As SaveFileDialog = New SaveFileDialog
        Dim csvFile As StreamWriter
        Dim lsvRow As String


        'headings
        fileDialog.Filter = "Comma-separated values (*.csv)|*.csv"
        fileDialog.RestoreDirectory = True
        If fileDialog.ShowDialog() = DialogResult.OK Then
            ' The file is opened before the Try, so an error opening it goes to the caller and is
            ' not logged here.
            csvFile = New StreamWriter(fileDialog.FileName)

            Try
                'save the column header values
                lsvRow = ""
                For Each col As ColumnHeader In m_ListViewData.Columns
                    ' Fields are joined with ", " and are not quoted, so a comma inside a series
                    ' name or value splits that field.
                    lsvRow &= col.Text & ", "
                Next col
                If Not String.IsNullOrEmpty(lsvRow) Then
                    ' Drops the trailing ", " left by the last field. The string is empty when
                    ' there are no columns.
                    lsvRow = lsvRow.Remove(lsvRow.Length - 2)
                End If
                csvFile.WriteLine(lsvRow)
                'now save the rows of data
                For Each row As ListViewItem In m_ListViewData.Items
                    lsvRow = ""
                    ' SubItems includes the item text as its first entry, so the X value comes
                    ' first.
                    For Each col As ListViewItem.ListViewSubItem In row.SubItems
                        lsvRow &= col.Text & ", "
                    Next col
                    If Not String.IsNullOrEmpty(lsvRow) Then
                        lsvRow = lsvRow.Remove(lsvRow.Length - 2)
                    End If
                    csvFile.WriteLine(lsvRow)
                Next
            Catch ex As Exception
                WriteLog("CSV Save Error: " & ex.ToString, TraceEventType.Error)
                MsgBox("Failed to save data into CSV format", MsgBoxStyle.Critical, "Contact Support Group")
            Finally
                If Not csvFile Is Nothing Then
                    csvFile.Close()
                End If
                csvFile = Nothing
            End Try
        End If
        fileDialog.Dispose()
    End Sub

    '--Clear all markers
    Public Sub ClearAllMarkers()
        'clear any selected markers
        For i As Integer = 0 To m_Chart.Series(m_Chart.Tag).Points.Count - 1
            With CType(m_Chart.Series(m_Chart.Tag).Points(i), DataPoint)
                .MarkerStyle = MarkerStyle.None
                .Label = ""
            End With
        Next

    End Sub

    ''' <summary>
    ''' dataPointIndex is a point index in the chart series, which is in ascending X order, not an
    ''' index into the caller's array.
    ''' </summary>
    Public Sub SetMarker(dataPointIndex As Integer)
        'set current x data. NOTE: Test program controls the chart type (line, bar, point)
        With CType(m_Chart.Series(m_Chart.Tag).Points(dataPointIndex), DataPoint)
            .MarkerStyle = MarkerStyle.Diamond
            .MarkerColor = System.Drawing.Color.Yellow
            .MarkerBorderColor = System.Drawing.Color.Red
            .MarkerSize = 5
            ' The chart replaces #VALX and #VALY with the X and Y values of the point.
            .Label = "(#VALX, #VALY)"
        End With
    End Sub

    Public Sub SetMarkerToPeak(isEnabled As Boolean)
        'set current x data. NOTE: Test program controls the chart type (line, bar, point)
        With CType(m_Chart.Series(m_Chart.Tag).Points.FindMaxByValue(), DataPoint)
            If isEnabled = True Then
                .MarkerStyle = MarkerStyle.Triangle
                .MarkerColor = System.Drawing.Color.Yellow
                .MarkerBorderColor = System.Drawing.Color.Red
                .MarkerSize = 5
                .Label = "Max = #VALY (at #VALX)"
            Else
                .MarkerStyle = MarkerStyle.None
                .Label = ""
            End If


        End With
    End Sub

    Public Sub SetMarkerToValley(isEnabled As Boolean)
        'set current x data. NOTE: Test program controls the chart type (line, bar, point)
        With CType(m_Chart.Series(m_Chart.Tag).Points.FindMinByValue(), DataPoint)
            If isEnabled = True Then
                .MarkerStyle = MarkerStyle.Circle
                .MarkerColor = System.Drawing.Color.Yellow
                .MarkerBorderColor = System.Drawing.Color.Red
                .MarkerSize = 5
                .Label = "Min = #VALY (at #VALX)"
            Else
                .MarkerStyle = MarkerStyle.None
                .Label = ""
            End If
        End With
    End Sub

    '--Expects subroutine name and a single parameter of type PrintPageEventArgs - Used for Printing
    Private Sub PrintPage(ByVal sender As Object, ByVal ev As PrintPageEventArgs)
        Dim scaleWidth As Single, scaleHeight As Single
        Dim rect As Rectangle
        Dim chartPageScaleFactor As Single

        Dim rectPageLayout As New Rectangle(ev.MarginBounds.X, ev.MarginBounds.Y, ev.MarginBounds.Width, ev.MarginBounds.Height)

        Dim font As New Font("Arial", 9, FontStyle.Bold)
        Dim headerText As String = "Model Number: " & ModelNumber & vbCrLf & "Serial Number: " & SerialNumber & vbCrLf & vbCrLf
        ' The header band is as tall as the measured text, and the chart starts just below it.
        Dim lineSize As SizeF = ev.Graphics.MeasureString(headerText, font)
        rectPageLayout.Height = CInt(lineSize.Height)

        Dim format As New StringFormat
        format.Alignment = StringAlignment.Near

        'model and serial
        ev.Graphics.DrawString(headerText, font, Brushes.Black, rectPageLayout, format)

        'date
        format = New StringFormat
        format.Alignment = StringAlignment.Far
        ' The date is drawn right-aligned in the same band as the model and serial numbers.
        ev.Graphics.DrawString(Now.ToString(), font, Brushes.Black, rectPageLayout, format)

        'get the size of the chart image we will print
        rect = New Rectangle(ev.MarginBounds.X, rectPageLayout.Bottom, m_Chart.Size.Width, m_Chart.Size.Height)

        'scale the chart so it fits on the paper's printable area width (8.5inches-left margin - right margin) and height (11 inches - top margin - bottom margin)
        'then only use part of the page- 1/2.2
        scaleWidth = ev.MarginBounds.Width / CSng(rect.Width)
        scaleHeight = ev.MarginBounds.Height / 2.2F / CSng(rect.Height)
        rect.Width = CInt(rect.Width * scaleWidth)
        rect.Height = CInt(rect.Height * scaleHeight)

        m_Chart.Printing.PrintPaint(ev.Graphics, rect)
    End Sub

    ''' <summary>
    ''' Uses default ToString in the current culture, and this text goes into both the table and the
    ''' CSV.
    ''' </summary>
    Private Function FormatFrequency(freqValue As Double) As String
        Return freqValue.ToString
    End Function
End Class
