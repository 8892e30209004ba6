' Starts a performance verification session for a connected device under test, from two button
' handlers on the main form. Start builds a connection string from the chosen interface and reads
' the device's identity through ReadDUTInfo. It then narrows the product models to that device to
' pick a revision and, depending on the active calibration and the user's answer, keeps it, closes
' it and opens a new one, or creates the first one. New Cal repeats a dialog until the entered
' model and serial match the connected device, and creates a calibration only when none is active.
' Both paths insert a Calibrations row and a pre-calibration Products row, link them through
' PreCalProductID, and end by adding the device tab with AddDUT.
Imports Rendalor.Services
Imports Rendalor.DatabaseLibrary
Imports SKCLNET

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Private Declarations "


#End Region

#Region " Events "


    ''' <summary>
    ''' Start a new session
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnStart_Click(sender As System.Object, e As System.EventArgs) Handles btnStart.Click
        ' The outer Try/Finally restores the default cursor and re-enables Start on every exit,
        ' including each early Exit Sub taken inside the inner block.
        Try
            ' Disabling the button and pumping messages lets the disabled state show before the
            ' connection and database work, which blocks the UI thread.
            btnStart.Enabled = False
            Application.DoEvents()
            SetTrafficLightOff()

            ' Get interface, connection info, and product listed based on user selection
            Dim enumIntf As System.Enum = GetInterfaceType(cmbInterface.Text)
            Dim strConnInfo As String

            ' A Nothing interface type is treated as the instrument library being unavailable, so
            ' the message is both shown and logged.
            If enumIntf Is Nothing Then
                ReportActivity("Rendalor.Instrument.dll not found!  Please check Test Library path.", -1, "Black", True, True)
                WriteLog("Rendalor.Instrument.dll not found!  Please check Test Library path.", TraceEventType.Error)
                btnStart.Enabled = True
                Exit Sub
            End If

            Try
                SetTrafficLightOff()

                ' The interface decides the connection string. USB uses the selected device's
                ' address, and "None" stops. Any other type uses the address box, and TcpipSocket
                ' appends "::" and the port, so address HOST with port 5025 gives "HOST::5025".
                If Object.Equals(enumIntf, GetInterfaceType("Usb")) Then
                    If cmbUSBDevice.Text.Trim = "" Then
                        MsgBox("Please select a USB device from the drop down list!", MsgBoxStyle.Exclamation, "Start Session")
                        btnStart.Enabled = True
                        Exit Sub
                    Else
                        ' SelectedItem is read late bound, so the combo items must expose an
                        ' Address member.
                        strConnInfo = cmbUSBDevice.SelectedItem.Address
                    End If
                ElseIf Object.Equals(enumIntf, GetInterfaceType("None")) Then
                    MsgBox("Please select a valid interface.", MsgBoxStyle.Exclamation, "Start Session")
                    btnStart.Enabled = True
                    Exit Sub
                Else
                    strConnInfo = txtAddress.Text.Trim
                    ' The address, and for sockets the port, are stored in My.Settings before the
                    ' connection is tried, so they persist even if it fails.
                    My.Settings.IPAddress = txtAddress.Text.Trim
                    If Object.Equals(enumIntf, GetInterfaceType("TcpipSocket")) Then
                        strConnInfo = txtAddress.Text.Trim & "::" & txtPort.Text.Trim
                        My.Settings.PortNumber = txtPort.Text.Trim
                    End If
                End If

                Cursor = Cursors.WaitCursor

                Dim oDgcInstrument As Object = Nothing
                ' ReadDUTInfo fills oDgcInstrument by reference and returns False when the device
                ' could not be opened. Because the variable is typed Object, every member used on
                ' it below is resolved at run time.
                If ReadDUTInfo(enumIntf, strConnInfo, oDgcInstrument) Then
                    Dim enumMode As Services.ProductionTestModeEnum = Services.ProductionTestModeEnum.TestProduction
                    Dim dtModelInfo As New DataTable
                    dbAdapter.GetProductModels(dtModelInfo)
                    ' The rows are walked from the last index down, so removing a row never shifts
                    ' one still to be visited. A row is kept when its ModelDescription equals the
                    ' model number or starts with the model number plus "_rev", both ignoring
                    ' case. For model X100, the rows "X100" and "x100_rev2" stay and "X1000" goes.
                    Dim intLoop As Integer = dtModelInfo.Rows.Count()
                    'filter out non matching model from table
                    While intLoop > 0
                        intLoop -= 1
                        Dim myRow As DataRow = dtModelInfo.Rows(intLoop)
                        If Not (String.Compare(myRow.Item("ModelDescription"), oDgcInstrument.ModelNumber, True) = 0) And
                            (Not (myRow.Item("ModelDescription").
                            StartsWith(oDgcInstrument.ModelNumber & "_rev", StringComparison.CurrentCultureIgnoreCase))) Then
                            dtModelInfo.Rows.Remove(myRow)
                        End If
                    End While

                    Dim strSoftVer As String = String.Empty
                    ' A revision is resolved only when more than one model row survives. With one
                    ' or no rows, strSoftVer stays empty and the plain model number is used for
                    ' the description lookup.
                    If dtModelInfo.Rows.Count > 1 Then
                        AddRevisionColumnToModelsDataTable(dtModelInfo, 2)
                        ' The search starts from the last row's revision, then keeps the largest
                        ' numeric one and skips empty values. For revisions "", "2" and "3" the
                        ' result is "3". If any value is not a number, the Catch falls back to the
                        ' last row's revision.
                        strSoftVer = dtModelInfo.Rows(dtModelInfo.Rows.Count - 1)("Revision")
                        Try
                            For Each datarw As DataRow In dtModelInfo.Rows
                                If Convert.ToString(datarw.Item("Revision")).Length > 0 Then
                                    If String.IsNullOrEmpty(strSoftVer) OrElse Convert.ToInt32(strSoftVer) < Convert.ToInt32(datarw.Item("Revision")) Then
                                        strSoftVer = datarw.Item("Revision")
                                    End If
                                End If
                            Next
                        Catch ex As Exception
                            strSoftVer = dtModelInfo.Rows(dtModelInfo.Rows.Count - 1)("Revision")
                        End Try
                    End If

                    Dim sDgcInstrument As String = String.Empty
                    Try
                        ' A compound serial number reported by the subclass replaces the serial
                        ' read from the device. Any exception is ignored, leaving the original
                        ' serial.
                        If oDgcInstrument.HasCompoundSNThroughSubClass(My.Settings.DirTestLibrary, sDgcInstrument) Then
                            oDgcInstrument.SerialNumber = sDgcInstrument
                        End If
                    Catch ex As Exception

                    End Try

                    ' Model and serial joined by "_" form the tab key, so a device already open in
                    ' a tab is refused with a message instead of starting a second session.
                    Dim strSN As String = oDgcInstrument.ModelNumber & "_" & oDgcInstrument.SerialNumber
                    Dim strInfo As String
                    ' In Visual Basic an empty string compares equal to Nothing, so this test
                    ' picks the label without revision for both null and blank values.
                    If strSoftVer = Nothing OrElse strSoftVer.Trim.Length = 0 Then
                        strInfo = oDgcInstrument.ModelNumber & " (S/N: " & oDgcInstrument.SerialNumber & ")"
                    Else
                        strInfo = oDgcInstrument.ModelNumber & " (Rev: " & strSoftVer & ", S/N: " & oDgcInstrument.SerialNumber & ")"
                    End If

                    ' Check if tab page already exists.  Use SN key
                    If tabDevices.TabPages.ContainsKey(strSN) Then
                        MsgBox("A session is already started for " & strInfo & ".", MsgBoxStyle.Exclamation, "Start Session")
                        Exit Sub
                    Else
                        Dim intModelID As Long
                        ' The model ID is looked up by a description built from model number and
                        ' revision, which is an empty revision when only one model row matched.
                        If Not dbAdapter.GetModelID(intModelID, ModelDescriptionFromModelAndRevision(oDgcInstrument.ModelNumber, strSoftVer)) Then
                            ReportError("FAILED to get Model ID!")
                            Exit Sub
                        End If

                        ' A returned ID of 0 stands for no active calibration for this serial and
                        ' model, and the branch below depends on it.
                        Dim intCalId As Long
                        ' Get calibration ID from the database.
                        If Not dbAdapter.GetActiveCalibrationID(intCalId, oDgcInstrument.SerialNumber, intModelID) Then
                            ReportError("FAILED to get calibration ID!")
                            Exit Sub
                        End If

                        ' Create new calibration
                        Dim blnNewCal As Boolean = False
                        Dim blnRecurrentCal As Boolean = False
                        ' Three outcomes follow. With no active calibration, OK creates one. With
                        ' an active one, Yes closes it and creates a new one. Any answer other
                        ' than Cancel or Yes keeps it and only opens the tab.
                        If intCalId = 0 Then
                            Dim intValue As MsgBoxResult = MsgBox("Creating a new performance verification session for:" & vbCrLf _
                                    & oDgcInstrument.ModelNumber.ToString & " serial number " _
                                    & oDgcInstrument.SerialNumber.ToString, MsgBoxStyle.Information Or MsgBoxStyle.OkCancel, "Start Session")
                            If intValue = MsgBoxResult.Cancel Then
                                Exit Sub
                            Else
                                blnNewCal = True
                                blnRecurrentCal = False
                            End If
                        Else
                            Dim intValue As MsgBoxResult = MsgBox("A performance verification session exists for:" _
                                                                  & vbCrLf & oDgcInstrument.ModelNumber.ToString & " (S/N: " & oDgcInstrument.SerialNumber.ToString & ")" & vbCrLf & vbCrLf _
                                                                  & "Do you wish to finish the existing session and start a new session?" _
                                                                  , MsgBoxStyle.Question Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, "Start Session")
                            If intValue = MsgBoxResult.Cancel Then
                                Exit Sub
                            ElseIf intValue = MsgBoxResult.Yes Then
                                blnNewCal = True
                                blnRecurrentCal = True
                            Else
                                blnNewCal = False
                                blnRecurrentCal = False
                            End If
                        End If

                        ' Closing first counts tests not run and tests failed, using the options
                        ' recorded on the calibration's pre-cal product. Only the not-run warning
                        ' is shown when both counts are nonzero.
                        If blnRecurrentCal Then
                            Dim datCalInfo As New DataTable

                            Call dbAdapter.GetCalibrationInformation(datCalInfo, intCalId)

                            ' Rows(0) needs the calibration lookup to return a row for intCalId.
                            ' If none comes back, the exception lands in the outer Catch and is
                            ' reported as a connection failure.
                            Dim datRowCalInfo As DataRow = datCalInfo.Rows(0)
                            Dim strProdId As String = datRowCalInfo.Item("PreCalProductID").ToString

                            Dim strOptions As String = ""
                            Call dbAdapter.GetOptionsFromProdId(strOptions, Adapter.ProductStatus.PreCalibration, strProdId)

                            Dim intNumTestsNotRan As Integer = 0
                            Dim intNumTestsFailed As Integer = 0
                            Call Me.CheckAllTestsRanAndPassed(oDgcInstrument.ModelNumber.ToString, oDgcInstrument.SerialNumber.ToString, _
                                                              strOptions, intNumTestsNotRan, intNumTestsFailed)

                            If intNumTestsNotRan <> 0 Then
                                Dim intValue As MsgBoxResult = MsgBox(intNumTestsNotRan & " tests have not been run. Remember you can not run more tests once you have finished the verification session." _
                                    & vbCrLf & vbCrLf & "Are you sure you would like to finish the session?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Confirm")
                                If intValue = MsgBoxResult.No Then
                                    Exit Sub
                                End If
                            ElseIf intNumTestsFailed <> 0 Then
                                Dim intValue As MsgBoxResult = MsgBox("Some tests failed. Remember you can not run more tests once you have finished the verification session." _
                                                                      & vbCrLf & vbCrLf & "Are you sure you would like to finish the session?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Confirm")
                                If intValue = MsgBoxResult.No Then
                                    Exit Sub
                                End If
                            End If

                            ' Close calibration
                            If Not dbAdapter.SetCalibrationField(intCalId, "CalStatus", "4") Then
                                ' The three closing writes run in order: status "4", completion
                                ' date, then product status Complete. A failure exits at once and
                                ' leaves the earlier writes in place.
                                ReportError("FAILED to set CalStatus!")
                                Exit Sub
                            End If

                            If Not dbAdapter.SetCalibrationDateField(intCalId, "CalCompletionDate", Date.Now) Then
                                ReportError("FAILED to set completion date!")
                                Exit Sub
                            End If

                            If Not dbAdapter.SetProductsField(datRowCalInfo.Item("PreCalProductID"), "ProductStatus", Adapter.ProductStatus.Complete) Then
                                ReportError("FAILED to set Product as Completed!")
                                Exit Sub
                            End If


                        End If
                        ' Insert calibration
                        If blnNewCal Then
                            ' The new calibration row is inserted before its product, so the
                            ' product's key can be written back into it afterwards.
                            Dim dtCal As New DataTable
                            Dim drCal As DataRow = dtCal.NewRow
                            Dim intPrecalProductID As Long
                            Dim strSerNum As String = oDgcInstrument.SerialNumber.ToString
                            dbAdapter.GetTableColumnSchema(dtCal, "Calibrations")

                            ' A new calibration starts with CalStatus 1 and the current time.
                            ' Reference and customer are left blank here, unlike the New Cal path,
                            ' which takes them from its dialog.
                            drCal(Adapter.Calibration.ModelID.ToString) = intModelID
                            drCal(Adapter.Calibration.RendalorReference.ToString) = ""
                            drCal(Adapter.Calibration.Customer.ToString) = ""
                            drCal(Adapter.Calibration.SerialNumber.ToString) = strSerNum
                            drCal(Adapter.Calibration.CalStatus.ToString) = 1
                            drCal(Adapter.Calibration.CalDate.ToString) = Date.Now()
                            dtCal.Rows.Add(drCal)
                            If Not dbAdapter.AddCalibration(dtCal) Then
                                ReportError("FAILED to save calibration result!")
                                Exit Sub
                            End If

                            'Insert Product result
                            Dim strOptions As String = TidyOptionString(oDgcInstrument.GetOptionsThroughSubClass(My.Settings.DirTestLibrary))
                            ' The pre-cal product records the tidied option string and firmware
                            ' version read from the device, and FirstPassYield starts as True.
                            Dim dtPrecal As New DataTable
                            If Not dbAdapter.GetTableColumnSchema(dtPrecal, "Products") Then Exit Sub

                            Dim dr As DataRow = dtPrecal.NewRow
                            dr.Item(Adapter.Product.ModelID.ToString) = intModelID
                            dr.Item(Adapter.Product.SerialNumber.ToString) = strSerNum
                            dr.Item(Adapter.Product.Options.ToString) = strOptions
                            dr.Item(Adapter.Product.FWVersion.ToString) = oDgcInstrument.Version
                            dr.Item(Adapter.Product.FirstPassYield.ToString) = True
                            dr.Item(Adapter.Product.ProductStatus.ToString) = Adapter.ProductStatus.PreCalibration
                            dtPrecal.Rows.Add(dr)
                            If Not dbAdapter.AddProducts(dtPrecal) Then
                                ReportError("FAILED to save new product record!")
                                Exit Sub
                            End If

                            ' Get the CalProductID
                            If Not dbAdapter.GetProductID(intPrecalProductID, strSerNum, intModelID, Adapter.ProductStatus.PreCalibration) Then
                                ReportError("FAILED to get product ID!")
                                Exit Sub
                            End If

                            ' The Add methods return only a success flag, so the new product ID
                            ' and calibration ID are read back by serial and model before
                            ' PreCalProductID links them.
                            If Not dbAdapter.GetActiveCalibrationID(intCalId, strSerNum, intModelID) Then
                                ReportError("FAILED to get Calibration ID!")
                                Exit Sub
                            End If


                            'Update the calibration record with the precal ProductID
                            If Not dbAdapter.SetCalibrationField(intCalId, Adapter.Calibration.PreCalProductID.ToString, intPrecalProductID) Then
                                ReportError("FAILED to set Calibration field!")
                                Exit Sub
                            End If
                        End If

                        ' Add DUT tab page to Main form
                        AddDUT(oDgcInstrument, enumMode, Nothing)

                        SetTestControlButtons(True, False, False)

                    End If
                Else
                    ' A failed ReadDUTInfo and any exception in the inner block give the same
                    ' connection message and call SetTestControlButtons with all False, including
                    ' exceptions raised by database or late-bound calls.
                    MsgBox("Failed to open " & enumIntf.ToString & " connection with DUT!" & vbCrLf _
                           & "Make sure device is switched on and connected to the PC." & vbCrLf & vbCrLf _
                           & "Note: For USB devices, please wait for the driver to load.", MsgBoxStyle.Information, "Unable to Connect to DUT")
                    SetTestControlButtons(False, False, False)
                End If

            Catch ex As Exception
                MsgBox("Failed to open " & enumIntf.ToString & " connection with DUT!" & vbCrLf _
                       & "Make sure device is switched on and connected to the PC." & vbCrLf & vbCrLf _
                       & "Note: For USB devices, please wait for the driver to load.", MsgBoxStyle.Information, "Unable to Connect to DUT")
                SetTestControlButtons(False, False, False)
            End Try
        Finally
            Cursor = Cursors.Default
            btnStart.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Creates a calibration for a device described in the New Cal dialog, repeating the dialog
    ''' until that description matches the connected device.
    ''' </summary>
    Private Sub btnNewCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewCal.Click
        Dim intProdId As Long
        Dim strCustomerName As String = String.Empty
        Dim strRendalorRef As String = String.Empty
        Dim intCalId As Long
        Dim intModelID As Long
        Dim strConnInfo As String
        Dim strRevision As String
        Dim strModelNumber As String
        Dim strSerNum As String = String.Empty
        Dim oDgcInstrument As Object = Nothing
        ' A one-element array is reset to a single empty entry on each pass before FindInstrument
        ' is asked for the USB devices.
        Dim arrUsbDevices(0) As String

        ' The loop ends only through Exit While when model and serial match, Return on Cancel, or
        ' Exit Sub on a library, address or connection failure. A mismatch shows the dialog again.
        While True
            ' A new dialog is built on each pass and prefilled with the previous entries, so the
            ' user only corrects what was wrong.
            Dim myForm As New frmNewCal(dbAdapter)
            myForm.txtCustName.Text = strCustomerName
            myForm.txtSerNum.Text = strSerNum
            myForm.txtRendalorRef.Text = strRendalorRef

            If myForm.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                myForm.Dispose()
                Return
            End If

            ' Get the customer name, serial number, and model number from the textboxes
            strModelNumber = myForm.dgvModelNumber.SelectedRows(0).Cells("ModelDescription").Value.ToString
            ' The model comes from the first selected grid row and is compared later with the
            ' device's model number. Serial, customer and reference are kept for the next pass.
            strSerNum = myForm.txtSerNum.Text.Trim
            strCustomerName = myForm.txtCustName.Text.Trim
            strRendalorRef = myForm.txtRendalorRef.Text.Trim
            ' Get interface, connection info, and product listed based on user selection
            Dim enumIntf As System.Enum = GetInterfaceType(cmbInterface.Text)
            ' The revision is read from the same grid row before the dialog is disposed, and later
            ' feeds both the model lookup and AddDUT.
            strRevision = myForm.dgvModelNumber.SelectedRows(0).Cells("Revision").Value.ToString
            myForm.Dispose()

            ' Unlike Start, a missing instrument library is only logged here, with no message to
            ' the user.
            If enumIntf Is Nothing Then

                WriteLog("Rendalor.Instrument.dll not found!  Please check Test Library path.", TraceEventType.Error)
                Exit Sub
            End If

            strConnInfo = ""
            arrUsbDevices(0) = ""
            ' For USB, the connection string is the last device entry whose text contains the
            ' entered serial, so a partial serial can match. If nothing matches, the user gets a
            ' message and the dialog is shown again.
            If enumIntf.Equals(GetInterfaceType("Usb")) Then

                InstrumentAdapter.FindInstrument(enumIntf, arrUsbDevices)

                Dim i As Integer

                For i = 0 To arrUsbDevices.Length - 1
                    If arrUsbDevices(i).Contains(strSerNum) Then
                        strConnInfo = arrUsbDevices(i)


                    End If
                Next

                If strConnInfo = "" Then

                    MsgBox("Serial Number given does not match any devices connected by USB. Please make sure the Serial Number entered is correct and that your DUT is connected properly!", MsgBoxStyle.Critical, "Serial Number does not match")
                    Continue While

                End If

            Else
                ' For other interfaces, the address comes from the main form, not the dialog, so
                ' an empty address ends the handler instead of re-prompting.
                If txtAddress.Text = "" Then

                    MsgBox("No Address was entered in the Address field of the Main Form. Please enter a valid Address before continuing", MsgBoxStyle.Critical, "No address")
                    Exit Sub

                Else

                    strConnInfo = txtAddress.Text
                    My.Settings.IPAddress = txtAddress.Text.Trim
                    If Object.Equals(enumIntf, GetInterfaceType("TcpipSocket")) Then
                        strConnInfo = txtAddress.Text.Trim & "::" & txtPort.Text.Trim
                        My.Settings.PortNumber = txtPort.Text.Trim
                    End If
                End If
            End If


            ' A failed connection ends the handler instead of repeating the dialog.
            If Not ReadDUTInfo(enumIntf, strConnInfo, oDgcInstrument) Then
                MsgBox("FAILED to connect to the DUT please make sure everything is connected properly and connection type and address are correct!", MsgBoxStyle.Critical, "No address")
                ReportError("FAILED to connect to the DUT please make sure everything is connected properly and connection type and address are correct!")
                Exit Sub
            End If

            ' Model and serial must both equal the device's values. Otherwise a message is shown
            ' and the loop repeats with the entries prefilled.
            If Not oDgcInstrument.ModelNumber = strModelNumber Then

                MsgBox("Model Number given does not match any devices connected. Please make sure the Model Number entered is correct and that your DUT is connected properly!", MsgBoxStyle.Critical, "Model Number does not match")

            ElseIf Not oDgcInstrument.SerialNumber = strSerNum Then

                MsgBox("Serial Number given does not match any devices connected. Please make sure the Serial Number entered is correct and that your DUT is connected properly!", MsgBoxStyle.Critical, "Serial Number does not match")

            Else

                Exit While

            End If

        End While


        ' The firmware check runs before any database write, so a rejected version leaves nothing
        ' recorded.
        If Not CheckSupportedFirmwareVer(oDgcInstrument.ModelNumber, oDgcInstrument.version) Then Exit Sub

        ' Create new calibration entry
        Dim dtCal As New DataTable
        Dim drCal As DataRow = dtCal.NewRow
        ' Options are read from the device once here and stored later on the pre-cal product.
        Dim strOptions As String = TidyOptionString(oDgcInstrument.GetOptionsThroughSubClass(My.Settings.DirTestLibrary))

        'Query the database for the ModelID
        If Not dbAdapter.GetModelID(intModelID, ModelDescriptionFromModelAndRevision(strModelNumber, strRevision)) Then
            ReportError("FAILED to get Model ID!")
            Exit Sub
        End If

        ' Get calibration ID from the database.
        If Not dbAdapter.GetActiveCalibrationID(intCalId, strSerNum, intModelID) Then
            ReportError("FAILED to get calibration ID!")
            Exit Sub
        End If

        ' A calibration is created only when none is active. When one exists, the user is sent to
        ' Open Cal and nothing is written.
        If intCalId = 0 Then 'If the calibration ID is 0 that means there are no calibrations with this model ID and serial number
            'So we create a new calibration as no calibration was found
            dbAdapter.GetTableColumnSchema(dtCal, "Calibrations")

            drCal(Adapter.Calibration.ModelID.ToString) = intModelID
            drCal(Adapter.Calibration.RendalorReference.ToString) = strRendalorRef
            drCal(Adapter.Calibration.Customer.ToString) = strCustomerName
            drCal(Adapter.Calibration.SerialNumber.ToString) = strSerNum
            drCal(Adapter.Calibration.CalStatus.ToString) = 1
            drCal(Adapter.Calibration.CalDate.ToString) = Date.Now()
            dtCal.Rows.Add(drCal)
            If Not dbAdapter.AddCalibration(dtCal) Then
                ReportError("FAILED to save calibration result!")
                Exit Sub
            End If

        Else


            MsgBox("There is already a calibration open for this unit. Please go to 'Open Cal' to continue testing this unit.", MsgBoxStyle.Critical, "Existing Cal Available")
            Exit Sub

        End If

        ' Create new Precal product entry
        Dim dtPrecal As New DataTable
        ' The pre-cal product is built the same way as in Start, and a failed schema read exits
        ' silently.
        If Not dbAdapter.GetTableColumnSchema(dtPrecal, "Products") Then Exit Sub
        Dim drPrecal As DataRow = dtPrecal.NewRow
        drPrecal.Item(Adapter.Product.ModelID.ToString) = intModelID
        drPrecal.Item(Adapter.Product.SerialNumber.ToString) = strSerNum
        drPrecal.Item(Adapter.Product.Options.ToString) = strOptions
        drPrecal.Item(Adapter.Product.FWVersion.ToString) = oDgcInstrument.Version
        drPrecal.Item(Adapter.Product.FirstPassYield.ToString) = True
        drPrecal.Item(Adapter.Product.ProductStatus.ToString) = Adapter.ProductStatus.PreCalibration
        dtPrecal.Rows.Add(drPrecal)
        If Not dbAdapter.AddProducts(dtPrecal) Then
            ReportError("FAILED to save product result!")
            Exit Sub
        End If

        ' Get the CalProductID
        If Not dbAdapter.GetProductID(intProdId, strSerNum, intModelID, Adapter.ProductStatus.PreCalibration) Then
            ' As in Start, the product ID and calibration ID are read back after the inserts so
            ' that PreCalProductID can link them.
            ReportError("FAILED to get product ID!")
            Exit Sub
        End If

        ' Get calibration ID from the database.
        If Not dbAdapter.GetActiveCalibrationID(intCalId, strSerNum, intModelID) Then
            ReportError("FAILED to get Calibration ID!")
            Exit Sub
        End If
        'Update the calibration record with the CalProductID
        If Not dbAdapter.SetCalibrationField(intCalId, Adapter.Calibration.PreCalProductID.ToString, intProdId) Then
            ReportError("FAILED to set Calibration field!")
            Exit Sub
        End If

        'Add DUT tab page to Main form
        Dim enumMode As Services.ProductionTestModeEnum = Services.ProductionTestModeEnum.TestProduction
        ' AddDUT receives the revision chosen in the dialog here, while Start passes Nothing.
        AddDUT(oDgcInstrument, enumMode, strRevision)

        Dim strInfo = String.Empty
        ' A serial that is not standard is only logged, and testing continues.
        If Not dbAdapter.IsExtSNStandard(oDgcInstrument.serialNumber()) Then
            Dim strMessage As String = String.Format("DUT S/N {1} is not standard, latest specifications will be used.  You can proceed with testing.", strModelNumber, oDgcInstrument.serialNumber())
            WriteLog(strMessage, TraceEventType.Information)
        End If

        ' The calibration toolstrip is enabled only once the product, calibration and tab all
        ' exist.
        CalibrationControlToolStrip.Enabled = True
        SetTrafficLightOff()

    End Sub

#End Region

End Class
