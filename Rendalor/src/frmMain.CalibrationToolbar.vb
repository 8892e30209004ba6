Imports System.Security.Cryptography
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports Rendalor.Utilities
Imports Rendalor.PVS.SystemTests.Utilities
Imports Rendalor.VNA.Utilities
Imports Rendalor.DatabaseLibrary

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Constants"

#End Region

#Region "Form Element Events"
    ''' <summary>
    ''' Valid only in Post Cal. It drops the post cal product and its link and returns the
    ''' calibration to Repair and Adjustment; any other step is reported as an error.
    ''' </summary>
    Private Sub btnPrevCalStep_Click(sender As Object, e As EventArgs) Handles btnPrevCalStep.Click
        If txtCalStep.Text = STR_POSTCAL Then
            'Ask are you sure? They will lose all their post cal data
            If MsgBox("Going back to Repair and Adjustment mode will cause all Post Cal data to be lost. Are you sure you would like to continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Next Cal Step") = MsgBoxResult.No Then
                Exit Sub
            End If

            'Take Info from controls
            Dim focusTabIdx = tabDevices.SelectedIndex
            Dim focusTabKey = tabDevices.TabPages(focusTabIdx).Name
            Dim devStatus As DeviceStatus = CType(tabDevices.TabPages(focusTabIdx).Controls(focusTabKey), DeviceStatus)
            Dim tblCal As New DataTable
            Dim calID As Long
            Dim modelID As Long

            If dbAdapter.GetModelID(modelID, devStatus.ModelNumber) = False Then
                ReportError("FAILED to get ModelID in PrevCalStep!")
                Exit Sub
            End If
            If dbAdapter.GetActiveCalibrationID(calID, devStatus.SerialNumber, modelID) = False Then
                ReportError("FAILED to get Calibration ID in PrevCalStep!")
                Exit Sub
            End If

            If dbAdapter.GetCalibrationInformation(tblCal, calID) = False Then
                ReportError("FAILED to get Calibration information in PrevCalStep!")
                Exit Sub
            End If

            Dim totalCalibrations As Long = tblCal.Rows.Count
            ' Expects at least one row from GetCalibrationInformation; an empty table throws here.
            ' Only the first row is used.
            Dim drCalibration As Data.DataRow = tblCal.Rows(0)

            'Set the calibration status back to mid cal
            If dbAdapter.SetCalibrationField(calID, "CalStatus", "2") = False Then
                ReportError("FAILED to set Calibration as aborted!")
                Exit Sub
            End If

            'Set the post cal products to aborted 
            If dbAdapter.SetProductsField(drCalibration("PostCalProductID"), "ProductStatus", 128) = False Then
                ReportError("FAILED to set PreCal Product as aborted!")
                Exit Sub
            End If

            If dbAdapter.SetCalibrationField(calID, "PostCalProductID", "") = False Then ' empty string on purpose
                ReportError("FAILED to set Calibration as aborted!")
                Exit Sub
            End If

            'Close PostCal 
            tabDevices.SelectedTab.Tag = GetCalStatus(devStatus.ModelNumber, devStatus.SerialNumber)

            'Update Calibration information based on tag
            UpdateCalibrationStep()

            'Reload the test list and DUT info
            SetTestControlButtons(True, False, True)     'Enable abort and next step buttons and disable prev step
            ' The test list reloads after UpdateCalibrationStep, so it is built for the restored
            ' phase.
            LoadTestList(devStatus)                     'Reload the test list
        Else
            ReportError("The Previous Cal Step Button is only supposed to be enabled during Post Cal!")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected device one phase forward: Pre Cal to Repair and Adjustment (or straight
    ''' to closed), Repair and Adjustment to Post Cal, and Post Cal to closed.
    ''' </summary>
    Private Sub btnNextCalStep_Click(sender As Object, e As EventArgs) Handles btnNextCalStep.Click
        Dim prodStatus As Adapter.ProductStatus
        SetProdStatusForService(prodStatus)
        Dim tblCalibration As DataTable
        Dim calID As Long
        Dim modelID As Long
        Dim drCalibration As DataRow
        Dim tblProduct As DataTable = New DataTable
        Dim totNotRun As Integer
        Dim totNonPassing As Integer

        Dim optionsString As String

        Dim focusTabIdx = tabDevices.SelectedIndex
        Dim focusTabKey = tabDevices.TabPages(focusTabIdx).Name

        ' The default page has no device control or worker, so nothing can be advanced from it.
        If focusTabKey = "" Or focusTabKey = DEFAULT_TAB_PAGE_NAME Then Exit Sub

        Dim devStatus As DeviceStatus = CType(tabDevices.TabPages(focusTabIdx).Controls(focusTabKey), DeviceStatus)

        ' get version of device driver
        Dim SCPI As Object = Nothing
        Dim worker As ExecutiveWorker = workerLookup.Item(focusTabKey)

        ' The DUT is queried before any database change, so a lost connection stops the step with
        ' nothing written.
        If Not ReadDUTInfo(worker.DUT.InterfaceType, worker.DUT.Address, SCPI) Then
            ReportError("Connection to DUT has been lost.")
            Exit Sub
        End If

        ' SCPI is late bound, and its version becomes the firmware version stored on the next
        ' product.
        worker.DUT.Version = SCPI.version

        'Verify that all requirements are met for 'future' steps
        tblCalibration = New DataTable
        tblProduct = New DataTable
        optionsString = "0"

        If dbAdapter.GetModelID(modelID, devStatus.ModelNumber) = False Then
            ReportError("FAILED to get ModelID in UpdateCalibrationStep!")
            Exit Sub
        End If

        If dbAdapter.GetActiveCalibrationID(calID, devStatus.SerialNumber, modelID) = False Then
            ReportError("FAILED to get Calibration ID in UpdateCalibrationStep!")
            Exit Sub
        End If

        If dbAdapter.GetCalibrationInformation(tblCalibration, calID) = False Then
            ReportError("FAILED to get Calibration information in UpdateCalibrationStep!")
            Exit Sub
        End If
        drCalibration = tblCalibration.Rows(0)

        If dbAdapter.GetProductInformation(tblProduct, devStatus.SerialNumber, devStatus.ModelNumber, prodStatus, "") = False Then
            ReportError("FAILED to get Calibration information in UpdateCalibrationStep!")
            Exit Sub
        End If
        ' Options comes from the first product row; a null value throws in CStr.
        optionsString = CStr(tblProduct.Rows(0).Item("Options"))

        Dim tblMeasDetails As DataTable = New DataTable

        totNotRun = 0
        totNonPassing = 0

        If txtCalStep.Text = STR_PRECAL Then

            'Get the count of tests that have not run and that have not passed.
            CheckAllTestsRanAndPassed(devStatus, optionsString, totNotRun, totNonPassing)

            If totNotRun <> 0 Then
                If MsgBox(totNotRun & "Tests have not been run. Remember you can not come back to Pre-Cal once you have completed it. Are you sure you would like to continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Next Cal Step") = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            'If all pre cal tests have passed ask question to see if they want to skip mid cal
            If totNonPassing = 0 And totNotRun = 0 Then
                If MsgBox("All tests passed would you like to copy all pre cal data to post cal and close this calibration? If you choose this no more testing will be able to be done on this unit.", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Next Cal Step") = MsgBoxResult.Yes Then
                    'Copy pre cal product id to post cal
                    If dbAdapter.SetCalibrationField(calID, "PostCalProductID", drCalibration("PreCalProductID")) = False Then
                        ReportError("FAILED to set PreCal Product as aborted!")
                        Exit Sub
                    End If

                    'Close the calibration. 
                    If dbAdapter.SetCalibrationField(calID, "CalStatus", "4") = False Then
                        ReportError("FAILED to set Calibration as aborted!")
                        Exit Sub
                    End If

                    If dbAdapter.SetCalibrationField(calID, "CalCompletionDate", DateTime.Now) = False Then
                        ReportError("FAILED to set Calibration as aborted!")
                        Exit Sub
                    End If

                    'Close the products.
                    If dbAdapter.SetProductsField(drCalibration("PreCalProductID"), "ProductStatus", 64) = False Then
                        ReportError("FAILED to set PreCal Product as aborted!")
                        Exit Sub
                    End If

                    'Remove DUT, close connection and setup for next calibration.
                    RemoveDut("Calibration can not be closed while a test is running. Please abort test or allow it to complete before closing calibration.", True)

                    ' Returns here so CreateNextProduct does not run after the calibration has
                    ' been closed.
                    Exit Sub
                Else
                    If MsgBox("Remember you can not come back to Pre-Cal once you have completed it. Are you sure you would like to continue? ", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Next Cal Step") = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If
            Else
                If MsgBox("Remember you can not come back to Pre-Cal once you have completed it. Are you sure you would like to continue? ", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Next Cal Step") = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            ' Reached only after the technician confirms that Pre Cal cannot be revisited.
            CreateNextProduct(SCPI, devStatus, modelID, calID)

        ElseIf txtCalStep.Text = STR_MIDCAL Then
            If MsgBox("Have all the necessary Repairs and Adjustments been completed for this Unit? ", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Next Cal Step") = MsgBoxResult.No Then
                Exit Sub
            End If

            CreateNextProduct(SCPI, devStatus, modelID, calID)
        ElseIf txtCalStep.Text = STR_POSTCAL Then
            'Get the count of tests that have not run and that have not passed.
            CheckAllTestsRanAndPassed(devStatus, optionsString, totNotRun, totNonPassing)

            If totNotRun <> 0 Then
                If MsgBox(totNotRun & "Tests have not been run. Remember you can not run more tests once you have completed the calibration. Are you sure you would like to close out the calibration?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Next Cal Step") = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            'If any tests failed ask for confirmation before closing the calibration
            If totNonPassing <> 0 Then
                If MsgBox("Some tests failed tests. Remember you can not run more tests once you have completed the calibration. Are you sure you would like to close out the calibration?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Next Cal Step") = MsgBoxResult.No Then
                    Exit Sub
                End If
            Else
                If MsgBox("Remember you can not run more tests once you have completed the calibration. Are you sure you would like to close out the calibration?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Next Cal Step") = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            'Close the calibration. 
            If dbAdapter.SetCalibrationField(calID, "CalStatus", "4") = False Then
                ReportError("FAILED to set CalStatus!")
                Exit Sub
            End If

            If dbAdapter.SetCalibrationDateField(calID, "CalCompletionDate", DateTime.Now) = False Then
                ReportError("FAILED to set Calibration as aborted!")
                Exit Sub
            End If

            'Close all 3 products
            If dbAdapter.SetProductsField(drCalibration("PreCalProductID"), "ProductStatus", 64) = False Then
                ReportError("FAILED to set PreCal Product as Completed!")
                Exit Sub
            End If

            If dbAdapter.SetProductsField(drCalibration("MidCalProductID"), "ProductStatus", 64) = False Then
                ReportError("FAILED to set MidCal Product as Completed!")
                Exit Sub
            End If

            If dbAdapter.SetProductsField(drCalibration("PostCalProductID"), "ProductStatus", 64) = False Then
                ReportError("FAILED to set PostCal Product as Completed!")
                Exit Sub
            End If

            'Remove DUT, close connection and setup for next calibration.
            RemoveDut("Calibration can not be closed while a test is running. Please abort test or allow it to complete before closing calibration.", True)
        End If

    End Sub

    Private Sub CheckAllTestsRanAndPassed(ByVal devStatus As DeviceStatus, ByVal productOptions As String, ByRef totNotRun As Integer, ByRef totFalse As Integer)
        CheckAllTestsRanAndPassed(devStatus.ModelNumber, devStatus.SerialNumber, productOptions, totNotRun, totFalse)
    End Sub

    ''' <summary>
    ''' totNotRun counts specifications with no latest result matching on both Test and Measurement.
    ''' totFalse counts every latest result with Passed False, including results that match no
    ''' specification.
    ''' </summary>
    Private Sub CheckAllTestsRanAndPassed(ByVal modelNumber As String, ByVal serialNumber As String, ByVal productOptions As String, ByRef totNotRun As Integer, ByRef totFalse As Integer)
        Dim productStatus As Adapter.ProductStatus
        Dim tblMeasDetails As DataTable = New DataTable
        Dim testFound As Boolean

        ' PVS products always compare against PreCal results; other products take the status from
        ' SetProdStatusForService.
        If GetProductName() = modGlobal.ProductName.PVS Then
            productStatus = Adapter.ProductStatus.PreCal
        Else
            SetProdStatusForService(productStatus)
        End If

        'Get all specifications filtering on the product options, the current model, and stntype
        Dim prodSpecs As DataTable = New DataTable()
        ' btnToolMode.Pressed decides whether tool or verification specifications are counted, so
        ' the counts follow the current mode.
        If dbAdapter.GetAllProductTestSpecificationsService(prodSpecs, modelNumber, stnType, btnToolMode.Pressed, productOptions, "*", "", True, serialNumber) = False Then
            ReportError("Adapter failed to get specifications for '" & modelNumber & "/ " & productOptions & "'")
            ' When either lookup fails, the ByRef counts keep whatever values the caller passed
            ' in.
            Exit Sub
        End If

        'Check the Measurement_Results_Latest table to see if every expected test has a result
        If dbAdapter.GetMeasurementResultLatestService(tblMeasDetails, serialNumber, modelNumber, stnType, "Test,Measurement,ServiceGroupDescription,Passed", 0, productStatus) = False Then
            ReportError("Adapter failed to get latest results for '" & modelNumber & " (" & serialNumber & ")'")
            Exit Sub
        End If
        totNotRun = 0
        'Check every specification
        For Each rowSpecification As DataRow In prodSpecs.Rows
            testFound = False
            'Compare to every measurement result
            For Each rowMeasDetail As DataRow In tblMeasDetails.Rows
                'Search for the spec that matches the measurement result
                If rowSpecification.Item("Test") = rowMeasDetail.Item("Test") AndAlso rowSpecification.Item("Measurement") = rowMeasDetail.Item("Measurement") Then
                    testFound = True
                    Exit For
                End If
            Next
            'If no match was found, the spec is missing from results
            If testFound = False Then
                totNotRun = totNotRun + 1
            End If
        Next

        'Get the count of tests that have not passed
        totFalse = 0
        For Each rowMeasDetail As DataRow In tblMeasDetails.Rows
            If rowMeasDetail.Item("Passed") = False Then
                totFalse = totFalse + 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Adds the product row for the next phase, finds its ID, links it to the calibration and then
    ''' advances CalStatus. If a later step fails, the rows already written stay as they are, such
    ''' as a product row with no link from the calibration.
    ''' </summary>
    Private Sub CreateNextProduct(ByRef device As Object, ByVal devStatus As DeviceStatus, ByVal modelID As Long, ByVal calID As Long)
        Dim tblProduct As DataTable = New DataTable
        Dim foreignColumnName As String
        Dim drProduct As DataRow
        Dim CalProductStatus As Adapter.ProductStatus
        Dim newProdID As Long
        Dim calStatus As String

        ' The schema-only table supplies the Products columns for NewRow; when it cannot be read,
        ' the method returns without reporting.
        If dbAdapter.GetTableColumnSchema(tblProduct, "Products") = False Then Exit Sub
        ' Options are read from the connected device, not copied from the earlier product.
        Dim optionsString As String = TidyOptionString(device.GetOptionsThroughSubClass(My.Settings.DirTestLibrary))

        drProduct = tblProduct.NewRow()

        ' The step is read from txtCalStep before UpdateCalibrationStep runs, so callers must
        ' invoke this while the text still shows the phase being left. Pre Cal creates the mid cal
        ' product with CalStatus "2"; Repair and Adjustment creates post cal with "3"; any other
        ' step returns without changes.
        If txtCalStep.Text = STR_PRECAL Then 'create mid cal
            calStatus = "2"
            foreignColumnName = "MidCalProductID"
            drProduct.Item("ProductStatus") = Adapter.ProductStatus.MidCal
            CalProductStatus = Adapter.ProductStatus.MidCal
        ElseIf txtCalStep.Text = STR_MIDCAL Then 'create Post cal
            calStatus = "3"
            foreignColumnName = "PostCalProductID"
            drProduct.Item("ProductStatus") = Adapter.ProductStatus.PostCal
            CalProductStatus = Adapter.ProductStatus.PostCal
        Else
            Exit Sub
        End If

        'Insert row with everything but foreign product ID

        drProduct.Item("ModelID") = modelID
        drProduct.Item("SerialNumber") = devStatus.SerialNumber
        drProduct.Item("Options") = optionsString
        drProduct.Item("FWVersion") = device.Version
        ' Each new product starts with FirstPassYield set to True.
        drProduct.Item("FirstPassYield") = True
        tblProduct.Rows.Add(drProduct)

        If dbAdapter.AddProducts(tblProduct) = False Then
            ReportError("FAILED to save product result!")
            Exit Sub
        End If

        'Update the calibrations table with the product id

        If dbAdapter.GetProductID(newProdID, devStatus.SerialNumber, modelID, CalProductStatus) = False Then
            ReportError("FAILED to get product ID!")
            Exit Sub
        End If

        If dbAdapter.SetCalibrationField(calID, foreignColumnName, newProdID) = False Then
            ReportError("FAILED to set Calibration field!")
            Exit Sub
        End If

        If dbAdapter.SetCalibrationField(calID, "CalStatus", calStatus) = False Then
            ReportError("FAILED to set Calibration as aborted!")
            Exit Sub
        End If
        'Change the tag of the tab

        tabDevices.SelectedTab.Tag = GetCalStatus(devStatus.ModelNumber, devStatus.SerialNumber)
        'Reload tab properties 

        UpdateCalibrationStep() ' using tab that was just created

        ' The buttons and test list are refreshed only after the calibration status has been
        ' saved.
        SetTestControlButtons(True, False, True)     'Enable abort and next step buttons and disable prev step
        LoadTestList(devStatus)                 'Reload the test list with new device

        Return
    End Sub

    ''' <summary>
    ''' Products are aborted before the calibration. If one product update fails, the calibration
    ''' stays active, so the abort can be run again.
    ''' </summary>
    Private Sub btnAbortCal_Click(sender As Object, e As EventArgs) Handles btnAbortCal.Click
        If MsgBox("If you abort this calibration you will not be able to access it again. Are you sure you want to abort this Calibration", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Abort Cal") = MsgBoxResult.No Then
            Exit Sub
        End If


        'Get the calibration ID
        Dim focusTabKey = tabDevices.SelectedTab.Name
        ' Model and serial come from the worker's DUT rather than the tab's DeviceStatus control.
        Dim worker As ExecutiveWorker = workerLookup.Item(focusTabKey)

        Dim sModelNumber As String = worker.DUT.modelNumber
        Dim sSerialNumber As String = worker.DUT.serialNumber
        Dim tblCalibration As New DataTable
        Dim calID As Long
        Dim modelID As Long

        If dbAdapter.GetModelID(modelID, sModelNumber) = False Then
            ReportError("FAILED to get ModelID!")
            Exit Sub
        End If

        If dbAdapter.GetActiveCalibrationID(calID, sSerialNumber, modelID) = False Then
            ReportError("FAILED to get Calibration ID!")
            Exit Sub
        End If


        If dbAdapter.GetCalibrationInformation(tblCalibration, calID) = False Then
            ReportError("FAILED to get Calibration information in UpdateCalibrationStep!")
            Exit Sub
        End If

        Dim totalCalibrations As Long = tblCalibration.Rows.Count
        Dim drCalibration As Data.DataRow = tblCalibration.Rows(0)

        'Set All Products to aborted if the ID is not null
        If drCalibration.IsNull("PreCalProductID") = False Then
            If dbAdapter.SetProductsField(drCalibration("PreCalProductID"), "ProductStatus", 128) = False Then
                ReportError("FAILED to set PreCal Product as aborted!")
                Exit Sub
            End If
        End If


        If drCalibration.IsNull("MidCalProductID") = False Then
            If dbAdapter.SetProductsField(drCalibration("MidCalProductID"), "ProductStatus", 128) = False Then
                ReportError("FAILED to set MidCal Product as aborted!")
                Exit Sub
            End If
        End If


        If drCalibration.IsNull("PostCalProductID") = False Then
            If dbAdapter.SetProductsField(drCalibration("PostCalProductID"), "ProductStatus", 128) = False Then
                ReportError("FAILED to set PostCal Product as aborted!")
                Exit Sub
            End If
        End If

        'Set the calibration status to aborted
        If dbAdapter.SetCalibrationField(calID, "CalStatus", "5") = False Then
            ReportError("FAILED to set Calibration as aborted!")
            Exit Sub
        End If

        'Remove DUT, close connection and setup for next calibration.
        RemoveDut("Calibration can not be aborted while a test is running. Please abort test or allow it to complete before closing calibration.", True)

    End Sub

#Region "Menu Item Events"
    Private Sub btnEditCalInfo_Click(sender As Object, e As EventArgs) Handles btnEditCalInfo.Click
        Dim worker As ExecutiveWorker = workerLookup.Item(tabDevices.SelectedTab.Name)
        Dim CalInfoForm As New frmEditCalInfo(dbAdapter, worker.DUT.modelNumber, worker.DUT.serialNumber)
        If (CalInfoForm.ShowDialog = DialogResult.Cancel) Then
            Exit Sub
        End If
    End Sub

#End Region

    Private Sub btnToolMode_Click(sender As Object, e As EventArgs) Handles btnToolMode.Click
        isToolMode = True 'set the tool mode flag to be true
        ' -- Get the current device tab object, clear it and add the new product panel
        Dim currentTabIndex = tabDevices.SelectedIndex
        Dim focusTabKey = tabDevices.TabPages(currentTabIndex).Name


        ' The button states and isToolMode change even on the default page; only a real device tab
        ' gets its worker and test list updated.
        Me.btnToolMode.Checked = True
        Me.btnVerifMode.Checked = False


        ' -- Check to see if the tab we are on is valid or is the default tab
        If (focusTabKey <> "" And focusTabKey <> DEFAULT_TAB_PAGE_NAME) Then
            Dim devStatus As DeviceStatus = CType(tabDevices.TabPages(currentTabIndex).Controls(focusTabKey), DeviceStatus)
            Dim worker As ExecutiveWorker = workerLookup.Item(focusTabKey)

            'Set that we need to use just the tool mode tests for this device
            worker.MidCalVerificationMode = False
            ' Writing the worker back keeps the lookup current whether ExecutiveWorker is a class
            ' or a structure.
            workerLookup.Item(focusTabKey) = worker

            LoadTestList(devStatus) 'Reload the test list


        End If

    End Sub
    Private Sub btnVerifMode_Click(sender As Object, e As EventArgs) Handles btnVerifMode.Click

        isToolMode = False 'set the tool mode flag to be false
        ' -- Get the current device tab object, clear it and add the new product panel
        Dim currentTabIndex = tabDevices.SelectedIndex
        Dim focusTabKey = tabDevices.TabPages(currentTabIndex).Name

        Me.btnToolMode.Checked = False
        Me.btnVerifMode.Checked = True

        ' -- Check to see if the tab we are on is valid or is the default tab
        If (focusTabKey <> "" And focusTabKey <> DEFAULT_TAB_PAGE_NAME) Then
            Dim devStatus As DeviceStatus = CType(tabDevices.TabPages(currentTabIndex).Controls(focusTabKey), DeviceStatus)
            Dim worker As ExecutiveWorker = workerLookup.Item(focusTabKey)

            'Set that we need to use just the mid-cal verification (non-tool) tests for this device
            worker.MidCalVerificationMode = True
            workerLookup.Item(focusTabKey) = worker

            LoadTestList(devStatus) 'Reload the test list
        End If
    End Sub

#End Region

End Class
