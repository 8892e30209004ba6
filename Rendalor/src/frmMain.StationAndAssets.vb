' Covers four jobs for the main form: removing a device under test, looking up calibration steps,
' checking the station's instruments and assets at startup, and formatting option and version
' strings, plus the test-control traffic light that is mirrored on a Busylight. Each device tab is
' named "model_serial". That same name keys its worker in workerLookup and names the DeviceStatus
' control inside the tab, and the tab's Tag holds its calibration step string. CheckStation runs
' the GPIB scan, both USB scans and the asset checks in a fixed order, and reports every result
' through ReportActivity. The traffic light routines move to the UI thread when needed and keep
' isLightVisible in step with the label on the tool strip and with the Busylight.
Imports System.Runtime.InteropServices

Imports Rendalor.Forms.SignalGenerator

Imports AppLimit.NetSparkle.Net40
Imports AppLimit.NetSparkle.Net40.Samples.VB.NoServerCompressed

Imports System.Text.RegularExpressions
Imports Rendalor.Utility

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Class Constants"
#End Region


#Region "Class Members"
#End Region
#Region "Cal Step Constants"
#End Region
#Region "Class Properties"

#End Region

#Region "Functions"
    ''' <summary>
    ''' Refuses to remove the device, showing message, while the selected tab's worker task is still
    ''' running. In Service mode it skips the confirmation prompt when the serial has no active
    ''' calibration record.
    ''' </summary>
    Private Sub RemoveDut(ByVal message As String, Optional ByVal verifyRemovalWithUser As Boolean = True)
        Dim verify As Boolean = verifyRemovalWithUser

        ' Runs before any early return, so the light is switched off even when removal is then
        ' refused or cancelled.
        SetTrafficLightOff()

        Dim tabTag As String = tabDevices.SelectedTab.Name
        ' The placeholder tab holds no device and has no worker entry, so returning here keeps the
        ' lookup below from running for it.
        If (String.IsNullOrEmpty(tabTag) Or tabTag = DEFAULT_TAB_PAGE_NAME) Then Return

        Dim currentWorker As ExecutiveWorker = workerLookup.Item(tabTag)

        If (IsThreadActive(currentWorker.Task)) Then
            MsgBox(message, Microsoft.VisualBasic.MsgBoxStyle.Exclamation, "Device Under Test")
            Return
        End If

        Dim currentTab As TabPage = tabDevices.TabPages(tabTag)
        ' The status control is found by the tab's own name, so renaming the tab without renaming
        ' the control would break this lookup.
        Dim tabStatus As DeviceStatus = CType(currentTab.Controls(tabTag), DeviceStatus)

        ' For a tab named "A100_12345", element 0 gives model "A100" and element 1 gives serial
        ' "12345".
        Dim deviceInformation As String() = tabTag.Split(New Char() {"_"c})
        Dim modelNumber As String = deviceInformation(0)
        Dim serialNumber As String = deviceInformation(1)

        Dim calID As Long
        Dim modelID As Long
        ' Any failed database lookup aborts the whole removal with an error before the user is
        ' asked anything.
        If (appMode = Services.ApplicationModeEnum.Service) Then
            If (Not dbAdapter.GetModelID(modelID, modelNumber)) Then
                ReportError("FAILED to get Model ID!")
                Return
            End If
            If (Not dbAdapter.GetActiveCalibrationID(calID, serialNumber, modelID)) Then
                ReportError("FAILED to get calibration ID!")
                Return
            End If

            ' A calibration ID of zero means there is no active calibration to lose, so the device
            ' is removed without confirmation.
            If (calID = 0) Then
                verify = False
            End If
        End If

        Dim remove As Boolean
        If (verify) Then
            Dim result As MsgBoxResult = MsgBox("Are you sure you want to remove this DUT:" & vbNewLine & vbNewLine & _
                                               "Model Number: " & modelNumber & vbNewLine & _
                                               "Serial Number: " & serialNumber & vbNewLine & _
                                               vbNewLine, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Remove DUT")
            remove = (result = MsgBoxResult.Yes)
        Else
            remove = True
        End If

        If (remove) Then
            ' When this is the last device, its tab is kept and reset to the placeholder names
            ' rather than removed, so the tab control is never left empty.
            If (deviceCount <= 1) Then
                Call currentTab.ResetText()                         ' necessary for updating main window title 
                currentTab.Name = DEFAULT_TAB_PAGE_NAME             ' re-initialize tab name to default
                currentTab.Tag = ""                                 ' re-initialize tab tag to default

                Call tabStatus.Clear()                              ' re-initialize toolstrip items to default
                tabStatus.Name = DEFAULT_DEVSTATUS_NAME             ' re-initialize name to default

                If (appMode = Services.ApplicationModeEnum.Service) Then
                    ' The tab's Tag was just cleared, so this copies an empty step into
                    ' txtCalStep.
                    Call UpdateCalibrationStep()
                End If

                Call SetTestControlButtons(False, False, False)
            Else
                tabDevices.TabPages.Remove(currentTab)              ' Remove the selected tab page
            End If

            ' Both branches drop the worker and decrement deviceCount, which keeps the count equal
            ' to the number of entries in workerLookup that this method manages.
            Call workerLookup.Remove(tabTag)                        ' Remove selected worker from global executive workers
            deviceCount = deviceCount - 1
        End If

    End Sub

    ''' <summary>
    ''' Returns "" when the model is empty, on any database failure, or when CalStatus is not 1, 2
    ''' or 3. Only the first row of the calibration table is read, and an empty table returns "".
    ''' </summary>
    Private Function GetCalStatus(modelNumber As String, serialNumber As String) As String

        Dim calID As Long
        Dim modelID As Long
        Dim calStatusTbl As New DataTable()
        If (modelNumber = "") Then Return ""

        ' Each lookup needs the ID produced by the step before it: model number, then model ID,
        ' then active calibration ID, then the calibration row.
        If (Not dbAdapter.GetModelID(modelID, modelNumber)) Then
            ReportError("FAILED to get ModelID in GetCalStatus!")
            Return ""
        End If
        If (Not dbAdapter.GetActiveCalibrationID(calID, serialNumber, modelID)) Then
            ReportError("FAILED to get Calibration ID in GetCalStatus!")
            Return ""
        End If
        If (Not dbAdapter.GetCalibrationInformation(calStatusTbl, calID)) Then
            ReportError("FAILED to get Calibration information in GetCalStatus!")
            Return ""
        End If

        Dim numRows As Int64
        Dim row As DataRow
        numRows = calStatusTbl.Rows.Count
        If (numRows = 0) Then Return ""
        row = calStatusTbl.Rows(0)
        ' CalStatus codes 1, 2 and 3 map to the pre-, mid- and post-calibration step strings that
        ' are stored in tab Tags and shown in txtCalStep.
        If (row("CalStatus") = 1) Then
            Return STR_PRECAL
        ElseIf (row("CalStatus") = 2) Then
            Return STR_MIDCAL
        ElseIf (row("CalStatus") = 3) Then
            Return STR_POSTCAL
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Each device tab keeps its own step in Tag, so calling this after a tab change shows that
    ''' device's step.
    ''' </summary>
    Private Sub UpdateCalibrationStep()

        txtCalStep.Text = CStr(tabDevices.SelectedTab.Tag)

    End Sub

    ''' <summary>
    ''' Reads the step from txtCalStep, which reflects the selected tab. For any other text,
    ''' including an empty box, it reports an error, returns False and leaves prodStatus unchanged.
    ''' </summary>
    Private Function SetProdStatusForService(ByRef prodStatus As Rendalor.DatabaseLibrary.Adapter.ProductStatus) As Boolean
        If (txtCalStep.Text = STR_PRECAL) Then
            prodStatus = DatabaseLibrary.Adapter.ProductStatus.PreCal
        ElseIf (txtCalStep.Text = STR_MIDCAL) Then
            prodStatus = DatabaseLibrary.Adapter.ProductStatus.MidCal
        ElseIf (txtCalStep.Text = STR_POSTCAL) Then
            prodStatus = DatabaseLibrary.Adapter.ProductStatus.PostCal
        Else
            ReportError("FAILED to set Product Status!")
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Finds the device's tab by model and serial instead of using the selected tab, so it works
    ''' for a device that is not currently shown.
    ''' </summary>
    Private Function SetProdStatusForService(ByRef prodStatus As Rendalor.DatabaseLibrary.Adapter.ProductStatus, serialNum As String, modelNum As String) As Boolean
        Dim result As Boolean = False
        Dim revision As String = String.Empty
        ' modelNum is passed as both of the first two arguments, so the tab name built below uses
        ' whatever value modelNum holds after this call.
        Call GetRevisionFromModelDescription(modelNum, modelNum, revision)

        Dim tabName As String
        For Each tp As TabPage In tabDevices.TabPages
            tabName = modelNum & "_" & serialNum
            If (tp.Name.Equals(tabName)) Then
                If (tp.Tag = STR_PRECAL) Then
                    prodStatus = DatabaseLibrary.Adapter.ProductStatus.PreCal
                ElseIf (tp.Tag = STR_MIDCAL) Then
                    prodStatus = DatabaseLibrary.Adapter.ProductStatus.MidCal
                ElseIf (tp.Tag = STR_POSTCAL) Then
                    prodStatus = DatabaseLibrary.Adapter.ProductStatus.PostCal
                End If

                ' Returns True for any matching tab, even one whose Tag is none of the three
                ' steps. In that case prodStatus keeps the value the caller passed in.
                result = True
            End If
        Next

        Return result
    End Function
    Private Sub CheckStation()

        ' Check for GPIB instruments
        ScanGPIBBus()

        ' Check busses for compatible instruments
        ScanUSBBus(False)   ' FALSE: USB Analyzers
        ScanUSBBus(True)    ' TRUE: USB Source Modules (must be checked after analyzers)

        ' Verify tools with calibration due soon or overdue
        VerifyAssetInformation()

    End Sub

    ''' <summary>
    ''' Lists VISA GPIB resources, opens each instrument, asks for its identity and writes one
    ''' activity line per device. Devices that do not answer are recorded through
    ''' StationManager.AddNonIDNEquipment.
    ''' </summary>
    Private Sub ScanGPIBBus()

        Dim instrumentAddresses(0) As String

        ReportActivity("Searching for GPIB devices... ", -1, "Black", False, True)
        If (InstrumentAdapter.FindInstrument(GetInterfaceType("Gpib"), instrumentAddresses)) Then
            ' A successful find can still return no usable address, so an empty first element is
            ' treated the same as finding nothing.
            If (IsNothing(instrumentAddresses) OrElse String.IsNullOrEmpty(instrumentAddresses(0))) Then
                ReportActivity("No VISA compliant GPIB device found!" & vbNewLine, -1, "Black", False, True)
                Return
            End If

            Me.ReportActivity("Found " & instrumentAddresses.Length.ToString() & " GPIB device(s):" & vbNewLine, -1, "Black", False, True)

            Dim address As String
            Dim instrument As Object
            Try
                For Each instrumentAddr As String In instrumentAddresses
                    ' Takes the primary address from the VISA resource string, so
                    ' "GPIB0::22::INSTR" gives "22". A string without that pattern gives an empty
                    ' address.
                    address = Regex.Match(instrumentAddr, "::(\d+)::").Groups.Item(1).Value
                    instrument = InstrumentAdapter.GetInstrumentObjectFromEnumString(GetInterfaceType("Gpib"), address)

                    If (appMode = Services.ApplicationModeEnum.Simulation) Then
                        ' In Simulation mode the session is opened with the simulation flag, and
                        ' the identity query and its reporting are skipped.
                        instrument.OpenSession(, True)
                    Else
                        instrument.OpenSession(3000, , False)

                        Try
                            Dim idnString As String = ""
                            instrument.IdentityQuery(idnString)
                            ' An empty reply and a thrown exception are handled the same way: the
                            ' address is reported as not answering and recorded as non-IDN
                            ' equipment.
                            If (String.IsNullOrEmpty(idnString)) Then
                                ReportActivity("" & vbTab & vbTab & "Device at GPIB Address " & address & " is connected but did not respond to *IDN? query" & vbNewLine, -1, "Black", False, False)
                                StationManager.AddNonIDNEquipment(address)
                            Else
                                ReportActivity("" & vbTab & vbTab & instrument.Manufacturer & " " & instrument.ModelNumber & " (S/N: " & instrument.SerialNumber & ") at GPIB Address " & instrument.Address & (vbNewLine), -1, "Black", False, False)
                            End If
                        Catch ex As Exception
                            ReportActivity("" & vbTab & vbTab & "Device at GPIB Address " & address & " is connected but did not respond to *IDN? query" & vbNewLine, -1, "Black", False, False)
                            StationManager.AddNonIDNEquipment(address)
                        End Try

                        ' Lets the form repaint between instruments, because the scan runs on the
                        ' UI thread.
                        Application.DoEvents()
                    End If

                    ' Inside the loop, any exception that is not caught by the inner Try, such as
                    ' a failed open, goes to the outer Catch and ends the scan of the remaining
                    ' addresses.
                    instrument.CloseSession()
                Next instrumentAddr

                ReportActivity(vbNewLine, -1, "Black", False, True)

            Catch ex As Exception
                ReportError(ex.Message)
            End Try
        Else
            ReportActivity("No GPIB instruments found", -1, "Black", False, True)
        End If

    End Sub

    ''' <summary>
    ''' Builds a table with one row of Model, SN and Address for each GPIB instrument that answers
    ''' its identity query. Unlike the parameterless overload, it has no simulation branch and
    ''' writes no per-device activity lines.
    ''' </summary>
    Friend Sub ScanGPIBBus(ByRef table As DataTable)
        Dim instrumentAddresses(0) As String
        ' Replaced on every call, so the caller always gets a new table with these three columns,
        ' even when no instrument is found.
        table = New DataTable()

        'DT-4550: Adding check for BTM device during auto-update.  Pulling check from 'StationManager.vb'.
        table.Columns.Add("Model", Type.GetType("System.String"))
        table.Columns.Add("SN", Type.GetType("System.String"))
        table.Columns.Add("Address", Type.GetType("System.String"))

        If (InstrumentAdapter.FindInstrument(GetInterfaceType("Gpib"), instrumentAddresses)) Then
            ' When the find succeeds but returns no address, the table comes back with no rows and
            ' nothing is reported.
            If Not IsNothing(instrumentAddresses) AndAlso Not String.IsNullOrEmpty(instrumentAddresses(0)) Then

                Dim address As String
                Dim instrument As Object
                Try
                    For Each instrumentAddr As String In instrumentAddresses
                        address = Regex.Match(instrumentAddr, "::(\d+)::").Groups.Item(1).Value
                        instrument = InstrumentAdapter.GetInstrumentObjectFromEnumString(GetInterfaceType("Gpib"), address)

                        instrument.OpenSession(3000, , False)

                        Try
                            Dim idnString As String = ""
                            ' Only an exception skips the row. An instrument that returns an empty
                            ' identity without throwing still gets a row built from its
                            ' properties.
                            instrument.IdentityQuery(idnString)

                            'DT-4550: Adding check for BTM device during auto-update.  Pulling check from 'StationManager.vb'.
                            Dim instrumentTable As DataRow = table.NewRow
                            With instrumentTable
                                .Item("Model") = instrument.ModelNumber
                                .Item("SN") = instrument.SerialNumber
                                .Item("Address") = instrument.Address
                            End With

                            'DT-4550: Adding check for BTM device during auto-update.  Pulling check from 'StationManager.vb'.
                            table.Rows.Add(instrumentTable)
                        Catch ex As Exception
                            Call StationManager.AddNonIDNEquipment(address)
                        End Try

                        Application.DoEvents()
                        instrument.CloseSession()
                    Next instrumentAddr

                Catch ex As Exception
                    ReportError(ex.Message)
                End Try
            End If
        Else
            ReportActivity("No GPIB instruments found", -1, "Black", False, True)
        End If
    End Sub

    ''' <summary>
    ''' Queries two utility forms and reports red lists for expired items and orange lists for items
    ''' due this week, first for calibration dates and then for characterization tables. Each
    ''' section stays silent when its query fails or its lists are empty.
    ''' </summary>
    Private Sub VerifyAssetInformation()

        ' Check expiration date of tools
        Dim assetUtility As New frmAssetUtility

        Dim overdueAssets As List(Of StationManager.AssetInfo) = New List(Of StationManager.AssetInfo)
        Dim dueAssets As List(Of StationManager.AssetInfo) = New List(Of StationManager.AssetInfo)

        ' The two lists are filled by the call. If it returns False, the whole calibration section
        ' is skipped without any message.
        If (assetUtility.GetAssetsByDueDate(overdueAssets, dueAssets)) Then
            If (overdueAssets.Count > 0) Then
                ReportActivity("The following assets' calibrations have expired:" & vbNewLine, -1, "Black", False, True)
                For Each asset As StationManager.AssetInfo In overdueAssets
                    ReportActivity(vbTab & vbTab & asset.AssetNumber & ": " & asset.Manufacturer & " " & asset.ModelNumber & vbNewLine, -1, "Red", False, False)
                Next asset
                ReportActivity(vbNewLine, -1, "Black", False, True)
            End If

            If (dueAssets.Count > 0) Then
                ReportActivity("The following assets' calibrations will expire this week:" & vbNewLine, -1, "Black", False, True)
                For Each asset As StationManager.AssetInfo In dueAssets
                    ReportActivity(vbTab & vbTab & asset.AssetNumber & ": " & asset.Manufacturer & " " & asset.ModelNumber & vbNewLine, -1, "DarkOrange", False, False)
                Next asset
                ReportActivity(vbNewLine, -1, "Black", False, True)
            End If
        End If

        ' Check characterization tables for tools
        Dim charUtility As New frmCharacterizationUtility(dbAdapter, stationMgr)

        Dim missingChar As List(Of StationManager.AssetInfo) = New List(Of StationManager.AssetInfo)
        Dim expiringChar As List(Of StationManager.AssetInfo) = New List(Of StationManager.AssetInfo)

        ' The characterization check runs even when the calibration-date query failed, because the
        ' two sections do not depend on each other.
        If (charUtility.GetAssetsByCharacterizedDate(missingChar, expiringChar)) Then
            If (missingChar.Count > 0) Then
                ReportActivity("The characterization tables for the following assets are missing or have expired:" & vbNewLine, -1, "Black", False, True)
                For Each asset As StationManager.AssetInfo In missingChar
                    ReportActivity(vbTab & vbTab & asset.AssetNumber & ": " & asset.Manufacturer & " " & asset.ModelNumber & vbNewLine, -1, "Red", False, False)
                Next asset
                ReportActivity("Please run 'Characterization Utility' tool (under 'Utilities' menu) to characterize the assets above." & vbNewLine, -1, "Black", False, True)
            End If

            If (expiringChar.Count > 0) Then
                ReportActivity("The characterization tables for the following assets will expire this week:" & vbNewLine, -1, "Black", False, True)
                For Each asset As StationManager.AssetInfo In expiringChar
                    ReportActivity(vbTab & vbTab & asset.AssetNumber & ": " & asset.Manufacturer & " " & asset.ModelNumber & vbNewLine, -1, "DarkOrange", False, False)
                Next asset
                ReportActivity("Please run 'Characterization Utility' tool (under 'Utilities' menu) to characterize the assets above before they expire." & vbNewLine, -1, "Black", False, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Gathers every setup used by the given tests, keyed by setup ID, with its Equipment text as
    ''' the value. For example, tests 1 and 2 that both use setup 7 produce one entry for 7.
    ''' </summary>
    Public Function GetAllSetupIDs(ByVal testIDs As List(Of Long), ByRef setupIDs As Dictionary(Of Long, String)) As Boolean

        ' Created anew on each call. On any failure the method returns False, and the dictionary
        ' holds only the entries added before that failure.
        setupIDs = New Dictionary(Of Long, String)

        For Each testID As Long In testIDs

            Dim setupIDList As New List(Of Long)
            If Not dbAdapter.GetSetupIDs(setupIDList, testID) Then
                ReportError("Failed to get SetupIDs for TestID(" & testID & ")")
                Return False
            End If

            For Each setupID As Long In setupIDList

                ' A setup shared by several tests is fetched and added once, which also keeps Add
                ' from throwing on a duplicate key.
                If setupIDs.ContainsKey(setupID) Then
                    Continue For
                End If

                Dim setupTable As New DataTable
                If Not dbAdapter.GetTestSetupFromSetupID(setupTable, setupID) Then
                    ReportError("Could not get test setup from SetupID(" & setupID & ")")
                    Return False
                End If

                ' Exactly one row is required. A missing record, with zero rows, also fails here
                ' under the same message.
                If Not setupTable.Rows.Count = 1 Then
                    ReportError("More than one record for SetupID(" & setupID & ") in database")
                    Return False
                End If

                Dim setup As String = ""
                ' AndAlso keeps the string comparison from running on a DBNull value. Null or
                ' empty equipment is stored as an empty string.
                If Not setupTable.Rows(0).IsNull("Equipment") AndAlso Not setupTable.Rows(0).Item("Equipment") = "" Then
                    setup = setupTable.Rows(0).Item("Equipment")
                End If

                setupIDs.Add(setupID, setup)

            Next setupID

        Next testID

        Return True

    End Function

    Public Function GetAssetsByThread(threadName As String) As Dictionary(Of Int64, List(Of List(Of Object)))

        ' A thread that was allocated no assets (Simulation mode allocates none) gets an empty
        ' dictionary. Otherwise the caller gets the same dictionary instance that is held here.
        If Not assetsInUse.ContainsKey(threadName) Then Return New Dictionary(Of Int64, List(Of List(Of Object)))
        Return assetsInUse.Item(threadName)

    End Function

    ''' <summary>
    ''' Splits on commas, spaces and slashes and sorts the parts so that numeric options come in
    ''' numeric order, then joins them with ", ". Input such as "80,8 B/9" gives "8, 9, 80, B", and
    ''' input with no parts gives "None".
    ''' </summary>
    Public Function TidyOptionString(ByVal options As String) As String
        'Split Options into an array of options

        Dim tidied As String
        Dim optionList As String() = options.Split(", /".ToArray, StringSplitOptions.RemoveEmptyEntries)

        Dim leadingDigit As New Regex("^([0-9]+).*")

        Dim i As Integer
        Try
            If optionList.Length = 0 Then
                'Just as well check now, saves the code below checking for it
                tidied = "None"
                Return (tidied)
            End If

            'We want to sort the options by numeric order
            '- We don't want Option 80 appearing ahead of Option 8
            '- Use a RegEx to pad out any leading digits to 12
            '  Note that the RegEx will find and modify options with any number of leading digits, not just 2
            '  of course Options 80 through 89 DO have leading digits, and padding those out to the width of 
            '  other options (12 characters including space & comma delimiters) makes the list look neater.
            For i = 0 To UBound(optionList)
                Dim match As Match = leadingDigit.Match(optionList(i))
                If match.Success Then
                    ' Pads the leading digits to a width of 12, so "8" gets 11 spaces and "80"
                    ' gets 10. Shorter numbers then carry more leading spaces and sort first. A
                    ' run of more than 12 leading digits makes the pad count negative, which
                    ' throws and is rethrown wrapped below.
                    optionList(i) = New String(" "c, 12 - match.Groups.Item(1).Length) & optionList(i)
                End If
            Next i

            Array.Sort(optionList)

            ' Trim removes the padding added for sorting, so the output shows the options as they
            ' were written.
            tidied = Trim(optionList(0))
            For i = 1 To UBound(optionList)
                tidied = tidied & ", " & Trim(optionList(i))
            Next i

        Catch ex As Exception
            Throw New Exception("An unexpected error occured when processing option string """ & options & """", ex)
        End Try

        Return tidied
    End Function

    ''' <summary>
    ''' The Revision field selects the prefix: 0 gives "D", 1 or 2 gives "V" and any other value
    ''' gives "T".
    ''' </summary>
    Public Function GetAssemblyVersionPrefix(assemblyVersion As Version) As String
        If (assemblyVersion.Revision = 0) Then
            Return "D"
        ElseIf (assemblyVersion.Revision = 1 Or assemblyVersion.Revision = 2) Then
            Return "V"
        Else
            Return "T"
        End If
    End Function

    Public Function GetAssemblyVersionSuffix(assemblyVersion As Version) As String
        If (assemblyVersion.Revision = 2) Then
            Return " RC"
        End If
        Return String.Empty
    End Function
    Public Function FormatAssemblyDisplayVersion(assemblyVersion As Version) As String
        Dim str As String = GetAssemblyVersionPrefix(assemblyVersion)
        str = str & assemblyVersion.Major.ToString
        str = str & "."
        ' The minor number is zero-padded to two digits, so minor 5 is shown as "05".
        str = str & assemblyVersion.Minor.ToString.PadLeft(2, "0"c)
        str = str & GetAssemblyVersionSuffix(assemblyVersion)
        str = str & " "
        str = str & "(Build " & assemblyVersion.Build.ToString & ")"
        Return str
    End Function

    ''' <summary>
    ''' Applies the same D/V/T rule as the assembly prefix, but uses the last character of the third
    ''' dot-separated field. For example, "3.5.12" ends in "2" and gives "V". A string with fewer
    ''' than three fields gives "V".
    ''' </summary>
    Public Function GetInstallerVersionPrefix(installerDisplayVersion As String) As String
        If (InStr(installerDisplayVersion, ".") = 0) Then
            Return "V"
        End If
        If (installerDisplayVersion.Split("."c).Length <= 2) Then
            Return "V"
        End If
        Dim installerRevision As String = Split(installerDisplayVersion, ".")(2)
        Dim strLastDigit As String = installerRevision.Substring(installerRevision.Length - 1)
        If (strLastDigit = "0") Then
            Return "D"
        ElseIf (strLastDigit = "1" Or strLastDigit = "2") Then
            Return "V"
        Else
            Return "T"
        End If
    End Function

    ''' <summary>
    ''' Gives " RC" only when the third field ends in "2", so "3.5.12" gets the suffix and "3.5.11"
    ''' does not. A string with fewer than three fields gets no suffix.
    ''' </summary>
    Public Function GetInstallerVersionSuffix(installerDisplayVersion As String) As String
        If (InStr(installerDisplayVersion, ".") = 0) Then
            Return String.Empty
        End If
        If (installerDisplayVersion.Split("."c).Length <= 2) Then
            Return String.Empty
        End If
        Dim installerRevision As String = Split(installerDisplayVersion, ".")(2)
        Dim strLastDigit As String = installerRevision.Substring(installerRevision.Length - 1)
        If (strLastDigit = "2") Then
            Return " RC"
        Else
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' isLightVisible allows only one light label at a time. A call from another thread is re-run
    ''' on the UI thread, and that second call checks the flag again.
    ''' </summary>
    Public Sub SetTrafficLightOn(color As TrafficLightColor)
        If (isLightVisible) Then Return
        If (TestControlToolStrip.InvokeRequired) Then
            TestControlToolStrip.Invoke(New TrafficLightOnDelegate(AddressOf SetTrafficLightOn), color)
        Else
            Dim trafficLight As New ToolStripLabel
            With trafficLight
                .AutoSize = False
                .ImageScaling = ToolStripItemImageScaling.None
                ' Matches the height of the strip's first item, so the strip needs at least one
                ' item before a light can be shown.
                .Height = TestControlToolStrip.Items(0).Height     ' set control height to height of first item in the collection
                .Width = 50
            End With

            If (color = TrafficLightColor.Green) Then
                trafficLight.Image = My.Resources.GreenBlinker
            ElseIf (color = TrafficLightColor.Red) Then
                trafficLight.Image = My.Resources.RedBlinker
            ElseIf (color = TrafficLightColor.Yellow) Then
                trafficLight.Image = My.Resources.YellowBlinker
            Else
                ' A colour other than the three known ones adds nothing and leaves isLightVisible
                ' False.
                Return
            End If

            ' The label is appended as the last item, which is where SetTrafficLightOff looks for
            ' it.
            TestControlToolStrip.Items.Add(trafficLight)
            SetBusyLightPulse(color)

            isLightVisible = True

        End If
    End Sub

    Public Sub SetTrafficLightOff()
        If (Not isLightVisible) Then Return
        If (TestControlToolStrip.InvokeRequired) Then
            TestControlToolStrip.Invoke(New TrafficLightOffDelegate(AddressOf SetTrafficLightOff))
        Else
            ' Removes the last item only if it is a label. The Busylight is still switched off and
            ' the flag cleared even when nothing is removed.
            Dim item As ToolStripItem = TestControlToolStrip.Items(TestControlToolStrip.Items.Count - 1)
            If TypeOf item Is ToolStripLabel Then
                TestControlToolStrip.Items.Remove(item)
            End If
            SetBusyLightOff()

            isLightVisible = False

        End If
    End Sub

#End Region

#Region "Busylight"

    ''' <summary>
    ''' Pulses the physical Busylight in the same colour as the tool-strip light. Colours other than
    ''' red, yellow and green leave the Busylight unchanged.
    ''' </summary>
    Public Sub SetBusyLightPulse(Tcolor As frmMain.TrafficLightColor)
        Dim BPS As New Global.Busylight.PulseSequence
        BPS.Step1 = 1 'On
        BPS.Step2 = 50
        BPS.Step3 = 100 'fully on and off
        BPS.Step4 = 50
        BPS.Step5 = 1   'off

        If Tcolor = TrafficLightColor.Red Then
            BPS.Color = Global.Busylight.BusylightColor.Red
        ElseIf Tcolor = TrafficLightColor.Yellow Then
            BPS.Color = Global.Busylight.BusylightColor.Yellow
        ElseIf Tcolor = TrafficLightColor.Green Then
            BPS.Color = Global.Busylight.BusylightColor.Green
        Else
            Return
        End If

        busylight.Pulse(BPS)
    End Sub

    ''' <summary>
    ''' Called by SetTrafficLightOff, so the physical light goes dark whenever the on-screen light
    ''' is removed.
    ''' </summary>
    Public Sub SetBusyLightOff()
        busylight.Light(Global.Busylight.BusylightColor.Off)

    End Sub

#End Region
End Class
