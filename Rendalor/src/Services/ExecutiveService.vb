' Exposes the executive to test-library code through the IAppInteraction service, with three
' data-contract classes to carry settings, device details and asset details back to the caller.
' Almost every call names a device thread, and the methods resolve that name two ways: through
' workerLookup to the thread's ExecutiveWorker, and through GetDeviceStatusByThreadName to the
' DeviceStatus control on the tab page of the same name. Display work (progress, activity text,
' charts, message boxes, lights) is forwarded to testExecutive, and chart axis changes are
' re-dispatched to the control's UI thread. Shared state is limited to the message box lock and
' the per-thread dictionary of session storage handles, where SetDeviceSessionStorageHandle frees
' any old handle before it stores the new one.
Imports System.Runtime.Serialization


Namespace Services
    <DataContract()> _
    Public Class TestExecutiveSetting

        ''' <summary>
        ''' Each initializer reads application-wide state when the object is constructed, so the
        ''' values are those current at the moment GetTestExecutiveSetting creates it.
        ''' </summary>
        <DataMember()> Public ContinueOnFailureFlag As Boolean = flagContinueOnFailure
        <DataMember()> Public AssetTrackingFlag As Boolean = My.Settings.AssetTracking
        <DataMember()> Public DebugModeFlag As Boolean = isDebugMode
        ''' <summary>
        ''' Major and minor versions joined with a dot, with the minor number padded to two digits:
        ''' version 3.5 gives "3.05" and version 3.12 gives "3.12".
        ''' </summary>
        <DataMember()> Public TestExecutiveVersion As String = My.Application.Info.Version.Major.ToString() & "." & My.Application.Info.Version.Minor.ToString.PadLeft(2, "0"c)
        <DataMember()> Public TestExecutiveMode As ApplicationModeEnum = appMode
        <DataMember()> Public TestStation As String = stationName
        <DataMember()> Public TestLibraryVersion As String = testLibPackageVersion
        <DataMember()> Public TestLibraryGPRG As String = testLibGPRGNumber

    End Class

    <DataContract()> _
    Public Class DeviceInfo

        <DataMember()> Public InterfaceType As Integer
        <DataMember()> Public InterfaceAddress As String
        <DataMember()> Public Manufacturer As String
        <DataMember()> Public ModelNumber As String
        <DataMember()> Public SerialNumber As String
        <DataMember()> Public Version As String

    End Class

    <DataContract()> _
    Public Class AssetDetails
        ''' <summary>
        ''' Filled by GetAssetsForTest from a positional list: model, interface type, address, asset
        ''' number, characterized flag, manufacturer, then optionally serial number and DUT flag.
        ''' </summary>
        <DataMember()> Public ModelNumber As String
        <DataMember()> Public InterfaceType As Integer
        <DataMember()> Public Address As String
        <DataMember()> Public AssetNumber As String
        <DataMember()> Public IsCharacterized As Boolean
        <DataMember()> Public Manufacturer As String
        <DataMember()> Public SerialNumber As String
        <DataMember()> Public IsDUT As Boolean

    End Class

    Public Class ExecutiveInteraction
        Implements IAppInteraction

        ''' <summary>
        ''' Serializes message boxes across device threads, so only one dialog is open at a time and
        ''' the traffic light switched around it belongs to that dialog.
        ''' </summary>
        Private Shared messageBoxLock As New Object
        ''' <summary>
        ''' Device session storage handles by thread name, then storage name. Shared, because each
        ''' client channel gets its own service instance.
        ''' </summary>
        Private Shared deviceSessionStorage As New Dictionary(Of String, Dictionary(Of String, IntPtr))

        ''' <summary>
        ''' Converts the positional lists returned by GetAssetsByThread into AssetDetails, keyed by
        ''' the same setup IDs. Every setup ID gets an entry, so a setup whose resource list is
        ''' Nothing still appears, with an empty list.
        ''' </summary>
        Public Function GetAssetsForTest(ByVal threadName As String) As Dictionary(Of Long, List(Of AssetDetails)) Implements IAppInteraction.GetAssetsForTest
            Dim results As Dictionary(Of Long, List(Of List(Of Object)))
            results = testExecutive.GetAssetsByThread(threadName)

            Dim assets As New Dictionary(Of Long, List(Of AssetDetails))
            For Each setupID As KeyValuePair(Of Long, List(Of List(Of Object))) In results

                assets.Add(setupID.Key, New List(Of AssetDetails))

                If setupID.Value Is Nothing Then
                    'move to the next engagement
                    Continue For
                End If

                For Each resource As List(Of Object) In setupID.Value
                    Dim a As New AssetDetails
                    a.ModelNumber = resource(0)
                    ' Each element is converted to text before parsing. Text that is not an
                    ' integer, or is not "True"/"False" for the flag below, throws, and the whole
                    ' call fails.
                    a.InterfaceType = Integer.Parse(resource(1))
                    a.Address = resource(2)
                    a.AssetNumber = resource(3)
                    a.IsCharacterized = Boolean.Parse(resource(4))
                    a.Manufacturer = resource(5)
                    ' Serial number and DUT flag follow when the resource carries them.
                    If resource.Count > 7 Then
                        ' The test needs at least eight elements, so a list of exactly seven
                        ' leaves SerialNumber as Nothing and IsDUT as False.
                        a.SerialNumber = resource(6)
                        a.IsDUT = Boolean.Parse(resource(7))
                    End If
                    assets(setupID.Key).Add(a)
                Next

            Next

            Return assets
        End Function
        Public Function GetTestExecutiveSetting() As TestExecutiveSetting Implements IAppInteraction.GetTestExecutiveSetting
            ' A new instance per call, so each caller receives the settings as they stand now
            ' rather than a cached copy.
            Return New TestExecutiveSetting
        End Function
        Public Function GetDirectoryPath(ByVal dirName As String) As String Implements IAppInteraction.GetDirectoryPath
            Dim dirPath As String = ""
            ' Upper-casing makes the match case-insensitive. "TESTLIBRARY" is the only name
            ' recognized, and any other name returns an empty string.
            Dim dirNameUC = UCase(dirName)
            Select Case dirNameUC
                Case "TESTLIBRARY"
                    dirPath = My.Settings.DirTestLibrary
            End Select

            Return dirPath
        End Function
        Public Function GetATEDataFolder() As String Implements IAppInteraction.GetATEDataFolder
            Return modGlobal.GetATEDataFolder()
        End Function
        Public Function GetDUTInfo(ByVal threadName As String) As DeviceInfo Implements IAppInteraction.GetDUTInfo
            Dim info As New DeviceInfo

            ' Each field goes through a separate lookup of the same worker, so all six values
            ' describe the DUT held by that worker.
            info.InterfaceAddress = workerLookup(threadName).DUT.Address
            info.InterfaceType = workerLookup(threadName).DUT.InterfaceType
            info.Manufacturer = workerLookup(threadName).DUT.Manufacturer
            info.ModelNumber = workerLookup(threadName).DUT.ModelNumber
            info.SerialNumber = workerLookup(threadName).DUT.SerialNumber
            info.Version = workerLookup(threadName).DUT.Version

            Return info
        End Function
        Public Function GetTestingMode(ByVal threadName As String) As ProductionTestModeEnum Implements IAppInteraction.GetTestingMode
            Return workerLookup(threadName).TestingMode
        End Function

        Public Function GetProgress(ByVal threadName As String) As Integer Implements IAppInteraction.GetProgress
            Dim devStatus As DeviceStatus = GetDeviceStatusByThreadName(threadName)
            ' Reads the control's value directly on the calling thread. Unlike the chart axis
            ' methods, it is not marshalled to the UI thread.
            Return devStatus.ProgressBar.Value
        End Function

        Public Sub SetProgress(ByVal threadName As String, ByVal value As Integer) Implements IAppInteraction.SetProgress
            Dim devStatus As DeviceStatus = GetDeviceStatusByThreadName(threadName)
            ' Clamps the value to the range 0..100: 130 becomes 100 and -5 becomes 0.
            If value > 100 Then
                value = 100
            End If

            If value < 0 Then
                value = 0
            End If

            testExecutive.UpdateProgressBar(value, devStatus)
        End Sub
        Public Function AppStartupPath() As String Implements IAppInteraction.AppStartupPath
            Return Application.StartupPath
        End Function
        Public Sub UpdateLog(ByVal message As String, ByVal severity As TraceEventType) Implements IAppInteraction.UpdateLog
            WriteLog(message, severity)
        End Sub
        Public Sub UpdateActivity(ByVal threadName As String, ByVal message As String, Optional ByVal insertTimestamp As Boolean = True, Optional ByVal textColor As String = "Black", Optional ByVal boldText As Boolean = False) Implements IAppInteraction.UpdateActivity

            'Do nothing if message is empty
            If Not String.IsNullOrEmpty(message) Then

                ' The color comes from a name such as "Red". A name Color.FromName does not
                ' recognize gives a color whose ARGB value is zero.
                testExecutive.UpdateDeviceStatusActivity(message, insertTimestamp, Color.FromName(textColor), boldText, GetDeviceStatusByThreadName(threadName))
            End If

        End Sub
        ''' <summary>
        ''' Packs a positional argument array: slot 0 holds the series name, slots 1-2 the x/y data,
        ''' slots 3-4 the "Upper Limit" label and values, and slots 5-6 the "Lower Limit" label and
        ''' values. An upper limit starting with 999 or a lower limit starting with -999 means that
        ''' limit is absent.
        ''' </summary>
        Public Sub UpdateChart(ByVal threadName As String, ByVal seriesName As String, ByVal xValue() As Double, ByVal yValue() As Double, ByVal upperLimit() As Double, ByVal lowerLimit() As Double) Implements IAppInteraction.UpdateChart
            'setup arguments to pass to the ideUpdateChart method
            'Chart(seriesName, xValues(), yValues(), ["Upper Limit", upperLimit()], ["Lower Limit", lowerLimit()])

            'Get the number of arguments to get max number of index into argsToUpdateChart param array
            'Each argument to UpdateChart has 2 values to pass arguments for upper and lower limit values to chart
            Dim argsSize As Integer = 2
            If Not upperLimit Is Nothing AndAlso upperLimit.Length > 0 AndAlso upperLimit(0) <> 999 Then
                argsSize = 4
            End If
            If Not lowerLimit Is Nothing AndAlso lowerLimit.Length > 0 AndAlso lowerLimit(0) <> -999 Then
                argsSize = 6
            End If

            ' argsSize is the upper bound, so the array holds argsSize + 1 slots: 3, 5 or 7. A
            ' valid lower limit always yields 7 slots, even when the upper limit is absent.
            Dim argsToUpdateChart(argsSize) As Object

            'begin adding arguments
            argsToUpdateChart(0) = seriesName

            ' A single point is sent as two scalars and anything else as the two arrays. For
            ' example, x = {1.0} and y = {2.5} put 1.0 and 2.5 into slots 1 and 2.
            If (xValue.Length = 1 And yValue.Length = 1) Then
                'sending only on set of points
                argsToUpdateChart(1) = xValue(0)
                argsToUpdateChart(2) = yValue(0)
            Else
                'sending multiple arrays of points
                argsToUpdateChart(1) = xValue
                argsToUpdateChart(2) = yValue
            End If


            ' argsSize also exceeds 2 when only the lower limit is valid, which is why the
            ' multi-point branch re-checks the 999 sentinel before filling slot 4.
            If argsSize > 2 And Not upperLimit Is Nothing Then
                argsToUpdateChart(3) = "Upper Limit"
                If xValue.Length = 1 And yValue.Length = 1 And upperLimit.Length > 0 Then
                    argsToUpdateChart(4) = upperLimit(0)
                ElseIf upperLimit.Length = 0 OrElse upperLimit(0) <> 999 Then
                    ' A 999 array (no upper limit) leaves the slot Nothing, so no limit line is drawn.
                    argsToUpdateChart(4) = upperLimit
                End If
            End If

            ' argsSize reaches 6 only when the lower limit passed its -999 check above, so no
            ' sentinel test is repeated here. Example: two points with upper {999} and lower {0.5,
            ' 0.5} give slot 3 "Upper Limit", slot 4 Nothing, slot 5 "Lower Limit" and slot 6 the
            ' lower array.
            If argsSize > 4 And Not lowerLimit Is Nothing Then
                argsToUpdateChart(5) = "Lower Limit"
                If xValue.Length = 1 And yValue.Length = 1 And lowerLimit.Length > 0 Then
                    argsToUpdateChart(6) = lowerLimit(0)
                Else
                    argsToUpdateChart(6) = lowerLimit
                End If
            End If

            'update chart
            testExecutive.UpdateDeviceStatusChart(argsToUpdateChart, GetDeviceStatusByThreadName(threadName))

        End Sub
        ''' <summary>
        ''' Uses the same slot layout and sentinel rules as UpdateChart, but the x values are
        ''' strings and the array goes to UpdateDeviceStatusChartXValString.
        ''' </summary>
        Public Sub UpdateChartXValueString(ByVal threadName As String, ByVal seriesName As String, ByVal xValue() As String, ByVal yValue() As Double, ByVal upperLimit() As Double, ByVal lowerLimit() As Double) Implements IAppInteraction.UpdateChartXValueString
            'setup arguments to pass to the ideUpdateChart method
            'Chart(seriesName, xValues(), yValues(), ["Upper Limit", upperLimit()], ["Lower Limit", lowerLimit()])

            'Get the number of arguments to get max number of index into argsToUpdateChart param array
            'Each argument to UpdateChart has 2 values to pass arguments for upper and lower limit values to chart
            Dim argsSize As Integer = 2
            If Not upperLimit Is Nothing AndAlso upperLimit.Length > 0 AndAlso upperLimit(0) <> 999 Then
                argsSize = 4
            End If
            If Not lowerLimit Is Nothing AndAlso lowerLimit.Length > 0 AndAlso lowerLimit(0) <> -999 Then
                argsSize = 6
            End If

            Dim argsToUpdateChart(argsSize) As Object

            'begin adding arguments
            argsToUpdateChart(0) = seriesName

            If (xValue.Length = 1 And yValue.Length = 1) Then
                'sending only on set of points
                argsToUpdateChart(1) = xValue(0)
                argsToUpdateChart(2) = yValue(0)
            Else
                'sending multiple arrays of points
                argsToUpdateChart(1) = xValue
                argsToUpdateChart(2) = yValue
            End If


            If argsSize > 2 And Not upperLimit Is Nothing Then
                argsToUpdateChart(3) = "Upper Limit"
                If xValue.Length = 1 And yValue.Length = 1 And upperLimit.Length > 0 Then
                    argsToUpdateChart(4) = upperLimit(0)
                ElseIf upperLimit.Length = 0 OrElse upperLimit(0) <> 999 Then
                    ' A 999 array (no upper limit) leaves the slot Nothing, so no limit line is drawn.
                    argsToUpdateChart(4) = upperLimit
                End If
            End If

            If argsSize > 4 And Not lowerLimit Is Nothing Then
                argsToUpdateChart(5) = "Lower Limit"
                If xValue.Length = 1 And yValue.Length = 1 And lowerLimit.Length > 0 Then
                    argsToUpdateChart(6) = lowerLimit(0)
                Else
                    argsToUpdateChart(6) = lowerLimit
                End If
            End If

            'update chart
            testExecutive.UpdateDeviceStatusChartXValString(argsToUpdateChart, GetDeviceStatusByThreadName(threadName))
        End Sub
        Public Sub ReloadTestListAfterTest(ByVal threadName As String) Implements IAppInteraction.ReloadTestListAfterTest
            Dim w As ExecutiveWorker = workerLookup(threadName)
            ' The worker is written back to workerLookup after the flag is set, so the stored
            ' entry carries the change whether the lookup holds a copy or a reference.
            w.ReloadTestList = True
            workerLookup(threadName) = w
        End Sub
        ''' <summary>
        ''' A non-zero setupID shows the message only once for consecutive calls with the same setup
        ''' ID on this worker, and repeats return Ignore without a dialog. Only the last ID is
        ''' remembered: the IDs 5, 5, 6, 5 show a dialog on the first, third and fourth calls. A
        ''' setupID of 0 always shows the plain message box.
        ''' </summary>
        Public Function DisplayMsgBox(ByVal threadName As String, ByVal prompt As String, ByVal buttons As Integer, Optional ByVal setupID As Long = 0) As Integer Implements IAppInteraction.DisplayMsgBox
            Dim worker As ExecutiveWorker = workerLookup(threadName)

            If setupID <> 0 Then
                'Check if the Message did appear previously for this setup
                If setupID = worker.PriorSetupID Then
                    'simply do nothing
                    Return MsgBoxResult.Ignore
                End If

                'Prepare variables
                Dim pictBox As PictureBox = Nothing
                Dim ajApp As PictureMsgBox

                ' The ID is recorded and written back before the dialog is shown, so a repeat call
                ' for this setup is suppressed whichever branch displays it.
                worker.PriorSetupID = setupID
                workerLookup(threadName) = worker

                'Check the msg box is with Picture
                'If it is a msg box with picture then, show picture message box
                If testExecutive.IsPictureAvailable(pictBox, setupID) Then

                    ' The lock is held for the whole time the dialog is open, so other device
                    ' threads asking for a message box wait here until it closes.
                    SyncLock messageBoxLock
                        WriteLog("'messageBoxLock' for Picture Message Box", TraceEventType.Information)
                        ajApp = New PictureMsgBox(prompt, worker.DUTName, pictBox)

                        testExecutive.SetTrafficLightOn(frmMain.TrafficLightColor.Yellow)
                        ' Invoke runs ShowDialog on testExecutive's UI thread and blocks this
                        ' thread until it returns. The button code is stored in the function's
                        ' return variable.
                        DisplayMsgBox = testExecutive.Invoke(New frmMain.ShowDialogDelegate(AddressOf ajApp.ShowDialog)) 'show the msg box the result is a button code of type Rendalor.Forms.WindowsApp
                        testExecutive.SetTrafficLightOff()

                        ' On Cancel the busy light is left off. Any other answer sets the light
                        ' back to testing.
                        If DisplayMsgBox <> MsgBoxResult.Cancel Then
                            testExecutive.SetBusyLightTestingUnit()
                        End If
                    End SyncLock

                    Return DisplayMsgBox
                End If
            End If

            'Show picture less message box
            SyncLock messageBoxLock
                WriteLog("'messageBoxLock' for Normal Message Box", TraceEventType.Information)
                testExecutive.SetTrafficLightOn(frmMain.TrafficLightColor.Yellow)
                ' Only this plain path passes the buttons argument; the picture dialog is built
                ' from the prompt, the DUT name and the picture.
                DisplayMsgBox = testExecutive.ExecMsgBox(prompt, buttons, worker.DUTName)
                testExecutive.SetTrafficLightOff()

                If DisplayMsgBox <> MsgBoxResult.Cancel Then
                    testExecutive.SetBusyLightTestingUnit()
                End If
            End SyncLock

        End Function
        ''' <summary>
        ''' Relies on the tab page being keyed by the thread name and on its DeviceStatus control
        ''' being keyed by the tab's name. If no tab has the name, the indexer returns Nothing and
        ''' the next line throws.
        ''' </summary>
        Private Function GetDeviceStatusByThreadName(ByVal threadName As String) As DeviceStatus
            Dim tab As TabPage = testExecutive.tabDevices.TabPages(threadName)
            Dim devStatus As DeviceStatus = tab.Controls(tab.Name)

            Return devStatus

        End Function

        ''' <summary>
        ''' Although it is Private, it can still be called through IAppInteraction. It sets a single
        ''' value on testExecutive that is not tied to any thread name.
        ''' </summary>
        Private Sub SetCurrentTestID(ByVal currentTestID As Integer) Implements IAppInteraction.SetCurrentTestID
            testExecutive.CurrentTestID = currentTestID
        End Sub
        Public Sub UpdateChartAndLabels(ByVal threadName As String, ByVal seriesName As String, ByVal xValue() As Double, ByVal yValue() As Double, ByVal upperLimit() As Double, ByVal lowerLimit() As Double, ByVal axisXlabel As String, ByVal axisYlabel As String) Implements IAppInteraction.UpdateChartAndLabels
            ' Chart data is sent first and the axis titles afterwards, both on the same device's
            ' chart.
            UpdateChart(threadName, seriesName, xValue, yValue, upperLimit, lowerLimit)
            SetChartAxisLabels(threadName, axisXlabel, axisYlabel)
        End Sub
        Public Sub UpdateChartXValueStringAndLabels(ByVal threadName As String, ByVal seriesName As String, ByVal xValue() As String, ByVal yValue() As Double, ByVal upperLimit() As Double, ByVal lowerLimit() As Double, ByVal axisXlabel As String, ByVal axisYlabel As String) Implements IAppInteraction.UpdateChartXValueStringAndLabels
            UpdateChartXValueString(threadName, seriesName, xValue, yValue, upperLimit, lowerLimit)
            SetChartAxisLabels(threadName, axisXlabel, axisYlabel)
        End Sub
        Private Sub SetChartAxisLabels(ByVal threadName As String, ByVal axisXlabel As String, ByVal axisYlabel As String)
            Dim devStatus As DeviceStatus = GetDeviceStatusByThreadName(threadName)
            ' Off the UI thread, the method calls itself again through Invoke with the same
            ' arguments and then exits, so the titles are set once, on the control's thread.
            If devStatus.InvokeRequired Then
                devStatus.Invoke(New frmMain.ChartAxisLabelsDelegate(AddressOf SetChartAxisLabels), threadName, axisXlabel, axisYlabel)
                Exit Sub
            End If
            ' Only the first chart area is changed; any other areas keep their titles.
            Dim area As System.Windows.Forms.DataVisualization.Charting.ChartArea = devStatus.chartResult.ChartAreas(0)
            area.AxisX.Title = axisXlabel
            area.AxisY.Title = axisYlabel
        End Sub
        ''' <summary>
        ''' Switches the X axis (frequency) of the device's chart between logarithmic and linear.
        ''' </summary>
        Public Sub SetChartLogarithmic(ByVal threadName As String, ByVal isLogarithmic As Boolean) Implements IAppInteraction.SetChartLogarithmic
            Dim devStatus As DeviceStatus = GetDeviceStatusByThreadName(threadName)
            If devStatus.InvokeRequired Then
                ' Same re-dispatch pattern as SetChartAxisLabels: Invoke waits for the UI-thread
                ' call, and Exit Sub keeps the property from being set twice.
                devStatus.Invoke(New frmMain.ChartLogarithmicDelegate(AddressOf SetChartLogarithmic), threadName, isLogarithmic)
                Exit Sub
            End If
            devStatus.chartResult.ChartAreas(0).AxisX.IsLogarithmic = isLogarithmic
        End Sub
        ''' <summary>
        ''' The DUT object is shared by the worker's copies, so later tests on this device read the
        ''' new address through GetDUTInfo.
        ''' </summary>
        Public Sub SetInterfaceAddress(ByVal threadName As String, ByVal InterfaceAddress As String) Implements IAppInteraction.SetInterfaceAddress
            workerLookup(threadName).DUT.Address = InterfaceAddress
            GetDeviceStatusByThreadName(threadName).InterfaceAddress = InterfaceAddress
        End Sub
        ''' <summary>
        ''' Batch parameter '&lt;position&gt;;&lt;param&gt;'. A device thread runs one unit, so it is the
        ''' first of a batch of one and has no parameter.
        ''' </summary>
        Public Function GetStringParameter(ByVal threadName As String) As String Implements IAppInteraction.GetStringParameter
            Return "0;"
        End Function
        Public Function GetBatchSize(ByVal threadName As String) As Integer Implements IAppInteraction.GetBatchSize
            Return 1
        End Function
        ''' <summary>
        ''' Returns IntPtr.Zero when nothing is stored under the name.
        ''' </summary>
        Public Function GetDeviceSessionStorageHandle(ByVal threadName As String, ByVal storageName As String) As IntPtr Implements IAppInteraction.GetDeviceSessionStorageHandle
            Dim handle As IntPtr = IntPtr.Zero
            ' The inner lookup runs only when the thread has an entry. A missing storage name
            ' leaves the handle at IntPtr.Zero.
            If deviceSessionStorage.ContainsKey(threadName) Then deviceSessionStorage(threadName).TryGetValue(storageName, handle)
            Return handle
        End Function
        ''' <summary>
        ''' A handle already stored under the name is freed first.
        ''' </summary>
        Public Sub SetDeviceSessionStorageHandle(ByVal threadname As String, ByVal storageName As String, ByVal storageHandle As IntPtr) Implements IAppInteraction.SetDeviceSessionStorageHandle
            ' Freeing first means that replacing a stored handle releases the old one rather than
            ' dropping it without freeing it.
            FreeDeviceSessionStorageHandle(threadname, storageName)
            ' A thread's inner dictionary is created on its first store and is kept even after all
            ' its handles are freed.
            If Not deviceSessionStorage.ContainsKey(threadname) Then deviceSessionStorage.Add(threadname, New Dictionary(Of String, IntPtr))
            deviceSessionStorage(threadname)(storageName) = storageHandle
        End Sub
        ''' <summary>
        ''' The handle is a GCHandle the test library allocated in this process; freeing it lets the
        ''' stored object be collected.
        ''' </summary>
        Public Sub FreeDeviceSessionStorageHandle(ByVal threadName As String, ByVal storageName As String) Implements IAppInteraction.FreeDeviceSessionStorageHandle
            If IsDeviceSessionStorageHandleAllocated(threadName, storageName) Then
                Runtime.InteropServices.GCHandle.FromIntPtr(deviceSessionStorage(threadName)(storageName)).Free()
                ' The entry is removed after Free, so later lookups return IntPtr.Zero and
                ' IsDeviceSessionStorageHandleAllocated reports False.
                deviceSessionStorage(threadName).Remove(storageName)
            End If
        End Sub
        Public Function IsDeviceSessionStorageHandleAllocated(ByVal threadName As String, ByVal storageName As String) As Boolean Implements IAppInteraction.IsDeviceSessionStorageHandleAllocated
            ' AndAlso skips the inner lookup when the thread has no entry. True means only that a
            ' handle is recorded under the name.
            Return deviceSessionStorage.ContainsKey(threadName) AndAlso deviceSessionStorage(threadName).ContainsKey(storageName)
        End Function
    End Class 'ExecutiveInteraction

End Namespace
