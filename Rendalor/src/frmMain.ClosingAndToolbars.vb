' Handles shutdown of the main form and its toolbar and menu actions. On close, it asks for
' confirmation while device tests run or a service session is open, aborts the running worker
' threads, then aborts the host and writes the closing log entries. The toolbar handlers switch
' the station mode, set up the address controls for the chosen interface, scan the USB bus, add a
' DUT by reading its identity and resolving its model revision from the database, reload a
' device's test list, and open the data and spec viewers. They share workerLookup, which holds one
' ExecutiveWorker per device tab keyed by tab page name, and appMode; the DEFAULT_TAB_PAGE_NAME
' page is a placeholder with no worker and is skipped or guarded everywhere.
Imports System.ServiceModel

Imports System.Data.SqlClient

Imports Rendalor.Services
Imports Rendalor.Instrument.MainSystem
Imports Rendalor.DatabaseLibrary

Imports System.IO.Ports

Imports DesignerIdentifiers
Imports Busylight


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Member Variables"

#End Region

#Region "Form Events"

    ''' <summary>
    ''' Runs before the form closes; setting e.Cancel keeps it open. When deviceCount is zero the
    ''' handler returns before any prompt, so even the Service-mode question below is skipped.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If deviceCount = 0 Then Exit Sub

        Dim workerThread As ExecutiveWorker
        Dim isThreadRunning As Boolean = False

        'see if any threads are running
        For Each workerThread In workerLookup.Values

            ' Only whether any worker is active matters, so the scan stops at the first active
            ' one.
            If IsThreadActive(workerThread.Task) Then
                isThreadRunning = True
                Exit For
            End If

        Next

        'we found an active thread, lets cancel the form closing
        If isThreadRunning Then

            ' No cancels the close. Yes aborts each worker that is still active, and the close
            ' goes on to FormClosed.
            If MsgBox("There are devices being tested. Are you sure you want to abort all testing" & ControlChars.NewLine _
                      & "and close device connections to exit?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Exit") = MsgBoxResult.No Then

                e.Cancel = True
                Exit Sub
            Else
                'abort all task that are runnign

                For Each workerThread In workerLookup.Values
                    If IsThreadActive(workerThread.Task) Then
                        workerThread.Task.Abort()
                    End If
                Next
            End If

        ElseIf appMode = ApplicationModeEnum.Service Then
            ' Reached only when no test is running, because in Service mode a verification session
            ' may still be open.
            If MsgBox("You have a verification session open. Are you sure you want to close all sessions and exit the program?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Exit") = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only after FormClosing allowed the close. host.Abort is wrapped so that a failure is
    ''' only logged, and the closing log lines and the busylight shutdown still run.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        WriteLog("Closing service", TraceEventType.Information)
        Try

            host.Abort()

        Catch ex As Exception
            WriteLog(ex.ToString, TraceEventType.Error)
        End Try

        WriteLog("Service is closed", TraceEventType.Information)

        WriteLog("*** LOG ENDING ***", TraceEventType.Information)
        ' The Stop event type with the application title marks the end of the log.
        WriteLog(My.Application.Info.Title, TraceEventType.Stop)

        ' busylight can be Nothing, so Terminate is called only when it exists.
        If Not busylight Is Nothing Then
            busylight.Terminate()
        End If
    End Sub



#End Region

#Region "Toolbar and Menu Event Handlers"

    ''' <summary>
    ''' Any click on the main menu turns the traffic light off before the item's own handler does
    ''' its work.
    ''' </summary>
    Private Sub MenuStrip_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuStrip.ItemClicked
        SetTrafficLightOff()
    End Sub

    ''' <summary>
    ''' Switches the station mode in a fixed order. It refuses in installed modes, ignores the
    ''' current mode and refuses while any worker is active. If sessions are open it confirms, then
    ''' removes every tab. Only after that is the new mode parsed, persisted and reloaded, and the
    ''' remaining pages get test lists for the new mode.
    ''' </summary>
    Private Sub StatusModeCombo_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles StatusModeCombo.DropDownItemClicked
        Dim ws As Dictionary(Of String, String)
        Dim worker As ExecutiveWorker
        Dim msg As String
        Dim result As MsgBoxResult
        Dim page As TabPage

        ' The drop-down is closed first so it is not left open behind the message boxes that may
        ' follow.
        StatusModeCombo.DropDown.Close()
        SetTrafficLightOff()

        ' For Customer, Open and Service installs the click is ignored without a message; only
        ' other install modes can change the mode.
        Select Case InstallMode()
            Case InstallModeEnum.Customer, InstallModeEnum.Open, InstallModeEnum.Service
                'installed version is fixed to service
                Exit Sub
        End Select


        ' The item text is compared with the enum name, and Enum.Parse below also relies on each
        ' item's text matching an ApplicationModeEnum member name exactly.
        If appMode.ToString = e.ClickedItem.Text Then
            Exit Sub
        Else

            If workerLookup IsNot Nothing Then

                For Each worker In workerLookup.Values

                    If IsThreadActive(worker.Task) Then
                        ' areWorkersActive is set as a shared flag, and the mode is left
                        ' unchanged.
                        areWorkersActive = True
                        ExecMsgBox("Application Mode can only be switched when no devices are being tested", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Application Mode Unchanged")
                        Exit Sub
                    End If
                Next
            End If

            If Not workerLookup Is Nothing Then

                If workerLookup.Count > 0 Then
                    ' Count counts every open session, idle or not. Answering No leaves the mode
                    ' unchanged.
                    result = ExecMsgBox("All device test sessions must be closed before the Application Mode is changed.  " & vbNewLine _
                                        & "Do you wish to close all test sessions?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Close All Test Sessions")

                    If result = MsgBoxResult.No Then
                        Exit Sub
                    Else
                        ' The message is chosen from the old mode, since appMode is not reassigned
                        ' until after the pages are removed.
                        If appMode = ApplicationModeEnum.Service Then
                            msg = "Calibration can not be closed while a test is running. Please abort test or allow it to complete before closing calibration."
                        Else
                            msg = "Device cannot be removed while test is running."
                        End If

                        ' RemoveDut is called once per page with that page made the selected tab,
                        ' passing False as its second argument; the Remove button passes True.
                        For Each page In tabDevices.TabPages
                            tabDevices.SelectedTab = page
                            RemoveDut(msg, False)
                        Next
                        CalibrationControlToolStrip.Enabled = False

                    End If
                End If
            End If

            ' Enum.Parse with these two arguments is case-sensitive and throws if the text names
            ' no member.
            appMode = CType(System.Enum.Parse(GetType(ApplicationModeEnum), e.ClickedItem.Text), ApplicationModeEnum)
            stnType = GetStationTypeFromAppMode(appMode)

            ' Only the StationMode key is written. My.Settings.Reload then rereads the stored
            ' settings, so the status text shows the value that was persisted.
            ws = New Dictionary(Of String, String)
            ws.Add("StationMode", appMode.ToString())

            frmConfigAppSettings.ChangeAppSetting(ws)

            My.Settings.Reload()
            StatusModeCombo.Text = "Mode:  " & My.Settings.StationMode.ToString
            SetStatusStripColor()

            ' Each page other than the placeholder holds a DeviceStatus control named like the
            ' page, and its test list is reloaded for the new mode.
            For Each page In tabDevices.TabPages
                If page.Name <> DEFAULT_TAB_PAGE_NAME Then
                    Dim dStat As DeviceStatus = CType(page.Controls(page.Name), DeviceStatus)
                    LoadTestList(dStat)
                End If
            Next

            SetupUserInterface()
        End If  'appMode is new   
    End Sub

    ''' <summary>
    ''' Sorts interfaces into three groups. Usb and UsbRaw show the device list and scan at once,
    ''' None clears and disables the address box, and any other interface takes a typed address. The
    ''' port fields appear only for TcpipSocket. ConnType is saved only after the interface
    ''' resolves.
    ''' </summary>
    Private Sub cmbInterface_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbInterface.SelectedIndexChanged
        ' Nothing here means the interface type could not be resolved, and the message below names
        ' Rendalor.Instrument.dll.
        Dim selInterface As [Enum] = GetInterfaceType(cmbInterface.Text)

        If selInterface Is Nothing Then
            WriteLog("Rendalor.Instrument.dll not found!  Please check Test Library path.", TraceEventType.Error)
            Exit Sub
        End If

        My.Settings.ConnType = cmbInterface.Text

        If selInterface.Equals(GetInterfaceType("Usb")) Or selInterface.Equals(GetInterfaceType("UsbRaw")) Then
            txtAddress.Enabled = False
            lblDUTAddress.Text = "DUT:"
            txtAddress.Visible = False
            cmbUSBDevice.Visible = True
            btnScanUSB.Visible = True
            If selInterface.Equals(GetInterfaceType("UsbRaw")) Then
                ScanUSBBus(True)
            Else
                ScanUSBBus(False)
            End If
        ElseIf selInterface.Equals(GetInterfaceType("None")) Then
            txtAddress.Text = String.Empty
            lblDUTAddress.Text = "Address:"
            txtAddress.Enabled = False
            txtAddress.Visible = True
            cmbUSBDevice.Visible = False
            btnScanUSB.Visible = False
        Else
            lblDUTAddress.Text = "Address:"
            txtAddress.Enabled = True
            txtAddress.Visible = True
            cmbUSBDevice.Visible = False
            btnScanUSB.Visible = False
        End If

        If selInterface.Equals(GetInterfaceType("TcpipSocket")) Then
            lblPort.Visible = True
            txtPort.Visible = True
        Else
            lblPort.Visible = False
            txtPort.Visible = False
        End If

        ' DoEvents lets the visibility changes paint before the handler returns.
        Cursor = Cursors.Default
        Application.DoEvents()
    End Sub

    Private Sub txtAddress_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAddress.KeyPress
        ' Allow hitting of return key to add DUT
        SetTrafficLightOff()
        ' Asc gives 13 for the Enter character, the same value as Keys.Enter, so Enter acts like
        ' the Add button except in Service mode.
        If Asc(e.KeyChar) = Keys.Enter And appMode <> ApplicationModeEnum.Service Then
            btnAddDUT_Click(sender, e)
        End If
    End Sub

    Private Sub btnScanUSB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScanUSB.Click
        'Scan for USB instruments connected to the computer
        'Find the correct instrument in the instrument library
        'Find installed instruments attached to the computer (USB only)

        If cmbInterface.Text.ToUpper = "USBRAW" Then
            ' ToUpper makes the check case-insensitive, so "UsbRaw" becomes "USBRAW" and triggers
            ' a raw scan.
            ScanUSBBus(True)
        Else
            ScanUSBBus(False)
        End If
    End Sub

    ''' <summary>
    ''' Clears the device list, then asks InstrumentAdapter.FindInstrument for addresses on the
    ''' selected USB interface. For each address it opens a session, runs the identity query and
    ''' adds a USBDevice entry holding the model and serial text and the address. Only one session
    ''' is open at a time: the previous one is closed before the next opens, and Finally closes the
    ''' last. Devices that fail the query are reported but not listed.
    ''' </summary>
    Private Sub ScanUSBBus(ByVal isUsbRaw As Boolean)
        ' The array is passed to FindInstrument, and afterwards its elements are treated as the
        ' found addresses; an empty first element means nothing was found.
        Dim viDevice(0) As String
        Dim selInterface As [Enum]
        Dim devModel As String = ""
        Dim idnResp As String

        cmbUSBDevice.Text = ""
        cmbUSBDevice.Items.Clear()

        If isUsbRaw Then
            ReportActivity("Searching for USB Raw devices... ", -1, "Black", False, True)
            selInterface = GetInterfaceType("UsbRaw")
        Else
            ReportActivity("Searching for USB devices... ", -1, "Black", False, True)
            selInterface = GetInterfaceType("Usb")
        End If
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        ' A False result means the search itself found nothing on the interface, which is reported
        ' as "None available".
        If InstrumentAdapter.FindInstrument(selInterface, viDevice) Then   'look for USB devices found on the bus 

            'was NOTHING found?
            If IsNothing(viDevice) Or viDevice(0) = "" Then
                ReportActivity("No VISA compliant USB device found!" & ControlChars.CrLf, -1, "Black", False, False)
            Else

                ReportActivity("Found " & viDevice.Length.ToString & " USB device(s):" & ControlChars.CrLf, -1, "Black", False, True)

                Dim dmm As Object = Nothing
                Dim address As String
                Dim usbDevice As USBDevice

                Try
                    'dig out the simulation psaInst from the instrument classes in the selected library
                    For Each address In viDevice
                        If Not dmm Is Nothing Then
                            dmm.CloseSession()
                            dmm = Nothing
                        End If
                        dmm = InstrumentAdapter.GetInstrumentObjectFromEnumString(selInterface, address)
                        If appMode = ApplicationModeEnum.Simulation Then
                            'Need to enable simulation mode when opening session so it doesn't try to connect
                            dmm.OpenSession(, True)
                        Else
                            dmm.OpenSession(5000, , False)
                        End If

                        Try

                            idnResp = ""
                            dmm.IdentityQuery(idnResp)
                            ' An empty reply is handled like a thrown exception: it is reported,
                            ' the device is not listed, and Exit Try skips ahead to DoEvents.
                            If String.IsNullOrEmpty(idnResp) Then
                                ReportActivity(vbTab & vbTab & "Device at USB Address " & address & " is connected but did not respond to *IDN? query" & vbNewLine, -1, "Black", False, False)
                                Exit Try
                            End If

                            ' The entry text joins model and serial, so model "M1" with serial
                            ' "123" shows as "M1 (S/N: 123)". The combo text follows the last
                            ' device added.
                            devModel = dmm.ModelNumber & " (S/N: " & dmm.SerialNumber & ")"
                            usbDevice = New USBDevice
                            usbDevice.Text = devModel
                            usbDevice.Address = address
                            cmbUSBDevice.Items.Add(usbDevice)
                            cmbUSBDevice.Text = usbDevice.Text
                            usbDevice = Nothing

                            ReportActivity(vbTab & vbTab & dmm.Manufacturer & " " & devModel & vbNewLine, -1, "Black", False, False)

                        Catch ex As Exception
                            'device connected to the bus, but is not responding
                            ReportActivity(vbTab & vbTab & "Device at USB Address " & address & " is connected but did not respond to *IDN? query" & vbNewLine, -1, "Black", False, False)
                        End Try

                        Application.DoEvents()
                    Next

                    ReportActivity(vbNewLine, -1, "Black", False, False)
                Catch ex As Exception
                    Me.Cursor = Cursors.Default
                    ReportError(ex.Message)
                    ExecMsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "USB Instrument Error")
                    Exit Sub
                Finally
                    If Not dmm Is Nothing Then
                        dmm.CloseSession()
                    End If
                    Me.Cursor = Cursors.Default
                    dmm = Nothing
                End Try
            End If
        Else
            ReportActivity("None available", -1, "Black", False, False)
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds the device address for the selected interface, reads the DUT's identity, keeps only
    ''' the product-model rows matching its model, and picks a revision. The shipped check then sets
    ''' the test mode before AddDUT. Remove and Reload are disabled while this runs and re-enabled
    ''' on every path that returns after they were disabled.
    ''' </summary>
    Private Sub btnAddDUT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDUT.Click

        SetTrafficLightOff()

        Dim address As String
        Dim tempMdlRev As String
        Dim selInterface As [Enum] = GetInterfaceType(cmbInterface.Text)

        If selInterface Is Nothing Then
            ReportActivity("Rendalor.Instrument.dll not found!  Please check Test Library path.", -1, "Black", True, True)
            WriteLog("Rendalor.Instrument.dll not found!  Please check Test Library path.", TraceEventType.Error)
            Exit Sub
        End If

        Try

            SetTrafficLightOff()

            'create the device address string for internet address or usb serial number
            If selInterface.Equals(GetInterfaceType("Usb")) Or selInterface.Equals(GetInterfaceType("UsbRaw")) Then

                If cmbUSBDevice.Text.Trim = "" Then
                    MsgBox("Please select a USB device from the drop down list!", MsgBoxStyle.Exclamation, "Add DUT")
                    Exit Sub
                Else
                    ' SelectedItem is a USBDevice added by ScanUSBBus, and its Address is the one
                    ' found on the bus.
                    address = cmbUSBDevice.SelectedItem.Address  'serial number
                End If
            ElseIf selInterface.Equals(GetInterfaceType("None")) Then
                ' With no interface, the Production menu handler is used instead of connecting to
                ' an address.
                ProductionToolStripMenuItem_Click(sender, e)
                Exit Sub
            Else
                address = txtAddress.Text.Trim    'IP address
                My.Settings.IPAddress = txtAddress.Text.Trim

                If selInterface.Equals(GetInterfaceType("TcpipSocket")) Then
                    ' Socket addresses carry the port after a double colon, so address "abc" with
                    ' port "5025" becomes "abc::5025".
                    address += "::" & txtPort.Text.Trim   'add port number for socket interface
                    My.Settings.PortNumber = txtPort.Text.Trim
                End If
            End If

            Cursor = Cursors.WaitCursor
            btnRemoveDUT.Enabled = False
            btnReload.Enabled = False

            Dim dmm As Object = Nothing

            ' ReadDUTInfo fills dmm with the connected instrument object; False means the DUT did
            ' not answer at the address.
            If ReadDUTInfo(selInterface, address, dmm) Then

                Dim dt As DataTable = New DataTable

                dbAdapter.GetProductModels(dt)

                'remove unused rows
                Dim drProductModel As DataRow
                ' Rows are walked from the end so that removing one does not shift rows not yet
                ' visited. A row is kept when its ModelDescription equals the model ignoring case
                ' or starts with the model plus "_rev", so model "M1" keeps "M1" and "m1_rev2" but
                ' drops "M10".
                Dim i = dt.Rows.Count
                While i > 0
                    i -= 1
                    drProductModel = dt.Rows(i)

                    'If devices is simulator make sure its not the rev version
                    If (String.Compare(CType(drProductModel("ModelDescription"), String), dmm.ModelNumber, True) <> 0) And (Not CType(drProductModel("ModelDescription"), String).StartsWith(dmm.ModelNumber & "_rev", StringComparison.CurrentCultureIgnoreCase)) Then
                        dt.Rows.Remove(drProductModel)
                    End If
                End While


                tempMdlRev = ""

                ' A revision is only needed when more than one model row matches. tempMdlRev
                ' starts from the last row's revision and is raised to the largest numeric value;
                ' blank revisions are skipped. For "3" and "10", integer comparison picks 10 where
                ' text order would pick 3.
                If dt.Rows.Count > 1 Then
                    AddRevisionColumnToModelsDataTable(dt, 2)
                    tempMdlRev = dt.Rows(dt.Rows.Count - 1)("Revision")

                    Try
                        For Each r As DataRow In dt.Rows
                            If Convert.ToString(r("Revision")).Length > 0 Then
                                If String.IsNullOrEmpty(tempMdlRev) OrElse Convert.ToInt32(tempMdlRev) < Convert.ToInt32(r("Revision")) Then
                                    tempMdlRev = r("Revision")
                                End If
                            End If
                        Next
                    Catch ex As Exception
                        ' If any revision is not numeric, the last row's revision is used instead.
                        tempMdlRev = dt.Rows(dt.Rows.Count - 1)("Revision")
                    End Try


                End If

                Dim testMode As ProductionTestModeEnum
                ' A unit already shipped needs confirmation and is tested as a return, and No
                ' restores the buttons and adds nothing. Any other unit is tested as production.
                If IsUnitShipped(ModelDescriptionFromModelAndRevision(dmm.ModelNumber, tempMdlRev), dmm.SerialNumber) Then
                    Dim modify As MsgBoxResult = MsgBox("This unit has been shipped.  Do you want to re-test this unit?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, dmm.ModelNumber & " S/N: " & dmm.SerialNumber)
                    If modify = MsgBoxResult.No Then
                        btnRemoveDUT.Enabled = True
                        btnReload.Enabled = True
                        Cursor = Cursors.Default
                        Exit Sub
                    End If

                    testMode = ProductionTestModeEnum.TestReturn
                Else
                    testMode = ProductionTestModeEnum.TestProduction
                End If

                ' Ask user to select from different revision levels
                If dt.Rows.Count > 1 Then
                    'dev/testing
                    If isDebugMode Then
                        ' In debug mode the user picks the revision in frmAddDUT; if the dialog is
                        ' not confirmed, no DUT is added, but the test buttons below are still
                        ' set. Outside debug mode the highest revision found above is used.
                        Dim frmSel As New frmAddDUT(dbAdapter)
                        With frmSel
                            .dgvModelNumber.DataSource = dt.DefaultView
                            .dgvModelNumber.Columns("ModelID").Visible = False
                            .cmbInterface.Enabled = False
                            .txtAddress.Text = ""
                            .txtAddress.Enabled = False
                            .txtPort.Text = ""
                            .txtPort.Enabled = False
                            .cmbSN.Text = dmm.SerialNumber
                            .cmbSN.Enabled = False
                            If .ShowDialog() = DialogResult.OK Then
                                AddDUT(dmm, testMode, .modelRevision)
                            End If
                        End With
                    Else
                        AddDUT(dmm, testMode, tempMdlRev)
                    End If

                Else
                    ' A single matching row needs no revision, so Nothing is passed.
                    AddDUT(dmm, testMode, Nothing)
                End If


                SetTestControlButtons(True, False, False)
            Else 'no response at address

                MsgBox("Failed to open " & selInterface.ToString & " connection with DUT!" & vbNewLine _
                       & "Make sure device is switched on and connected to the PC." _
                       & vbNewLine & vbNewLine & "Note: For USB devices, please wait for the driver to load.", MsgBoxStyle.Information, "Unable to Connect to DUT")

                SetTestControlButtons(False, False, False)
            End If

            btnRemoveDUT.Enabled = True
            btnReload.Enabled = True
            Cursor = Cursors.Default

        Catch ex As Exception
            ' Restores the same button and cursor state as the normal path, and also logs the full
            ' exception.
            btnRemoveDUT.Enabled = True
            btnReload.Enabled = True
            Cursor = Cursors.Default
            WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Failed to open " & selInterface.ToString & " connection with DUT!" & vbNewLine _
                   & "Make sure device is switched on and connected to the PC." _
                   & vbNewLine & vbNewLine & "Note: For USB devices, please wait for the driver to load." _
                   & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Information, "Unable to Connect to DUT")

            SetTestControlButtons(False, False, False)
        End Try


    End Sub

    Private Sub btnRemoveDUT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveDUT.Click
        ' The Remove button passes True as RemoveDut's second argument, unlike the mode switch,
        ' which passes False.
        RemoveDut("Device cannot be removed while test is running.", True)
    End Sub

    Private Sub btnReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReload.Click
        SetTrafficLightOff()

        Dim pageName As String = tabDevices.SelectedTab.Name

        ' Unnamed pages and the placeholder page have no worker, so nothing is reloaded for them.
        If String.IsNullOrEmpty(pageName) Or pageName = DEFAULT_TAB_PAGE_NAME Then Exit Sub

        ' workerLookup is keyed by tab page name, so each named device page must have a worker
        ' entry.
        Dim worker As ExecutiveWorker = workerLookup(pageName)

        If IsThreadActive(worker.Task) = True Then

            MsgBox("Test list cannot be reloaded while test is running.", MsgBoxStyle.Exclamation, "Device Under Test")

        Else
            Cursor = Cursors.WaitCursor
            btnRemoveDUT.Enabled = False
            btnReload.Enabled = False

            Dim idx As Integer = tabDevices.SelectedIndex
            Dim nm As String = tabDevices.TabPages(idx).Name
            If nm <> "" And nm <> DEFAULT_TAB_PAGE_NAME Then
                ' The page's DeviceStatus control has the same name as the page, so it is looked
                ' up by that name.
                Dim dStat As DeviceStatus = CType(tabDevices.TabPages(idx).Controls(nm), DeviceStatus)
                LoadTestList(dStat)
            End If

            SetTestControlButtons(True, False, False)
            btnRemoveDUT.Enabled = True
            btnReload.Enabled = True
            Cursor = Cursors.Default
        End If
    End Sub

    Private Sub btnViewData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewData.Click

        Dim dbView As frmDataViewer

        Dim pageName As String = tabDevices.SelectedTab.Name

        ' AndAlso keeps workerLookup from being indexed for the placeholder page. Only a page with
        ' a DUT opens the viewer filtered to its model, serial number and the product status its
        ' results are saved under (Engineering in Engineering mode, otherwise Production).
        If pageName <> DEFAULT_TAB_PAGE_NAME AndAlso workerLookup(pageName).DUT IsNot Nothing Then
            dbView = New frmDataViewer(dbAdapter, workerLookup(pageName).DUT.ModelNumber, workerLookup(pageName).DUT.SerialNumber, If(appMode = ApplicationModeEnum.Engineering, "Engineering", "Production"))
        Else
            dbView = New frmDataViewer(dbAdapter)
        End If

        dbView.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        dbView.Dispose()
    End Sub

    Private Sub btnViewSpecs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewSpecs.Click
        Dim specView As frmSpecsViewer
        Dim pageName As String = tabDevices.SelectedTab.Name

        ' OrElse keeps workerLookup from being indexed for the placeholder page; only a page with
        ' a DUT opens the specs filtered to its model.
        If pageName = DEFAULT_TAB_PAGE_NAME OrElse workerLookup(pageName).DUT Is Nothing Then
            specView = New frmSpecsViewer(dbAdapter)
        Else
            specView = New frmSpecsViewer(dbAdapter, workerLookup(pageName).DUT.ModelNumber)
        End If

        specView.ShowDialog()
        specView.Dispose()
    End Sub

#End Region

End Class
