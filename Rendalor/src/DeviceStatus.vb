''' <summary>
''' A status panel for one device: model and serial labels, interface label, a rich-text activity
''' log, a test-status tree, and a chart with a raw-data list view. Both constructors build an
''' m_Charting object over chartResult and lvRawData, then call ClearTestResult, which resets the
''' chart and list through it. That order matters, because ClearTestResult and every chart button
''' and menu handler call through m_Charting. Most chart actions run only when the chart has at
''' least one series. The axis-scale items write to the first chart area directly. The splitter
''' between test information and test result is moved by the two panel buttons, which keep their
''' collapsed state in their Tag values.
''' </summary>
Public Class DeviceStatus

    ''' <summary>
    ''' Kept as a plain System.Enum so it can hold any value that GetInterfaceType returns. It can
    ''' be Nothing when that lookup yields nothing.
    ''' </summary>
    Private m_HWInterfaceType As System.Enum
    Private m_Address As String
    Private m_ModelNumber As String
    Private m_SerialNumber As String
    ''' <summary>
    ''' Reset to an empty string by ClearTestResult.
    ''' </summary>
    Private m_DataSeriesName As String
    ''' <summary>
    ''' Created in both constructors. It must exist before ClearTestResult or any chart handler
    ''' runs.
    ''' </summary>
    Private m_Charting As Charting

#Region "Properties"
    Public Property InterfaceType() As System.Enum
        Get
            Return m_HWInterfaceType
        End Get
        Set(ByVal value As System.Enum)
            m_HWInterfaceType = value
        End Set
    End Property

    ''' <summary>
    ''' Read by the second constructor to add the address to the interface label.
    ''' </summary>
    Public Property InterfaceAddress() As String
        Get
            Return m_Address
        End Get
        Set(ByVal value As String)
            m_Address = value
        End Set
    End Property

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
#End Region

#Region "Public"
    ''' <summary>
    ''' Replaces the whole log with one entry. It clears the box, puts the caret at 0, sets the
    ''' selection style and colour, then inserts through SelectedText so the formatting applies to
    ''' the new text. Example: with insertTimeStamp True and text "Done", the log reads "[&lt;long
    ''' time&gt;]  Done", using the current culture's long time pattern.
    ''' </summary>
    Public Sub UpdateActivityLog(ByVal textToAdd As String, ByVal insertTimeStamp As Boolean, ByVal textColor As Color, Optional ByVal bold As Boolean = False)
        ' Captured before Clear, so the new Font keeps the family and size and changes only the
        ' style.
        Dim currentFont = rtbActivityLog.SelectionFont

        'Clear the Activity Log
        rtbActivityLog.Clear()
        rtbActivityLog.SelectionStart = 0

        If bold = True Then
            'Update Font to bold
            rtbActivityLog.SelectionFont = New Font(currentFont, FontStyle.Bold)
        Else
            'Set Font to regular if not bold
            rtbActivityLog.SelectionFont = New Font(currentFont, FontStyle.Regular)
        End If

        'Update text color
        rtbActivityLog.SelectionColor = textColor

        'Add TimeStamp to text if requested
        If insertTimeStamp = True Then
            rtbActivityLog.SelectedText = "[" & String.Format("{0:T}", DateTime.Now) & "]  " & textToAdd
            rtbActivityLog.ScrollToCaret()
        Else
            rtbActivityLog.SelectedText = textToAdd
            rtbActivityLog.ScrollToCaret()
        End If
    End Sub

    ''' <summary>
    ''' Adds to the end of the log without clearing it. Timestamped entries each begin on a new
    ''' line, while text without a timestamp continues the current line.
    ''' </summary>
    Public Sub AppendActivityLog(ByVal textToAdd As String, ByVal insertTimeStamp As Boolean, ByVal textColor As Color, Optional ByVal bold As Boolean = False)
        Dim currentFont = rtbActivityLog.SelectionFont
        ' Placing the caret at TextLength makes the font, colour and SelectedText apply only to
        ' the appended run.
        rtbActivityLog.SelectionStart = rtbActivityLog.TextLength

        If bold = True Then
            'Update Font to bold
            rtbActivityLog.SelectionFont = New Font(currentFont, FontStyle.Bold)
        Else
            'Set Font to regular if not bold
            rtbActivityLog.SelectionFont = New Font(currentFont, FontStyle.Regular)
        End If

        'Update text color
        rtbActivityLog.SelectionColor = textColor

        'Add TimeStamp to text if requested
        If insertTimeStamp = True Then
            'If string starts with a new line then remove the new lines before updating Activity Log
            If InStr(textToAdd, vbNewLine, CompareMethod.Binary) = 1 Then
                ' InStr returns 1 only when the text begins with vbNewLine. Replace with count -1
                ' then removes every vbNewLine in the string, not only the leading one, so
                ' vbNewLine & "A" & vbNewLine & "B" becomes "AB".
                textToAdd = Replace(textToAdd, vbNewLine, "", 1, -1, CompareMethod.Binary)
            End If
            ' The leading vbNewLine supplies the line break that was stripped above, so each
            ' stamped entry sits on its own line.
            rtbActivityLog.SelectedText = vbNewLine & "[" & String.Format("{0:T}", DateTime.Now) & "]  " & textToAdd
            rtbActivityLog.ScrollToCaret()
        Else
            rtbActivityLog.SelectedText = textToAdd
            rtbActivityLog.ScrollToCaret()
        End If
    End Sub

    ''' <summary>
    ''' ProgressBar.Value must lie within the bar's Minimum and Maximum, or WinForms throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub UpdateProgressBar(ByVal value As Integer)
        ProgressBar.Value = value
        ' Panel 2 of the activity-log splitter is hidden at 0 and at 100 and shown for any value
        ' between them. For example, 45 shows it and 100 hides it again.
        If (value = 0 Or value = 100) Then
            SplitContainerActivityLog.Panel2Collapsed = True
        Else
            SplitContainerActivityLog.Panel2Collapsed = False
        End If
    End Sub

    'Chart Controls
    Private Sub btnAutoScale_Click(sender As System.Object, e As System.EventArgs) Handles btnAutoScale.Click
        If (chartResult.Series.Count <> 0) Then
            m_Charting.AutoScaleChart()
        End If
    End Sub

    Private Sub btnZoom_Click(sender As System.Object, e As System.EventArgs) Handles btnZoom.Click
        ' With no series, the button is unchecked and zoom is switched off, instead of the click
        ' being ignored.
        If (chartResult.Series.Count = 0) Then
            btnZoom.Checked = False
            m_Charting.ZoomChart(False)
        Else
            m_Charting.ZoomChart(btnZoom.Checked)
        End If
    End Sub

    Private Sub btnPrint_Click(sender As System.Object, e As System.EventArgs) Handles btnPrint.Click
        ' Copies this device's current model and serial number into the charting object just
        ' before printing.
        m_Charting.ModelNumber = ModelNumber
        m_Charting.SerialNumber = SerialNumber
        m_Charting.PrintChart()
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        m_Charting.SaveChart()
    End Sub

    Private Sub MarkerToPeakToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles MarkerToPeakToolStripMenuItem.Click
        ' With no series, the item's Checked state is forced back to False and the marker setting
        ' is left alone.
        If (chartResult.Series.Count = 0) Then
            MarkerToPeakToolStripMenuItem.Checked = False
        Else
            m_Charting.SetMarkerToPeak(MarkerToPeakToolStripMenuItem.Checked)
        End If
    End Sub

    Private Sub MarkerToValleyToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles MarkerToValleyToolStripMenuItem.Click
        If (chartResult.Series.Count = 0) Then
            MarkerToValleyToolStripMenuItem.Checked = False
        Else
            m_Charting.SetMarkerToValley(MarkerToValleyToolStripMenuItem.Checked)
        End If
    End Sub

    Private Sub AutoScaleToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AutoScaleToolStripMenuItem.Click
        If (chartResult.Series.Count <> 0) Then
            m_Charting.AutoScaleChart()
        End If
    End Sub

    Private Sub MinimumStartToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles MinimumStartToolStripMenuItem.Click
        If (chartResult.Series.Count <> 0) Then
            Dim scaleText As String

            ' The prompt is prefilled with the current minimum. An empty reply, as from Cancel,
            ' leaves the axis unchanged, and IsNumeric keeps non-numeric text away from CDbl. For
            ' example, "12.5" sets the minimum to 12.5. Only chart area 0 is affected.
            scaleText = InputBox("Enter Minimum X Scale: ", "X-Axis Scale", chartResult.ChartAreas.Item(0).AxisX.Minimum.ToString)
            If scaleText <> "" Then
                If IsNumeric(scaleText) Then
                    chartResult.ChartAreas.Item(0).AxisX.Minimum = CDbl(scaleText)
                End If
            End If
        End If
    End Sub

    Private Sub MaximumStopToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles MaximumStopToolStripMenuItem.Click
        If (chartResult.Series.Count <> 0) Then
            Dim scaleText As String

            ' Same prompt-and-validate steps as the minimum handler, applied to the X-axis
            ' maximum.
            scaleText = InputBox("Enter Maximum X Scale: ", "X-Axis Scale", chartResult.ChartAreas.Item(0).AxisX.Maximum.ToString)
            If scaleText <> "" Then
                If IsNumeric(scaleText) Then
                    chartResult.ChartAreas.Item(0).AxisX.Maximum = CDbl(scaleText)
                End If
            End If
        End If
    End Sub

    Private Sub MaximumTopToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles MaximumTopToolStripMenuItem.Click
        If (chartResult.Series.Count <> 0) Then
            Dim scaleText As String

            ' Same steps, applied to the Y-axis maximum.
            scaleText = InputBox("Enter Maximum Y Scale (Top): ", "Y-Axis Scale", chartResult.ChartAreas.Item(0).AxisY.Maximum.ToString)
            If scaleText <> "" Then
                If IsNumeric(scaleText) Then
                    chartResult.ChartAreas.Item(0).AxisY.Maximum = CDbl(scaleText)
                End If
            End If
        End If
    End Sub

    Private Sub MinimumBottomToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles MinimumBottomToolStripMenuItem.Click
        If (chartResult.Series.Count <> 0) Then
            Dim scaleText As String

            ' Same steps, applied to the Y-axis minimum.
            scaleText = InputBox("Enter Minimum Y Scale (Bottom): ", "Y-Axis Scale", chartResult.ChartAreas.Item(0).AxisY.Minimum.ToString)
            If scaleText <> "" Then
                If IsNumeric(scaleText) Then
                    chartResult.ChartAreas.Item(0).AxisY.Minimum = CDbl(scaleText)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Initialization"
    ''' <summary>
    ''' Resets the displayed labels, the log, the tree and the test result. The stored model,
    ''' serial, address and interface type are left as they are.
    ''' </summary>
    Public Sub Clear()
        lblModelSerialNumber.Text = ""
        lblInterfaceType.Text = ""
        'Clear the Activity Log 
        rtbActivityLog.Clear()
        'Clear the Treeview
        tvTestStatus.Nodes.Clear()
        'Clear the Test Result Tab
        ClearTestResult()
    End Sub

    ''' <summary>
    ''' Both resets go through m_Charting, so this must not run before the constructor has created
    ''' it.
    ''' </summary>
    Public Sub ClearTestResult()
        'Initialize Listview used to display raw data
        InitializeListView()
        'Initialize chart used to display test data
        InitializeChart()
        m_DataSeriesName = ""
    End Sub

    Private Sub InitializeListView()
        'Initialize Listview
        m_Charting.InitializeListView()
    End Sub

    Private Sub InitializeChart()
        m_Charting.InitializeChart()
    End Sub
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Default constructor. It reports a failed interface-type lookup, sets the default layout, and
    ''' creates m_Charting before the closing ClearTestResult call that needs it.
    ''' </summary>
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        m_HWInterfaceType = GetInterfaceType("None")
        ' A Nothing result from the "None" lookup is treated as the instrument library being
        ' missing. The message goes to the activity log in bold red and to WriteLog, but
        ' construction still continues.
        If (m_HWInterfaceType Is Nothing) Then
            UpdateActivityLog("Rendalor.Instrument.dll not found!  Please check Test Library path.", True, Color.Red, True)
            WriteLog("Rendalor.Instrument.dll not found!  Please check Test Library path.", TraceEventType.Error)
        End If

        'Device Information        
        lblModelSerialNumber.Text = ""
        lblInterfaceType.Text = ""

        'Default size of Activity Log
        SplitContainerActivityLog.Panel2Collapsed = True

        'Default location of Test Result
        SplitContainerTestInformation.SplitterDistance = SplitContainerTestInformation.Height * 0.5

        'Initialize Chart control
        m_Charting = New Charting(chartResult, lvRawData)

        'Initialize Test Result
        ClearTestResult()
    End Sub

    Sub New(ByVal deviceModelNumber As String, ByVal deviceSerialNumber As String, ByVal deviceInterfaceType As System.Enum, ByVal address As String)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_HWInterfaceType = GetInterfaceType("None")
        ' A Nothing interface type passed in by the caller produces the same missing-library
        ' message.
        If (m_HWInterfaceType Is Nothing Or deviceInterfaceType Is Nothing) Then
            UpdateActivityLog("Rendalor.Instrument.dll not found!  Please check Test Library path.", True, Color.Red, True)
            WriteLog("Rendalor.Instrument.dll not found!  Please check Test Library path.", TraceEventType.Error)
        End If

        m_ModelNumber = deviceModelNumber
        m_SerialNumber = deviceSerialNumber
        ' The value passed in replaces the lookup result, so that lookup serves only the check
        ' above.
        m_HWInterfaceType = deviceInterfaceType
        m_Address = address

        'Initialize Chart control
        m_Charting = New Charting(chartResult, lvRawData)
        'Default size of Activity Log
        SplitContainerActivityLog.Panel2Collapsed = True

        'Default location of Test Result
        SplitContainerTestInformation.SplitterDistance = SplitContainerTestInformation.Height * 0.5

        'Device Information        
        lblModelSerialNumber.Text = deviceModelNumber & " (S/N: " & deviceSerialNumber & ")"
        ' For the "Usb" and "None" interface types the label shows only the type name. For any
        ' other type, InterfaceAddress is appended in parentheses.
        If (Object.Equals(deviceInterfaceType, GetInterfaceType("Usb")) Or Object.Equals(deviceInterfaceType, GetInterfaceType("None"))) Then
            lblInterfaceType.Text = Convert.ToString(deviceInterfaceType)
        Else
            lblInterfaceType.Text = Convert.ToString(deviceInterfaceType) & " (" & InterfaceAddress & ")"
        End If

        ClearTestResult()
    End Sub
#End Region

#Region "Private"
    ''' <summary>
    ''' Each button's Tag records whether its click has collapsed the splitter, and CType turns an
    ''' unset Tag into False. If the other button holds the collapse and this one does not, the
    ''' other's Tag is cleared so only one button is marked.
    ''' </summary>
    Private Sub btnActivityLog_Click(sender As System.Object, e As System.EventArgs) Handles btnActivityLog.Click
        If CType(btnTestResult.Tag, Boolean) = True And CType(btnActivityLog.Tag, Boolean) = False Then
            btnTestResult.Tag = False
        End If
        PanelCollapse(btnActivityLog, True)
    End Sub

    Private Sub btnTestResult_Click(sender As System.Object, e As System.EventArgs) Handles btnTestResult.Click
        If CType(btnActivityLog.Tag, Boolean) = True And CType(btnTestResult.Tag, Boolean) = False Then
            btnActivityLog.Tag = False
        End If
        PanelCollapse(btnTestResult, False)
    End Sub

    ''' <summary>
    ''' If this button's Tag is True, the splitter returns to half the container height. Otherwise
    ''' it moves to PanelTestResult.Height from the top or from the bottom. Example: with a
    ''' container height of 600 and a panel height of 30, top gives 30, bottom gives 570 and restore
    ''' gives 300. The Tag is then flipped.
    ''' </summary>
    Private Sub PanelCollapse(ByRef hideButton As Button, ByVal collapseTop As Boolean)
        Dim isExpanded = CType(hideButton.Tag, Boolean)
        Dim distance As Integer

        'If button tag is true then expand otherwise collapse
        If isExpanded Then
            ' Height * 0.5 is a Double converted to Integer with banker's rounding, so 301 gives
            ' 150 and 303 gives 152.
            distance = SplitContainerTestInformation.Height * 0.5
        ElseIf collapseTop Then
            'Collapse Control Panel to top
            distance = (0 + PanelTestResult.Height)
        Else
            'Collapse Control Panel to bottom
            distance = (SplitContainerTestInformation.Height - PanelTestResult.Height)
        End If

        'Set Splitter location
        SplitContainerTestInformation.SplitterDistance = distance
        ' The splitter is locked while collapsed and unlocked again on restore.
        SplitContainerTestInformation.IsSplitterFixed = Not isExpanded
        hideButton.Tag = Not isExpanded
        tvTestStatus.Focus()
    End Sub

    Private Sub lvRawData_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lvRawData.MouseClick

    End Sub

    Private Sub chartResult_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles chartResult.MouseDown
        ' Hit-tests the click position against the chart's elements.
        Dim selectedDataPoint As DataVisualization.Charting.HitTestResult = chartResult.HitTest(e.X, e.Y)

        If (selectedDataPoint.ChartElementType = DataVisualization.Charting.ChartElementType.DataPoint) Then
            'Show DataPoint in ListView based on Mouse Click
            lvRawData.Select()
            ' Selects the list row whose index equals the clicked point's PointIndex, which relies
            ' on the rows lining up with the point indices.
            lvRawData.Items(selectedDataPoint.PointIndex).Selected = True
        ElseIf (selectedDataPoint.ChartElementType = DataVisualization.Charting.ChartElementType.Axis Or selectedDataPoint.ChartElementType = DataVisualization.Charting.ChartElementType.AxisLabels) Then
            ' A click on an axis or its labels opens ContextMenuStrip1 at the mouse position.
            ContextMenuStrip1.Show(chartResult, e.X, e.Y)
        End If
    End Sub
#End Region

End Class
