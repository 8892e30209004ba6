' Runs the checked tests for one device tab on a background thread and puts the asset, status and
' traffic-light state back afterwards. BeginTesting walks the tab's tree from category to product
' to measurement. For each checked measurement it reads the test specification, reserves station
' assets through stationMgr under stationMgrLock, invokes the test, then records the result
' through UpdateMeasurementStatus or node status icons. The worker from workerLookup and the
' per-thread assetsInUse entry are shared with the rest of the form. GetSerialNumberNumberFromDUT
' supplies a serial number read live from the device when saving a result under the stored serial
' number fails.
Imports Rendalor.CustomRenderer
Imports Rendalor.Forms
Imports Rendalor.Instrument
Imports Rendalor.TestExecutive.PlugInInterface
Imports System.ServiceModel
Imports System.Threading

Imports Rendalor.Services

Imports TestSelectMode = Rendalor.DatabaseLibrary.Adapter.TestListModifiers
Imports TestFlow = Rendalor.DatabaseLibrary.Adapter.TestFlow
Imports TreeNode = Rendalor.Forms.TreeNode
Imports TreeView = Rendalor.Forms.TreeView

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "User Defined Properties"
#Region "Instance (Private) Variables"

    ' Manages startup and shutdown sequence of asset manager plug-ins
    ' Tracks assets that are currently in use by a test thread

    ' Communications service runtime host

#End Region
#End Region
#Region "Thread Subs"
#Region "Test Thread"
    ''' <summary>
    ''' selectedTabName is both the workerLookup key and the tab page key, so the same name must
    ''' identify the worker and its DeviceStatus page. Results leave through runID, which holds the
    ''' outcome of the last test run or the first failure reason and drives the final traffic light
    ''' colour.
    ''' </summary>
    Private Sub BeginTesting(ByVal selectedTabName As Object)
        Dim measurementNode, productNode, testCategoryNode As TreeNode
        Dim treeViewTestStatus As TreeView
        Dim selectedDUT As DeviceStatus
        Dim requiredAssets As Dictionary(Of Long, List(Of List(Of Object)))
        Dim anySelected As Boolean
        Dim anyTested As Boolean
        Dim runID As Integer
        Dim worker As ExecutiveWorker

        worker = workerLookup.Item(selectedTabName)

        ' The tab page's first control must be the DeviceStatus view; its tree is the only source
        ' of which tests to run.
        selectedDUT = CType(Me.tabDevices.TabPages(selectedTabName).Controls(0), DeviceStatus)
        treeViewTestStatus = selectedDUT.tvTestStatus
        requiredAssets = Nothing
        anySelected = False

        ' This is an interactive background thread so disable all buttons except the Stop testing button

        For Each node As TreeNode In treeViewTestStatus.Nodes
            ' Only top-level category nodes are inspected, and any state key other than the two
            ' unchecked keys counts as a selection, so a partly checked category is enough to
            ' proceed.
            If node.StateImageKey = "UncheckedNormal" Or node.StateImageKey = "UncheckedDisabled" Then
                ' Do Nothing
            Else
                anySelected = True
                Exit For
            End If
        Next

        If anySelected = False Then
            MsgBox("Please check at least one test to run", MsgBoxStyle.Exclamation, "No test selected")
            ' Restores the same button arrangement used when testing ends at the bottom of this
            ' method, since no test thread work follows.
            SetTestControlButtons(True, False, False)
            Exit Sub
        End If


        Try
            ' Switches the buttons to the testing arrangement before any database or asset work,
            ' so the user can stop a run while specifications are still loading.
            SetTestControlButtons(False, True, False)

            Dim testCategoryNodeIndex As Integer
            testCategoryNode = Nothing
            productNode = Nothing
            measurementNode = Nothing

            Dim modelNumber As String = worker.DUT.ModelNumber
            Dim serialNumber As String = worker.DUT.SerialNumber

            ' An index loop is used here rather than For Each; every Exit Do below leaves all
            ' nested loops at once and lands on the anyTested check.
            Do While testCategoryNodeIndex < treeViewTestStatus.Nodes.Count
                testCategoryNode = treeViewTestStatus.Nodes(testCategoryNodeIndex)
                ' Assets and the setup-ID snapshot start empty for each category, so the first
                ' checked measurement of a category always allocates fresh assets.
                requiredAssets = Nothing

                Dim currentDictionaryKey As New Dictionary(Of Long, String)
                For Each productNode In testCategoryNode.Nodes
                    For Each measurementNode In productNode.Nodes
                        ' The tag is parsed before the checked test, so every measurement node's
                        ' Tag must hold a whole number even when unchecked; otherwise the general
                        ' Catch ends the run with ADAPTER_FAILED.
                        Dim testID As Long = Long.Parse(measurementNode.Tag)
                        If measurementNode.Checked = False Then Continue For
                        anyTested = True
                        Dim dt As New DataTable

                        Dim retVal As Boolean = False
                        Dim className As String
                        ' Only Service mode passes the serial number to the specification lookup.
                        ' In both modes the column list must contain every column read below, or
                        ' the Item lookups throw.
                        If appMode = ApplicationModeEnum.Service Then
                            retVal = dbAdapter.GetOneProductTestSpecificationService(dt, modelNumber, stnType, testID, serialNumber, "Tests.TestFlowID AS TestFlowID,Tests.TestListModID AS TestListModID,MethodName,LibraryName,ClassName,Stimulas,StimulasDescription")
                        Else
                            retVal = dbAdapter.GetOneProductTestSpecification(dt, modelNumber, stnType, testID, "Tests.TestFlowID AS TestFlowID,Tests.TestListModID AS TestListModID,MethodName,LibraryName,ClassName,Stimulas,StimulasDescription")
                        End If

                        ' A lookup failure and an empty result both end the whole run rather than
                        ' skipping this one test.
                        If retVal = False Then
                            ReportError("")
                            ReportError("Adapter failed to get MethodName,LibraryName,ClassName")
                            runID = ReturnValue.ADAPTER_FAILED
                            Exit Do
                        End If
                        If dt.Rows.Count = 0 Then
                            ReportError("TestID(" & testID & ") does not have a specification")
                            runID = ReturnValue.ADAPTER_FAILED
                            Exit Do
                        End If

                        ' The first row alone is used. TestFlow decides whether this measurement
                        ' runs by itself or as part of one call covering the product.
                        Dim testFlowID As TestFlow = CInt(dt.Rows(0).Item("TestFlowID"))
                        ' The unique key within a test plan for a given test
                        ' This allows us to reorder a test list for a given run to test the same test multiple times
                        ' The result DB stores unique rows for each test run
                        Dim testListModID As TestSelectMode = CType(dt.Rows(0).Item("TestListModID"), DatabaseLibrary.Adapter.TestListModifiers)
                        Dim libraryName As String = dt.Rows(0).Item("LibraryName")
                        Dim methodName As String = dt.Rows(0).Item("MethodName")
                        className = dt.Rows(0).Item("ClassName")
                        Dim testIDs As New List(Of Long)
                        ' For an aggregate flow the first checked measurement gathers every
                        ' checked sibling into one call. For example, with tags 5, 6 and 7 where 5
                        ' and 7 are checked, testIDs becomes {5, 7}, one InvokeTest runs, and the
                        ' Exit For further down skips node 7.
                        If testFlowID = TestFlow.Aggregate Then
                            For Each aggregateTestNode As TreeNode In productNode.Nodes
                                If aggregateTestNode.Checked Then
                                    testIDs.Add(Long.Parse(aggregateTestNode.Tag))
                                    ' Set the status of the aggregate test
                                    SetNodeStatus(treeViewTestStatus, aggregateTestNode, TreeNode.StatusType.More)
                                End If
                            Next
                        Else
                            testIDs.Add(testID)
                        End If

                        '0. Check if asset manager plug-in is available
                        Dim setupIDs As Dictionary(Of Long, String)

                        ' Simulation mode skips asset allocation entirely, so requiredAssets stays
                        ' Nothing and none of the release blocks run.
                        If appMode <> ApplicationModeEnum.Simulation Then
                            setupIDs = New Dictionary(Of Long, String)
                            If Not GetAllSetupIDs(testIDs, setupIDs) Then
                                ReportError("")
                                ReportError("Adapter failed to get setup IDs for selected tests")
                                runID = ReturnValue.ADAPTER_FAILED
                                Exit Do
                            End If

                            ' Test to see if any critical assets have changed due to the product's
                            ' measurement inventory changing between measurement threads.
                            Dim ForceRefreshAssets As Boolean = False
                            ' Assets are kept only when the previous snapshot is non-empty, has
                            ' the same count and contains every new key. For example, previous
                            ' {10, 11} against new {10, 12} forces a refresh because 11 is
                            ' missing, and previous {10} against new {10, 11} refreshes on the
                            ' count alone.
                            If currentDictionaryKey.Count > 0 And (setupIDs IsNot Nothing OrElse setupIDs.Count > 0) And currentDictionaryKey.Count = setupIDs.Count Then
                                For Each pair As KeyValuePair(Of Long, String) In currentDictionaryKey
                                    If Not setupIDs.ContainsKey(pair.Key) Then
                                        ForceRefreshAssets = True
                                    End If
                                Next
                            Else
                                ForceRefreshAssets = True
                            End If

                            If ForceRefreshAssets Then
                                ' The snapshot is rebuilt from the new setup IDs so the next
                                ' measurement compares against what is actually allocated.
                                currentDictionaryKey.Clear()
                                If setupIDs IsNot Nothing OrElse setupIDs.Count > 0 Then
                                    For Each pair As KeyValuePair(Of Long, String) In setupIDs
                                        currentDictionaryKey.Add(pair.Key, pair.Value)
                                    Next
                                End If

                                ' Assets held from an earlier measurement are returned before a
                                ' new allocation, so that allocation does not count them as
                                ' already taken.
                                If requiredAssets IsNot Nothing Then
                                    SyncLock stationMgrLock
                                        WriteLog("'stationMgrLock' for Release Assets after reading specifications", TraceEventType.Information)
                                        stationMgr.ReleaseAssets()
                                    End SyncLock
                                End If

                                ' 1. Ask asset manager for references to all dependents
                                requiredAssets = Nothing
                                Dim message As String = ""
                                Dim canAllocate As Boolean
                                SyncLock stationMgrLock
                                    WriteLog("'stationMgrLock' for Allocate Assets", TraceEventType.Information)
                                    ' AllocateAssets fills requiredAssets by reference and
                                    ' explains a refusal through message; the lock serialises this
                                    ' with other tab threads using the same station manager.
                                    canAllocate = stationMgr.AllocateAssets(setupIDs, requiredAssets, message)
                                End SyncLock
                                If canAllocate Then
                                    ' 2. Pass references back to station manager as thread starts
                                    If assetsInUse.ContainsKey(Thread.CurrentThread.Name) = False Then
                                        ' assetsInUse is keyed by the running thread's name, so
                                        ' each tab's test thread keeps its own entry, and the
                                        ' entry is overwritten on every reallocation.
                                        assetsInUse.Add(Thread.CurrentThread.Name, Nothing)
                                    End If
                                    assetsInUse.Item(Thread.CurrentThread.Name) = requiredAssets
                                Else
                                    ReportError("")
                                    SyncLock stationMgrLock
                                        WriteLog("'stationMgrLock' for Release Assets on canAllocateAssets= false", TraceEventType.Information)
                                        ' A refused allocation still releases, returning whatever
                                        ' the station manager may have reserved before refusing.
                                        ' The run then ends as ABORTED with the product and
                                        ' measurement named in the error.
                                        stationMgr.ReleaseAssets()
                                    End SyncLock
                                    ReportError(message & vbCrLf & vbTab & "Test: '" & productNode.Text & "' and Measurement: '" & measurementNode.Text & "'")
                                    runID = ReturnValue.ABORTED
                                    Exit Do
                                End If
                            End If
                        End If

                        Dim startLoop As Boolean = True

                        ' The body runs once per pass. The Continue While further down re-tests
                        ' startLoop, which is already False, so it leaves the loop early.
                        While (startLoop)
                            startLoop = False
                            ClearTestResult(selectedTabName)
                            Dim TestParameters(1) As Object

                            ' Start of measurement
                            ReportActivity(vbCrLf, -1, "Black", False, True)
                            ReportActivity("*** Begin '" & productNode.Text & "' test ***", -1, "Black", False, True)

                            ' "N/A" marks a missing library, class or method in the specification;
                            ' invoking with it is refused and the run ends.
                            If libraryName = "N/A" Or methodName = "N/A" Or className = "N/A" Then
                                ReportError("Required test parameters not specified." & vbCrLf & "TestLibrary: '" & libraryName & "', MethodName: '" & methodName & "', Class Name: '" & className & "'")
                                runID = ReturnValue.ADAPTER_FAILED
                                Exit Do
                            End If

                            ' The running icon goes on the measurement for a simple flow and on
                            ' the product for an aggregate one, matching where the result is
                            ' shown.
                            If testFlowID = TestFlow.Simple Then
                                SetNodeStatus(treeViewTestStatus, measurementNode, TreeNode.StatusType.Running)
                            Else
                                SetNodeStatus(treeViewTestStatus, productNode, TreeNode.StatusType.Running)
                            End If

                            ' Dependents are checked only in Normal mode with a connected adapter,
                            ' once per ID in the batch. Answering No ends the run while runID
                            ' keeps whatever value it already had.
                            If appMode = ApplicationModeEnum.Normal And (adapterDisconnected = False) Then
                                For Each id As Long In testIDs
                                    ' 3. Ask adapater for other posible dependent tests before doing test
                                    Dim dependentsTable As New DataTable
                                    If dbAdapter.GetTestDependents(dependentsTable, id, modelNumber) = False Then
                                        ReportError("Failed to get test dependets for test ID " & id)
                                        runID = ReturnValue.ADAPTER_FAILED
                                        Exit Do
                                    Else
                                        If dependentsTable.Rows.Count > 0 Then
                                            If ExecMsgBox("There are other tests that depend on '" & productNode.Text & "' and" & vbCrLf & "measurement '" & measurementNode.Text & "'" & vbCrLf & vbCrLf & "Do you want to continue testing?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, selectedTabName) = MsgBoxResult.No Then
                                                ReportError("User aborted testing due to dependency")
                                                Exit Do
                                            End If
                                        End If
                                    End If
                                Next
                            End If

                            testExecutive.SetBusyLightTestingUnit()

                            ' Pass the DUT to the test
                            ' See TestWorker::InvokeTest in Test.vb for property names

                            runID = InvokeTest(libraryName, className, methodName, CType(testIDs.ToArray, Long()))

                            ' A closed or closing service host means the application is shutting
                            ' down, so the method returns at once and skips traffic light, tree
                            ' reload, asset release and worker write-back.
                            If host.State = ServiceModel.CommunicationState.Closed Or host.State = ServiceModel.CommunicationState.Closing Then
                                Exit Sub
                            End If

                            ' Drawing is suspended while the aggregate subnodes are updated, and
                            ' the Finally resumes it even when an Exit Do leaves from inside.
                            If testFlowID = TestFlow.Aggregate Then
                                PaintTreeView(treeViewTestStatus, False)
                                Try
                                    ' Check to see if currentTestID is in one of the subnodes
                                    For Each subnodes As TreeNode In productNode.Nodes
                                        If subnodes.Checked Then
                                            ' _currentTestID marks how far the aggregate call got.
                                            ' Checked subnodes up to and including the matching
                                            ' one are updated, then it is reset to 0 so later
                                            ' subnodes hit the Exit For. For example, with checked
                                            ' tags 5, 6 and 7 and _currentTestID 6, nodes 5 and 6
                                            ' are updated and node 7 is left alone.
                                            If _currentTestID = 0 Then
                                                Exit For
                                            Else
                                                ' Check the mode to see how we set the status
                                                If appMode = ApplicationModeEnum.Troubleshooting Or appMode = ApplicationModeEnum.Simulation Then
                                                    ' Without saved results, these modes show Fail only
                                                    ' when the run did not pass and continue-on-failure
                                                    ' is set; every other case is shown as Pass.
                                                    If runID <> ReturnValue.PASSED And flagContinueOnFailure Then
                                                        SetNodeStatus(treeViewTestStatus, subnodes, TreeNode.StatusType.Fail)
                                                    Else
                                                        SetNodeStatus(treeViewTestStatus, subnodes, TreeNode.StatusType.Pass)
                                                    End If
                                                Else
                                                    ' Check the return value and set status accordingly
                                                    If UpdateMeasurementStatus(treeViewTestStatus, subnodes, serialNumber, modelNumber, Long.Parse(subnodes.Tag)) = False Then
                                                        Dim parsedSerialNumber As String = GetSerialNumberNumberFromDUT(worker.DUT.InterfaceType, worker.DUT.Address)
                                                        If worker.DUT.SerialNumber <> parsedSerialNumber And parsedSerialNumber <> String.Empty Then
                                                            If UpdateMeasurementStatus(treeViewTestStatus, subnodes, parsedSerialNumber, modelNumber, Long.Parse(subnodes.Tag)) = False Then
                                                                runID = ReturnValue.ADAPTER_FAILED
                                                                Exit Do
                                                            End If
                                                        Else
                                                            runID = ReturnValue.ADAPTER_FAILED
                                                            Exit Do
                                                        End If
                                                    End If
                                                End If
                                                If Long.Parse(subnodes.Tag) = _currentTestID Then
                                                    ' If we aborted then set the next measurement node
                                                    If runID = ReturnValue.ABORTED And subnodes.NextNode IsNot Nothing Then
                                                        ' On abort the next sibling becomes the measurement
                                                        ' node, so the checked state kept below marks where
                                                        ' a later run resumes.
                                                        measurementNode = DirectCast(subnodes.NextNode, TreeNode)
                                                    Else
                                                        measurementNode = subnodes
                                                    End If
                                                    _currentTestID = 0
                                                End If
                                            End If
                                        End If
                                    Next
                                Finally
                                    PaintTreeView(treeViewTestStatus, True)
                                End Try
                            End If

                            If runID = ReturnValue.ABORTED Then
                                ReportActivity("*** Test Aborted ***", -1, "Black", False, True)
                                ' The node stays checked after an abort or error so the unfinished
                                ' test is still selected next time.
                                SetNodeChecked(treeViewTestStatus, measurementNode, True)
                                Exit Do
                            End If

                            ' Error during test
                            If runID = ReturnValue.ADAPTER_FAILED Then
                                ReportError("*** An error occurred during the test ***")
                                SetNodeChecked(treeViewTestStatus, measurementNode, True)
                                Exit Do
                            End If

                            ' FAILED lights red here but is not an exit; whether testing continues
                            ' is decided further down by flagContinueOnFailure and the mode.
                            If runID = ReturnValue.FAILED Then
                                ReportError("*** Test FAILED: " & productNode.Text & " ***")
                                SetTrafficLightOn(TrafficLightColor.Red)
                            Else
                                If runID = ReturnValue.PASSED Then
                                    ReportActivity("Test PASSED", -1, Color.Green.Name, True, True)
                                End If
                                ReportActivity("*** End '" & productNode.Text & "' test ***" & vbCrLf, -1, "Black", False, True)
                                ReportActivity(vbCrLf, -1, "Black", False, True)
                            End If

                            ' Troubleshooting and Simulation record pass, fail or other results
                            ' only as icons. An aggregate test then leaves the measurement loop at
                            ' once, skipping the initialization check and the unchecking below.
                            If appMode = ApplicationModeEnum.Troubleshooting Or appMode = ApplicationModeEnum.Simulation Then
                                ' Non-normal testing does not save data so we keep track for user
                                If runID = ReturnValue.PASSED Then
                                    SetNodeStatus(treeViewTestStatus, measurementNode, TreeNode.StatusType.Pass)
                                ElseIf runID = ReturnValue.FAILED Then
                                    SetNodeStatus(treeViewTestStatus, measurementNode, TreeNode.StatusType.Fail)
                                Else
                                    SetNodeStatus(treeViewTestStatus, measurementNode, TreeNode.StatusType.More)
                                End If
                                If testFlowID = TestFlow.Aggregate Then
                                    Exit For
                                End If
                                Continue While
                            Else

                                ' Save the result if not aggregate test
                                If testFlowID = TestFlow.Simple Then
                                    ' Only simple flows are saved here; aggregate results were
                                    ' already saved per subnode above, using the same serial
                                    ' number fallback.
                                    If UpdateMeasurementStatus(treeViewTestStatus, measurementNode, serialNumber, modelNumber, testID) = False Then
                                        Dim parsedSerialNumber As String = GetSerialNumberNumberFromDUT(worker.DUT.InterfaceType, worker.DUT.Address)
                                        If worker.DUT.SerialNumber <> parsedSerialNumber And parsedSerialNumber <> String.Empty Then
                                            If UpdateMeasurementStatus(treeViewTestStatus, measurementNode, parsedSerialNumber, modelNumber, testID) = False Then
                                                runID = ReturnValue.ADAPTER_FAILED
                                                Exit Do
                                            End If
                                        Else
                                            runID = ReturnValue.ADAPTER_FAILED
                                            Exit Do
                                        End If
                                    End If
                                    ' In these modes a failed simple test stops the run unless
                                    ' continue-on-failure is set.
                                    If runID = ReturnValue.FAILED And flagContinueOnFailure = False Then
                                        Exit Do
                                    End If
                                End If
                            End If

                            If startLoop = True Then
                                worker.PriorSetupID = 0
                            End If

                            ' The traffic light is switched off between tests so the final colour
                            ' reflects only the overall outcome.
                            SetTrafficLightOff()
                        End While

                        ' If the initialization check itself fails, only a log line is written and
                        ' isInit keeps its default False, so the tree is reloaded anyway.
                        If testListModID = TestSelectMode.MustInitialize Then
                            ' Read if the DUT was initialized
                            Dim isInit As Boolean
                            If dbAdapter.CheckProductInitialized(isInit, serialNumber, modelNumber, stnType) = False Then
                                WriteLog("Failed to check if product is initialized (" & modelNumber & ": S/N " & serialNumber & ")", TraceEventType.Information)
                            End If
                            If isInit = False Then
                                ' The test did initialize the DUT so get a new list
                                ReloadTreeView(selectedDUT)
                            End If
                        End If
                        ' Stop Executing Subsequent test when initialization failed, continue otherwise.
                        If runID = ReturnValue.FAILED And flagContinueOnFailure = False And (appMode = ApplicationModeEnum.Normal Or appMode = ApplicationModeEnum.Engineering) Then
                            ' Troubleshooting and Simulation never stop here, whatever the result.
                            Exit Do
                        End If

                        ' An aggregate test has already covered every checked sibling, so the
                        ' remaining measurement nodes of this product are skipped.
                        If testFlowID = TestFlow.Aggregate Then
                            Exit For
                        End If

                        ' Uncheck each measurement and product test when done
                        SetNodeChecked(treeViewTestStatus, measurementNode, False)
                    Next
                    ' Free any DUT assets back to the station manager
                    If requiredAssets IsNot Nothing Then
                        ' Product assets are returned once all of its measurements finish.
                        ' Clearing the snapshot forces a fresh allocation for the next product in
                        ' the category.
                        SyncLock stationMgrLock
                            WriteLog("'stationMgrLock' for Release Assets after measurement complete", TraceEventType.Information)
                            stationMgr.ReleaseAssets()
                        End SyncLock
                        requiredAssets = Nothing
                        currentDictionaryKey.Clear()
                    End If
                    'Uncheck all products
                    SetNodeChecked(treeViewTestStatus, productNode, False)
                Next

                ' The category is unchecked only after all of its products ran or were skipped; an
                ' Exit Do leaves it checked.
                testCategoryNodeIndex += 1
                'Uncheck all test categories
                SetNodeChecked(treeViewTestStatus, testCategoryNode, False)
            Loop
            ' When no measurement node was checked, the method returns here. The traffic light,
            ' tree reload and worker write-back below are not run; the buttons are restored here.
            If anyTested = False Then
                SetTestControlButtons(True, False, False)
                Exit Sub
            End If

            ' Return codes ordered below PASSED mark the last measurement node as Aborted.
            If runID < ReturnValue.PASSED Then
                SetNodeStatus(treeViewTestStatus, measurementNode, TreeNode.StatusType.Aborted)
            End If

            worker.PriorSetupID = 0
        Catch ex As System.Threading.ThreadAbortException
            ' ResetAbort cancels the pending abort so the cleanup blocks below still run on this
            ' thread instead of the abort being raised again.
            Thread.ResetAbort()
            WriteLog("Thread aborted", TraceEventType.Information)
        Catch ex As Exception
            WriteLog(ex.ToString, TraceEventType.Error)
            ' Any other exception counts as an adapter failure, which gives a red light below.
            runID = ReturnValue.ADAPTER_FAILED
        End Try

        Try
            ' The colour comes from runID alone. A value matching none of the four codes leaves
            ' the light unchanged.
            If runID = ReturnValue.PASSED Then
                SetTrafficLightOn(TrafficLightColor.Green)
            ElseIf runID = ReturnValue.FAILED Or runID = ReturnValue.ADAPTER_FAILED Then
                SetTrafficLightOn(TrafficLightColor.Red)
            ElseIf runID = ReturnValue.ABORTED Then
                SetTrafficLightOn(TrafficLightColor.Yellow)
            End If

            If worker.ReloadTestList Then
                worker.ReloadTestList = False
            End If

            ' The tree is always reloaded from the database after a run, whatever the
            ' ReloadTestList flag held, which is only cleared.
            ReloadTreeView(selectedDUT)
            PaintTreeView(treeViewTestStatus, True)

            ' Free any DUT assets back to the station manager
            If requiredAssets IsNot Nothing Then
                SyncLock stationMgrLock
                    WriteLog("'stationMgrLock' for Release Assets before worker complete", TraceEventType.Information)
                    stationMgr.ReleaseAssets()
                End SyncLock
            End If
        Catch ex As Exception
            WriteLog(ex.ToString, TraceEventType.Error)
        Finally
            ' Write the worker back to the lookup table after all changes are complete
            workerLookup.Item(selectedTabName) = worker
        End Try

        Try
            ' Kept in its own Try so that restoring the buttons runs even after the cleanup above
            ' has logged an exception.
            SetTestControlButtons(True, False, False)
        Catch ex As Exception
            WriteLog(ex.ToString, TraceEventType.Error)
        End Try
    End Sub
#End Region
#End Region
    ''' <summary>
    ''' Returns the device's live serial number, or an empty string when ReadDUTInfo fails; callers
    ''' treat the empty string as "no alternative serial".
    ''' </summary>
    Private Function GetSerialNumberNumberFromDUT(ByVal interfaceType As System.Enum, ByVal address As String) As String
        Dim readSerialNumber As String = String.Empty
        Dim dut As Object = Nothing
        '"Read DUT Info" before stating tests
        If ReadDUTInfo(interfaceType, address, dut) Then
            ' dut is typed Object, so SerialNumber is resolved at run time on whatever object
            ' ReadDUTInfo returns.
            readSerialNumber = dut.SerialNumber
        End If
        Return readSerialNumber
    End Function
End Class
