Option Explicit On
Option Infer On

Imports System.Threading
Imports Rendalor.DatabaseLibrary
Imports Rendalor.Services

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Private Variables"
#End Region

#Region "Main Form Event Handlers"

    'Handler called by the Run Test Button on the Main form 
    ''' <summary>Handler called by the Run Test Button on the Main form</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnRunTest_Click(sender As Object, e As EventArgs) Handles btnRunTest.Click

        Try
            SetTrafficLightOff()
            ' Checked before the Run button is disabled, so a missing library leaves the button
            ' usable.
            If IO.Directory.Exists(My.Settings.DirTestLibrary) = False Then
                MsgBox("Test Library directory not found.", vbExclamation, "Contact Support Group")
                Exit Sub
            End If

            btnRunTest.Enabled = False

            ' A tab's Name is the device key used in workerLookup.
            Dim devTab As String = tabDevices.SelectedTab.Name
            tabDevices.TabPages.Item(devTab).BackColor = Control.DefaultBackColor

            Dim Worker = modGlobal.workerLookup(devTab)

            ' The firmware version is read once and kept on the DUT. A failed read leaves it
            ' Nothing and testing still goes ahead.
            If Worker.DUT.Version Is Nothing Then

                ' With Option Infer, this is Object, so .version is resolved late.
                Dim fwInfo = Nothing

                ' USB power sensors need their own info reader.
                If IsUSBPowerSensor(Worker.DUT.ModelNumber) = True Then
                    If ReadUSBPowerSensorInfo(Worker.DUT.InterfaceType, Worker.DUT.Address, fwInfo) Then
                        Worker.DUT.Version = fwInfo.version
                    End If
                Else
                    If ReadDUTInfo(Worker.DUT.InterfaceType, Worker.DUT.Address, fwInfo) Then
                        Worker.DUT.Version = fwInfo.version
                    End If
                End If
            End If

            If appMode = ApplicationModeEnum.Service Then

                'Check for firmware version
                Dim prodStatus As Integer

                ' The tab's Tag holds the calibration status and is set only in Service mode when
                ' the tab is added. Any Tag other than the two constants counts as Repair and
                ' Adjustment, which skips the firmware check below.
                If tabDevices.SelectedTab.Tag = STR_PRECAL Then
                    prodStatus = CInt(Adapter.ProductStatus.IntegratedCalibrationStep1)
                ElseIf tabDevices.SelectedTab.Tag = STR_POSTCAL Then
                    prodStatus = CInt(Adapter.ProductStatus.IntegratedCalibrationStep2)
                Else
                    prodStatus = CInt(Adapter.ProductStatus.RepairAndAdjustment)
                End If

                If prodStatus <> Adapter.ProductStatus.RepairAndAdjustment Then
                    Dim dt As New DataTable
                    Dim readFwVersion As Object = Nothing
                    Dim strMessage As String

                    If dbAdapter.GetProductInformation(dt, Worker.DUT.SerialNumber, Worker.DUT.ModelNumber, prodStatus, "FWVersion") = False Then
                        ReportError("FAILED to get Product information from database")
                        SetTestControlButtons(True, False, False)
                        Exit Sub
                    End If

                    ' Reads the firmware from the live DUT rather than the cached Version, so a
                    ' failed read here means the connection is gone.
                    Dim fwRead As Boolean
                    If IsUSBPowerSensor(Worker.DUT.ModelNumber) = True Then
                        fwRead = ReadUSBPowerSensorInfo(Worker.DUT.InterfaceType, Worker.DUT.Address, readFwVersion)
                    Else
                        fwRead = ReadDUTInfo(Worker.DUT.InterfaceType, Worker.DUT.Address, readFwVersion)
                    End If
                    If fwRead = False Then
                        ReportError("Connection to DUT has been lost.")
                        SetTestControlButtons(True, False, False)
                        Exit Sub
                    End If

                    ' Only the first returned row is compared. If no row comes back, this throws
                    ' and the outer Catch logs it.
                    If readFwVersion.version.Equals(dt.Rows(0).Item("FWVersion")) = False Then

                        strMessage = String.Format("Currently installed DUT Firmware, {0}, is not same as the Firmware version when ", readFwVersion.version)

                        If prodStatus = Adapter.ProductStatus.IntegratedCalibrationStep1 Then
                            strMessage &= "Pre-Cal"
                        ElseIf prodStatus = Adapter.ProductStatus.IntegratedCalibrationStep2 Then
                            strMessage &= "Post-Cal"
                        End If

                        strMessage = String.Format("{0} was initiated, {1}.  Change DUT firmware only in Repair and Adjustment step.", strMessage, dt.Rows(0).Item("FWVersion"))

                        ReportError(strMessage)

                        ' A firmware mismatch at Pre-Cal lets the operator continue, with No as
                        ' the default button. A mismatch at Post-Cal always stops the run.
                        If (prodStatus = Adapter.ProductStatus.IntegratedCalibrationStep1) Then
                            If MsgBox(String.Format("{0}{1}Are you sure you want to continue testing?", strMessage, vbCrLf), vbCritical + vbDefaultButton2 + vbYesNo, devTab) = vbNo Then
                                SetTestControlButtons(True, False, False)
                                Exit Sub
                            End If
                        ElseIf (prodStatus = Adapter.ProductStatus.IntegratedCalibrationStep2) Then
                            ReportError(strMessage)
                            MsgBox(strMessage, vbCritical, devTab)
                            SetTestControlButtons(True, False, False)
                            Exit Sub
                        End If

                    End If
                End If

            End If

            Worker.Task = New Thread(AddressOf BeginTesting)
            Worker.Task.Name = devTab
            ' SetApartmentState must be called before Start.
            Worker.Task.SetApartmentState(ApartmentState.STA)
            ' The abort handler reads Task from this lookup by tab key.
            workerLookup(devTab) = Worker
            ' The tab key is passed to BeginTesting as its thread parameter.
            Worker.Task.Start(devTab)

        Catch ex As Exception
            ' Any failure here is logged, shown to the operator, and the Run button is enabled again.
            WriteLog("Some Error occured while running test.." + ex.ToString, TraceEventType.Error)
            ReportError("Some Error occured while running test.. " & ex.Message)
            SetTestControlButtons(True, False, False)
        End Try

    End Sub

    'Handler called by the Abort Test Button on the Main form 
    ''' <summary>Handler called by the Abort Test Button on the Main form</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnAbort_Click(sender As Object, e As EventArgs) Handles btnAbortTest.Click

        ' Disabled first so a second click cannot send another abort.
        btnAbortTest.Enabled = False

        Dim devTab As String = tabDevices.SelectedTab.Name
        Dim Worker = modGlobal.workerLookup(devTab)
        Dim taskAbort As ExecutiveWorker

        If Worker.Task IsNot Nothing Then
            taskAbort = modGlobal.workerLookup(devTab)
            ' Abort is only sent to a thread that is still running. It raises ThreadAbortException
            ' inside the worker.
            If taskAbort.Task.IsAlive Then modGlobal.workerLookup(devTab).Task.Abort()
        End If

    End Sub

    'Handler called by the selecting a particular Tab Change
    ''' <summary>Handler called by the selecting a particular Tab Change</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub tabDevices_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabDevices.SelectedIndexChanged

        ' SelectedTab is Nothing while the selection is cleared during AddDUT.
        If tabDevices.SelectedTab Is Nothing Then Exit Sub
        If appMode = ApplicationModeEnum.Service Then
            UpdateCalibrationStep()
        End If
        SetTestControlButtons(True, False, True)
    End Sub

    'Handler called by the selecting a particular the Station Name Label properties are filled from the Database based on computer name Changes
    ''' <summary>Handler called by the selecting a particular the Station Name Label properties are filled from the Database based on computer name Changes</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>The station name label needs to be double clicked to configure</remarks>
    Private Sub StatusLabelStation_DoubleClick(sender As Object, e As EventArgs) Handles StatusLabelStation.DoubleClick

        SetStationName()

    End Sub

#End Region

#Region "Private Methods"
    'This function is used to create a new tab page for the connected DUT and its corresponding information
    ''' <summary>functions used to create a new tab page for the connected DUT and its corresponding information</summary>
    ''' <param name="device">a reference instrument object which points to the instrument which was selected in the ProdTester droplist</param>
    ''' <remarks>automatically calls the LoadTestList method</remarks>
    Private Sub AddDUT(device As Object, testingMode As ProductionTestModeEnum, Optional revision As String = Nothing)

        'makes the device key
        Dim key As String = device.ModelNumber & "_" & device.SerialNumber
        Dim outDevice As DeviceStatus
        Dim dutName As String

        ' In VB, comparing a String to Nothing is also True for "", and Trim catches blanks.
        ' Example: revision "B" gives "M1 (Rev: B, S/N: 42)".
        If revision = Nothing OrElse revision.Trim.Length = 0 Then
            dutName = device.ModelNumber & " (S/N: " & device.SerialNumber & ")"
        Else
            dutName = device.ModelNumber & " (Rev: " & revision & ", S/N: " & device.SerialNumber & ")"
        End If


        'check to see whether the key exists: if the key DNE then add a new key and set up a tabpage (within the tab control)
        If (tabDevices.TabPages.ContainsKey(key) = True) Then
            MsgBox("Device has been added already", MsgBoxStyle.Information, "Device Under Test")
            Return
        End If

        Dim executive As New ExecutiveWorker
        'make new dictionary object, tab page, and new result tables
        device.ModelNumber = ModelDescriptionFromModelAndRevision(device.ModelNumber, revision)

        executive.DUT = device
        executive.DUTName = dutName
        executive.PriorSetupID = 0
        executive.TestingMode = testingMode
        executive.MidCalVerificationMode = False

        ' The duplicate tab check above keeps this Add from meeting an existing key. Example:
        ' model "M1" with serial "42" gives the key "M1_42".
        workerLookup.Add(key, executive)

        ' The first device reuses the designer's tab page 0 and DeviceStatus1 instead of creating
        ' new controls. Later devices get a new page and status control.
        If deviceCount = 0 Then

            Dim newPage As TabPage = tabDevices.TabPages(0)

            With newPage
                .Name = key
                .Text = dutName
                If appMode = ApplicationModeEnum.Service Then
                    .Tag = GetCalStatus(device.ModelNumber, device.SerialNumber)
                End If
            End With

            outDevice = DeviceStatus1

            With outDevice
                .Name = key
                .Dock = DockStyle.Fill

                'populate non-blocking stats

                .ModelNumber = CType(device.ModelNumber, String)
                .SerialNumber = device.SerialNumber
                .InterfaceType = device.InterfaceType
                .InterfaceAddress = device.Address

                UpdateDUTInfoStatusControl(outDevice, device.ModelNumber, device.SerialNumber)

            End With

        Else

            Dim newPage As New TabPage(dutName)

            With newPage
                .Name = key
                .Padding = New Padding(2)
                If appMode = ApplicationModeEnum.Service Then
                    .Tag = GetCalStatus(device.ModelNumber, device.SerialNumber)
                End If
            End With
            'create new device status control: add it to the tab page
            outDevice = New DeviceStatus(CType(device.ModelNumber, String), device.SerialNumber, device.InterfaceType, CType(device.Address, String))

            With outDevice
                .Name = key
                .Dock = DockStyle.Fill

                'add to the tab page
                newPage.Controls.Add(outDevice)

            End With

            'assign the newly created tab page to the tab control
            tabDevices.TabPages.Add(newPage)

        End If

        'this will try to load test list.
        outDevice.tvTestStatus.ShowNodeToolTips = True
        ' Clearing the selection first makes SelectedIndexChanged fire even when this tab was
        ' already selected, as the reused first page is. The handler exits on Nothing, then runs
        ' for the new tab.
        tabDevices.SelectedTab = Nothing
        tabDevices.SelectedTab = tabDevices.TabPages.Item(key)
        ' Counted after the page exists, so only the first device takes the reuse branch.
        deviceCount += 1
        LoadTestList(outDevice)

    End Sub

    'this function will populate the appropriate treeview based on the selected device
    ''' <summary>populate the appropriate treeview based on the selected device</summary>
    ''' <param name="devStatus">the specialized device status usercontrol.  will contain information necessary to build the appropriate tree</param>
    ''' <remarks>security level access needs to be specified based on device and production need</remarks>
    Private Sub LoadTestList(devStatus As DeviceStatus)

        Dim initCheck As Boolean

        Dim dtBuildTestPlan As New DataTable
        ' Normal mode with a disconnected adapter keeps this starting value. The other branches
        ' replace it.
        Dim prodState As Adapter.ProductStatus = 7

        If appMode = ApplicationModeEnum.Normal Then
            If adapterDisconnected = False Then

                If dbAdapter.CheckProductInitialized(initCheck, devStatus.SerialNumber, devStatus.ModelNumber, stnType) = False Then
                    Exit Sub
                End If

                Dim Worker = modGlobal.workerLookup(devStatus.Name)

                If Worker.TestingMode = ProductionTestModeEnum.TestProduction Then
                    prodState = Adapter.ProductStatus.Production
                Else
                    prodState = Adapter.ProductStatus.ManualTest
                    ' Manual tests always use the full specification list, even for an initialized
                    ' product.
                    initCheck = False
                End If

                'NOTE: if GetInitializationTestSpecifications is invoked then all tests in SpecTestInitialization will be read: This data table will contain a lot of test procedures
                If initCheck = True Then
                    'this initialization test specification list table will contain a lot i.e. all of the instruments will always be listed
                    If dbAdapter.GetInitializationTestSpecifications(dtBuildTestPlan, devStatus.ModelNumber, stnType, "*") = False Then
                        ReportError("Adapter failed to get initialization routines for '" & devStatus.ModelNumber & "'")
                        Exit Sub
                    End If
                End If
            End If


        ElseIf appMode = ApplicationModeEnum.Engineering Then
            prodState = Adapter.ProductStatus.Reserved
        ElseIf appMode = ApplicationModeEnum.Service Then

            SetProdStatusForService(prodState, devStatus.SerialNumber, devStatus.ModelNumber)

        End If

        'Get Options
        Dim options As String = "0"

        'if it made it this far then it is ready to pull specifications: This table will NOT contain initialization test procedures
        'note here that the device groupings are populated. The testGrouping column may be blank. If there is no group information
        'then add the TestID as the group instead.
        If initCheck = False Or dtBuildTestPlan.Rows.Count = 0 Then

            Dim dt As New DataTable
            'NOTE: all/ all specs grouped and ordered by group, then test index: this information should be inclusive of both initialized/ non-initialized test procedures
            'ignore initialization tests
            If dbAdapter.GetProductInformation(dt, devStatus.SerialNumber, devStatus.ModelNumber, prodState, "[Products].ProductID AS ProductID,ProductStatus,Options") = False Then
                Exit Sub
            End If
            If adapterDisconnected = False Then
                ' Status 1 is rewritten to 2 only on station type 0. Once written, the condition
                ' no longer holds for that product.
                If dt.Rows.Count <> 0 AndAlso dt.Rows(0).IsNull("ProductStatus") = False AndAlso CInt(dt.Rows(0).Item("ProductStatus")) = 1 And stnType = 0 Then
                    If dbAdapter.SetProductsField(CLng(dt.Rows(0).Item("ProductID")), "ProductStatus", 2) = False Then
                        Me.ReportError("Adapter failed to set Product Status to Production for '" & devStatus.ModelNumber & ": " & devStatus.SerialNumber & "'")
                        Exit Sub
                    End If
                End If
            End If
            ' Options stays "0" when there is no product row or the column is null.
            If (dt.Rows.Count <> 0 AndAlso dt.Rows(0).IsNull("Options") = False) Then options = CType(dt.Rows(0).Item("Options"), String)
            Dim verifyAllTests As Boolean

            If appMode = ApplicationModeEnum.Service Then


                ' All tests are verified only in Repair and Adjustment outside mid-cal
                ' verification.
                If prodState <> Adapter.ProductStatus.RepairAndAdjustment Then
                    verifyAllTests = False
                ElseIf workerLookup(devStatus.Name).MidCalVerificationMode Then
                    verifyAllTests = False
                Else
                    verifyAllTests = True
                End If

                'NOTE: This method is Service mode related, reason behind adding serial number is to get the ValueRangeID based on serial number
                If dbAdapter.GetAllProductTestSpecificationsService(dtBuildTestPlan, devStatus.ModelNumber, stnType, verifyAllTests, options, "*", "", True, devStatus.SerialNumber) = False Then
                    Me.ReportError("Adapter failed to get specifications for '" & devStatus.ModelNumber & "/ " & options & "'")
                    Exit Sub
                End If
            Else
                If dbAdapter.GetAllProductTestSpecifications(dtBuildTestPlan, devStatus.ModelNumber, stnType, options, "*", True) = False Then
                    Me.ReportError("Adapter failed to get specifications for '" & devStatus.ModelNumber & "/ " & options & "'")
                    Exit Sub
                End If
            End If

            ' With no specifications, the tree and results are never loaded.
            If dtBuildTestPlan.Rows.Count = 0 Then
                ReportError("'" & devStatus.ModelNumber & "' does not have a specifications list")
                Exit Sub
            End If
        End If

        'populate tree here: this should include the group in there
        devStatus.AppendActivityLog("Getting product specs and status... ", True, Color.Black, False)
        ' The results below are still loaded when building the tree fails.
        If BuildTestTreeView(dtBuildTestPlan, devStatus) = True Then
            devStatus.AppendActivityLog("Done" & vbCrLf, False, Color.Black, False)
        Else
            devStatus.AppendActivityLog("Failed" & vbCrLf, False, Color.Black, False)
        End If


        Dim dtResults As New DataTable
        'this may need to account for initialization procedures
        If appMode = ApplicationModeEnum.Normal Or appMode = ApplicationModeEnum.Engineering Then

            'these results depend on the initialization mode: if initCheck is true then the InitResults datatable should be called, else all of the other stuff works
            If initCheck = True Then
                'NOTE: executing the GetInitializationResults datatable will retrieve initialization results only
                If dbAdapter.GetInitializationResults(dtResults, devStatus.SerialNumber, devStatus.ModelNumber, stnType) = False Then
                    Me.ReportError("Adapter failed to get latest initialization results for '" & devStatus.ModelNumber & " (" & devStatus.SerialNumber & ")'")
                    Exit Sub
                End If

            Else
                'NOTE: running this data command will essentially retrieve all the test procedures to run, the full catalog.
                If dbAdapter.GetMeasurementResultLatest(dtResults, devStatus.SerialNumber, devStatus.ModelNumber, stnType, "Test,Measurement,GroupDescription,Passed", 0, prodState) = False Then
                    Me.ReportError("Adapter failed to get latest results for '" & devStatus.ModelNumber & " (" & devStatus.SerialNumber & ")'")
                    Exit Sub
                End If

                If appMode = ApplicationModeEnum.Normal Then
                    ' Normal mode disables non-runnable tests before pass/fail marking. Service
                    ' mode does it after, and Engineering mode never does.
                    DisableNonRunnableTests(devStatus, options)
                End If

            End If

            ' Pass/fail marking is skipped while the adapter is disconnected.
            If adapterDisconnected = False Then
                ProcessPassFailTests(dtResults, devStatus)
            End If
        ElseIf appMode = ApplicationModeEnum.Service Then
            If dbAdapter.GetMeasurementResultLatestService(dtResults, devStatus.SerialNumber, devStatus.ModelNumber, stnType, "Test,Measurement,ServiceGroupDescription,Passed", 0, prodState) = False Then
                Me.ReportError("Adapter failed to get latest results for '" & devStatus.ModelNumber & " (" & devStatus.SerialNumber & ")'")
                Exit Sub
            End If
            If adapterDisconnected = False Then
                ProcessPassFailTests(dtResults, devStatus)
            End If
            DisableNonRunnableTests(devStatus, options)
        End If

    End Sub

#End Region

End Class
