' Handles the main form's menu commands and reads the network-wide configuration file, including
' the plugin menus it defines. Most menu handlers open a modal dialog, copy its values once it
' returns OK, and then call the database adapter, the test executive or a report builder. The
' Production path takes model, serial and interface from the add dialog, chooses return or
' production testing, resolves a USB address when needed, and passes a new instrument object to
' AddDUT. ReadGlobalSettings seeds a two-level dictionary that ReadXMLFile fills from the XML
' file, and then copies selected values into application settings. A PLUGIN element met during
' that read builds extra menus through ProcessPlugIn and the recursive ProcessNode, and the
' plugInMenusLoaded flag keeps them from being built twice.
Imports System.IO
Imports System.Xml
Imports Rendalor.DatabaseLibrary
Imports Rendalor.DatabaseLibrary.Adapter

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Class Data Members"

    ' The default name of the a new tabpage...this will be changed after the device scan

    ' Set once the plugin menu items have been added, so they are added only once
    Private plugInMenusLoaded As Boolean = False

#End Region

#Region "Async Worker Helper Functions"

#End Region

#Region "Menu Events"
    ''' <summary>
    ''' Adds one device under test. The model list comes from the database, the interface and port
    ''' come from saved settings, and the address is prefilled from the main form. The dialog's
    ''' results then decide the test mode and the address the instrument object is created with.
    ''' </summary>
    Private Sub ProductionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProductionToolStripMenuItem.Click
        Dim model As New DataTable()
        Dim retval As Boolean
        Dim modelNumber As String
        Dim serialNumber As String
        Dim interfaceType As System.Enum
        Dim address As String

        ' If GetProductModels returns False the dialog is never shown.
        retval = dbAdapter.GetProductModels(model)
        If retval = False Then
            MsgBox("Failed to get Model list from Product table!", vbCritical + vbOKOnly, "Error")
            Exit Sub
        End If
        ' The revision column is added before the table is bound, so the grid shows it along with
        ' the model rows; the ModelID column stays bound but is hidden.
        AddRevisionColumnToModelsDataTable(model, 2)

        Dim frmAdd As New frmAddDUT(dbAdapter)

        frmAdd.dgvModelNumber.DataSource = model.DefaultView
        frmAdd.dgvModelNumber.Columns("ModelID").Visible = False

        '- Get the saved Interface and auto set the combobox control when adding a new DUT
        frmAdd.cmbInterface.Items.AddRange(My.Settings.CommInterface.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries))
        ' The interface list is split from a comma-separated setting with empty entries dropped,
        ' so "Usb,,Gpib" gives two items. The saved connection type is then set as the combo text.
        frmAdd.cmbInterface.Text = My.Settings.ConnType
        frmAdd.txtPort.Text = My.Settings.PortNumber
        If String.IsNullOrEmpty(txtAddress.Text) = False Then
            ' The main form's address is copied only when it is non-empty; otherwise the dialog
            ' keeps its own default.
            frmAdd.txtAddress.Text = txtAddress.Text
        End If

        '- Show the frmAddDUT to user and wait for return value
        If frmAdd.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub

        ' These fields are read only after the dialog was not cancelled, so they hold the user's
        ' confirmed choices.
        modelNumber = frmAdd.modelNumber
        serialNumber = frmAdd.serialNumber
        interfaceType = frmAdd.interfaceType
        address = frmAdd.address

        ' A Nothing interface type is treated as the instrument library being unavailable; the
        ' error is logged and no device is added.
        If interfaceType Is Nothing Then
            WriteLog("Rendalor.Instrument.dll not found!  Please check Test Library path.", TraceEventType.Error)
            Exit Sub
        End If

        ' Check if it's TestReturn or Production
        Dim testMode As Services.ProductionTestModeEnum
        ' Shipped status is looked up by the model description built from model number and
        ' revision, together with the serial. A shipped unit needs a Yes to continue, and it is
        ' then tested as a return; any other unit is tested as production.
        If testExecutive.IsUnitShipped(ModelDescriptionFromModelAndRevision(modelNumber, frmAdd.modelRevision), serialNumber) Then
            Dim ans As MsgBoxResult = MsgBox("This unit has been shipped.  Do you want to re-test this unit?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, modelNumber & " S/N: " & serialNumber)
            If ans = MsgBoxResult.No Then Exit Sub
            testMode = Services.ProductionTestModeEnum.TestReturn
        Else
            testMode = Services.ProductionTestModeEnum.TestProduction
        End If

        '- For USB devices, first make sure that it presents itself as a USB interface.  
        '   Choose one that is available, otherwise display a popup message and do not continue
        If interfaceType.Equals(GetInterfaceType("Usb")) Or
            interfaceType.Equals(GetInterfaceType("UsbRaw")) Then

            ' A one-element array is passed to FindInstrument. On success its first entry replaces
            ' whatever address was typed, so USB devices always use the discovered address. VB's
            ' Or evaluates both GetInterfaceType calls.
            Dim addresses() As String = New String(0) {}
            If (InstrumentAdapter.FindInstrument(interfaceType, addresses)) Then
                address = addresses(0)
            Else
                MsgBox("Failed to open USB connection with DUT!" + vbNewLine +
                       "Make sure device is switched on and connected to the PC." + vbNewLine +
                       vbNewLine +
                       "Note: For USB devices, please wait for the driver to load.", vbInformation + vbOKOnly, "Unable to Connect to DUT")
                Exit Sub
            End If
        End If

        ' The instrument is typed as Object, so the ModelNumber and SerialNumber assignments below
        ' are resolved at run time against whatever type the adapter returned.
        Dim anInstrument As Object = InstrumentAdapter.GetInstrumentObjectFromEnumString(interfaceType, address)

        '- Set attributes of Instrument object and add to the UUT tree and collections
        anInstrument.ModelNumber = modelNumber
        anInstrument.SerialNumber = serialNumber

        ' The chosen test mode and the revision from the dialog travel with the instrument into
        ' AddDUT.
        AddDUT(anInstrument, testMode, frmAdd.modelRevision)
    End Sub

    ''' <summary>
    ''' The ship utility gets the shared database adapter and runs modally; its result is not used.
    ''' </summary>
    Private Sub ShipUtilityToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShipUtilityToolStripMenuItem.Click
        Dim frmShip As New frmShipUtility(dbAdapter)
        frmShip.ShowDialog()
    End Sub

    ''' <summary>
    ''' Only an OK from the asset utility clears the station assets. The clear runs under
    ''' stationMgrLock, so other code holding that lock never sees it half done. The bus is then
    ''' rescanned and each device tab's test list is reloaded. This relies on every non-default tab
    ''' name also keying a DeviceStatus control on that tab and an entry in workerLookup.
    ''' </summary>
    Private Sub AssetUtilityToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetUtilityToolStripMenuItem.Click
        Dim assetFrm As New frmAssetUtility

        If assetFrm.ShowDialog = DialogResult.OK Then
            SyncLock stationMgrLock
                WriteLog("'stationMgrLock' for Clear Station Assets", TraceEventType.Information)
                stationMgr.ClearStationAssets()
            End SyncLock

            ScanGPIBBus()

            For Each atestpage As TabPage In tabDevices.TabPages
                If Not atestpage.Name = DEFAULT_TAB_PAGE_NAME Then

                    Dim dev As DeviceStatus = CType(atestpage.Controls.Item(atestpage.Name), DeviceStatus)

                    Dim worker As ExecutiveWorker = workerLookup.Item(atestpage.Name)

                    ' Check if test is running...instrument is busy
                    If Not IsThreadActive(worker.Task) Then
                        ' Tabs whose worker task is still running keep their current test list, so
                        ' a test in progress is not disturbed.
                        LoadTestList(dev)
                    End If
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' SynchronizeCharacterizationData runs after the dialog closes, whatever the dialog returned.
    ''' </summary>
    Private Sub CharUtilityToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CharUtilityToolStripMenuItem.Click
        Dim charFrm As New frmCharacterizationUtility(dbAdapter, stationMgr)
        charFrm.ShowDialog()
        frmCharacterizationUtility.SynchronizeCharacterizationData()
    End Sub

    Private Sub ManufacturingTestReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManufacturingTestReportToolStripMenuItem.Click
        ' Both report menus share one generator, and the product status picks between production
        ' and shipped units.
        GenerateManufacturingTestReport(ProductStatus.Production)
    End Sub

    Private Sub ShippedTestReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShippedTestReportToolStripMenuItem.Click
        GenerateManufacturingTestReport(ProductStatus.Shipped)
    End Sub

    ''' <summary>
    ''' Builds a test time report for the checked models. The filter reads: ProductionTest = 1, then
    ''' the models joined by OR inside parentheses, then an inclusive ShippedDate range. Single
    ''' quotes in values are doubled. Nothing runs unless the dialog returns OK with at least one
    ''' model checked.
    ''' </summary>
    Private Sub TestTimeReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestTimeReportToolStripMenuItem.Click
        'Prompt for some filter options
        Dim SQLServerName As String = My.Settings.SQLServerName
        Dim DatabaseName As String = GetDatabaseNameFromSettings()
        Dim report As New ReportManager(SQLServerName, DatabaseName, dbAdapter)
        Dim SQLWhere As String
        Dim dateFrom As String
        Dim dateTo As String

        ' Get Model Type
        Dim frmTestTime As New frmSelectTestTimeReportParam(dbAdapter)
        Dim retval As DialogResult = frmTestTime.ShowDialog()
        If (retval = Windows.Forms.DialogResult.OK) And (frmTestTime.chkListModel.CheckedItems.Count > 0) Then
            ' Get Selected Items in the checked list box
            Dim checkedItems(frmTestTime.chkListModel.CheckedItems.Count - 1) As String
            frmTestTime.chkListModel.CheckedItems.CopyTo(checkedItems, 0)

            ' For checked models A and B the loop yields "ProductionTest = 1 AND (ModelDescription
            ' = 'A' OR ModelDescription = 'B' OR ", and the trim and close below produce "...=
            ' 'B')".
            SQLWhere = "ProductionTest = 1 AND ("
            For Each model As String In checkedItems
                SQLWhere += "ModelDescription = '" & model.Replace("'", "''") & "' OR "
            Next
            ' Mid keeps the first Length - 4 characters, which drops exactly the four-character "
            ' OR " left after the last model.
            SQLWhere = Mid(SQLWhere, 1, SQLWhere.Length - 4) ' Remove the last " OR " from the string
            SQLWhere &= ")"

            ' The start and end dates as the pickers show them (short format); a closed dialog's picker Text is empty under Mono
            dateFrom = frmTestTime.dateFrom.Value.ToShortDateString()
            dateTo = frmTestTime.dateTo.Value.ToShortDateString()
            ' Both bounds are inclusive, and the dates are compared in the current culture's short
            ' date format as produced above.
            SQLWhere += " AND ShippedDate >= '" & dateFrom.Replace("'", "''") & "' AND ShippedDate <= '" & dateTo.Replace("'", "''") & "'"
            ' The dialog is disposed on both paths, and only after its checked items and dates
            ' have been copied out.
            frmTestTime.Dispose()
        Else
            frmTestTime.Dispose()
            Exit Sub
        End If

        Try
            ' Set the cursor to hour glass...this may take a while.
            Me.Cursor = Cursors.WaitCursor
            ' The status line is posted and DoEvents lets it and the wait cursor paint before the
            ' query blocks the UI thread.
            ReportActivity("Loading Test Time Report... ", -1, "Black", False, True)
            Application.DoEvents()

            ' Code to get the time duration for each test
            Dim testTime As New DataTable("TestTime")
            ' GetTestTime fills testTime using the built filter. The report is created from that
            ' table and the same date strings, so the report shows the range that was queried.
            Dim retParams As Object = dbAdapter.GetTestTime(testTime, SQLWhere)
            Dim rptTestTime As CrystalDecisions.CrystalReports.Engine.ReportDocument = report.CreateTestTimeReport(testTime, dateFrom, dateTo)

            Dim reportviewer As New frmReportViewer(rptTestTime)
            reportviewer.Text = "Test Time Report"
            ' The viewer is shown modeless, so this handler returns while the report stays open.
            reportviewer.Show()
        Catch ex As Exception
            WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", vbOKOnly + MsgBoxStyle.Critical, "Rendalor Test Executive")
        Finally
            ' The Finally block restores the cursor and closes the status line whether the report
            ' succeeded or failed.
            report = Nothing
            ' Set the cursor back to default
            Me.Cursor = Cursors.Default
            ReportActivity("Done" & vbCrLf, -1, "Black", False, False)
            Application.DoEvents()
        End Try
    End Sub


    ''' <summary>
    ''' Generates the Option 99 report for one model and serial. The report file comes from the
    ''' model's Option99ReportFileName. The default constant is used when the lookup fails, returns
    ''' no rows, or the field is DBNull.
    ''' </summary>
    Private Sub CustomerTestReportOption99ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustomerTestReportOption99ToolStripMenuItem.Click
        Dim frmSelectModel As New frmSelectModelSerialNumber(dbAdapter, True, True)
        frmSelectModel.Text = "Option 99 Report"

        Dim modelNumber As String
        Dim serialNumber As String

        If frmSelectModel.ShowDialog() = Windows.Forms.DialogResult.OK Then
            modelNumber = frmSelectModel.cmbModel.Text
            serialNumber = frmSelectModel.cmbSN.Text
            ' Convert.ToInt32 rounds the spin box's Decimal value to the nearest integer, with
            ' halves going to the even number.
            Dim startPageSpinBox As Integer = Convert.ToInt32(frmSelectModel.reportStartPage.Value)
            ' Model, serial and start page are copied before Dispose, because the form's controls
            ' cannot be relied on afterwards.
            frmSelectModel.Dispose()

            Dim rptFileName As String
            Dim result As Boolean
            Dim reportRow As New DataTable
            result = dbAdapter.GetReportsFileName(reportRow, modelNumber)

            ' AndAlso short-circuits, so Rows(0) is touched only when the lookup succeeded and
            ' returned at least one row.
            If result = True AndAlso reportRow.Rows.Count <> 0 AndAlso Not IsDBNull(reportRow.Rows(0)("Option99ReportFileName")) Then
                rptFileName = CStr(reportRow.Rows(0)("Option99ReportFileName"))
            Else
                rptFileName = DEFAULT_OPTION99_NO_UNCERTAINTY_REPORT
            End If

            GenerateTestReport(modelNumber, serialNumber, "Option 99 Report", rptFileName, startPageSpinBox)
        Else
            frmSelectModel.Dispose()
        End If

    End Sub

#End Region

#Region "Class Methods"

    ''' <summary>
    ''' Mirrors the Option 99 handler but reads Option97ReportFileName, and its fallback is a fixed
    ''' file name rather than a constant.
    ''' </summary>
    Private Sub AccreditedCalTestReportOption97ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AccreditedCalTestReportOption97ToolStripMenuItem.Click
        Dim frmSelectModel As New frmSelectModelSerialNumber(dbAdapter, True, True)
        frmSelectModel.Text = "Option 97 Report"

        Dim modelNumber As String
        Dim serialNumber As String

        If frmSelectModel.ShowDialog() = Windows.Forms.DialogResult.OK Then
            modelNumber = frmSelectModel.cmbModel.Text
            serialNumber = frmSelectModel.cmbSN.Text
            Dim startPageSpinBox As Integer = Convert.ToInt32(frmSelectModel.reportStartPage.Value)
            frmSelectModel.Dispose()

            Dim rptFileName As String
            Dim result As Boolean
            Dim reportRow As New DataTable
            result = dbAdapter.GetReportsFileName(reportRow, modelNumber)

            If result = True AndAlso reportRow.Rows.Count <> 0 AndAlso Not IsDBNull(reportRow.Rows(0)("Option97ReportFileName")) Then
                rptFileName = CStr(reportRow.Rows(0)("Option97ReportFileName"))
            Else
                rptFileName = "Option99And97Report_Uncertainty.rpt"
            End If

            GenerateTestReport(modelNumber, serialNumber, "Option 97 Report", rptFileName, startPageSpinBox)
        Else
            frmSelectModel.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Refreshes areWorkersActive just before the Tools menu opens. While any worker is active,
    ''' Options and the bus scan are disabled, so settings and bus assets cannot change under a
    ''' running test.
    ''' </summary>
    Private Sub ToolsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolsToolStripMenuItem.Click
        ' Updating the UI with the proper thread before invoking event
        ' (synchronizes UI with dummy thread)
        CheckIfThreadsRunning(Nothing)

        OptionsToolStripMenuItem.Enabled = Not areWorkersActive
        ScanGPIBBusToolStripMenuItem.Enabled = Not areWorkersActive
    End Sub

    ''' <summary>
    ''' Applies the options dialog. The three database settings are captured before the dialog opens
    ''' so that a change can be detected afterwards. Cancel leaves everything as it was. After OK,
    ''' settings are reloaded, the updater may run, and a database change resets the backup marker,
    ''' reinitializes the adapter and starts a background copy.
    ''' </summary>
    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        Dim IsSQLAdapterBefore As Boolean = My.Settings.IsSQLAdapter
        Dim SQLServerNameBefore As String = My.Settings.SQLServerName
        Dim DatabaseNameBefore As String = GetDatabaseNameFromSettings()

        Dim configure As New frmConfigAppSettings()

        configure.chkContinueOnFailure.Checked = My.Settings.ContinueOnFailure

        Dim rtnVal As DialogResult = configure.ShowDialog

        If rtnVal <> Windows.Forms.DialogResult.OK Then Exit Sub

        ' Reload discards in-memory setting values and re-reads the stored ones, so the
        ' comparisons below see what the dialog persisted.
        My.Settings.Reload()

        ' Update the software if necessary.
        If (My.Settings.RunAppUpdater = True) Then
            If testLibUpdater IsNot Nothing Then
                ' Any running library-update loop is stopped before updatedllSparkle starts a new
                ' one.
                testLibUpdater.StopLoop()
            End If
            updatedllSparkle()
        End If

        '- Only delete the File if the Adapter setting has been changed!
        ' If user switches or changes the internal database, the db file name will also change
        If Not (IsSQLAdapterBefore = My.Settings.IsSQLAdapter) Or
            Not (SQLServerNameBefore = My.Settings.SQLServerName) Or
                Not (DatabaseNameBefore = GetDatabaseNameFromSettings) Then

            '- Delete the backup file when changing network settings!
            Dim backupDateFile As String = GetBackupDatePath()
            Try
                ' A failed delete only shows a message; the adapter is still reinitialized.
                If System.IO.File.Exists(backupDateFile) Then
                    File.Delete(backupDateFile)
                End If
            Catch ex As Exception
                MsgBox("Unable to delete file: " & backupDateFile, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Contact Support Group")
            End Try

            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()
            ' The copy thread starts only if the new adapter initialized, and it receives
            ' dbAdapter as its start argument.
            If InitializeAdapter() = True Then
                Dim thread As New Threading.Thread(AddressOf BkupLocalToDbThread)

                '- The thread to copy the DB in the background will run at a low priority...
                thread.SetApartmentState(Threading.ApartmentState.STA)
                ' A background thread does not keep the process alive at exit; with lowest
                ' priority the copy yields to UI and test work.
                thread.IsBackground = True
                thread.Priority = Threading.ThreadPriority.Lowest

                '- Kick off the thread here
                thread.Start(dbAdapter)
            End If
            Me.Cursor = Cursors.Default
            Application.DoEvents()
        End If
        ' SetupUserInterface runs after every OK, whether or not the database settings changed.
        SetupUserInterface()

    End Sub

    Private Sub ScanGPIBBusToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanGPIBBusToolStripMenuItem.Click
        ' Same scan used after the asset utility clears station assets.
        ScanGPIBBus()
    End Sub

    Private Sub AboutRendalorTestExecutiveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutRendalorTestExecutiveToolStripMenuItem.Click
        ' Uses the form's default instance, shown modally.
        frmAbout.ShowDialog()
    End Sub

#End Region

#Region "Global Settings"
    ''' <summary>
    ''' Runs only when UseNetwork is set and the global XML file exists. Values from LOCATION and
    ''' APP_UPDATER are copied into settings under new names; the CONNECTION_STRING group is read
    ''' but not copied. An attribute absent from the file is written as Nothing.
    ''' </summary>
    Private Sub ReadGlobalSettings()
        If My.Settings.UseNetwork = False Then Exit Sub

        WriteLog("Reading Global settings", TraceEventType.Information)
        '- First check if global settings XML file is accessible
        If System.IO.File.Exists(My.Settings.GlobalXML) = False Then Exit Sub

        '- Try to read the arguments in the Global Settings XML file
        Dim configTree As New Dictionary(Of String, Dictionary(Of String, String))
        ' The tree must be seeded first, because ReadXMLFile reads only the elements and
        ' attributes already present as keys.
        InitializeGlobalConfigTree(configTree)

        If ReadXMLFile(My.Settings.GlobalXML, configTree) = False Then
            Exit Sub
        End If
        Dim KeyValueChanged As New Dictionary(Of String, String)
        ' Direct indexing cannot miss a key, since every key used here was seeded above; only the
        ' values may be Nothing.
        KeyValueChanged.Add("DirAllAssets", configTree("LOCATION")("NETWORK_ASSET_DB_DIRECTORY"))
        KeyValueChanged.Add("DirFirmwareInfo", configTree("LOCATION")("FIRMWARE_PACKAGE_DB_DIRECTORY"))
        KeyValueChanged.Add("DirReportTemplate", configTree("LOCATION")("REPORT_TEMPLATE_DIRECTORY"))
        KeyValueChanged.Add("DirInstallers", configTree("LOCATION")("INSTALLER_DIRECTORY"))
        KeyValueChanged.Add("DirLicense", configTree("LOCATION")("LICENSE_DIRECTORY"))
        '-Add Application Updater parameters:
        KeyValueChanged.Add("ATEVersionInfo", configTree("APP_UPDATER")("ATE_VERSIONINFO"))
        KeyValueChanged.Add("AppUpdateCheckFreq", configTree("APP_UPDATER")("APP_UPDATE_CHECK_FREQ"))
        KeyValueChanged.Add("TLVersionInfo", configTree("APP_UPDATER")("TL_VERSIONINFO"))

        frmConfigAppSettings.ChangeAppSetting(KeyValueChanged)
        ' Reload comes after ChangeAppSetting so that the directory checks below test the new
        ' values.
        My.Settings.Reload()

        '- Check if the network settings were made proper....
        If Not System.IO.Directory.Exists(My.Settings.DirAllAssets) Then
            ' Four of the copied directories are checked, and each missing one gets its own
            ' message; none of them stops the method.
            MsgBox("Network Asset directory not found.", MsgBoxStyle.Information + vbOKOnly, "Contact Support Group")
        End If
        If Not System.IO.Directory.Exists(My.Settings.DirFirmwareInfo) Then
            MsgBox("Firmware Package directory not found.", MsgBoxStyle.Information + vbOKOnly, "Contact Support Group")
        End If
        If Not System.IO.Directory.Exists(My.Settings.DirReportTemplate) Then
            MsgBox("Report Template directory not found.", MsgBoxStyle.Information + vbOKOnly, "Contact Support Group")
        End If
        If Not System.IO.Directory.Exists(My.Settings.DirInstallers) Then
            MsgBox("Installer directory not found.", MsgBoxStyle.Information + vbOKOnly, "Contact Support Group")
        End If
    End Sub

    ' Read user defined SN from station file
    Private Function ReadStationNameFromFile(ByVal fileName As String) As String
        ' Returns the first line of the file, or "" when the file is absent. For an empty file
        ' ReadLine returns Nothing.
        Dim stationName As String = ""
        If System.IO.File.Exists(fileName) = False Then Return ""
        Dim textStream As TextReader = New StreamReader(fileName)
        stationName = textStream.ReadLine()
        textStream.Close()
        textStream = Nothing
        Return stationName
    End Function

    ' Write user defined SN to a text file
    Private Sub WriteStationNameToFile(ByVal fileName As String, ByVal stationName As String)
        '- Create/open the file for writing
        Dim textStream As TextWriter = New StreamWriter(fileName, False)
        '- And, write the string to it
        textStream.WriteLine(stationName)
        ' Append False overwrites any earlier name. WriteLine ends the line, so
        ' ReadStationNameFromFile's ReadLine returns the name unchanged as long as it contains no
        ' line break.
        textStream.Close()
        textStream = Nothing
    End Sub

    ''' <summary>
    ''' Reads all the elements into the tree defined by the key "SETTINGS" in XML file
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <param name="configTree">configTree must contain ALL elements that may be used in 
    ''' the XML file as keys values are used to extract attributes and values in XML</param>
    Private Function ReadXMLFile(ByVal filename As String,
                             ByRef configTree As Dictionary(Of String, Dictionary(Of String, String)),
                             Optional ByVal nonEmptyAttributes As IList(Of String) = Nothing) As Boolean
        ' Streams through the file once and, for each element whose name is a key in configTree,
        ' overwrites every seeded attribute of that element. An attribute absent on the element
        ' becomes Nothing, so a repeated element's later occurrence wins. Returns False on the
        ' first required attribute that is empty and on any exception; attributes already read
        ' stay filled.
        Dim reader As XmlReader = Nothing

        Try
            reader = XmlReader.Create(filename)

            While reader.Read()
                If reader.NodeType <> XmlNodeType.Element Then
                    Continue While
                End If

                ' Names are trimmed before lookup, and the lookup is case-sensitive, so they must
                ' match the seeded keys exactly.
                Dim ElementSetting As String = reader.Name().Trim()
                If configTree.ContainsKey(ElementSetting) Then
                    ' The keys are copied to an array first, because assigning into the inner
                    ' dictionary while enumerating its Keys would invalidate the enumerator.
                    Dim attributeList As String() = New String(configTree(ElementSetting).Keys.Count - 1) {}
                    configTree(ElementSetting).Keys.CopyTo(attributeList, 0)

                    For Each attribute As String In attributeList
                        Dim value As String = reader.GetAttribute(attribute)

                        ' In VB, comparing a string with = Nothing is true for both Nothing and
                        ' "", so an attribute that is present but empty also fails this check.
                        If nonEmptyAttributes IsNot Nothing AndAlso
                           nonEmptyAttributes.Contains(attribute) AndAlso
                           value = Nothing Then
                            MsgBox("Value must be provided for '" & attribute & "' attribute under '" & ElementSetting & "' settings." & vbCrLf & filename,
                                   vbOKOnly + vbCritical,
                                   "Check Configuration File")
                            Return False
                        End If

                        ' Present values are trimmed, so "  abc " is stored as "abc"; absent ones
                        ' stay Nothing.
                        configTree(ElementSetting)(attribute) = If(value Is Nothing, Nothing, value.Trim())
                    Next
                ElseIf ElementSetting = "PLUGIN" AndAlso Not plugInMenusLoaded Then
                    ' The XPath is absolute, so only MENUITEM nodes under a root DATABASE element
                    ' are read, whichever element triggered this call, and the menu items are
                    ' added only the first time a PLUGIN element is met.
                    ProcessPlugIn(filename, "/DATABASE/PLUGIN/MENUITEM")
                    ' The flag is set only after ProcessPlugIn returns. If it throws, the Catch
                    ' below returns False and a later read may try again.
                    plugInMenusLoaded = True
                End If
            End While
        Catch ex As Exception
            ShowExecutiveError(System.Reflection.Assembly.GetExecutingAssembly().FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return False
        Finally
            If reader IsNot Nothing AndAlso reader.ReadState <> ReadState.Closed Then
                reader.Close()
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Reloads the whole file as an XmlDocument, with external resource resolution off. Each
    ''' matched MENUITEM becomes a top-level menu that is reused when one with the same NAME already
    ''' exists. GetNamedItem returns Nothing for an absent attribute, so every MENUITEM must carry
    ''' NAME and TEXT.
    ''' </summary>
    Private Sub ProcessPlugIn(xmlFileName As String, plugInXPath As String)
        Dim xmlFile As New XmlDocument
        xmlFile.XmlResolver = Nothing
        xmlFile.Load(xmlFileName)

        ' Use XPath Query to find all nodes with plugin
        Dim xmlNodeList As XmlNodeList = xmlFile.SelectNodes(plugInXPath)

        For Each xmlNode As XmlNode In xmlNodeList
            ' Add Main Menu Items
            Dim menuItemName As String = xmlNode.Attributes.GetNamedItem("NAME").Value
            Dim menuItemText As String = xmlNode.Attributes.GetNamedItem("TEXT").Value
            Dim menuItem As ToolStripMenuItem = CreatePlugInMenuItem(menuItemName, menuItemText)

            ' Add the child nodes
            If xmlNode.HasChildNodes Then
                ' Children are processed in document order, so the XML order becomes the order of
                ' the drop-down items.
                For Each childNode As XmlNode In xmlNode.ChildNodes
                    ProcessNode(menuItem, childNode)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each node must carry TEXT and ASSEMBLY_FILE. A TEXT of "-" adds a separator and ignores the
    ''' node's children. An empty ASSEMBLY_FILE gives a plain submenu item, and otherwise the item
    ''' launches a plugin on click. Recursion is depth-first, so nesting in the XML gives nested
    ''' submenus.
    ''' </summary>
    Private Sub ProcessNode(ByRef parentMenuItem As ToolStripMenuItem, ByVal xmlNode As XmlNode)
        Dim menuItemText As String = ""
        Dim pluginAssemblyName As String = ""
        menuItemText = xmlNode.Attributes.GetNamedItem("TEXT").Value
        pluginAssemblyName = xmlNode.Attributes.GetNamedItem("ASSEMBLY_FILE").Value

        ' Check for line separator
        If menuItemText = "-" Then
            Dim menuSeparator As New ToolStripSeparator()
            parentMenuItem.DropDownItems.Add(menuSeparator)
        Else
            Dim menuItem As ToolStripMenuItem
            If pluginAssemblyName = "" Then
                menuItem = New ToolStripMenuItem(menuItemText)
            Else
                ' Add triggered at click time to launch assembly
                menuItem = New ToolStripMenuItem(menuItemText, Nothing, AddressOf CustomMenuItemClickHandler, menuItemText)
                ' The Tag holds only the assembly file name; CustomMenuItemClickHandler joins it
                ' to the plugin folder at click time.
                menuItem.Tag = pluginAssemblyName
            End If
            parentMenuItem.DropDownItems.Add(menuItem)

            ' Add the child nodes
            If xmlNode.HasChildNodes Then
                For Each childNode As XmlNode In xmlNode.ChildNodes
                    ProcessNode(menuItem, childNode)
                Next
            End If
        End If

    End Sub

    Private Function CreatePlugInMenuItem(ByVal menuItemName As String, ByVal menuItemText As String) As ToolStripMenuItem
        ' Search for the Top Level Menu Item if it exists.
        ' If not, create and add it to main menu.
        Dim menuItem As New ToolStripMenuItem
        ' Find with searchAllChildren False looks at top-level items only, matching on Name. So
        ' several MENUITEM entries with the same NAME merge into one menu, and the first one's
        ' TEXT is the text that shows.
        Dim find() As ToolStripItem = MenuStrip.Items.Find(menuItemName, False)
        If find.Length = 0 Then
            menuItem = New ToolStripMenuItem(menuItemText, Nothing, Nothing, menuItemName)
            ' New top-level menus are appended after the existing main menu items.
            MenuStrip.Items.Add(menuItem)
        Else
            ' CType throws if a top-level item with this name exists but is not a
            ' ToolStripMenuItem.
            menuItem = CType(find(0), ToolStripMenuItem)
        End If
        Return menuItem
    End Function

    ''' <summary>
    ''' Loads, creates instance, and runs the custom menu item assembly. Assembly
    ''' loaded from the specified directory from Settings.DirTestLibrary.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CustomMenuItemClickHandler(sender As Object, e As EventArgs)
        Dim clickedItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' The path is built by plain concatenation, so DirTestLibrary must end with a separator:
        ' "C:\TL\" plus "Plugins\" plus "X.dll" gives "C:\TL\Plugins\X.dll".
        Dim fileToLoad As String = My.Settings.DirTestLibrary & "Plugins\" & clickedItem.Tag
        If Not File.Exists(fileToLoad) Then
            MsgBox("Could not find plugin: " & fileToLoad & "!" & vbCrLf & vbCrLf & "Please contact your support engineer.",
                   MsgBoxStyle.Critical, clickedItem.Text)
            Exit Sub
        End If

        ' LoadPlugIn has already reported any failure, so a Nothing result just ends the click.
        ' The shared adapter is assigned before Run.
        Dim plugin As IATEPlugIn = LoadPlugIn(fileToLoad)
        If plugin IsNot Nothing Then
            plugin.DatabaseAdapter = dbAdapter
            plugin.Run()
        End If
    End Sub

    ''' <summary>
    ''' Loads a plugin from the specified directory. Will return Nothing in the event 
    ''' the assembly load failed or if no implementations of IATEPlugIn are found
    ''' in the assembly.
    ''' </summary>
    ''' <param name="fullAssemblyFileName">
    ''' Full file path so plugin can be safely loaded
    ''' </param>
    ''' <returns>
    ''' plugIn instance if sucessfully loaded. Otherwise returns Nothing
    ''' </returns>
    ''' <remarks></remarks>
    Private Function LoadPlugIn(fullAssemblyFileName As String) As IATEPlugIn
        ' Checks every type in the assembly for an interface named IATEPlugIn and instantiates
        ' each match through its public parameterless constructor. The loop does not stop at a
        ' match, so the last match is returned. A load, type or constructor failure is logged,
        ' shown, and gives Nothing.
        Dim iPlugIn As IATEPlugIn = Nothing
        Try
            Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(fullAssemblyFileName)
            Dim typesInAssembly() As Type = assembly.GetTypes()
            For Each typeInAssembly As Type In typesInAssembly
                Dim pluginInterface As Type = typeInAssembly.GetInterface("IATEPlugIn")
                If pluginInterface IsNot Nothing Then
                    iPlugIn = CType(assembly.CreateInstance(typeInAssembly.FullName), IATEPlugIn)
                End If
            Next
        Catch ex As Exception
            WriteLog(ex.Message & vbCrLf & "Assembly Name: " & fullAssemblyFileName, TraceEventType.Error)
            MsgBox("Failed to load plugin: " & fullAssemblyFileName & "!" & vbCrLf & vbCrLf & "Please contact your support engineer.",
                   MsgBoxStyle.Critical, "Load Plug-In Failed")
        End Try

        Return iPlugIn
    End Function

    ''' <summary>
    ''' Seeds three groups with Nothing values; these keys define what ReadXMLFile will read.
    ''' Dictionary.Add throws on a duplicate key, so the tree passed in must not already hold any of
    ''' these groups.
    ''' </summary>
    Private Sub InitializeGlobalConfigTree(ByRef configTree As Dictionary(Of String, Dictionary(Of String, String)))
        Dim configElements As New Dictionary(Of String, String)

        configElements.Add("SQL", Nothing)
        configElements.Add("SERVER", Nothing)
        configElements.Add("DATABASE", Nothing)
        configTree.Add("CONNECTION_STRING", configElements)
        configElements = New Dictionary(Of String, String)
        configElements.Add("NETWORK_ASSET_DB_DIRECTORY", Nothing)
        configElements.Add("FIRMWARE_PACKAGE_DB_DIRECTORY", Nothing)
        configElements.Add("REPORT_TEMPLATE_DIRECTORY", Nothing)
        configElements.Add("INSTALLER_DIRECTORY", Nothing)
        configElements.Add("LICENSE_DIRECTORY", Nothing)
        configTree.Add("LOCATION", configElements)

        configElements = New Dictionary(Of String, String)
        configElements.Add("ATE_VERSIONINFO", Nothing)
        configElements.Add("TL_VERSIONINFO", Nothing)
        configElements.Add("APP_UPDATE_CHECK_FREQ", Nothing)
        configTree.Add("APP_UPDATER", configElements)

    End Sub

    ''' <summary>
    ''' Sets one attribute of one child element of a root SETTINGS element and saves the file. A
    ''' missing file ends the whole application through End. A missing SETTINGS root or child
    ''' element shows a message and leaves the file unchanged.
    ''' </summary>
    Private Sub UpdateXmlFile(ByVal xmlFileName As String, ByVal elementName As String, ByVal attributeName As String, ByVal value As String)
        Try

            If Not File.Exists(xmlFileName) Then
                MsgBox("Could not find " & xmlFileName & " file!  Exiting application...", vbOKOnly + vbCritical, System.Reflection.MethodInfo.GetCurrentMethod.Name)
                End
            End If

            Dim xmlFile As New XmlDocument
            xmlFile.XmlResolver = Nothing
            xmlFile.Load(xmlFileName)

            ' SelectSingleNode on the document with a bare name matches only a root element named
            ' SETTINGS.
            Dim settingsNode As XmlNode = xmlFile.SelectSingleNode("SETTINGS")
            If settingsNode IsNot Nothing Then
                Dim elementNode As XmlNode = settingsNode.SelectSingleNode(elementName)
                If elementNode IsNot Nothing Then
                    ' If the attribute does not already exist, Attributes returns Nothing and the
                    ' resulting exception is reported by the Catch below without saving.
                    elementNode.Attributes(attributeName).Value = value
                    xmlFile.Save(xmlFileName)
                Else
                    MsgBox("Could not find XML element: '" & elementName & "'!", vbOKOnly + vbCritical, System.Reflection.MethodInfo.GetCurrentMethod.Name)
                    Exit Sub
                End If
            Else
                MsgBox("Could not find XML node: 'SETTINGS'!", vbOKOnly + vbCritical, System.Reflection.MethodInfo.GetCurrentMethod.Name)
                Exit Sub
            End If

        Catch ex As Exception
            ShowExecutiveError(System.Reflection.Assembly.GetExecutingAssembly.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Exit Sub
        End Try

    End Sub

#End Region

End Class
