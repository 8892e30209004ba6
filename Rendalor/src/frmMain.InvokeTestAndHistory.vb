' Loads a test class from an assembly in the test library folder, runs one of its methods by
' reflection, and turns the result into a status code. It then records the newest stored result
' for a measurement, and keeps the history grid and each device's activity log up to date.
' InvokeTest passes the TestID array, the shared dbAdapter and the pipe name to the test's
' constructor. UpdateMeasurementStatus reads the latest result, appends it to testHistory under
' testHistoryLock, and marks the tree node as passed or failed. Control updates check
' InvokeRequired and, when needed, call themselves again through Invoke so they run on the
' control's own thread.
Imports Rendalor.Services
Imports Rendalor.Forms
Imports Rendalor.DatabaseLibrary
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Constants"


#End Region

#Region "Class Variables"

#End Region

#Region "Locks"

#End Region

#Region "Invoke Test"

    ''' <summary>
    ''' Returns the parsed value from the test method. It returns -2 when the method is missing or
    ''' the thread is aborted, and -3 for any other exception, including a failed license check.
    ''' </summary>
    Private Function InvokeTest(ByVal libraryName As String, ByVal className As String, ByVal methodName As String, ByVal testID() As Long) As Integer
        ' Three slots, indices 0 to 2. CreateInstance needs a public constructor whose parameters
        ' accept these values in this order: a Long array, the adapter and a String.
        Dim testParam(2) As Object
        testParam(0) = testID ' Array of TestIDs to run (should be an array even if there is only one element)
        testParam(1) = dbAdapter
        testParam(2) = My.Settings.PIPE_NAME
        ' Stays -2 when the method lookup fails, because Exit Try skips the assignment below.
        Dim returnValue As Integer = -2

        Dim testObjectType As Type = Nothing
        Dim testObject As Object = Nothing
        Try
            WriteLog("Loading assembly '" & My.Settings.DirTestLibrary & libraryName & "'...", TraceEventType.Information)
            ' The path is plain concatenation, so DirTestLibrary must end with a directory
            ' separator.
            Dim testLibrary As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(My.Settings.DirTestLibrary & libraryName)

            WriteLog("Loading class '" & className & "'...", TraceEventType.Information)
            ' throwOnError is True and ignoreCase is True, so a class that is not found throws
            ' here and ends as -3 instead of returning Nothing. className must be the
            ' namespace-qualified name.
            testObjectType = testLibrary.GetType(className, True, True)

            WriteLog("Loading method '" & methodName & "'...", TraceEventType.Information)
            ' GetMethod by name matches public methods only. If the name is overloaded it throws,
            ' which also ends as -3.
            Dim testMethod As System.Reflection.MethodInfo = testObjectType.GetMethod(methodName)
            If testMethod Is Nothing Then
                ShowExecutiveError(System.Reflection.Assembly.GetExecutingAssembly.FullName, System.Reflection.MethodBase.GetCurrentMethod.Name, "Could not find " & methodName & " method in " & libraryName & ".")
                ' Exit Try still runs Finally. testObject is Nothing at this point, so Dispose is
                ' skipped and -2 is returned.
                Exit Try
            End If

            testObject = Activator.CreateInstance(testObjectType, testParam)

            'Test License check
            If (ModGlobal.InstallMode() = ModGlobal.InstallModeEnum.Open) AndAlso ModGlobal.GetPropertyValue(testObject, "IsLicenseRequired") Then
                ' The check runs only in Open install mode and only after construction, so the
                ' Finally block still disposes the object. The caller sees -3.
                Throw New Exception("License required to run this test.  Please contact your support group.")
            End If

            'Invoke the test
            returnValue = Integer.Parse(testMethod.Invoke(testObject, Nothing))
        Catch threadEx As Threading.ThreadAbortException
            ' ResetAbort cancels the pending abort. Without it the abort would be raised again at
            ' the end of this Catch block and the -2 would never be returned.
            Threading.Thread.ResetAbort()
            returnValue = -2

            WriteLog("Thread aborted", TraceEventType.Information)
        Catch ex As Exception
            'Error handling in the exe shouldn't use the test exec because that's where the error came from
            ShowExecutiveError(System.Reflection.Assembly.GetExecutingAssembly.FullName, System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            returnValue = -3
        Finally
            ' Disposes only when construction succeeded. The call is made by reflection because
            ' the type is known only at run time.
            If testObjectType IsNot Nothing AndAlso testObject IsNot Nothing Then
                ' Dispose is called by name with no arguments: the test class's public Dispose(),
                ' which runs its protected Dispose(True).
                testObjectType.InvokeMember("Dispose", Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance, Nothing, testObject, Nothing)
            End If
        End Try

        Return returnValue
    End Function

#End Region

#Region "Update Measurement Status"

    ''' <summary>
    ''' Returns True only when a result row was found and applied to the node. Adapter failure and
    ''' an empty result both leave the Boolean default, False, with the node status unchanged.
    ''' </summary>
    Private Function UpdateMeasurementStatus(ByRef testList As TreeView, ByRef measurement As TreeNode, ByVal serialNumber As String, ByVal modelNumber As String, ByVal testID As Long) As Boolean
        Dim latestResult As DataTable = New DataTable
        Dim flag As DatabaseLibrary.Adapter.ProductStatus
        ' Chooses which product statuses count. Engineering accepts every status. Service mode
        ' hands the choice to SetProdStatusForService with the serial and model numbers. Any other
        ' mode combines three passed statuses with Or, so a row with any one of them qualifies.
        If appMode = ApplicationModeEnum.Engineering Then
            flag = Adapter.ProductStatus.AllStatus
        ElseIf appMode = ApplicationModeEnum.Service Then
            SetProdStatusForService(flag, serialNumber, modelNumber)
        Else
            flag = Adapter.ProductStatus.TestPassed Or Adapter.ProductStatus.TestPassedWithAlarmCal Or Adapter.ProductStatus.TestPassedServiceCal
        End If

        ' TEST_HISTORY_FIELDS is the same list InitializeTestHistory uses for its columns, so the
        ' returned row lines up with testHistory for ImportRow.
        If (dbAdapter.GetMeasurementResultLatest(latestResult, serialNumber, modelNumber, stnType, TEST_HISTORY_FIELDS, testID, flag) = False) Then
            ReportError("Adapter failed to get TestID #" & CStr(testID) & " result for " & modelNumber & " (S/N: " & serialNumber & ")")
            Exit Function
        End If

        If latestResult.Rows.Count = 0 Then
            ' measurement.Parent is read here, so the measurement node must have a parent node.
            WriteLog("Results were not available for '" & measurement.Parent.Text & "' (TestID #" & CStr(testID) & ")", TraceEventType.Information)
            Exit Function
        End If

        ' PVS builds no history table, because InitializeTestHistory exits early for it, so the
        ' import must be skipped as well.
        If GetProductName() <> ModGlobal.ProductName.PVS Then
            'Add it to the history table
            SyncLock testHistoryLock
                WriteLog("'testHistoryLock' for testHistory ImportRow", TraceEventType.Information)
                ' Only the first row is used as the latest result.
                ImportTestHistoryRow(latestResult.Rows(0))
                RefreshTestHistory()
            End SyncLock
        End If

        ' Adds the model and serial numbers to the filter drop-downs.
        AddItemToToolStripComboBox(New Object() {cmbModelNumFilter, modelNumber})
        AddItemToToolStripComboBox(New Object() {cmbSerialNumFilter, serialNumber})

        'Update the status icon based on the results
        If latestResult.Rows(0).Item("Passed") Then
            ' A passed measurement is marked Pass and unchecked. A failed one is marked Fail and
            ' keeps its check.
            SetNodeStatus(testList, measurement, Forms.TreeNode.StatusType.Pass)
            SetNodeChecked(testList, measurement, False)
        Else
            SetNodeStatus(testList, measurement, Forms.TreeNode.StatusType.Fail)
        End If
        Return True
    End Function

#End Region

#Region "Test History"

    ''' <summary>
    ''' Builds testHistory with one untyped (String) column per comma-separated field, then binds
    ''' the grid to it. Every column named below must appear in TEST_HISTORY_FIELDS, or the lookup
    ''' returns nothing and the property set throws.
    ''' </summary>
    Private Sub InitializeTestHistory()
        If GetProductName() = ModGlobal.ProductName.PVS Then
            Exit Sub
        End If


        testHistory = New System.Data.DataTable
        With testHistory
            Dim fieldList() As String
            Dim fieldName As String
            ' Split does not trim, so "A,B" gives columns A and B, but "A, B" gives a column named
            ' " B".
            fieldList = Split(TEST_HISTORY_FIELDS, ",")
            For Each fieldName In fieldList
                .Columns.Add(fieldName)
            Next
        End With

        DataGridViewHistory.DataSource = testHistory
        DataGridViewHistory.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewHistory.ColumnHeadersHeight = 40
        DataGridViewHistory.ColumnHeadersHeightSizeMode = Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        With DataGridViewHistory
            .Columns("ModelDescription").HeaderText = "Model Number"
            .Columns("SerialNumber").HeaderText = "Serial Number"
            .Columns("DateRevised").HeaderText = "Date/Time"
            .Columns("TestDescription").HeaderText = "Test"
            .Columns("MeasurementDescription").HeaderText = "Measurement"
            .Columns("ResultLocationDescription").HeaderText = "Result Location"


            ' Service mode shows the sales spec limits and hides the test spec limits. Every other
            ' mode does the reverse, so only one pair of limit columns is visible.
            If appMode = ApplicationModeEnum.Service Then
                .Columns("SalesSpecUpperLimit").HeaderText = "Upper Limit"
                .Columns("SalesSpecLowerLimit").HeaderText = "Lower Limit"

                .Columns("TestSpecUpperLimit").Visible = False
                .Columns("TestSpecLowerLimit").Visible = False
            Else
                .Columns("TestSpecUpperLimit").HeaderText = "Upper Limit"
                .Columns("TestSpecLowerLimit").HeaderText = "Lower Limit"

                .Columns("SalesSpecUpperLimit").Visible = False
                .Columns("SalesSpecLowerLimit").Visible = False

            End If
        End With
    End Sub

    ''' <summary>
    ''' Marshals to the grid's thread. Invoke waits for completion, so the row is already in the
    ''' table when the caller's RefreshTestHistory runs, still inside testHistoryLock.
    ''' </summary>
    Private Sub ImportTestHistoryRow(ByVal row As DataRow)
        If DataGridViewHistory.InvokeRequired Then
            DataGridViewHistory.Invoke(New Action(Of DataRow)(AddressOf ImportTestHistoryRow), row)
        Else
            testHistory.ImportRow(row)
        End If
    End Sub

    Private Sub RefreshTestHistory()
        If DataGridViewHistory.InvokeRequired Then
            Dim d As New UIDelegate(AddressOf RefreshTestHistory)
            DataGridViewHistory.Invoke(d)
        Else
            DataGridViewHistory.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the filter from both drop-downs, so changing either one reapplies both. Single
    ''' quotes are doubled so the text stays inside the filter's string literal. LIKE without * or %
    ''' in the text acts as an exact match.
    ''' </summary>
    Private Sub cmbModelNumFilter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbModelNumFilter.SelectedIndexChanged
        If DataGridViewHistory.DataSource Is Nothing Then
            Exit Sub
        End If
        If cmbModelNumFilter.Text = "" And cmbSerialNumFilter.Text = "" Then
            ' DataSource is typed Object, so DefaultView is reached by late binding on the bound
            ' DataTable.
            DataGridViewHistory.DataSource.DefaultView.RowFilter = ""
        ElseIf cmbModelNumFilter.Text = "" Then
            DataGridViewHistory.DataSource.DefaultView.RowFilter = "SerialNumber LIKE '" & cmbSerialNumFilter.Text.Replace("'", "''") & "'"
        ElseIf cmbSerialNumFilter.Text = "" Then
            DataGridViewHistory.DataSource.DefaultView.RowFilter = "ModelDescription LIKE '" & cmbModelNumFilter.Text.Replace("'", "''") & "'"
        Else
            DataGridViewHistory.DataSource.DefaultView.RowFilter = "ModelDescription LIKE '" & cmbModelNumFilter.Text.Replace("'", "''") & "' AND SerialNumber LIKE '" & cmbSerialNumFilter.Text.Replace("'", "''") & "'"
        End If
    End Sub

    ''' <summary>
    ''' Same filter logic as the model-number handler, so both drop-downs produce an identical
    ''' RowFilter.
    ''' </summary>
    Private Sub cmbSerialNumFilter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSerialNumFilter.SelectedIndexChanged
        If DataGridViewHistory.DataSource Is Nothing Then
            Exit Sub
        End If
        If cmbModelNumFilter.Text = "" And cmbSerialNumFilter.Text = "" Then
            DataGridViewHistory.DataSource.DefaultView.RowFilter = ""
        ElseIf cmbModelNumFilter.Text = "" Then
            DataGridViewHistory.DataSource.DefaultView.RowFilter = "SerialNumber LIKE '" & cmbSerialNumFilter.Text.Replace("'", "''") & "'"
        ElseIf cmbSerialNumFilter.Text = "" Then
            DataGridViewHistory.DataSource.DefaultView.RowFilter = "ModelDescription LIKE '" & cmbModelNumFilter.Text.Replace("'", "''") & "'"
        Else
            DataGridViewHistory.DataSource.DefaultView.RowFilter = "ModelDescription LIKE '" & cmbModelNumFilter.Text.Replace("'", "''") & "' AND SerialNumber LIKE '" & cmbSerialNumFilter.Text.Replace("'", "''") & "'"
        End If
    End Sub

    ''' <summary>
    ''' Resets both selections. The SelectedIndexChanged handlers above then rebuild the row filter
    ''' from whatever text remains.
    ''' </summary>
    Private Sub tsBtnClearFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnClearFilters.Click
        cmbModelNumFilter.SelectedIndex = -1
        cmbSerialNumFilter.SelectedIndex = -1
    End Sub


    Private Sub DataGridViewTestHistory_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridViewHistory.CellFormatting

        ' The Passed column holds text, because the history columns are untyped. For example
        ' "True" is converted to Boolean here, giving light green; any false value gives light
        ' pink.
        If DataGridViewHistory.Rows(e.RowIndex).Cells("Passed").Value Then
            DataGridViewHistory.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.LightGreen
        Else
            DataGridViewHistory.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.LightPink
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds the test tree while keeping the user's checks. Each checked third-level node is
    ''' remembered by the text of its station, model and test joined together. LoadTestList reloads
    ''' the tree, and every node with a matching key is checked again. Checks on station or model
    ''' nodes are not kept.
    ''' </summary>
    Friend Sub ReloadTreeView(ByRef devStatus As DeviceStatus)
        If devStatus.InvokeRequired Then
            Dim args(0) As Object
            args(0) = devStatus
            devStatus.Invoke(New TreeViewReloadDelegate(AddressOf ReloadTreeView), args)
        Else
            Dim devTreeView As TreeView = devStatus.tvTestStatus
            Dim tList As New List(Of String)
            'Save the checked items
            For Each station As TreeNode In devTreeView.Nodes
                For Each model As TreeNode In station.Nodes
                    For Each sub_test As TreeNode In model.Nodes
                        If sub_test.Checked Then
                            tList.Add(station.Text & model.Text & sub_test.Text)
                        End If
                    Next
                Next
            Next

            LoadTestList(devStatus)

            'Restore the checked items
            For Each station As TreeNode In devTreeView.Nodes
                For Each model As TreeNode In station.Nodes
                    For Each sub_test As TreeNode In model.Nodes
                        If tList.Contains(station.Text & model.Text & sub_test.Text) Then
                            sub_test.Checked = True
                        End If
                    Next
                Next
            Next

            tList.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Expects args in the order message, insertTimestamp, textColor, bold. The target DeviceStatus
    ''' is chosen by thread name. On the UI thread it is the default page when there are no devices,
    ''' otherwise the selected tab. Any other thread must be named after its own tab page.
    ''' </summary>
    Friend Sub ActivityDelegate(ByVal ParamArray args() As Object)
        Dim devStatus As DeviceStatus
        Dim tPage As TabPage

        If Thread.CurrentThread.Name = UI_THREAD_NAME Then
            'Select a UI default tabPage in cases when there are no tabPages
            If deviceCount = 0 Then
                'We show an information screen on the default tabPage.
                tPage = tabDevices.TabPages(DEFAULT_TAB_PAGE_NAME)
                ' The default page's DeviceStatus has its own fixed name, whereas device pages
                ' name their DeviceStatus after the page.
                devStatus = CType(tPage.Controls(DEFAULT_DEVSTATUS_NAME), DeviceStatus)
            Else
                'Select a tabPage on which the selected/active tab is shown.
                tPage = tabDevices.SelectedTab
                devStatus = CType(tPage.Controls(tPage.Name), DeviceStatus)
            End If
        Else
            tPage = tabDevices.TabPages(Thread.CurrentThread.Name)
            devStatus = CType(tPage.Controls(tPage.Name), DeviceStatus)
        End If

        If devStatus.InvokeRequired Then
            Dim myArgs() As Object = CType(args, Object())
            ' Grows the array to five elements so slot 4 carries devStatus, the last parameter of
            ' UpdateDeviceStatusActivity.
            ReDim Preserve myArgs(4)
            myArgs(4) = devStatus
            devStatus.Invoke(New ActivityUpdateDelegate(AddressOf UpdateDeviceStatusActivity), myArgs)
        Else
            Dim message As String = CType(args(0), String)
            Dim insertTimestamp As Boolean = args(1)
            Dim textColor As Color = args(2)
            Dim bold As Boolean = args(3)
            ' A bare line break is appended without a timestamp and is not written to the log.
            ' Unlike UpdateDeviceStatusActivity, this path does not skip empty messages.
            If message = vbCrLf Then
                devStatus.AppendActivityLog(message, False, textColor, bold)
            Else
                WriteLog(message, System.Diagnostics.TraceEventType.Information)
                devStatus.AppendActivityLog(message, insertTimestamp, textColor, bold)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empty or null messages are ignored. Otherwise it calls itself again on the control's thread
    ''' when needed, then appends the message and logs every message other than a bare line break.
    ''' </summary>
    Friend Sub UpdateDeviceStatusActivity(ByVal message As String, ByVal insertTimestamp As Boolean, ByVal textColor As Color, ByVal bold As Boolean, ByRef devStatus As DeviceStatus)

        If String.IsNullOrEmpty(message) Then
            Exit Sub
        End If

        If devStatus.InvokeRequired Then
            devStatus.Invoke(New ActivityUpdateDelegate(AddressOf UpdateDeviceStatusActivity), New Object() {message, insertTimestamp, textColor, bold, devStatus})
        Else
            If message = vbCrLf Then
                devStatus.AppendActivityLog(message, False, textColor, bold)
            Else
                WriteLog(message, System.Diagnostics.TraceEventType.Information)
                devStatus.AppendActivityLog(message, insertTimestamp, textColor, bold)
            End If
        End If
    End Sub

End Class
