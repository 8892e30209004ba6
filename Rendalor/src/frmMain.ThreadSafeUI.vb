' Moves updates from worker threads onto the thread that owns frmMain's controls. Most routines
' check InvokeRequired and, if it is set, call themselves again through a matching delegate on the
' owning control, so the control work runs on that second pass. The two chart routines unpack a
' loosely typed argument array. Whether element 2 is an array, and whether the array holds 3, 5 or
' 7 elements, decide between plotting a whole trace with optional limit curves and adding one
' point with upper and lower limits. The other helpers set tree node state and painting, write to
' the activity pane, add combo items, clear a device tab, fill device labels and add a Revision
' column to a models table.
Imports System.Data.SqlClient
Imports Rendalor.DatabaseLibrary.SQLDatabase
Imports System.ServiceModel
Imports Rendalor.Forms
Imports Rendalor.Forms.TreeNode
Imports System.Drawing.Color
Imports AppLimit.NetSparkle.Net40

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Threading Methods"
    ''' <summary>
    ''' Updates the Device Status with Chart Trace Data
    ''' </summary>
    ''' <param name="args"></param>
    ''' <param name="devStatus"></param>
    ''' <remarks></remarks>
    Friend Sub UpdateDeviceStatusChart(ByVal args As Object, ByRef devStatus As DeviceStatus)
        ' A call from another thread is re-run on the thread that owns the chart and list controls.
        If devStatus.InvokeRequired Then
            devStatus.Invoke(New ChartUpdateDelegate(AddressOf UpdateDeviceStatusChart), args, devStatus)
            ' Invoke waits for the UI-thread pass to finish, and this exit stops the body from
            ' running a second time on the calling thread.
            Exit Sub
        End If
        Dim chart As Charting

        Dim seriesName As String
        Dim xData() As Double
        Dim yData() As Double
        Dim xLimitsName As String
        Dim xLimits() As Double
        Dim yLimitsName As String
        Dim yLimits() As Double
        Dim xValue As String
        Dim yValue As Double

        ' args is indexed late-bound: (0) is the series name, (1) and (2) are the X and Y data,
        ' and optional pairs (3)/(4) and (5)/(6) each hold a limit name and its value or values.
        seriesName = args(0)

        chart = New Charting(devStatus.chartResult, devStatus.lvRawData)

        ' A series name the chart does not have yet starts a new measurement, so results are
        ' cleared and a titled series is created. Later calls with the same name append to that
        ' series.
        If IsNothing(devStatus.chartResult.Series.FindByName(seriesName)) Then
            devStatus.ClearTestResult()         '多波長測定対応で時々落ちる(devStatus.chartResultをクリアすると結果テーブルも操作するため)
            chart.SetChartTitle(seriesName)
            chart.AddSeries(seriesName)
        End If
        'check vector data or single data
        If IsArray(args(2)) Then

            ' With array Y data, args(1) must be a Double array of the matching X values, and
            ' every limit curve is plotted against those same X values.
            xData = args(1)
            yData = args(2)

            chart.AddArrayData(seriesName, xData, yData)
            modGlobal.WriteLog("AddArrayData(" & seriesName & ")")
            ' Five elements carry one limit curve and seven carry two. A Nothing value array skips
            ' that curve, and any other length plots the trace alone.
            If args.Length = 5 Then
                If args(4) IsNot Nothing Then
                    xLimitsName = args(3)
                    xLimits = args(4)
                    chart.AddArrayLimit(xLimitsName, xData, xLimits)
                    modGlobal.WriteLog("AddArrayLimit(" & xLimitsName & ")")
                End If
            ElseIf args.Length = 7 Then
                If args(4) IsNot Nothing Then
                    xLimitsName = args(3)
                    xLimits = args(4)
                    chart.AddArrayLimit(xLimitsName, xData, xLimits)
                End If

                If args(6) IsNot Nothing Then
                    yLimitsName = args(5)
                    yLimits = args(6)

                    chart.AddArrayLimit(yLimitsName, xData, yLimits)
                    modGlobal.WriteLog("AddArrayLimit(" & yLimitsName & ")")

                End If
            End If
        Else

            ' xValue is declared String, so the Double from CDbl is stored as text, for example
            ' 1.5 becomes "1.5" before it reaches AddSingleData.
            xValue = CDbl(args(1))
            yValue = args(2)


            ' With three elements no limits are given, so placeholder limits of 999 and -999 are
            ' drawn. With five, the caller's upper limit is used and the lower one stays at -999.
            If args.Length = 3 Then
                chart.AddSingleData(seriesName, xValue, yValue, "Upper Limit", 999, "Lower Limit", -999)

            ElseIf args.Length = 5 Then
                'for signal gen
                chart.AddSingleData(seriesName, xValue, yValue, args(3), args(4), "Lower Limit", -999)

            ElseIf args.Length = 7 Then

                'fix 999 limit
                If CDbl(args(4)) = 999 Then
                    ' An upper value of exactly 999 keeps the default label. For example {name, x,
                    ' y, "Max", 999, "Min", 0} draws an upper limit of 999 labelled "Upper Limit"
                    ' and a lower limit of 0 labelled "Min".
                    chart.AddSingleData(seriesName, xValue, yValue, "Upper Limit", 999, args(5), args(6))

                Else
                    chart.AddSingleData(seriesName, xValue, yValue, args(3), args(4), args(5), args(6))
                End If

            End If
            modGlobal.WriteLog("AddSingleData(" & seriesName & ", " & xValue.ToString() & ", " & yValue.ToString() & ")")
        End If
        ' Pending window messages are processed here so the chart and raw-data list repaint before
        ' control returns to the invoking thread.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Updates the Device Status with Chart Trace Data whose X values are strings
    ''' </summary>
    ''' <param name="args"></param>
    ''' <param name="devStatus"></param>
    ''' <remarks></remarks>
    Friend Sub UpdateDeviceStatusChartXValString(ByVal args As Object, ByRef devStatus As DeviceStatus)
        If devStatus.InvokeRequired Then
            devStatus.Invoke(New ChartUpdateDelegate(AddressOf UpdateDeviceStatusChartXValString), args, devStatus)
            Exit Sub
        End If
        Dim chart As Charting

        Dim seriesName As String
        Dim xDataString() As String
        Dim yData() As Double
        Dim xLimitsName As String
        Dim xLimits() As Double
        Dim yLimitsName As String
        Dim yLimits() As Double
        Dim xValue As String
        Dim yValue As Double

        seriesName = args(0)

        chart = New Charting(devStatus.chartResult, devStatus.lvRawData)

        If IsNothing(devStatus.chartResult.Series.FindByName(seriesName)) Then
            devStatus.ClearTestResult()         '多波長測定対応で時々落ちる(devStatus.chartResultをクリアすると結果テーブルも操作するため)
            chart.SetChartTitle(seriesName)
            chart.AddSeries(seriesName)
        End If
        'check vector data or single data
        If IsArray(args(2)) Then

            ' Here args(1) must be a String array, so the trace and its limit curves use text X
            ' values instead of numbers.
            xDataString = args(1)
            yData = args(2)

            chart.AddArrayData(seriesName, xDataString, yData)
            modGlobal.WriteLog("AddArrayData(" & seriesName & ")")
            If args.Length = 5 Then
                If args(4) IsNot Nothing Then
                    xLimitsName = args(3)
                    xLimits = args(4)
                    chart.AddArrayLimit(xLimitsName, xDataString, xLimits)
                    modGlobal.WriteLog("AddArrayLimit(" & xLimitsName & ")")
                End If
            ElseIf args.Length = 7 Then
                If args(4) IsNot Nothing Then
                    xLimitsName = args(3)
                    xLimits = args(4)
                    chart.AddArrayLimit(xLimitsName, xDataString, xLimits)
                End If

                If args(6) IsNot Nothing Then
                    yLimitsName = args(5)
                    yLimits = args(6)

                    chart.AddArrayLimit(yLimitsName, xDataString, yLimits)
                    modGlobal.WriteLog("AddArrayLimit(" & yLimitsName & ")")

                End If
            End If
        Else

            ' The X value is taken without CDbl, so a single point keeps its text X value as
            ' given.
            xValue = args(1)
            yValue = args(2)


            If args.Length = 3 Then
                chart.AddSingleData(seriesName, xValue, yValue, "Upper Limit", 999, "Lower Limit", -999)

            ElseIf args.Length = 5 Then
                'for signal gen
                chart.AddSingleData(seriesName, xValue, yValue, args(3), args(4), "Lower Limit", -999)

            ElseIf args.Length = 7 Then

                'fix 999 limit
                If CDbl(args(4)) = 999 Then
                    chart.AddSingleData(seriesName, xValue, yValue, "Upper Limit", 999, args(5), args(6))

                Else
                    chart.AddSingleData(seriesName, xValue, yValue, args(3), args(4), args(5), args(6))
                End If

            End If
            modGlobal.WriteLog("AddSingleData(" & seriesName & ", " & xValue.ToString() & ", " & yValue.ToString() & ")")
        End If
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Updates the progress bar of the device status control
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="devStatus"></param>
    ''' <remarks></remarks>
    Friend Sub UpdateProgressBar(ByVal value As Integer, ByRef devStatus As DeviceStatus)

        ' The If/Else split means the progress bar is only touched on the UI-thread pass, so no
        ' early exit is needed.
        If devStatus.InvokeRequired Then
            devStatus.Invoke(New ProgressBarUpdateDelegate(AddressOf UpdateProgressBar), value, devStatus)
        Else
            devStatus.UpdateProgressBar(value)
        End If

    End Sub

    ''' <summary>
    ''' The Invoke call passes the same tree, node and status back in, so the assignment happens on
    ''' the tree's thread.
    ''' </summary>
    Private Sub SetNodeStatus(ByVal tree As TreeView, ByRef node As TreeNode, ByVal status As TreeNode.StatusType)
        If tree.InvokeRequired Then
            tree.Invoke(New NodeStatusDelegate(AddressOf SetNodeStatus), tree, node, status)

        Else

            node.Status = status

        End If

    End Sub

    Private Sub SetNodeChecked(ByVal tree As TreeView, ByRef node As TreeNode, ByVal check As Boolean)

        If tree.InvokeRequired Then
            tree.Invoke(New NodeCheckedDelegate(AddressOf SetNodeChecked), tree, node, check)

        Else

            node.Checked = check

        End If

    End Sub

    ''' <summary>
    ''' True resumes painting with EndUpdate and False suspends it with BeginUpdate. Each False call
    ''' needs a later True call, or the tree stays unpainted.
    ''' </summary>
    Private Sub PaintTreeView(ByRef tree As TreeView, ByVal enable As Boolean)

        If tree.InvokeRequired Then
            tree.Invoke(New TreeViewPaintDelegate(AddressOf PaintTreeView), tree, enable)

        Else
            If enable Then
                tree.EndUpdate()
            Else
                tree.BeginUpdate()
            End If

        End If

    End Sub

    ''' <summary>
    ''' fontColor is a color name such as "Red", resolved through Color.FromName. Any thread
    ''' marshalling is left to ActivityDelegate.
    ''' </summary>
    Private Sub ReportActivity(ByVal message As String, Optional ByVal progressValue As Integer = -1, Optional ByVal fontColor As String = "Black", Optional ByVal fontBold As Boolean = False, Optional ByVal insertTimestamp As Boolean = True)

        ActivityDelegate(message, insertTimestamp, Color.FromName(fontColor), fontBold)

    End Sub

    Private Sub ReportError(ByVal message As String)

        ' Errors always get a timestamp, bold red text and a trailing line break.
        ActivityDelegate(message & vbCrLf, True, Red, True)

    End Sub

    ''' <summary>The adapter's errors go to the log and, in red, to the activity pane.</summary>
    Private Sub dbAdapter_AdapterError(message As String) Handles dbAdapter.AdapterError
        WriteLog("Adapter Error: " & vbCrLf & "Description: " & message, TraceEventType.Error)
        ReportError(message)
    End Sub

#End Region


    ''' <summary>
    ''' args is a two-element array {combo, item}. The combo must sit on a tool strip, because a
    ''' ToolStripComboBox is not itself a Control and the thread check uses its parent strip.
    ''' </summary>
    Private Sub AddItemToToolStripComboBox(ByVal args As Object)
        Dim combo As ToolStripComboBox = args(0)
        Dim item As String = args(1)
        Dim parentToolStrip As ToolStrip = combo.GetCurrentParent()

        If parentToolStrip.InvokeRequired Then
            Dim d As New UIDelegateArgs(AddressOf AddItemToToolStripComboBox)
            ' Wrapping args in a new Object array passes the whole pair as the single parameter
            ' instead of spreading it into two arguments.
            parentToolStrip.Invoke(d, New Object() {args})
        Else
            ' FindStringExact returns -1 when no item matches, so repeated calls with the same
            ' text add it only once.
            If combo.FindStringExact(item) = -1 Then
                combo.Items.Add(item)
            End If
        End If
    End Sub

    Private Sub ClearTestResult(ByVal args As Object)
        Dim tabName As String
        Dim device As DeviceStatus

        tabName = CStr(args)
        ' The tab page and the DeviceStatus control on it must both be keyed by the same name,
        ' which is passed in as args.
        device = CType(tabDevices.TabPages(tabName).Controls(tabName), DeviceStatus)

        If device.InvokeRequired Then
            Dim d As New UIDelegateArgs(AddressOf ClearTestResult)
            device.Invoke(d, New Object() {args})
        Else
            device.ClearTestResult()
            Application.DoEvents() 'make listview update
        End If
    End Sub

    ''' <summary>
    ''' This method has no InvokeRequired check, so it must be called on the UI thread.
    ''' </summary>
    Private Sub UpdateDUTInfoStatusControl(ByRef deviceStatusControl As DeviceStatus, ByVal modelNumber As String, ByVal serialNumber As String)
        Try

            Dim deviceRevision As String = String.Empty
            Dim modelDescriptionMotherBoard As String = String.Empty
            ' The revision and the board model are returned through the two output arguments. Only
            ' the revision is shown in the label, for example revision "R2" and serial "A1" give
            ' "R2 (S/N: A1)".
            GetRevisionFromModelDescription(modelNumber, deviceRevision, modelDescriptionMotherBoard)

            deviceStatusControl.lblModelSerialNumber.Text = deviceRevision & " (S/N: " & serialNumber & ")"

            ' USB and None interfaces show only their name. Any other interface type is shown
            ' uppercased with its address in brackets.
            If deviceStatusControl.InterfaceType.Equals(modGlobal.GetInterfaceType("Usb")) Or deviceStatusControl.InterfaceType.Equals(GetInterfaceType("None")) Then
                deviceStatusControl.lblInterfaceType.Text = deviceStatusControl.InterfaceType.ToString
            Else
                deviceStatusControl.lblInterfaceType.Text = UCase(deviceStatusControl.InterfaceType.ToString & " (" & deviceStatusControl.InterfaceAddress & ")")
            End If
        Catch ex As Exception
            ' Errors are only logged, so the labels may be left partly updated.
            WriteLog("Some error occured in UpdateDUTInfoStatusControl method", TraceEventType.Error)
        End Try
    End Sub

    Private Sub SetStatusStripColor()

        StatusStrip.BackColor = System.Drawing.SystemColors.Control

    End Sub


    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click

        Me.Close()

    End Sub

    Friend Sub AddRevisionColumnToModelsDataTable(ByRef tableModel As DataTable, Optional ByVal ordinal As Integer = 2)

        Dim column As New DataColumn("Revision", GetType(String))
        column.AllowDBNull = True

        tableModel.Columns.Add(column)

        ' SetOrdinal moves the new column to the given index and shifts later columns right by
        ' one. The ordinal must be lower than the column count after the add, or SetOrdinal
        ' throws.
        column.SetOrdinal(ordinal) ' added to match table indexes
        Dim motherBoardModel As String

        For Each row As DataRow In tableModel.Rows
            motherBoardModel = String.Empty


            ' The Revision cell is filled from the third output, which starts each row as an empty
            ' string.
            modGlobal.GetRevisionFromModelDescription(row.Item("ModelDescription"), row.Item("ModelDescription"), motherBoardModel)
            row.Item("Revision") = motherBoardModel
        Next
    End Sub

End Class
