' Drives the main form's session buttons: opening a saved calibration against a connected device
' under test, viewing stored data or a test report for a past calibration, and closing or
' finishing a verification session. Opening shows a selection dialog and works out a connection
' address from the chosen interface. It then reads the instrument's identity, checks it against
' the selected row and its firmware, reconciles stored options by calibration stage and hands the
' instrument to AddDUT. Viewing builds a report from several database queries fed to a report
' manager, or opens a data viewer. Close and finish both call RemoveDut, and finish then writes
' completion values to the calibration and product records through the shared dbAdapter.
Imports Rendalor.DatabaseLibrary
Imports Rendalor.Services
Imports System.Threading
Imports Rendalor.Factory
Imports System.Net.Mail
Imports BusylightSDK
Imports System.ServiceModel
Imports AppLimit.NetSparkle
Imports Rendalor.Crystal.ReportAccess
Imports Rendalor.Crystal.Viewer
Imports Rendalor.Crystal.Reports
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.SqlClient
Imports Rendalor.Crystal.LocationCodes
Imports System.IO.Ports
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Constants "
#End Region

#Region " Controls "
#End Region

#Region " Private Members "
#End Region

#Region " Button Menus "

    ''' <summary>
    ''' Runs the open-calibration flow. A model or serial mismatch jumps back to the restart label
    ''' so the user can pick again. Cancel, a missing address, a failed connection, a declined
    ''' firmware prompt or a database failure ends the handler instead.
    ''' </summary>
    Private Sub btnOpenCal_Click(sender As System.Object, e As System.EventArgs) Handles btnOpenCal.Click
        Dim openFrm As frmOpenCal
        Dim Results As DialogResult
        Dim calStatus As Integer
        Dim modelDescriptionToOpen As String
        Dim Revision As String
        Dim serialNumberToOpen As String
        Dim customer As String
        Dim rendalorReference As String
        Dim address As String = String.Empty
        Dim myInstrument As Object = Nothing
        Dim testPlatform As System.Enum
        ' One-element array handed to FindInstrument. The scan below runs over whatever length the
        ' array has afterward.
        Dim usbInstrumentFound(0) As String
        Dim options As String
' Target of the GoTo jumps below. Each pass creates and shows a new selection dialog.
btnOpenCal_Restart:
        openFrm = New frmOpenCal(dbAdapter)
        Results = openFrm.ShowDialog()
        If Results = Windows.Forms.DialogResult.Cancel Then
            openFrm.Dispose()
            Return
        End If
        ' All values are copied from the first selected row before the dialog is disposed. An OK
        ' result is taken to mean a row is selected, because SelectedRows(0) is read without a
        ' check.
        modelDescriptionToOpen = openFrm.dgvCalibrationsGrid.SelectedRows(0).Cells("ModelDescription").Value.ToString
        serialNumberToOpen = openFrm.dgvCalibrationsGrid.SelectedRows(0).Cells("SerialNumber").Value.ToString
        customer = openFrm.dgvCalibrationsGrid.SelectedRows(0).Cells("Customer").Value.ToString
        rendalorReference = openFrm.dgvCalibrationsGrid.SelectedRows(0).Cells("RendalorReference").Value.ToString
        ' CalStatus picks the stage branch further down: 1 is Pre Cal, 2 is Mid Cal and 3 is Post
        ' Cal. Any other value ends the handler.
        calStatus = openFrm.dgvCalibrationsGrid.SelectedRows(0).Cells("CalStatus").Value
        testPlatform = GetInterfaceType(cmbInterface.Text)
        Revision = openFrm.dgvCalibrationsGrid.SelectedRows(0).Cells("Revision").Value.ToString
        openFrm.Dispose()
        ' A Nothing interface type is treated as the instrument library failing to load, so
        ' nothing connects.
        If testPlatform Is Nothing Then
            WriteLog("Rendalor.Instrument.dll not found!  Please check Test Library path.", TraceEventType.Error)
            Return
        Else
            address = ""
            usbInstrumentFound(0) = ""

            ' For USB the address is found by matching the serial number among attached
            ' instruments. Contains is a substring test, and a later matching entry overwrites an
            ' earlier one. For example, serial 123 matches both an entry holding 123 and one
            ' holding 1234, and whichever comes last wins.
            If testPlatform.Equals(GetInterfaceType("Usb")) Then
                InstrumentAdapter.FindInstrument(testPlatform, usbInstrumentFound)
                For i As Integer = 0 To usbInstrumentFound.Length - 1
                    If usbInstrumentFound(i).Contains(serialNumberToOpen) Then
                        address = usbInstrumentFound(i)
                    End If
                Next
                ' No USB match sends the user back to the selection dialog rather than ending the
                ' handler.
                If address = "" Then
                    MsgBox("Serial Number given does not match any devices connected by USB. Please Make sure the Calibration selected is correct and that your DUT is connected properly!", MsgBoxStyle.Critical, "Serial Number does not match")
                    GoTo btnOpenCal_Restart
                End If
            Else
                ' Non-USB interfaces take the address typed on the main form. An empty field ends
                ' the handler without reopening the dialog.
                If txtAddress.Text = "" Then
                    MsgBox("No Address was entered in the Address field of the Main Form. Please enter an adress before continuing", MsgBoxStyle.Critical, "No address")
                    Return
                Else
                    address = txtAddress.Text
                    ' The trimmed address is saved to settings. The connection itself uses the
                    ' untrimmed text unless the socket branch below rebuilds it.
                    My.Settings.IPAddress = txtAddress.Text.Trim
                    If Equals(testPlatform, GetInterfaceType("TcpipSocket")) Then
                        ' Socket addresses are the trimmed host and port joined by "::". Host H
                        ' and port 5025 give "H::5025".
                        address = txtAddress.Text.Trim & "::" & txtPort.Text.Trim
                        My.Settings.PortNumber = txtPort.Text.Trim
                    End If
                End If
            End If

            End If
            ' ReadDUTInfo fills myInstrument. The members read from it below are late-bound, so
            ' they are resolved on whatever object comes back.
            If Not ReadDUTInfo(testPlatform, address, myInstrument) Then
                MsgBox("FAILED to connect to the DUT please make sure everything is connected properly and connection type and address are correct!", MsgBoxStyle.Critical, "No address")
                ReportError("FAILED to connect to the DUT please make sure everything is connected properly and connection type and address are correct!")
                Return
            End If

        ' The instrument's model number must equal the stored ModelDescription exactly, and the
        ' serial check below must also match. Either mismatch returns to the selection dialog.
        If Not (myInstrument.ModelNumber = modelDescriptionToOpen) Then
            MsgBox("Model Number given does not match any devices connected. Please Make sure the Model Number entered is correct and that your DUT is connected properly!", MsgBoxStyle.Critical, "Model Number does not match")
            GoTo btnOpenCal_Restart
        End If

        If Not (myInstrument.SerialNumber = serialNumberToOpen) Then
            MsgBox("Serial Number given does not match any devices connected. Please Make sure the Serial Number entered is correct and that your DUT is connected properly!", MsgBoxStyle.Critical, "Serial Number does not match")
            GoTo btnOpenCal_Restart
        End If
        ' If the user declines an unsupported firmware version, the handler stops here.
        If Not CheckSupportedFirmwareVer(myInstrument.ModelNumber, myInstrument.version) Then
            Return
        End If
        'Test DUT options
        Dim operationMode As Rendalor.Services.ProductionTestModeEnum = ProductionTestModeEnum.TestProduction
        Dim dt As New DataTable
        ' The option string read from the device is tidied first, so that it can be compared with
        ' the string stored on the product record.
        options = TidyOptionString(myInstrument.GetOptionsThroughSubClass(My.Settings.DirTestLibrary))
        ' For Pre Cal and Post Cal, an option mismatch only shows a warning and the device is
        ' still added. For Mid Cal, the options read from the device overwrite the stored ones.
        If calStatus = 1 Then
            'Pre Cal
            If Not dbAdapter.GetProductInformation(dt, myInstrument.SerialNumber, ModelDescriptionFromModelAndRevision(myInstrument.ModelNumber, Revision), Adapter.ProductStatus.PreCalProduct, "") Then
                ReportError("FAILED to get ProductID and options from database")
                Return
            End If
            ' Rows(0) relies on a successful lookup returning at least one product row.
            Dim row As DataRow = dt.Rows(0)
            If String.Compare(CStr(row("options")), options) <> 0 Then
                MsgBox("The options on the DUT do not match the options saved when Pre Cal was started. Options should only be added or removed during Repair and Adjustment. Please return the DUT to its original state.", MsgBoxStyle.Critical, "Options do not match")
            End If
        ElseIf calStatus = 2 Then
            'Mid Cal
            If Not dbAdapter.GetProductInformation(dt, myInstrument.SerialNumber, ModelDescriptionFromModelAndRevision(myInstrument.ModelNumber, Revision), Adapter.ProductStatus.MidCalProduct, "") Then
                ReportError("FAILED to get ProductID and options from database")
                Return
            End If
            Dim row As DataRow = dt.Rows(0)
            'If the options do not match, store the options read from the DUT.
            If String.Compare(CStr(row("options")), options) <> 0 Then
                ' The product is updated by the ProductID of the row found for this stage.
                If Not dbAdapter.SetProductsField(CLng(row("ProductID")), "options", options) Then
                    ReportError("FAILED to set options in product table")
                    Return
                End If
            End If
        ElseIf calStatus = 3 Then
            'Post Cal
            If Not dbAdapter.GetProductInformation(dt, myInstrument.SerialNumber, ModelDescriptionFromModelAndRevision(myInstrument.ModelNumber, Revision), Adapter.ProductStatus.PostCalProduct, "") Then
                ReportError("FAILED to get ProductID and options from database")
                Return
            End If
            Dim row As DataRow = dt.Rows(0)
            If String.Compare(CStr(row("options")), options) <> 0 Then
                MsgBox("The options on the DUT do not match the options saved when Post Cal was started. Options should only be added or removed during Repair and Adjustment step.  Please use the Previous Cal Step button to go back to the Repair and Adjustment step before continuing.", MsgBoxStyle.Critical, "Options do not match")
            End If
        Else
            ' Any status outside 1 to 3, including 4 as written by btnFinish, ends the handler
            ' here.
            ReportError("Invalid Calibration status")
            Return
        End If
        ' Hands over the verified instrument with the selected revision, not the revision the
        ' device reports.
        AddDUT(myInstrument, operationMode, Revision)
        Dim message As String = String.Empty
        If Not dbAdapter.IsExtSNStandard(myInstrument.serialNumber) Then
            ' The format string only uses index {1}, so the message shows the serial number and
            ' not the model.
            message = String.Format("DUT S/N {1} is not standard, latest specifications will be used.  You can proceed with testing.", modelDescriptionToOpen, myInstrument.serialNumber)
            WriteLog(message, TraceEventType.Information)
        End If
        ' The toolstrip is enabled once a device is added. btnClose disables it again when
        ' deviceCount drops to zero.
        Me.CalibrationControlToolStrip.Enabled = True
        SetTrafficLightOff()
    End Sub

    ''' <summary>
    ''' Returns True unless the model matches one of the Like patterns, its version is below that
    ''' pattern's minimum, and the user answers No. Bracket ranges match one character, so
    ''' "MS20[2-3][4-5]B" covers four model names. For example, model S412E with version "1.10" is
    ''' below 1.12 and triggers the prompt, while "1.12" passes.
    ''' </summary>
    Private Function CheckSupportedFirmwareVer(ByVal model As String, ByVal version As String)
        Try
            Dim dVersion As Double = CDbl(version)
            If ((model Like "MS20[2-3][4-5]B") And (dVersion < 1.21)) Or
                ((model Like "S412E") And (dVersion < 1.12)) Or
                ((model Like "MS271[1-3]E") And (dVersion < 1.57)) Or
                ((model Like "MT821[2-3]E") And (dVersion < 1.57)) Or
                ((model Like "MT822[1-2]B") And (dVersion < 2.41)) Or
                ((model Like "S3[3-6][1-2]E") And (dVersion < 1.57)) Then

                ' DefaultButton2 makes No the default answer, so pressing Enter at this prompt
                ' stops the open.
                If MsgBox(model & " firmware version " & version & " is not supported.  Testing can cause unpredictable or inaccurate results.  " & vbCrLf & "Would you like to continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then Return False
            End If
        Catch ex As Exception
            'VNA has to be initialized before any firmware version checks occur.
            'Do not fail unit, but stop from performing a read of the firmware version. 
        End Try
        ' Also reached when CDbl throws on a non-numeric version, so an unreadable version never
        ' blocks opening.
        Return True
    End Function

    ''' <summary>
    ''' Lets the user pick a past calibration, then either opens a data viewer for its product or
    ''' builds and shows a service report.
    ''' </summary>
    Private Sub btnViewReport_Click(sender As System.Object, e As System.EventArgs) Handles btnViewReport.Click
        Dim calibrationToView As New frmSelectCalibration(dbAdapter)

        Dim results As DialogResult

        calibrationToView.Text = "View Data/Report"
        results = calibrationToView.ShowDialog()

        Dim productID As Int64
        Dim sModel As String
        Dim sSerialNumber As String
        Dim dCalDate As DateTime
        Dim sCustomer As String
        Dim sRendalorRef As String
        Dim calStatusString As String
        Dim productStatus As Rendalor.DatabaseLibrary.Adapter.ProductStatus
        Dim includePreviousPassed As Boolean
        Dim allPreviousPassed As Boolean = False
        Dim includeEquipmentList As Boolean = True
        Dim includeTestSummary As Boolean = True
        Dim startPage As Integer = 1
        Dim viewData As Boolean = False
        Dim myAdapter As Adapter


        includePreviousPassed = False
        allPreviousPassed = False

        ' This one-row table (CalInfoID 0, the date and the status text) is the calibration header
        ' passed to the report manager.
        Dim dtCalInfo = New DataTable("CalInfo")
        dtCalInfo.Columns.Add("CalInfoID", Type.GetType("System.Int32"))
        dtCalInfo.Columns.Add("CalDate", Type.GetType("System.DateTime"))
        dtCalInfo.Columns.Add("CalStatus", Type.GetType("System.String"))

        sRendalorRef = String.Empty
        sCustomer = String.Empty
        If results = Windows.Forms.DialogResult.OK Then

            sModel = calibrationToView.getModel
            sSerialNumber = calibrationToView.getSN
            dCalDate = calibrationToView.getCalDate
            sRendalorRef = calibrationToView.getRendalorRef
            sCustomer = calibrationToView.getCustomer
            calStatusString = calibrationToView.cmbStatus.Text

            Dim productIDColumnName As String = String.Empty
            ' Status text containing "Pre-Cal" maps to Pre-Cal, and if it also contains "Failure",
            ' previously passed results are included. Mid-Cal and Post-Cal need exact text. Any
            ' other text leaves the column name empty.
            If (InStr(calStatusString, "Pre-Cal") <> 0) Then
                productStatus = Adapter.ProductStatus.PreCalProduct
                productIDColumnName = "PreCalProductID"
                If InStr(calStatusString, "Failure") <> 0 Then includePreviousPassed = True
            ElseIf calStatusString = STR_MIDCAL Then
                productStatus = Adapter.ProductStatus.MidCalProduct
                productIDColumnName = "MidCalProductID"
            ElseIf calStatusString = "Post-Cal" Then
                productStatus = Adapter.ProductStatus.PostCalProduct
                productIDColumnName = "PostCalProductID"
            End If

            ' A DBNull product ID in the selected grid row means no product exists for that stage,
            ' so nothing is shown.
            If calibrationToView.dgvCalInfoGrid.SelectedRows(0).Cells(productIDColumnName).Value.Equals(DBNull.Value) Then
                Dim message As String = "No product is found in database for " & sModel & " " & sSerialNumber & " " & calStatusString

                MsgBox(message, MsgBoxStyle.Exclamation)
                Return
            End If
            productID = calibrationToView.dgvCalInfoGrid.SelectedRows(0).Cells(productIDColumnName).Value

            dtCalInfo.Rows.Add(dtCalInfo.NewRow)
            dtCalInfo.Rows(0)("CalInfoID") = 0
            dtCalInfo.Rows(0)("CalDate") = calibrationToView.dgvCalInfoGrid.SelectedRows(0).Cells("CalDate").Value
            dtCalInfo.Rows(0)("CalStatus") = calStatusString

            myAdapter = calibrationToView.GetDBAdapter()
            startPage = calibrationToView.reportStartPage.Value
            includeTestSummary = calibrationToView.chkTestSummary.Checked
            includeEquipmentList = calibrationToView.chkEquipment.Checked

            ' The dialog's label text records which button the user chose. "ViewData" opens the
            ' data viewer and anything else builds the report.
            If InStr(calibrationToView.lblChoice.Text, "ViewData") > 0 Then
                viewData = True
            Else
                viewData = False
            End If
            ' The dialog is disposed only after every value needed below has been copied out of
            ' it.
            calibrationToView.Dispose()
        Else
            calibrationToView.Dispose()
            Return
        End If
        If viewData Then
            If IsNothing(productID) Then
                MsgBox("Product record was not found for " + sModel + " S/N: " + sSerialNumber + " (" + productStatus + ")" + vbCrLf + "Calibration Date: " + dCalDate.ToString, MsgBoxStyle.Information)
            Else
                Dim frmDataViewer As New frmDataViewerService(myAdapter, productID, productStatus, sCustomer, sRendalorRef, dCalDate.ToString, sModel, sSerialNumber)
                frmDataViewer.Show()
            End If
            Exit Sub
        End If

        ' The report manager is given the SQL server and database names from settings, along with
        ' the adapter returned by the dialog.
        Dim reportManager As New ReportManager(My.Settings.SQLServerName, GetDatabaseNameFromSettings(), myAdapter)

        Try
            If (sModel <> "") And (sSerialNumber <> "") Then
                Me.Cursor = Cursors.WaitCursor
                ReportActivity("Loading Test Report for " & sModel & " (S/N: " & sSerialNumber & ")... ", -1, "Black", False, True)
                ' DoEvents lets the wait cursor and activity text appear before the database
                ' queries block the UI thread.
                Application.DoEvents()
                Dim frmReportViewer As frmReportViewer

                Dim dtMesResults As New DataTable

                ' Top 1 ordered by DateRevised descending gets the latest measurement result. Its
                ' date replaces the grid's date in the report header.
                If Not myAdapter.GetMeasurementResultBasedOffProductIDWithAllSpecs(dtMesResults, productID, Adapter.StationType.Service, " Top 1 *", 0,
                                                                     False, "DateRevised DESC") Then
                    MsgBox("Failed to get Measurement Results.", MsgBoxStyle.Exclamation, "Database Error")
                    Exit Try
                End If

                ' A result with no columns is treated as a query failure, and a result with
                ' columns but no rows as missing data.
                If dtMesResults.Columns.Count = 0 Then
                    MsgBox("Failed to get Measurement Results.", MsgBoxStyle.Exclamation, "Database Error")
                    Exit Try
                End If

                'update cal info table
                If dtMesResults.Rows.Count > 0 Then
                    dtCalInfo.Rows(0)("CalDate") = dtMesResults.Rows(0)("DateRevised")
                Else
                    MsgBox("No Measurement Results are found in database.", MsgBoxStyle.Exclamation)
                    Exit Try
                End If

                Dim dtMeasurement = New DataTable("Measurements")
                ' The full measurement query passes includePreviousPassed, so the Pre-Cal Failure
                ' view can also pull results that passed earlier.
                If Not myAdapter.GetMeasurementResultBasedOffProductIDWithAllSpecs(dtMeasurement, productID, Adapter.StationType.Service, "*", 0,
                                                                      includePreviousPassed, "") Then
                    MsgBox("Failed to get Measurement Results.", MsgBoxStyle.Exclamation, "Database Error")
                    Exit Try
                End If

                ' In the failure view, " Failure" is appended to the header status. If the full
                ' query returned nothing, the single latest row is used as the measurement table
                ' and " All Passed" is appended too.
                If includePreviousPassed Then
                    dtCalInfo.Rows(0)("CalStatus") += " Failure"
                    If dtMeasurement.Rows.Count = 0 Then
                        dtMeasurement = dtMesResults
                        allPreviousPassed = True
                        dtCalInfo.Rows(0)("CalStatus") += " All Passed"
                    End If
                End If

                'Get the TestPointResults (Measured Value data)
                Dim dtTestPointResults = New DataTable("TestPointResults")
                If Not myAdapter.GetProductTestPointResultsService(dtTestPointResults, productID, stnType, "TestPoints.*, Specifications.SpecsID, TestPointResults.*, TestPointSet.*", False) Then
                    MsgBox("Failed to get Test point Results.", MsgBoxStyle.Exclamation, "Database Error")
                    Exit Try
                End If

                'get the CSV style measured data.
                Dim dtMeasurementFileMultiCols = New DataTable("MeasurementFileMultiCols")
                If Not myAdapter.GetProductMeasurementFileMultiCols(dtMeasurementFileMultiCols, productID, stnType) Then
                    MsgBox("Failed to 'Get Product Measurement Files with Multiple Columns' for ProductID: " & productID & "!  Please contact support group.", vbCritical, "Get Unit Test Data")
                    Exit Try
                End If

                ' Each ModelDescription is reduced to the model number without its revision before
                ' it reaches the report.
                For Each row As DataRow In dtMeasurement.Rows
                    Dim modelNumber As String = String.Empty
                    Dim revision As String = String.Empty
                    GetRevisionFromModelDescription(row("ModelDescription"), modelNumber, revision)
                    row("ModelDescription") = modelNumber
                Next

                Dim dtReportsFileName As New DataTable
                Dim bSuccess As Boolean = myAdapter.GetReportsFileName(dtReportsFileName, sModel)
                Dim reportFileName As String = String.Empty
                ' Falls back to ServiceReport.rpt when the lookup fails, returns no rows, or holds
                ' a null file name for this model.
                If Not bSuccess OrElse dtReportsFileName.Rows.Count = 0 OrElse IsDBNull(dtReportsFileName.Rows(0)("ServiceReportFileName")) Then
                    reportFileName = "ServiceReport.rpt"
                Else
                    reportFileName = dtReportsFileName.Rows(0)("ServiceReportFileName")
                End If

                Dim reportDocRendalor As ReportDocument = reportManager.CreateServiceReport(dtCalInfo, dtMeasurement, dtTestPointResults, dtMeasurementFileMultiCols, reportFileName)
                ' These parameter names must match the parameters defined in the chosen report
                ' file.
                reportDocRendalor.SetParameterValue("reportStartPage", startPage)
                reportDocRendalor.SetParameterValue("includeTestSummary", includeTestSummary)
                reportDocRendalor.SetParameterValue("includeAssets", includeEquipmentList)
                frmReportViewer = New frmReportViewer(reportDocRendalor)
                ' The report's tree view is hidden only in the failure view when every previous
                ' result passed.
                If includePreviousPassed And allPreviousPassed Then
                    frmReportViewer.HideTreeView()
                End If
                frmReportViewer.Text = "Test Report (" & sModel & " S/N: " & sSerialNumber & ")"
                frmReportViewer.Show()

            End If
        Catch ex As Exception
            ' The full exception text is logged, while the user only sees a general message.
            WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", MsgBoxStyle.Critical, "Rendalor Test Executive")
        Finally
            ' This block runs on every Exit Try path as well, so the cursor is always restored and
            ' "Done" is always reported.
            reportManager = Nothing
            Me.Cursor = Cursors.Default
            ReportActivity("Done" & vbCrLf, -1, "Black", False, False)
            Application.DoEvents()
        End Try

    End Sub

    ''' <summary>
    ''' RemoveDut gets the message for when a test is still running. The toolbar is disabled only
    ''' when no devices remain.
    ''' </summary>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        RemoveDut("The verification session can not be closed while a test is running. Please abort test or allow it to complete before closing the session.", True)

        If deviceCount = 0 Then
            Me.CalibrationControlToolStrip.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Remove a DUT from the MainForm.
    ''' </summary>
    Private Sub btnFinish_Click(sender As System.Object, e As System.EventArgs) Handles btnFinish.Click
        ' The selected tab's name keys the worker lookup. An empty name or the default tab means
        ' no device is selected, so nothing happens.
        Dim tabName As String = tabDevices.SelectedTab.Name

        If String.IsNullOrEmpty(tabName) Or tabName = DEFAULT_TAB_PAGE_NAME Then
            Exit Sub
        End If

        'Verify that there are no running thread?
        If IsThreadActive(workerLookup(tabName).Task) Then
            ' A running worker for this device blocks finishing, and nothing is written.
            MsgBox("The verification session can not be finished while a test is running. Please abort test or allow it to complete before finishing the session.", MsgBoxStyle.Exclamation, "Device Under Test")
            Exit Sub
        End If

        Dim tabIndex As Integer = tabDevices.SelectedIndex
        Dim controlName As String = tabDevices.TabPages(tabIndex).Name
        ' The DeviceStatus control is found inside its tab page under the page's own name.
        Dim Device As DeviceStatus = CType(tabDevices.TabPages(tabIndex).Controls(controlName), DeviceStatus)

        ' The product lookup always uses the Pre-Cal status, so the options come from the Pre-Cal
        ' product record.
        Dim productStatus As Adapter.ProductStatus = Adapter.ProductStatus.PreCalProduct
        Dim dt As New DataTable
        Dim dt2 As New DataTable
        Dim options As String = "0"
        Dim modelID As Int64
        Dim calibrationID As Long

        ' The lookups run in order: model ID, then the active calibration, its calibration row and
        ' the product row. A failure at any step ends the handler before the device is removed or
        ' anything is written.
        If Not dbAdapter.GetModelID(modelID, Device.ModelNumber) Then
            ReportError("FAILED to get ModelID!")
            Exit Sub
        End If

        If Not dbAdapter.GetActiveCalibrationID(calibrationID, Device.SerialNumber, modelID) Then
            ReportError("FAILED to get Calibration ID!")
            Exit Sub
        End If

        If Not dbAdapter.GetCalibrationInformation(dt, calibrationID) Then
            ReportError("FAILED to get Calibration information!")
            Exit Sub
        End If

        If Not dbAdapter.GetProductInformation(dt2, Device.SerialNumber, Device.ModelNumber, productStatus, "") Then
            ReportError("FAILED to get Product information!")
            Exit Sub
        End If
        Dim row As DataRow = dt.Rows(0)
        options = CType(dt2.Rows(0)("Options"), String)

        Dim failedTestCount As Integer = 0
        Dim notRunTestCount As Integer = 0
        ' Fills the not-run and failed counts from the device and its stored options.
        CheckAllTestsRanAndPassed(Device, options, notRunTestCount, failedTestCount)
        ' Not-run tests take priority over failures when choosing the prompt. Answering No at any
        ' prompt leaves the session open.
        If notRunTestCount <> 0 Then
            If MsgBox(notRunTestCount & " tests have not been run. Remember you can not run more tests once you have finished the verification session." & vbCrLf & vbCrLf & "Are you sure you would like to finish the session?", vbQuestion + vbYesNo, "Confirm") = MsgBoxResult.No Then Exit Sub
        ElseIf failedTestCount <> 0 Then
            If MsgBox("Some tests failed. Remember you can not run more tests once you have finished the verification session." & vbCrLf & vbCrLf & "Are you sure you would like to finish the session?", vbQuestion + vbYesNo, "Confirm") = MsgBoxResult.No Then Exit Sub
        Else
            If MsgBox("Remember you can not run more tests once you have finished the verification session. Are you sure you would like to close out the session?", vbQuestion + vbYesNo, "Confirm") = MsgBoxResult.No Then Exit Sub
        End If
        ' The device is removed before the database writes. Those writes then run in order and
        ' stop at the first failure.
        RemoveDut("The verification session can not be finished while a test is running. Please abort test or allow it to complete before finishing the session.", True)
        ' Status 4 falls outside the 1 to 3 values that btnOpenCal accepts, so that handler treats
        ' a finished calibration as invalid.
        If Not dbAdapter.SetCalibrationField(calibrationID, "CalStatus", "4") Then
            ReportError("FAILED to set CalStatus!")
            Exit Sub
        End If

        If Not dbAdapter.SetCalibrationDateField(calibrationID, "CalCompletionDate", Date.Now) Then
            ReportError("FAILED to set Calibration as aborted!")
            Exit Sub
        End If

        ' Marks complete the product referenced by the calibration row's PreCalProductID. CStr
        ' stores the enum's numeric value as text.
        If Not dbAdapter.SetProductsField(CLng(row("PreCalProductID")), "ProductStatus", CStr(Adapter.ProductStatus.ProductComplete)) Then
            ReportError("FAILED to set Product as Completed!")
            Exit Sub
        End If



    End Sub

#End Region

End Class
