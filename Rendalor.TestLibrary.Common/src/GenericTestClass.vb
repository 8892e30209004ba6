Imports Rendalor.TestLibrary.Common.Rendalor.Services
Imports Rendalor.TestLibrary.Characterization
Imports System.ServiceModel
Imports System.Math
Imports System.IO

''' <summary>
''' Base for test programs run by the test executive. Each instance serves one named thread,
''' whose name identifies the test in every executive call, in the pause mutex and in the
''' measurement file name.
''' </summary>
Public Class GenericTestClass
    Implements IDisposable


#Region "Base test class setup"

    Private Const MEASUREMENT_FILE_NAME As String = "MeasurementFile"
    Private exec As AppInteractionClient
    Private testIDs() As Long
    Private appMode As ApplicationModeEnum
    Private startTime As Date
    Private allSetupAssets As Dictionary(Of Long, List(Of AssetDetails)) '  <Setup ID, list of assets>
    Private assetsUsed As String
    Private currentSetupID As Long
    Private currentPrompt As String = String.Empty
    Private _testStation As String
    Private _uncertaintyTestAttribute As String 'string saving uncertainty formula
    Private _appliedToSpecUncertainty As String 'string saving uncertainty applied to spec
    Private _calculatedUncertainty As String 'string saving uncertainty calculated from formula
    Protected adapter As DatabaseLibrary.Adapter
    Protected testID As Long
    Protected assets As List(Of List(Of Object)) '<> ModelNumber, interface type, address, asset number, isCharacterized, manufacturer, serial number, isDUT
    Protected stationType As DatabaseLibrary.Adapter.StationType
    Protected productStatus As DatabaseLibrary.Adapter.ProductStatus
    Private _measurementFileName As String
    Protected promptTitle As String
    Protected devInfo As DeviceInfo
    Private _moreTestingForDependentTests As Boolean = True
    Private _isLicenseRequired As Boolean = True
    Private _productModelNumber As String = String.Empty
    Private _productSerialNumber As String = String.Empty
    Private _deviceModelNumber As String = String.Empty
    Private _deviceSerialNumber As String = String.Empty
    Private _batchSetupOrTeardownPosition As Integer = -1
    Private _batchSetupOrTeardownParam As String = String.Empty
    Private _batchSize As Integer = 0
    ''' <summary>
    ''' Cuts at the first '_REV', then at the first '_CM', matching in any case. For example,
    ''' 'abc_cm1_rev3' becomes 'abc_cm1' and then 'abc'. A model with neither suffix is returned
    ''' unchanged.
    ''' </summary>
    Shared Function ModelNumberWithoutRev(ByVal modelNumber As String) As String
        Dim nRev As Integer = modelNumber.ToUpper.IndexOf("_REV")
        Dim result As String
        If nRev = -1 Then
            result = modelNumber
        Else
            result = modelNumber.Substring(0, nRev)
        End If

        result = ModelNumberWithoutCM(result)

        Return result
    End Function
    ''' <summary>
    ''' Everything from the first '_CM' on is dropped, so 'X100_CM2' becomes 'X100'.
    ''' </summary>
    Shared Function ModelNumberWithoutCM(ByVal modelNumber As String) As String
        Dim cmPos As Integer = modelNumber.ToUpper.IndexOf("_CM")
        Dim result As String
        If cmPos = -1 Then
            result = modelNumber
        Else
            result = modelNumber.Substring(0, cmPos)
        End If

        Return result
    End Function
    Public ReadOnly Property measurementFileName() As String
        Get
            Return (Me._measurementFileName)
        End Get
    End Property
    Private Function GetMeasurementFileName(threadname As String) As String
        Dim ATEDataPath As String = Me.exec.GetATEDataFolder()
        Dim fileName As String
        ' The file is named MeasurementFile_<thread>_<short date>.txt, with '/' turned into
        ' '-' because slashes in the date would be read as folders. Instances for the same
        ' thread name created on the same day share one file.
        fileName = Path.Combine(ATEDataPath, String.Format("{0}_{1}_{2}.txt", MEASUREMENT_FILE_NAME, threadname, Now.ToShortDateString.Replace("/", "-")))
        Return fileName
    End Function
    ''' <summary>
    ''' Deletes MeasurementFile*.txt files in the data folder whose last write is more than 90
    ''' days from now. A failed delete is logged, and the sweep goes on.
    ''' </summary>
    Private Sub MeasurementFileCleanUp()
        Dim ATEDataPath As String = Me.exec.GetATEDataFolder()
        For Each filePath As String In My.Computer.FileSystem.GetFiles(ATEDataPath, FileIO.SearchOption.SearchTopLevelOnly, "MeasurementFile*.txt")
            Dim currentFile As System.IO.FileInfo

            currentFile = My.Computer.FileSystem.GetFileInfo(filePath)

            ' The test is on the full path, so when the folder path itself contains 'Copy',
            ' every file is kept.
            If (filePath.Contains("Copy")) Then
                Continue For 'don't remove Copy files
            End If

            ' TotalDays is negative for past files, and the Integer conversion rounds it to
            ' the nearest whole day. A file written 90.4 days ago becomes 90 and is kept; one
            ' written 90.6 days ago becomes 91 and is deleted.
            Dim days As Integer = currentFile.LastWriteTime.Subtract(Now).TotalDays
            If (Math.Abs(days) > 90) Then
                Try
                    File.Delete(filePath)
                Catch ex As Exception
                    Me.ReportLog("Failed to remove temporary file " & filePath, System.Diagnostics.TraceEventType.Information)
                End Try

            End If
        Next
    End Sub
#End Region

    Public Property ProgressBar As Integer
        Get
            Return exec.GetProgress(Threading.Thread.CurrentThread.Name)
        End Get
        Set(value As Integer)
            ' Setting progress is also a pause point.
            exec.SetProgress(Threading.Thread.CurrentThread.Name, value)
            Me.WaitIfPauseRequested()
        End Set
    End Property
    Protected ReadOnly Property StartupPath() As String
        Get
            Return exec.AppStartupPath()
        End Get
    End Property
    Public ReadOnly Property ATEDataFolder As String
        Get
            Return exec.GetATEDataFolder()
        End Get

    End Property
    Protected ReadOnly Property TestLibraryFolder As String
        Get
            Return exec.GetDirectoryPath("TESTLIBRARY")
        End Get
    End Property

    Public ReadOnly Property ContinueOnFailure As Boolean
        Get
            Return exec.GetTestExecutiveSetting.ContinueOnFailureFlag
        End Get
    End Property

    Protected ReadOnly Property TestStation As String
        Get
            Return _testStation
        End Get
    End Property

    Protected ReadOnly Property IsProductionMode As Boolean
        Get
            Return (appMode = ApplicationModeEnum.Normal)
        End Get
    End Property
    Protected ReadOnly Property IsEngineeringMode As Boolean
        Get
            Return (appMode = ApplicationModeEnum.Engineering)
        End Get
    End Property
    Protected ReadOnly Property IsTroubleshootingMode As Boolean
        Get
            Return (appMode = ApplicationModeEnum.Troubleshooting)
        End Get
    End Property
    Protected ReadOnly Property IsServiceMode As Boolean
        Get
            Return (appMode = ApplicationModeEnum.Service)
        End Get
    End Property
    Protected ReadOnly Property IsSimulationMode As Boolean
        Get
            Return (appMode = ApplicationModeEnum.Simulation)
        End Get
    End Property
    Protected ReadOnly Property IsDebugMode As Boolean
        Get
            Return exec.GetTestExecutiveSetting.DebugModeFlag
        End Get
    End Property
    Public ReadOnly Property IsLicenseRequired As Boolean
        Get
            Return _isLicenseRequired
        End Get
    End Property
    Public ReadOnly Property ProductModelNumber As String
        Get
            Return _productModelNumber
        End Get
    End Property
    Public ReadOnly Property ProductSerialNumber As String
        Get
            Return _productSerialNumber
        End Get
    End Property
    Public ReadOnly Property DeviceModelNumber As String
        Get
            Return _deviceModelNumber
        End Get
    End Property
    Public ReadOnly Property DeviceSerialNumber As String
        Get
            Return _deviceSerialNumber
        End Get
    End Property
    Protected Sub SetIsLicenseRequired(isLicenseReq As Boolean)
        _isLicenseRequired = isLicenseReq
    End Sub
    Public ReadOnly Property GetBatchSetupOrTearDownPosition() As Integer 'Return position (0 based) of setup/teardown in batch mode, otherwise return -1
        Get
            Return _batchSetupOrTeardownPosition
        End Get
    End Property
    Public ReadOnly Property GetBatchSetupOrTearDownParam() As String 'Return parameter of setup/teardown in batch mode, otherwise return empty string
        Get
            Return _batchSetupOrTeardownParam
        End Get
    End Property
    ''' <summary>
    ''' Every executive call passes the current thread's name, so the thread must be named
    ''' before construction and later calls must come from that same thread. Errors here are
    ''' reported, not thrown: setup stops at the failing step, and the remaining fields keep
    ''' their defaults.
    ''' </summary>
    Sub New(ByVal selectedTestID() As Long, ByVal databaseAdapter As DatabaseLibrary.Adapter, ByVal pipeName As String)
        Try
            adapter = databaseAdapter
            testIDs = selectedTestID
            ' selectedTestID must hold at least one ID, and the first one is the current test.
            testID = testIDs(0)
            Dim pipebinding As New NetTcpBinding(SecurityMode.None)
            ' With infinite timeouts, a call that waits on the operator, such as a message
            ' box, never faults the channel. A stalled executive also blocks this thread
            ' indefinitely.
            pipebinding.OpenTimeout = TimeSpan.MaxValue
            pipebinding.CloseTimeout = TimeSpan.MaxValue
            pipebinding.SendTimeout = TimeSpan.MaxValue
            pipebinding.ReceiveTimeout = TimeSpan.MaxValue

            exec = New AppInteractionClient(pipebinding, New EndpointAddress(pipeName))
            ' The longest a socket waits (about 24.8 days); Mono's TCP channel refuses TimeSpan.MaxValue here.
            exec.InnerChannel.OperationTimeout = TimeSpan.FromMilliseconds(Integer.MaxValue)
            ' Under Mono, creating the channel leaves an ambient transaction on this thread; the
            ' test's database connections would enlist in it and fail for want of a DTC.
            System.Transactions.Transaction.Current = Nothing

            ' allSetupAssets is keyed by setup ID. GetSetupIDsForTest must run before
            ' GetCurrentSetupAssets because it is what sets currentSetupID. With no setups,
            ' currentSetupID is 0 and assets stays Nothing.
            allSetupAssets = exec.GetAssetsForTest(Threading.Thread.CurrentThread.Name)
            assetsUsed = ""
            GetSetupIDsForTest()
            assets = GetCurrentSetupAssets()

            appMode = exec.GetTestExecutiveSetting.TestExecutiveMode
            ' The troubleshooting flag matters only in Normal mode, where it chooses the
            ' product status.
            Dim troubleshooting As Boolean = CBool(exec.GetTestingMode(Threading.Thread.CurrentThread.Name))

            'Get device information
            devInfo = Me.exec.GetDUTInfo(Threading.Thread.CurrentThread.Name)
            _productModelNumber = devInfo.ModelNumber    'Default for Product is Model name
            _productSerialNumber = devInfo.SerialNumber
            _deviceModelNumber = _productModelNumber     'Default for Device is same as Model name
            _deviceSerialNumber = _productSerialNumber

            'Check to see whether the running test case is "Station Assets"
            If Threading.Thread.CurrentThread.Name.Equals("Station Assets") Then 'Pass address from Asset box
                ' On the Station Assets thread the device model and serial are taken from the
                ' DUT asset of the first setup. VB writes ByRef property arguments back, so
                ' devInfo's interface type and address can change too. With no DUT asset, all
                ' four keep their values.
                GetDUTInformationFromAssets(_deviceModelNumber, _deviceSerialNumber, devInfo.InterfaceType, devInfo.InterfaceAddress)
            End If

            _batchSetupOrTeardownPosition = -1
            If IsBatchThread() Then 'building batch thread and in batch mode
                ' The batch parameter has the form '<position>;<param>'; for example, '2;abc'
                ' gives position 2 and param 'abc'. A string without ';' or with a non-integer
                ' position throws.
                Dim tempStr As String = exec.GetStringParameter(Threading.Thread.CurrentThread.Name)
                Dim iPos As Integer = tempStr.IndexOf(";")

                _batchSetupOrTeardownPosition = Integer.Parse(tempStr.Substring(0, iPos))
                _batchSetupOrTeardownParam = tempStr.Substring(iPos + 1)
            End If


            If (appMode = ApplicationModeEnum.Engineering) Then
                productStatus = DatabaseLibrary.Adapter.ProductStatus.Engineering
                stationType = DatabaseLibrary.Adapter.StationType.Engineering
            ElseIf appMode = ApplicationModeEnum.Normal Then
                stationType = DatabaseLibrary.Adapter.StationType.Production
                If stationType = DatabaseLibrary.Adapter.StationType.Production Then
                    If Not troubleshooting Then
                        productStatus = DatabaseLibrary.Adapter.ProductStatus.Production
                    Else
                        productStatus = DatabaseLibrary.Adapter.ProductStatus.Troubleshooting
                    End If
                End If
            ElseIf appMode = ApplicationModeEnum.Service Then
                stationType = DatabaseLibrary.Adapter.StationType.Service
                ' If the calibration status cannot be resolved, the rest of setup is skipped.
                ' promptTitle, the measurement file name, TestStation and startTime then keep
                ' their defaults.
                If Not SetProdStatusForService(devInfo.ModelNumber, devInfo.SerialNumber) Then Return
            ElseIf appMode = ApplicationModeEnum.Troubleshooting Then
                ' Troubleshooting leaves productStatus at its default, and Simulation below
                ' leaves stationType at its default.
                stationType = DatabaseLibrary.Adapter.StationType.Troubleshooting
            Else
                productStatus = DatabaseLibrary.Adapter.ProductStatus.Simulation
            End If

            _calculatedUncertainty = String.Empty
            _appliedToSpecUncertainty = String.Empty
            _uncertaintyTestAttribute = String.Empty
            ' The title drops any _REV or _CM suffix from the model number.
            promptTitle = GenericTestClass.ModelNumberWithoutRev(devInfo.ModelNumber) & " (S/N: " & devInfo.SerialNumber & ")"
            _measurementFileName = GetMeasurementFileName(Threading.Thread.CurrentThread.Name)
            _testStation = exec.GetTestExecutiveSetting.TestStation

            ' startTime opens the first TestTime interval, and SaveResults restarts it after
            ' each save.
            startTime = Now
        Catch ex As Exception
            Dim msg As String = "Pipe name: " + pipeName + vbNewLine + "Message: " + ex.Message
            Me.ReportError(msg)
            Me.ReportLog(msg + vbNewLine + "Stack Trace: " + ex.StackTrace, System.Diagnostics.TraceEventType.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Flags the latest measurement of each test that depends on parentTestID, and of their
    ''' dependents in turn, for more testing. This runs only in Production mode. results and
    ''' depth are ByRef and shared by the whole walk.
    ''' </summary>
    Private Sub SetMoreTestingForDependentTests(ByVal parentTestID As Long, ByRef results As DataTable, ByRef depth As Integer)
        If Not Me.IsProductionMode Then Return 'Dependents only run in Production Mode

        ' The latest results for the product are loaded once, at the top call, and reused at
        ' every level.
        If depth = 0 And results Is Nothing Then
            results = New DataTable
            If Not adapter.GetMeasurementResultLatest(results, devInfo.SerialNumber, devInfo.ModelNumber, stationType, "MeasurementID,Tests.TestID AS TestID", 0, productStatus) Then
                Me.ReportError("Failed to get latest measurement results")
                Return
            End If
            Me.ReportActivity("Setting dependent tests for more testing...")
        End If

        'Restrict depth in case of circular dependencies
        If depth > 10 Then Return
        ' depth is ByRef and never decremented, so it counts every call in the whole walk
        ' rather than the nesting level. Once eleven calls have run, further dependents are
        ' not visited.
        depth = depth + 1

        Dim dependents As New DataTable
        If Not adapter.GetTestDependents(dependents, parentTestID, devInfo.ModelNumber) Then
            Me.ReportError("Failed to get test dependents")
            Return
        End If

        For Each dependent As DataRow In dependents.Rows
            Dim rows() As DataRow = results.Select("TestID=" & dependent("TestID").ToString)
            ' A dependent with exactly one latest result is flagged. One with no result has
            ' not been run and is skipped. One with several results is reported and skipped.
            If rows.Length = 1 Then
                Dim measurementID As Long = rows(0)("MeasurementID")
                Dim dependentTestID As Long = rows(0)("TestID")

                ' A failure to flag stops this level only; the levels above carry on with
                ' their remaining dependents.
                If Not adapter.SetTestForMoreTesting(measurementID) Then
                    Me.ReportError("Failed to set MeasurementID " & measurementID & " to more testing")
                    Return
                End If

                'Recursion to find nested dependents
                SetMoreTestingForDependentTests(dependentTestID, results, depth)

                'Reload test list
                Me.ReloadTestList()
            ElseIf rows.Length > 1 Then
                Me.ReportError("TestID '" & parentTestID & "' has more than one latest test result for " & devInfo.ModelNumber & ": " & devInfo.SerialNumber)
            End If
        Next
    End Sub
    Protected Sub SetDependentsForMoreTestingFlag(ByVal moreTesting As Boolean)
        _moreTestingForDependentTests = moreTesting
    End Sub
    ''' <summary>
    ''' Dispose(False) does nothing. The measurement file is removed first. A channel that fails
    ''' to close, for example a faulted one, is aborted instead. exec is Nothing afterwards, so
    ''' any later report call fails.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal isDisposing As Boolean)
        If isDisposing Then
            Try
                If IO.File.Exists(Me.measurementFileName) Then
                    IO.File.Delete(Me.measurementFileName)
                End If
            Catch ex As Exception
                Me.ReportError(String.Format("Temporary measurement file could not be deleted.  Please delete {0} manually after testing is complete.", Me.measurementFileName))
            End Try

            Try
                If (exec.State() <> CommunicationState.Closed) Then
                    exec.Close()
                End If
            Catch ex As Exception
                exec.Abort()
            End Try
            exec = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Necessary function for IDisposable interface.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Plot test data on the chart. *Specification must have an upper limit and lower limit or no limit at all*
    ''' </summary>
    ''' <param name="seriesName">String. Sets the legend label of the data being points</param>
    ''' <param name="xValue">Double. X-axis data</param>
    ''' <param name="yValue">Double. Y-axis data</param>
    ''' <param name="upperLimitValue">Double (default is 999). Y-axis's upper limit value drawn on chart</param>
    ''' <param name="lowerLimitValue">Double (default is -999). Y-axis's lower limit value drawn on chart</param>
    ''' <param name="axisXlabel">String (default is an empty string). X-axis's label</param>
    ''' <param name="axisYlabel">String (default is an empty string). Y-axis's label</param>
    ''' <remarks></remarks>
    Public Overridable Sub ReportData(ByVal seriesName As String, ByVal xValue As Double, ByVal yValue As Double, _
                                                         Optional ByVal upperLimitValue As Double = 999, Optional ByVal lowerLimitValue As Double = -999, _
                                                         Optional ByVal axisXlabel As String = "", Optional ByVal axisYlabel As String = "")
        ' Scalar overloads plot one point, with the limits defaulting to ±999.
        Dim values As New List(Of Double)
        Dim results As New List(Of Double)
        Dim lowerLimit As New List(Of Double)
        Dim upperLimit As New List(Of Double)

        values.Add(xValue)
        results.Add(yValue)
        upperLimit.Add(upperLimitValue)
        lowerLimit.Add(lowerLimitValue)

        UpdateChart(seriesName, values, results, upperLimit, lowerLimit, axisXlabel, axisYlabel)
    End Sub
    ''' <summary>
    ''' Plot data to chart (1D)
    ''' </summary>
    ''' <param name="seriesName">String. Sets the legend label of the data being points</param>
    ''' <param name="xValue">Array of Double</param>
    ''' <param name="yValue">Array of Double</param>
    ''' <param name="upperLimitValue">Double (default is null). Y-axis's upper limit value drawn on chart</param>
    ''' <param name="lowerLimitValue">Double (default is null). Y-axis's lower limit value drawn on chart</param>
    ''' <param name="axisXlabel">String (default is an empty string). X-axis's label</param>
    ''' <param name="axisYlabel">String (default is an empty string). Y-axis's label</param>
    ''' <remarks></remarks>
    Public Overridable Sub ReportData(ByVal seriesName As String, ByVal xValue() As Double, ByVal yValue() As Double, _
                                                         Optional ByVal upperLimitValue() As Double = Nothing, Optional ByVal lowerLimitValue() As Double = Nothing, _
                                                         Optional ByVal axisXlabel As String = "", Optional ByVal axisYlabel As String = "")
        ' With no limits given, empty limit lists are sent.
        Dim values As New List(Of Double)
        Dim results As New List(Of Double)
        Dim lowerLimit As New List(Of Double)
        Dim upperLimit As New List(Of Double)

        values.AddRange(xValue)
        results.AddRange(yValue)
        If upperLimitValue IsNot Nothing Then upperLimit.AddRange(upperLimitValue)
        If lowerLimitValue IsNot Nothing Then lowerLimit.AddRange(lowerLimitValue)

        UpdateChart(seriesName, values, results, upperLimit, lowerLimit, axisXlabel, axisYlabel)
    End Sub
    ''' <summary>
    ''' Plot test data on the chart. *Specification must have an upper limit and lower limit or no limit at all*
    ''' </summary>
    ''' <param name="seriesName">String. Sets the legend label of the data being points</param>
    ''' <param name="xValue">String. x-axis data</param>
    ''' <param name="yValue">Double. Y-axis data</param>
    ''' <param name="upperLimitValue">Double (default is 999). Y-axis's upper limit value drawn on chart</param>
    ''' <param name="lowerLimitValue">Double (default is -999). Y-axis's lower limit value drawn on chart</param>
    ''' <param name="axisXlabel">String (default is an empty string). X-axis's label</param>
    ''' <param name="axisYlabel">String (default is an empty string). Y-axis's label</param>
    ''' <remarks></remarks>
    Public Overridable Sub ReportData(ByVal seriesName As String, ByVal xValue As String, ByVal yValue As Double, _
                                                       Optional ByVal upperLimitValue As Double = 999, Optional ByVal lowerLimitValue As Double = -999, _
                                                       Optional ByVal axisXlabel As String = "", Optional ByVal axisYlabel As String = "")

        Dim results As New List(Of Double)
        Dim lowerLimit As New List(Of Double)
        Dim upperLimit As New List(Of Double)
        Dim pointFlag As New List(Of String)

        pointFlag.Add(xValue)
        results.Add(yValue)
        upperLimit.Add(upperLimitValue)
        lowerLimit.Add(lowerLimitValue)

        UpdateChartXValueString(seriesName, pointFlag, results, upperLimit, lowerLimit, axisXlabel, axisYlabel)
    End Sub
    ''' <summary>
    ''' Plot data to chart (2D)
    ''' </summary>
    ''' <param name="seriesName">String. Sets the legend label of the data being points</param>
    ''' <param name="xValue">List of Double</param>
    ''' <param name="yValue">List of Double</param>
    ''' <param name="upperLimitValue">Double (default is null). Y-axis's upper limit value drawn on chart</param>
    ''' <param name="lowerLimitValue">Double (default is null). Y-axis's lower limit value drawn on chart</param>
    ''' <param name="axisXlabel">String (default is an empty string). X-axis's label</param>
    ''' <param name="axisYlable">String (default is an empty string). Y-axis's label</param>
    ''' <remarks></remarks>
    Public Overridable Sub ReportData(ByVal seriesName As String, ByVal xValue As List(Of Double), ByVal yValue As List(Of Double), _
                                                         Optional ByVal upperLimitValue As List(Of Double) = Nothing, Optional ByVal lowerLimitValue As List(Of Double) = Nothing, _
                                                         Optional ByVal axisXlabel As String = "", Optional ByVal axisYlable As String = "")
        Dim values As New List(Of Double)
        Dim results As New List(Of Double)
        Dim lowerLimit As New List(Of Double)
        Dim upperLimit As New List(Of Double)

        values.AddRange(xValue)
        results.AddRange(yValue)
        If upperLimitValue IsNot Nothing Then upperLimit.AddRange(upperLimitValue)
        If lowerLimitValue IsNot Nothing Then lowerLimit.AddRange(lowerLimitValue)

        UpdateChart(seriesName, values, results, upperLimit, lowerLimit, axisXlabel, axisYlable)
    End Sub
    ''' <summary>
    ''' Plot data to chart (3D)
    ''' </summary>
    ''' <param name="seriesName">String. Sets the legend label of the data being points</param>
    ''' <param name="xValue">List of Double</param>
    ''' <param name="yValues">List of List(Of Double)</param>
    ''' <param name="upperLimitValue">Double (default is null). Y-axis's upper limit value drawn on chart</param>
    ''' <param name="lowerLimitValue">Double (default is null). Y-axis's lower limit value drawn on chart</param>
    ''' <param name="axisXlabel">String (default is an empty string). X-axis's label</param>
    ''' <param name="axisYlabel">String (default is an empty string). Y-axis's label</param>
    ''' <remarks></remarks>
    Public Overridable Sub ReportData(ByVal seriesName As String, ByVal xValue As List(Of Double), ByVal yValues As List(Of List(Of Double)), _
                                                                     Optional ByVal upperLimitValue As List(Of Double) = Nothing, Optional ByVal lowerLimitValue As List(Of Double) = Nothing, _
                                                                     Optional ByVal axisXlabel As String = "", Optional ByVal axisYlabel As String = "")

        Dim values As New List(Of Double)
        Dim results As New List(Of Double)
        Dim lowerLimit As New List(Of Double)
        Dim upperLimit As New List(Of Double)

        values.AddRange(xValue)
        ' All y series are joined end to end while x is sent once. Two series of three points
        ' over three x values send six y values.
        For yIndex As Integer = 0 To yValues.Count - 1
            results.AddRange(yValues(yIndex))
        Next
        If upperLimitValue IsNot Nothing Then upperLimit.AddRange(upperLimitValue)
        If lowerLimitValue IsNot Nothing Then lowerLimit.AddRange(lowerLimitValue)

        UpdateChart(seriesName, values, results, upperLimit, lowerLimit, axisXlabel, axisYlabel)
    End Sub
    Private Sub UpdateChart(ByVal seriesName As String, ByVal xValue As List(Of Double), ByVal yValue As List(Of Double), _
                            ByVal upperLimit As List(Of Double), ByVal lowerLimit As List(Of Double), _
                            ByVal axisXlabel As String, ByVal axisYlabel As String)
        ' Labels are sent only when at least one is non-blank. A Nothing label throws on Trim.
        If axisXlabel.Trim.Length = 0 AndAlso axisYlabel.Trim.Length = 0 Then
            exec.UpdateChart(Threading.Thread.CurrentThread.Name, seriesName, xValue, yValue, upperLimit, lowerLimit)
        Else
            exec.UpdateChartAndLabels(Threading.Thread.CurrentThread.Name, seriesName, xValue, yValue, upperLimit, lowerLimit, axisXlabel, axisYlabel)
        End If
    End Sub
    Public Overridable Sub UpdateChartXValueString(seriesName As String, xValue As List(Of String), yValue As List(Of Double), upperLimitValue As List(Of Double), lowerLimitValue As List(Of Double), axisXlabel As String, axisYlabel As String)
        If axisXlabel.Trim.Length = 0 AndAlso axisYlabel.Trim.Length = 0 Then
            exec.UpdateChartXValueString(Threading.Thread.CurrentThread.Name, seriesName, xValue, yValue, upperLimitValue, lowerLimitValue)
        Else
            exec.UpdateChartXValueStringAndLabels(Threading.Thread.CurrentThread.Name, seriesName, xValue, yValue, upperLimitValue, lowerLimitValue, axisXlabel, axisYlabel)
        End If
    End Sub
    ''' <summary>
    ''' In debug mode log entries are also shown on the Running tab, and so they also pause
    ''' there.
    ''' </summary>
    Public Overridable Sub ReportLog(ByVal message As String, ByVal severity As System.Diagnostics.TraceEventType)
        If IsDebugMode Then
            ReportActivity(message)
        End If

        exec.UpdateLog(message, severity)
    End Sub
    ''' <summary>
    ''' Call ReportActivity with textColor in DarkBlue whenever IsDebugMode returns true
    ''' </summary>
    ''' <param name="message">String. Text shown in Running tab</param>
    ''' <remarks></remarks>
    Public Overridable Sub ReportActivityDebug(ByVal message As String)
        If IsDebugMode Then
            ReportActivity(message, Drawing.Color.DarkBlue, False)
        End If
    End Sub
    ''' <summary>
    ''' Update text on the Running tab allowing color customization on text
    ''' </summary>
    ''' <param name="message">String. Text shown in Running tab</param>
    ''' <param name="textColor">Drawing. Color of text</param>
    ''' <param name="bold">Boolean. True is bold, False is not bold.</param>
    ''' <remarks></remarks>
    Public Overridable Sub ReportActivity(ByVal message As String, ByVal textColor As Drawing.Color, ByVal bold As Boolean)
        ' Every activity message, including errors and the debug echo of log entries, is a
        ' pause point through WaitIfPauseRequested.
        exec.UpdateActivity(Threading.Thread.CurrentThread.Name, message, True, textColor.Name, bold)
        Me.WaitIfPauseRequested()
    End Sub
    Public Overridable Sub ReportActivity(ByVal message As String)
        Me.ReportActivity(message, Drawing.Color.Black, False)
    End Sub
    Public Overridable Sub ReportError(ByVal message As String)
        Me.ReportActivity(message & vbNewLine, Drawing.Color.Red, True)
    End Sub
    ''' <summary>
    ''' Display an error message, and return detailed information about that message to the maximum inner most.
    ''' </summary>
    ''' <param name="msg">String. Header of error message. Inner exception message is shown below this header</param>
    ''' <param name="ex">System.Exception. Displays the exception to the maximum extent</param>
    ''' <remarks>Display an error message, and print detailed information about that message to the maximum inner most.</remarks>
    Public Overridable Sub ReportError(ByVal msg As String, ByVal ex As Exception)
        ' The header is followed by the message of each exception down the InnerException
        ' chain, outermost first.
        ReportError(msg)
        While (Not IsNothing(ex))
            ReportError(ex.Message)
            ex = ex.InnerException
        End While
    End Sub
    ''' <summary>
    ''' Displays the detailed information the exception to the maximum inner most
    ''' </summary>
    ''' <param name="ex">System.Exception. Displays the exception to the maximum extent</param>
    ''' <remarks></remarks>
    Public Overridable Sub ReportError(ByVal ex As Exception)
        ReportError("An exception was detected:", ex)
    End Sub
    ''' <summary>
    ''' Display text-based message, while storing result in database simultaneously. "value" must be a string.
    ''' </summary>
    ''' <param name="message">String. User messages or error messages while using Library</param>
    ''' <param name="buttons">Style of the MsgBox display.
    ''' <pre>
    '''	Uses one of the MsgBoxStyle values:
    '''		MsgBoxStyle.OkOnly			Displays OK button only.
    '''		MsgBoxStyle.OkCancel			Displays OK and Cancel buttons.
    '''		MsgBoxStyle.AbortRetryIgnore	Displays Abort, Retry, and Ignore buttons.
    '''		MsgBoxStyle.YesNoCancel		Displays Yes, No, and Cancel buttons.
    '''		MsgBoxStyle.YesNo			Displays Yes and No buttons.
    '''		MsgBoxStyle.RetryCancel		Displays Retry and Cancel buttons.
    '''		MsgBoxStyle.Critical			Displays Critical Message icon.
    '''		MsgBoxStyle.Question			Displays Warning Query.
    '''		MsgBoxStyle.Exclamation		Displays Warning Message.
    '''		MsgBoxStyle.Information		Displays Information Message.
    '''		MsgBoxStyle.DefaultButton1	First button is default.
    '''		MsgBoxStyle.DefaultButton2	Second button is default.
    '''		MsgBoxStyle.DefaultButton3	Third button is default.
    ''' </pre>
    '''</param>
    ''' <param name="setupID">
    ''' </param>
    ''' <returns>Returns one of the following MsgBoxResult values:
    ''' <pre>
    '''	MsgBoxResult.Ok			OK button was clicked.
    '''	MsgBoxResult.Cancel		Cancel button was clicked.
    '''	MsgBoxResult.Abort		Abort button was clicked.
    '''	MsgBoxResult.Retry		Retry button was clicked.
    '''	MsgBoxResult.Ignore		Ignore button was clicked.
    '''	MsgBoxResult.Yes			Yes button was clicked.
    '''	MsgBoxResult.No			No button was clicked.
    ''' </pre>
    ''' </returns>
    ''' <remarks>Message is shown after the sub/function "ShowTestPrompt" with a "Prompt number" is called.</remarks>
    Public Overridable Function ShowExecMessage(ByVal message As String, ByVal buttons As MsgBoxStyle, Optional ByVal setupID As Long = 0) As MsgBoxResult
        Return CType(exec.DisplayMsgBox(Threading.Thread.CurrentThread.Name, message, buttons, setupID), MsgBoxResult)
    End Function
    ''' <summary>
    ''' Set the chart to display X,Y Vaues logarithmically instead of linearly
    ''' </summary>
    ''' <param name="isLogarithmic">Boolean. If isLogarithmic is true, the chart displays values logarithmically. If it is false, the chart displays values linearly.</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetChartLogarithmic(ByVal isLogarithmic)
        ' The untyped argument is converted at run time, and a value that cannot become a
        ' Boolean throws InvalidCastException.
        exec.SetChartLogarithmic(Threading.Thread.CurrentThread.Name, CType(isLogarithmic, Boolean))
    End Sub
    ''' <summary>
    ''' Function to set the interface address of a device.  This update the value in the database so it's available to other test cases.
    ''' </summary>
    ''' <param name="InterfaceAddress">String. DUT's address available in database. Will be updated when this function is called.</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetInterfaceAddress(ByVal InterfaceAddress)
        ' The untyped argument is converted to String at run time.
        exec.SetInterfaceAddress(Threading.Thread.CurrentThread.Name, CType(InterfaceAddress, String))
    End Sub
    ''' <summary>
    ''' Test IDs are Long elsewhere in this class. Converting one above Integer.MaxValue to this
    ''' Integer parameter throws OverflowException.
    ''' </summary>
    Public Sub ReportCurrentTestID(ByVal currentTestID As Integer)
        exec.SetCurrentTestID(currentTestID)
    End Sub
    ''' <summary>
    ''' Returns List of assets attached to the current test.
    ''' </summary>
    ''' <returns>Returns List(of List(Of Object)) where the object list is Model, InterfaceType, Address, Asset Number, Characterized, Manufacturer, Serial Number, IsDUT</returns>
    ''' <remarks></remarks>
    Public Function GetAssets() As List(Of List(Of Object))
        Return assets
    End Function
    Public Function GetCurrentTestID() As Long
        Return testID
    End Function
    Protected Sub ReloadTestList()
        exec.ReloadTestListAfterTest(Threading.Thread.CurrentThread.Name)
    End Sub
    'Get SetupIDs based on current TestID
    'Return all SetupIDs in a List(Of Long)
    'Set currentSetupID too
    Private Function GetSetupIDsForTest() As List(Of Long)
        Dim setupIDs As New List(Of Long)
        If Not adapter.GetSetupIDs(setupIDs, testID) Then
            Return Nothing
        End If

        If setupIDs.Count = 0 Then
            currentSetupID = 0
        Else
            currentSetupID = setupIDs(0)
        End If

        Return setupIDs
    End Function
    ''' <summary>
    ''' Necessary function for interacting with AMS. Every time function reaches a ShowTestPrompt, it sends the ATE user information regarding how to setup asset/cables to do the testing.
    ''' </summary>
    ''' <param name="promptNumber">UInteger. Prompt number as you progress throughout the test. First prompt will be prompt number 1 (promptNumber = 1). 
    ''' <br/>Prompt numbers are stored throughout the database to bound that prompt to a specific step.</param>
    ''' <param name="buttons">Style of the MsgBox display.
    ''' <pre>
    '''	Uses one of the MsgBoxStyle values:
    '''		MsgBoxStyle.OkOnly			Displays OK button only.
    '''		MsgBoxStyle.OkCancel			Displays OK and Cancel buttons.
    '''		MsgBoxStyle.AbortRetryIgnore	Displays Abort, Retry, and Ignore buttons.
    '''		MsgBoxStyle.YesNoCancel		Displays Yes, No, and Cancel buttons.
    '''		MsgBoxStyle.YesNo			Displays Yes and No buttons.
    '''		MsgBoxStyle.RetryCancel		Displays Retry and Cancel buttons.
    '''		MsgBoxStyle.Critical			Displays Critical Message icon.
    '''		MsgBoxStyle.Question			Displays Warning Query.
    '''		MsgBoxStyle.Exclamation		Displays Warning Message.
    '''		MsgBoxStyle.Information		Displays Information Message.
    '''		MsgBoxStyle.DefaultButton1	First button is default.
    '''		MsgBoxStyle.DefaultButton2	Second button is default.
    '''		MsgBoxStyle.DefaultButton3	Third button is default.
    ''' </pre>
    '''</param>
    ''' <returns>Returns one of the following MsgBoxResult values:
    ''' <pre>
    '''	MsgBoxResult.Ok			OK button was clicked.
    '''	MsgBoxResult.Cancel		Cancel button was clicked.
    '''	MsgBoxResult.Abort		Abort button was clicked.
    '''	MsgBoxResult.Retry		Retry button was clicked.
    '''	MsgBoxResult.Ignore		Ignore button was clicked.
    '''	MsgBoxResult.Yes			Yes button was clicked.
    '''	MsgBoxResult.No			No button was clicked.
    ''' </pre>
    ''' </returns>
    ''' <remarks>
    ''' Asset number for corresponding setup can be retrieved by calling one of the following functions: 
    ''' <list type="bullet">
    ''' <item>GetAssets() Function - Returns List(of List(Of Object))</item>
    ''' <item>FindAssetNumber(ByVal position As Integer, ByRef assetNumber AS String) Function - Finds a specific asset in a list and returns its asset number</item>.
    ''' </list>
    ''' </remarks>
    Public Function ShowTestPrompt(ByVal promptNumber As UInteger, ByVal buttons As MsgBoxStyle) As MsgBoxResult
        ' In a batch thread, a Setup test prompts only at position 0, and a Teardown test
        ' prompts only at the last position, where position + 1 equals the batch size; with a
        ' batch of 4, the teardown prompts at position 3. Skipped prompts return Ok and leave
        ' the setup, assets and assetsUsed unchanged.
        If IsBatchThread() Then   'building batch thread and in batch mode
            Dim dtTestResult As New DataTable
            adapter.GetTestInfo(dtTestResult, testID)
            'Logic: If test is configured as Setup, only need to run it when it belongs to first test; if test is configured as Teardown, only need to run it when it belongs to last test
            If dtTestResult.Rows.Count <> 1 Then
                Me.ReportError("Test information is not found in database for TestID = " & testID.ToString())
            End If

            If dtTestResult.Rows(0)("Test").ToUpper.Equals("SETUP") Then
                If (Me.GetBatchSetupOrTearDownPosition() <> 0) Then
                    Return MsgBoxResult.Ok
                End If
            End If

            If dtTestResult.Rows(0)("Test").ToUpper.Equals("TEARDOWN") Then
                If (Me.exec.GetBatchSize(Threading.Thread.CurrentThread.Name) <> (Me.GetBatchSetupOrTearDownPosition + 1)) Then
                    Return MsgBoxResult.Ok
                End If
            End If
        End If


        ' Prompt numbers are 1-based indexes into the test's setup IDs in database order; with
        ' setups {41, 57}, prompt 2 selects setup 57. An invalid number returns Cancel without
        ' showing anything.
        If promptNumber = 0 Then
            ReportError("Prompt number must be greater than zero." & vbNewLine & Environment.StackTrace)
            Return vbCancel
        Else
            Dim setupIDs As List(Of Long) = GetSetupIDsForTest()
            If setupIDs Is Nothing Then
                ReportError("Failed to get test setups for current test")
                Return vbCancel
            End If
            If setupIDs.Count = 0 Then
                ReportError("Prompt number " & promptNumber & " is not specified in database.")
                Return vbCancel
            End If

            If promptNumber <= setupIDs.Count Then
                currentSetupID = setupIDs(promptNumber - 1)
            Else
                ReportError("Prompt number " & promptNumber & " is not specified in database.")
                Return vbCancel
            End If
        End If

        ' A return before the reload further down leaves assets as Nothing.
        assets = Nothing

        If currentSetupID > 0 Then
            Dim prompt As String
            Dim dtPrompt As New DataTable
            If Not adapter.GetTestSetupFromSetupID(dtPrompt, currentSetupID) Then
                ' Nothing converts to 0 here, which matches none of the MsgBoxResult values.
                Return Nothing
            End If
            If dtPrompt.Rows.Count = 1 AndAlso Not dtPrompt.Rows(0).IsNull("Prompt") Then
                prompt = dtPrompt.Rows(0)("Prompt")
            Else
                ReportError("Prompt(" & currentSetupID & ") is null")
                Return vbCancel
            End If
            Dim localPrompt As String = prompt
            ' Simulation mode skips asset substitution and asset tracking, so any placeholders
            ' stay in the prompt text.
            If appMode <> ApplicationModeEnum.Simulation Then
                'Get assets to display from prompt
                Dim localMatch As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(localPrompt, "\[\d+\]")
                ' Throws KeyNotFoundException if the executive supplied no assets for this
                ' setup ID.
                Dim allAssets As List(Of AssetDetails) = allSetupAssets(currentSetupID)
                If localMatch.Success Then
                    Dim i As Integer = 0
                    For Each asset As AssetDetails In allAssets
                        ' '[n]' is replaced by the n-th asset of the setup in list order, so
                        ' 'Connect [1] to [2]' names the first two assets. Placeholders beyond
                        ' the asset count stay as typed. The regex only checks that at least
                        ' one placeholder exists.
                        localPrompt = localPrompt.Replace("[" & (i + 1) & "]", "'" & asset.Manufacturer & " " & asset.ModelNumber & " (Asset#: " & asset.AssetNumber & ")'")
                        i = i + 1
                    Next
                End If
                'Get assets used (for test result)
                If String.IsNullOrEmpty(assetsUsed) Then assetsUsed = "," Else assetsUsed = "," & assetsUsed & ","
                For Each asset As AssetDetails In allAssets
                    If assetsUsed.IndexOf("," & asset.AssetNumber & ",") = -1 Then
                        assetsUsed = assetsUsed & asset.AssetNumber & ","
                    End If
                Next
                assetsUsed = assetsUsed.Trim(","c)
            End If
            assets = GetCurrentSetupAssets()

            ' Batch threads for any model other than BATCH record the setup and assets but
            ' show nothing.
            If IsBatchThread() AndAlso Not devInfo.ModelNumber.Equals("BATCH") Then
                Return MsgBoxResult.Ok
            End If

            ' A prompt identical, after substitution, to the last one shown is not shown again
            ' and returns Ignore. ResetTestPrompt clears the stored prompt so the next one is
            ' always shown.
            If currentPrompt = localPrompt Then
                'ignore repeated messages
                Return MsgBoxResult.Ignore
            Else
                currentPrompt = localPrompt
                Return ShowExecMessage(localPrompt, buttons, currentSetupID)
            End If
        End If
    End Function
    Public Sub ResetTestPrompt()
        currentPrompt = String.Empty
    End Sub
    'Input variables should be vanilla when passed in
    'These variables are output by this method if DUT is one of the assets
    Private Function GetDUTInformationFromAssets(ByRef model As String, ByRef sn As String, ByRef interfaceType As Integer, ByRef address As String) As Boolean
        ' The first asset flagged IsDUT in the current setup supplies all four outputs. With
        ' none, the arguments keep their values and False is returned.
        For Each asset As AssetDetails In allSetupAssets(currentSetupID)
            If asset.IsDUT Then
                model = asset.ModelNumber
                sn = asset.SerialNumber
                interfaceType = asset.InterfaceType
                address = asset.Address
                Return True
            End If
        Next

        'Not found, return false
        Return False
    End Function
    Private Function GetCurrentSetupAssets() As List(Of List(Of Object))
        Return GetSetupAssetsForSetupID(currentSetupID)
    End Function


    ''' <summary>
    ''' setupID 0 means no setup and gives Nothing. The inner list order is fixed and read by
    ''' index elsewhere: 0 model, 1 interface type, 2 address, 3 asset number, 4
    ''' isCharacterized, 5 manufacturer, 6 serial number, 7 isDUT.
    ''' </summary>
    Private Function GetSetupAssetsForSetupID(ByVal setupID As Long) As List(Of List(Of Object))
        If setupID = 0 Then Return Nothing
        Dim assets As New List(Of List(Of Object))
        For Each asset As AssetDetails In allSetupAssets(setupID)
            'Return the properties of the asset as expected
            Dim assetProperties As New List(Of Object)
            assetProperties.Add(asset.ModelNumber)
            assetProperties.Add(asset.InterfaceType)
            assetProperties.Add(asset.Address)
            assetProperties.Add(asset.AssetNumber)
            assetProperties.Add(asset.IsCharacterized)
            assetProperties.Add(asset.Manufacturer)
            assetProperties.Add(asset.SerialNumber)
            assetProperties.Add(asset.IsDUT)
            assets.Add(assetProperties)
        Next
        Return assets
    End Function
    ''' <summary>
    ''' Get assets from a specific setup based on the prompt number. Returns list of list of objects 
    ''' </summary>
    ''' <param name="promptNumber">Integer. Prompt number of specific setup to find the assets being used in that particular prompt.
    ''' <br>A prompt number (starting from 1) represents a Setup ID in its particular order.</br></param>
    ''' <returns>Returns List(of List(Of Object)) where the objects in the inner list is <see cref="assets">see asset list</see></returns>
    ''' <remarks>Similar implementation as <see cref="FindAssetNumber">FindAssetNumber</see>.
    ''' <br/>To find specific asset within the List(Of List(Of Object)), use the <see cref="FindAssetNumber">FindAssetNumber</see> function.
    ''' </remarks>
    Protected Function GetSetupAssetsForPrompt(ByVal promptNumber As Integer) As List(Of List(Of Object))
        ' This goes through GetSetupIDsForTest, so it also resets currentSetupID to the first
        ' setup. Errors other than a thread abort are rethrown, wrapped with the prompt
        ' number.
        Dim assets As List(Of List(Of Object))
        Dim setupID As Long = 0
        Try
            If promptNumber <= 0 Then
                Throw New ArgumentException("Prompt number, " & promptNumber.ToString & ", must be greater than zero.")
            End If
            Dim setupIDs As List(Of Long) = GetSetupIDsForTest()
            If setupIDs Is Nothing OrElse setupIDs.Count = 0 Then
                Throw New Exception("No setups are available for this test.")
            End If

            If promptNumber <= setupIDs.Count Then
                setupID = setupIDs(promptNumber - 1)
            Else
                Throw New ArgumentException("Prompt number " & promptNumber & " is not defined for this test.")
            End If

            assets = GetSetupAssetsForSetupID(setupID)
        Catch ex As Threading.ThreadAbortException
            'do nothing
        Catch ex As Exception
            Throw New Exception("Could not get setup assets for prompt " & promptNumber.ToString, ex)
        End Try

        ' After a thread abort the runtime raises the exception again at the end of its Catch,
        ' so this return is not reached in that case.
        Return assets
    End Function
    ''' <summary>
    ''' Used in calling RunInitialize method then RunIterate methods for each motherboard test point.
    ''' </summary>
    ''' <param name="instance">Object. A single cast section is instantiated.</param>
    ''' <param name="methodName">String. Takes the name of a function and runs the embedded code in that function.</param>
    ''' <returns>Returns an integer based on the state of the sub-routine.
    ''' <pre>Pass=-1, Fail=0, Abort=-2, Exception=-3. </pre></returns>
    ''' <remarks>
    ''' To learn more about instantiating, see <a href="http://msdn.microsoft.com/en-us/library/xewke8ya(VS.71).aspx">MSDN Instantiate classes.</a>
    ''' <br/>
    ''' To learn more about running a subroutine, see <a href="http://msdn.microsoft.com/en-us/library/xs43sk8k(VS.71).aspx">MSDN Calling Subroutines And Functions.</a>
    ''' </remarks>
    Protected Function MultipleMeasurements(ByRef instance As Object, ByVal methodName As String) As Integer

        ' Calls <methodName>_Initialize once, then <methodName>_Iterate once per entry of
        ' testIDs, then <methodName>_Terminate. The methods are found by reflection on this
        ' object's own type, so they must be public; a missing one yields Nothing and the run
        ' ends as EXCEPTION. Initialize and Iterate must return something whose text is an
        ' integer, such as an Integer. A ReturnCode value formats as its name and fails
        ' Integer.Parse.
        Dim dtMotherboardDefined As New DataTable
        Dim dtmotherboardMeasured As New DataTable
        Dim measurementIndex As Integer = 0
        Dim passFlag As Integer = 1
        Dim retAssets As New List(Of Object)
        Dim rc_initialize As ReturnCode
        Dim tType As Type
        Dim method As System.Reflection.MethodInfo
        ' parameters is shared by every call. Index 0 is the measurement index: 0 for
        ' Initialize, then 1, 2, 3 and so on for each Iterate, and Terminate sees the last
        ' one. Index 1 is the same list object each time.
        Dim parameters() As Object = {measurementIndex, retAssets}


        Try
            tType = Me.GetType
            method = tType.GetMethod(methodName & "_Initialize")
            rc_initialize = CType(Integer.Parse(method.Invoke(instance, parameters).ToString), ReturnCode)
            If rc_initialize <> ReturnCode.PASS Then Return rc_initialize

            method = tType.GetMethod(methodName & "_Iterate")
            For Each motherBoardTestID As Long In Me.testIDs
                ' testID is switched for each iteration and stays at the last ID processed,
                ' which is what later GetSpecsRow and save calls use.
                testID = motherBoardTestID
                measurementIndex += 1
                parameters(0) = measurementIndex

                Dim row As DataRow = GetSpecsRow("MeasurementDescription")
                Dim measureDescription As String = CType(row("MeasurementDescription"), System.String)

                Me.ReportActivity("Begin measurement '" & measureDescription & "'...")
                rc_initialize = CType(Integer.Parse(method.Invoke(instance, parameters).ToString), ReturnCode)
                Me.ReportCurrentTestID(CType(motherBoardTestID, Integer))

                ' EXCEPTION returns at once and skips Terminate. ABORT leaves the loop and
                ' still runs Terminate. Other codes such as INDETERMINATE neither stop the
                ' loop nor mark a failure.
                If rc_initialize = ReturnCode.EXCEPTION Then
                    'exception has occured
                    Return rc_initialize
                ElseIf (rc_initialize = ReturnCode.ABORT) Then
                    'terminate test
                    Exit For
                ElseIf rc_initialize = ReturnCode.FAIL Then   'test didn't pass
                    'Controlled by Test Executive. If Yes then don't stop running test. If No then stop and abort running test
                    If Not exec.GetTestExecutiveSetting.ContinueOnFailureFlag Then
                        ' Leaving here skips the passFlag update, but rc_initialize already
                        ' holds FAIL, and that is what gets returned.
                        Exit For
                    End If
                    passFlag = 0 'test failed
                End If
            Next

            'get to terminate before exiting
            method = tType.GetMethod(methodName & "_Terminate")
            method.Invoke(instance, parameters)
        Catch ex1 As Threading.ThreadAbortException
            ' The runtime raises ThreadAbortException again at the end of this Catch, so the
            ' caller does not receive the value set here.
            rc_initialize = ReturnCode.ABORT 'terminate test
        Catch ex As Exception
            Me.ReportError(ex.Message)
            rc_initialize = ReturnCode.EXCEPTION 'exception has occured
        Finally
            method = Nothing
            tType = Nothing
        End Try

        ' A failure earlier in the loop outranks a later PASS. With ContinueOnFailure set,
        ' FAIL followed by PASS returns FAIL.
        If rc_initialize <> ReturnCode.ABORT And rc_initialize <> ReturnCode.EXCEPTION And passFlag = 0 Then
            Return ReturnCode.FAIL 'test failed but testing continued to run all measurements.
        Else
            Return rc_initialize
        End If
    End Function
    ''' <summary>
    ''' PASS and FAIL share the values of VB True and False, so Convert.ToBoolean turns PASS
    ''' into True and FAIL into False. ABORT, EXCEPTION and INDETERMINATE are nonzero and would
    ''' also convert to True.
    ''' </summary>
    Public Enum ReturnCode
        FAIL = 0              'cast returns PASS if good data is returned,FAIL otherwise
        PASS = -1             'cast returns PASS if good data is returned,FAIL otherwise  
        ABORT = -2            'cast return ABORT if user aborts testing
        EXCEPTION = -3        'cast properly handles the exceptions and returns.  Does not bubble. Note: function will terminate testing
        INDETERMINATE = -4    'when result is within measurement uncertainty of spec limits
        ' Names the test libraries use for the same results
        TestPass = PASS
        TestPassed = PASS
        PassResultError = PASS
        Success = PASS
        MeasurementFailError = FAIL
        TestFailed = FAIL
        Failure = FAIL
        NotStarted = FAIL
        TestAborted = ABORT
        TestTerminated = ABORT
        TerminateCode = ABORT
        GeneralEventError = EXCEPTION
        CommunicationError = EXCEPTION
        TestError = EXCEPTION
        FailedWithException = EXCEPTION
        RunTimeException = EXCEPTION
        ErrorCode = EXCEPTION
        ExceptionCode = EXCEPTION
        [Error] = EXCEPTION
        PassCode = PASS
        NoErrorCode = PASS
        TS_RETURN_STATUS_PASS = PASS
        ScpiConnectionError = PASS
        FailedCode = FAIL
        FailCode = FAIL
        TS_RETURN_STATUS_FAIL = FAIL
        Ready = FAIL
        NameNotSetCode = ABORT
        TS_RETURN_STATUS_ABORTED = ABORT
        UserCancelled = ABORT
        DeviceCommunicationError = ABORT
        ErrorGeneral = ABORT
        NoError = ABORT
        HardFail = EXCEPTION
        TS_RETURN_STATUS_ERROR = EXCEPTION
        MeasurementSoftwareError = EXCEPTION
        ScpiStringError = EXCEPTION
        ' Names the power, RF performance and aux-feature libraries use (meaning as in their catch/return paths)
        TEST_PASS = PASS
        OperationSuccess = PASS
        QuitCode = PASS
        CONTINUE_WITH_SUCCESS = PASS
        TERMINATE_WITH_SUCCESS = PASS
        TEST_COMPLETE = PASS
        noErrorRet = PASS
        testExecuted = PASS
        TestFail = FAIL
        TEST_FAIL = FAIL
        ERROR_FAIL = FAIL
        OperationFailure = FAIL
        errorRet = FAIL
        [Default] = ABORT
        ERROR_CANCELLED = ABORT
        FAILTerminate = ABORT
        InternalErrorCode = ABORT
        NoTestPerformed = ABORT
        NotPerformed = ABORT
        OperationCancelledByUser = ABORT
        OperatorCancelled = ABORT
        SKIP = ABORT
        SessionError = ABORT
        TERMINATE_WITH_ERROR = ABORT
        TEST_ABORTED = ABORT
        TestAbortedManually = ABORT
        TestFailError = ABORT
        TestTerminatedByUserIntevention = ABORT
        abortRet = ABORT
        testNotExecuted = ABORT
        COMMAND_ERROR = EXCEPTION
        ConfigurationError = EXCEPTION
        ERROR_EXCEPTION = EXCEPTION
        FunctionError = EXCEPTION
        InitializingErrorShutdown = EXCEPTION
        InvalidConditionErrorCode = EXCEPTION
        SystemError = EXCEPTION
        SystemOrMeasurementErrorOccurred = EXCEPTION
        TEST_ERROR_RETURN = EXCEPTION
        TerminatingErrorShutdown = EXCEPTION
        TestAbortedError = EXCEPTION
        TestExecutionError = EXCEPTION
        TestingErrorShutdown = EXCEPTION
        UnspecifiedError = EXCEPTION
        errorTerminate = EXCEPTION
    End Enum
    ''' <summary>
    ''' Save TraceData/Chart Data/Measurement Data to disk as .txt files
    ''' </summary>
    ''' <param name="fileName">String. Absolute file path to save to disk.</param>
    ''' <param name="xHeader">String. Label for X values</param>
    ''' <param name="x">Array of Double. X values to record to disk.</param>
    ''' <param name="yHeader">String. Label for Y values</param>
    ''' <param name="y">Array of Double. Y values to record to disk.</param>
    ''' <param name="upperLimitHeader">String (optional). Y-axis's Upper Limit</param>
    ''' <param name="upperLimitValue">Array of Double (optional). Y-axis's upper limit values</param>
    ''' <param name="lowerLimitHeader">String (optional). Y-axis's Lower Limit</param>
    ''' <param name="lowerLimitValue">Array of Double (optional). Y-axis's lower limit values</param>
    ''' <remarks></remarks>
    Public Overridable Sub SaveTraceToText(ByVal fileName As String, _
                                           ByVal xHeader As String, ByVal x() As Double, _
                                           ByVal yHeader As String, ByVal y() As Double, _
                                           Optional ByVal upperLimitHeader As String = "Upper Limit", Optional ByVal upperLimitValue() As Double = Nothing, _
                                           Optional ByVal lowerLimitHeader As String = "Lower Limit", Optional ByVal lowerLimitValue() As Double = Nothing)
        ' The file is overwritten. x sets the row count, and y and any limit arrays are
        ' indexed alongside it, so they must be at least as long. Columns are joined with ', '
        ' in the order x, y, upper, lower.
        Dim traceFile As New System.IO.StreamWriter(fileName)
        If upperLimitValue Is Nothing And lowerLimitValue Is Nothing Then
            traceFile.WriteLine(xHeader & ", " & yHeader)
        ElseIf upperLimitValue IsNot Nothing And lowerLimitValue Is Nothing Then
            traceFile.WriteLine(xHeader & ", " & yHeader & ", " & upperLimitHeader)
        ElseIf lowerLimitValue IsNot Nothing And upperLimitValue Is Nothing Then
            traceFile.WriteLine(xHeader & ", " & yHeader & ", " & lowerLimitHeader)
        Else
            traceFile.WriteLine(xHeader & ", " & yHeader & ", " & upperLimitHeader & ", " & lowerLimitHeader)
        End If

        Dim i As Integer
        For i = 0 To x.GetUpperBound(0)
            If upperLimitValue Is Nothing And lowerLimitValue Is Nothing Then
                traceFile.WriteLine(x(i).ToString & ", " & y(i).ToString)
            ElseIf upperLimitValue IsNot Nothing And lowerLimitValue Is Nothing Then
                traceFile.WriteLine(x(i).ToString & ", " & y(i).ToString & ", " & upperLimitValue(i))
            ElseIf lowerLimitValue IsNot Nothing And upperLimitValue Is Nothing Then
                traceFile.WriteLine(x(i).ToString & ", " & y(i).ToString & ", " & lowerLimitValue(i))
            Else
                traceFile.WriteLine(x(i).ToString & ", " & y(i).ToString & ", " & upperLimitValue(i) & ", " & lowerLimitValue(i))
            End If
        Next

        traceFile.Close()
    End Sub
    ''' <summary>
    ''' Replaces the whole comma-separated list gathered by ShowTestPrompt; later prompts append
    ''' to this value.
    ''' </summary>
    Protected Sub OverwriteAssetUsed(ByVal assetstr As Object)
        assetsUsed = CStr(assetstr)
    End Sub

    Public Overridable Sub SaveTestResultWithUncertainty(ByVal returnCode As ReturnCode, ByVal result As Double, ByVal resultUncertainty As String, Optional ByVal resultDescription As String = "", _
                                                     Optional ByVal resultLocation As Double = -999, Optional ByVal resultLocationDescription As String = "", _
                                                     Optional ByVal measurementFile As String = "", Optional ByVal overwriteRecord As Boolean = False)
        Dim testpointResults As System.Data.DataTable = Nothing
        SaveTestResultWithUncertainty(returnCode, result, resultUncertainty, testpointResults, resultDescription, resultLocation, resultLocationDescription, measurementFile, overwriteRecord)
    End Sub
    Public Overridable Sub SaveTestResultWithUncertainty(ByVal returnCode As ReturnCode, ByVal result As Double, ByVal resultUncertainty As String, ByRef testpointResults As System.Data.DataTable, Optional ByVal resultDescription As String = "", _
                                                     Optional ByVal resultLocation As Double = -999, Optional ByVal resultLocationDescription As String = "", _
                                                     Optional ByVal measurementFile As String = "", Optional ByVal overwriteRecord As Boolean = False)

        ' ABORT and EXCEPTION are reported and not saved. FAIL and INDETERMINATE are saved
        ' with passFlag False, and the code itself goes to the PassFlag column when the table
        ' has one.
        Dim passFlag As Boolean = False
        If (returnCode = ReturnCode.PASS) Then
            passFlag = True
        End If

        If returnCode = ReturnCode.ABORT Then
            Me.ReportError("Test has been aborted.  Test Result will not be saved to database.")
        ElseIf returnCode = ReturnCode.EXCEPTION Then
            Me.ReportError("An exception has occured during test.  Test Result will not be saved to database.")
        Else
            SaveResultsIntoDatabaseWithUncertaintyResult(returnCode, passFlag, result, resultUncertainty, resultDescription, resultLocation, resultLocationDescription, measurementFile, testpointResults, overwriteRecord)
        End If

    End Sub
    Public Overridable Sub SaveTestResult(ByVal returnCode As ReturnCode, ByVal result As Double, Optional ByVal resultDescription As String = "", _
                                                     Optional ByVal resultLocation As Double = -999, Optional ByVal resultLocationDescription As String = "", _
                                                     Optional ByVal measurementFile As String = "", Optional ByVal overwriteRecord As Boolean = False)
        Dim testpointResults As System.Data.DataTable = Nothing
        SaveTestResult(returnCode, result, testpointResults, resultDescription, resultLocation, resultLocationDescription, measurementFile, overwriteRecord)
    End Sub
    Public Overridable Sub SaveTestResult(ByVal returnCode As ReturnCode, ByVal result As Double, ByRef testpointResults As System.Data.DataTable, Optional ByVal resultDescription As String = "", _
                                                     Optional ByVal resultLocation As Double = -999, Optional ByVal resultLocationDescription As String = "", _
                                                     Optional ByVal measurementFile As String = "", Optional ByVal overwriteRecord As Boolean = False)
        Dim passFlag As Boolean = False
        If (returnCode = ReturnCode.PASS) Then
            passFlag = True
        End If

        If returnCode = ReturnCode.ABORT Then
            Me.ReportError("Test has been aborted.  Test Result will not be saved to database.")
        ElseIf returnCode = ReturnCode.EXCEPTION Then
            Me.ReportError("An exception has occured during test.  Test Result will not be saved to database.")
        Else
            SaveResultsIntoDatabaseWithUncertaintyResult(returnCode, passFlag, result, "", resultDescription, resultLocation, resultLocationDescription, measurementFile, testpointResults, overwriteRecord)
        End If

    End Sub

    Public Overridable Sub SaveResultsIntoDatabase(ByVal passFlag As Boolean, ByVal result As Double, _
                                                 Optional ByVal resultDescription As String = "", Optional ByVal resultLocation As Double = -999, Optional ByVal resultLocationDescription As String = "", _
                                                 Optional ByVal measurementFile As String = "", Optional ByRef testpointResults As System.Data.DataTable = Nothing, Optional ByVal overwriteRecord As Boolean = False)
        Dim retCode As ReturnCode
        If passFlag Then
            retCode = ReturnCode.PASS
        Else
            retCode = ReturnCode.FAIL
        End If

        SaveResultsIntoDatabaseWithUncertaintyResult(retCode, passFlag, result, "", resultDescription, resultLocation, resultLocationDescription, measurementFile, testpointResults, overwriteRecord)

    End Sub

    Public Overridable Sub SaveResultsIntoDatabaseForDevice(ByVal passFlag As Boolean, ByVal result As Double, _
                                                 Optional ByVal resultDescription As String = "", Optional ByVal resultLocation As Double = -999, Optional ByVal resultLocationDescription As String = "", _
                                                 Optional ByVal measurementFile As String = "", Optional ByRef testpointResults As System.Data.DataTable = Nothing, Optional ByVal overwriteRecord As Boolean = False)

        ' Saves twice: first under the device model and serial, then under the product's, with
        ' overwrite forced so the product's latest record for this test is replaced if it
        ' exists. When device and product are the same, both saves go to one product and the
        ' second overwrites the first.
        Dim retCode As ReturnCode
        If passFlag Then
            retCode = ReturnCode.PASS
        Else
            retCode = ReturnCode.FAIL
        End If

        'Save data into the database with Model Number and SerialNumber specified on the Device section
        Me.SaveResults(retCode, passFlag, result, "", resultDescription, resultLocation, resultLocationDescription, measurementFile, testpointResults, overwriteRecord, _deviceModelNumber, _deviceSerialNumber)

        'Save data into the database with Model Number and SerialNumber specified on the Product section
        Me.SaveResults(retCode, passFlag, result, "", resultDescription, resultLocation, resultLocationDescription, measurementFile, testpointResults, True, _productModelNumber, _productSerialNumber)

    End Sub
    Private Sub SaveResultsIntoDatabaseWithUncertaintyResult(ByVal retCode As ReturnCode, ByVal passFlag As Boolean, ByVal result As Double, ByVal resultUncertainty As String, _
                                                 Optional ByVal resultDescription As String = "", _
                                                 Optional ByVal resultLocation As Double = -999, _
                                                 Optional ByVal resultLocationDescription As String = "", _
                                                 Optional ByVal measurementFile As String = "", _
                                                 Optional ByRef testpointResults As System.Data.DataTable = Nothing, Optional ByVal overwriteRecord As Boolean = False)
        Me.SaveResults(retCode, passFlag, result, resultUncertainty, resultDescription, resultLocation, resultLocationDescription, measurementFile, testpointResults, overwriteRecord, devInfo.ModelNumber, devInfo.SerialNumber)
    End Sub


    Private Sub SaveResults(ByVal retCode As ReturnCode, ByVal passFlag As Boolean, ByVal result As Double, ByVal resultUncertainty As String, _
                                                 Optional ByVal resultDescription As String = "", _
                                                 Optional ByVal resultLocation As Double = -999, _
                                                 Optional ByVal resultLocationDescription As String = "", _
                                                 Optional ByVal measurementFile As String = "", _
                                                 Optional ByRef testpointResults As System.Data.DataTable = Nothing, _
                                                 Optional ByVal overwriteRecord As Boolean = False, Optional ByVal modelNumber As String = "", Optional ByVal serialNumber As String = "")
        ' The Finally restarts startTime on every exit, including the early ones, so TestTime
        ' always runs from the previous save attempt or from construction.
        Try
            ' An empty model or serial falls back to the product values.
            If modelNumber.Equals(String.Empty) Then modelNumber = _productModelNumber
            If serialNumber.Equals(String.Empty) Then serialNumber = _productSerialNumber

            ' Troubleshooting and Simulation stop here, before any database access.
            If appMode = ApplicationModeEnum.Troubleshooting Or appMode = ApplicationModeEnum.Simulation Then Exit Sub 'don't save results in Troubleshooting OR Simulation modes

            Dim productID As Long
            If Not adapter.GetProductID(productID, serialNumber, modelNumber, productStatus) Then
                ReportError("Failed to get Product ID for " + modelNumber + " (" + serialNumber + ")")
                Exit Sub
            End If

            ' A negative ID is treated as duplicate products and 0 as no product. Service mode
            ' never creates a product; other modes add one and read its ID back.
            If (productID < 0) Then
                ReportError("Duplicate Products found: " + modelNumber + " (" + serialNumber + ")")
                Exit Sub
            ElseIf (productID = 0) Then
                If (appMode = ApplicationModeEnum.Service) Then
                    ReportError("No Product found: " + modelNumber + " (" + serialNumber + ")")
                    Exit Sub
                End If

                'Get product table schema
                Dim dtProduct As New DataTable
                If Not adapter.GetTableColumnSchema(dtProduct, "Products") Then
                    Exit Sub
                End If

                'Get model ID
                Dim modelid As Long
                If Not adapter.GetModelID(modelid, modelNumber) Then
                    Exit Sub
                End If

                'Add a new row
                Dim newrow As DataRow = dtProduct.NewRow
                newrow("ModelID") = modelid
                newrow("SerialNumber") = serialNumber
                newrow("FWVersion") = devInfo.Version
                newrow("FirstPassYield") = True
                ' A new product starts as Engineering, as Begining on a production station, or
                ' as Recalibrate on a service station. Any other combination is reported, and
                ' nothing is saved.
                If (appMode = ApplicationModeEnum.Engineering) Then
                    newrow("ProductStatus") = DatabaseLibrary.Adapter.ProductStatus.Engineering
                ElseIf stationType = DatabaseLibrary.Adapter.StationType.Production Then
                    newrow("ProductStatus") = DatabaseLibrary.Adapter.ProductStatus.Begining
                ElseIf stationType = DatabaseLibrary.Adapter.StationType.Service Then
                    newrow("ProductStatus") = DatabaseLibrary.Adapter.ProductStatus.Recalibrate
                Else
                    ReportError("Unknown ProductStatus for " + modelNumber + " (" + serialNumber + ")" + vbNewLine + vbTab + "Station Type: " + stationType.ToString + ", Application Mode: " + appMode.ToString)
                    Exit Sub
                End If

                dtProduct.Rows.Add(newrow)

                ReportActivity("Saving new product into Products table...")
                If Not adapter.AddProducts(dtProduct) Then
                    ReportError("FAILED to save product result!")
                    Exit Sub
                End If

                'Get ProductID for it just got saved
                If Not adapter.GetProductID(productID, serialNumber, modelNumber, productStatus) Then
                    ReportError("Failed to get Product ID for " + modelNumber + " (" + serialNumber + ")")
                    Exit Sub
                End If
                If (productID <= 0) Then
                    ReportError("Could not find Product ID " & productID & " after adding record for " & modelNumber & ": " & serialNumber)
                    Exit Sub
                End If
            End If

            ' Check ProductStatus of testing product 
            Dim dtProduct2 As New DataTable
            If Not adapter.GetProductInformation(dtProduct2, serialNumber, modelNumber, productStatus, "[Products].ProductID AS ProductID,[Products].ModelID AS ModelID,ProductStatus,SerialNumber,Options,FWVersion") Then
                ReportError("Failed to get product information")
                Exit Sub
            End If
            If dtProduct2.Rows.Count <> 1 Then
                ReportError("Single Products record not available for " + modelNumber + ": " + serialNumber)
                Exit Sub
            End If


            ' In Normal mode any result that is not a pass, INDETERMINATE included, clears
            ' FirstPassYield for the product.
            If (appMode = ApplicationModeEnum.Normal And passFlag = False) Then
                If Not adapter.SetManufacturingField(productID, "FirstPassYield", "0") Then
                    ReportError("Failed to set First Pass Yield to False")
                    Exit Sub
                End If
            End If

            Dim tblSpecs As New DataTable
            ' Outside Service mode the spec is looked up by the product model number, whatever
            ' modelNumber was passed in.
            If (appMode = ApplicationModeEnum.Service) Then
                If Not adapter.GetOneProductTestSpecificationService(tblSpecs, modelNumber, stationType, testID, serialNumber, "Specifications.SpecsID,Tests.ResultTypeID AS ResultTypeID,TestSpecUpperLimit,TestSpecLowerLimit,TestSpecLowerLimit,SalesSpecUpperLimit,SalesSpecLowerLimit,SpecUnits,Uncertainty,Models.*") Then
                    ReportError("Failed to get specification for " + devInfo.ModelNumber + ": " & testID)
                    Exit Sub
                End If
            Else 'Do not get test uncertainty for routing or basic signal path tests
                If Not adapter.GetOneProductTestSpecification(tblSpecs, _productModelNumber, stationType, testID, "Specifications.SpecsID,Tests.ResultTypeID AS ResultTypeID,TestSpecUpperLimit,TestSpecLowerLimit,SpecUnits") Then
                    ReportError("Failed to get specification for " + modelNumber + ": " & testID)
                    Exit Sub
                End If
            End If

            If tblSpecs.Rows.Count = 0 Then
                ReportError("Specification not available for " + modelNumber + ": " & testID)
                Exit Sub
            End If

            Dim tblMeasure As New DataTable
            If Not adapter.GetTableColumnSchema(tblMeasure, "Measurements") Then
                ReportError("Failed to get 'MeasurementResult' schema for saving results")
                Exit Sub
            End If

            Dim RowMeasure As DataRow = tblMeasure.NewRow

            ' Overwrite loads the latest record for this test into the table. If there is
            ' none, the result is inserted instead.
            If (overwriteRecord) Then
                ' If we want to overwrite the record, get the ResultID to update
                Dim dtOverwrite As New DataTable
                If Not adapter.GetMeasurementResultLatest(dtOverwrite, serialNumber, modelNumber, stationType, "MeasurementID", testID, productStatus) Then
                    ReportError("Could not get the latest measurement results before save")
                    Exit Sub
                End If

                If dtOverwrite.Rows.Count = 0 Then
                    overwriteRecord = False
                Else
                    tblMeasure.ImportRow(dtOverwrite.Rows(0))
                    ' AcceptChanges marks the imported row Unchanged, so the writes below
                    ' leave it Modified rather than Added.
                    tblMeasure.AcceptChanges() ' this prevents checkfield errors from triggering when the row is changed
                    RowMeasure = tblMeasure.Rows(0)
                End If
            End If

            RowMeasure("ProductID") = productID
            RowMeasure("SpecsID") = tblSpecs.Rows(0)("SpecsID")
            RowMeasure("DateRevised") = Now
            RowMeasure("Passed") = passFlag
            ' Saving clears the more-testing flag on the measurement being saved.
            RowMeasure("MoreTesting") = 0
            RowMeasure("Result") = result

            ' TestTime is in minutes to one decimal: 95 seconds gives 1.58, which is stored as
            ' 1.6.
            RowMeasure("TestTime") = Math.Round(((DateDiff(DateInterval.Second, Me.startTime, Now) / 60)), 1)
            RowMeasure("Station") = Me.TestStation
            RowMeasure("LibraryVersion") = exec.GetTestExecutiveSetting.TestLibraryGPRG & " " & exec.GetTestExecutiveSetting.TestLibraryVersion
            RowMeasure("FirmwareVersion") = devInfo.Version
            RowMeasure("AMSVersion") = exec.GetTestExecutiveSetting.TestExecutiveVersion

            ' Without a ResultUncertainty column the uncertainty is dropped and reported, but
            ' the save still goes ahead.
            If (tblMeasure.Columns.Contains("ResultUncertainty")) Then
                RowMeasure("ResultUncertainty") = resultUncertainty
            ElseIf Not resultUncertainty.Trim.Equals(String.Empty) Then
                ReportError("Measurement Uncertainty can not be saved because Measurements.ResultUncertainty field isn't found in database.")
            End If

            If tblMeasure.Columns.Contains("PassFlag") Then
                RowMeasure("PassFlag") = retCode
            End If
            If resultDescription <> "" Then
                RowMeasure("ResultDescription") = resultDescription
            End If

            ' set location and location description if there is a location
            If resultLocation <> -999 Then
                RowMeasure("ResultLocation") = resultLocation
                RowMeasure("ResultLocationDescription") = resultLocationDescription
            End If

            If Not String.IsNullOrEmpty(measurementFile) And System.IO.File.Exists(measurementFile) Then

                Dim fs As New System.IO.FileStream(measurementFile, System.IO.FileMode.Open, IO.FileAccess.Read)
                ' An empty file gives fs.Length - 1 = -1 and so an empty array.
                Dim fileBuffer(CInt(fs.Length - 1)) As Byte
                fs.Read(fileBuffer, 0, fileBuffer.Length)

                fs.Close()

                RowMeasure(GenericTestClass.MEASUREMENT_FILE_NAME) = fileBuffer
                fs.Dispose()

            End If

            'Save Assets Used
            If (exec.GetTestExecutiveSetting.AssetTrackingFlag AndAlso Not String.IsNullOrEmpty(assetsUsed)) Then
                RowMeasure("AssetUsed") = assetsUsed
            End If

            If overwriteRecord Then
                ReportActivity("Updating latest measurement results...")
                If Not adapter.UpdateMeasurement(tblMeasure) Then
                    ReportError("FAILED to update measurement result!")
                    Exit Sub
                End If
            Else
                ' save results in 'Measurement' table
                tblMeasure.Rows.Add(RowMeasure)

                ReportActivity("Adding result to 'Measurements' table...")
                Dim textResult As Boolean
                ' When test-point rows are given, the adapter call that also stores them is
                ' used.
                If testpointResults Is Nothing Then
                    textResult = adapter.AddMeasurements(tblMeasure, dtProduct2)
                Else
                    textResult = adapter.AddMeasurement(tblMeasure, testpointResults, dtProduct2, stationType)
                End If


                If Not textResult Then
                    ReportError("FAILED to add measurement result!")
                    Exit Sub
                End If
            End If

            ' The measurement file is deleted only after a successful save. Any Exit Sub above
            ' leaves it on disk.
            If Not String.IsNullOrEmpty(measurementFile) And System.IO.File.Exists(measurementFile) Then
                Try
                    System.IO.File.Delete(measurementFile)
                Catch ex As Exception
                    Dim msg As String = "Unable to delete measurement file: " & measurementFile
                    Me.ReportError(msg)
                    Me.ReportLog(msg & vbNewLine & "Message: " & ex.Message, System.Diagnostics.TraceEventType.Critical)
                End Try
            End If

            Dim resultType As DatabaseLibrary.Adapter.TestResultType = CInt(tblSpecs.Rows(0)("ResultTypeID"))
            ' Result and limits are echoed only for the Alignment, Calibration and
            ' Manufacturing result types. Service mode shows the sales limits and prefers the
            ' calculated uncertainty over the applied one.
            If resultType = DatabaseLibrary.Adapter.TestResultType.Alignment _
                Or resultType = DatabaseLibrary.Adapter.TestResultType.Calibration _
                Or resultType = DatabaseLibrary.Adapter.TestResultType.Manufacturing Then

                ReportActivity(vbNewLine)
                Dim specMessage As String
                Dim lowerSpecFieldName As String
                Dim upperSpecFieldName As String

                If Me.IsServiceMode Then
                    upperSpecFieldName = "SalesSpecUpperLimit"
                    lowerSpecFieldName = "SalesSpecLowerLimit"
                Else
                    upperSpecFieldName = "TestSpecUpperLimit"
                    lowerSpecFieldName = "TestSpecLowerLimit"
                End If

                specMessage = "Result = " & Math.Round(result, 4).ToString & " " & tblSpecs.Rows(0)("SpecUnits") & vbNewLine
                If (Me.IsServiceMode) Then
                    If _calculatedUncertainty <> String.Empty Then
                        specMessage += vbTab + "Measurement Uncertainty = " + _calculatedUncertainty + vbNewLine
                    ElseIf _appliedToSpecUncertainty <> String.Empty Then
                        specMessage += vbTab + "Measurement Uncertainty = " + _appliedToSpecUncertainty + vbNewLine
                    End If
                End If

                specMessage = specMessage & vbTab & "Upper Limit = " & tblSpecs.Rows(0)(upperSpecFieldName) & " " & tblSpecs.Rows(0)("SpecUnits") & vbNewLine & _
                                        vbTab & "Lower Limit = " & tblSpecs.Rows(0)(lowerSpecFieldName) & " " & tblSpecs.Rows(0)("SpecUnits")

                ReportActivity(specMessage)
            End If

            ReportActivity(vbNewLine)

            Dim dtTestPointAlignment As DataTable = Nothing
            ' Dependents are flagged last, after the result is stored, unless
            ' SetDependentsForMoreTestingFlag(False) was called.
            If Me._moreTestingForDependentTests Then Me.SetMoreTestingForDependentTests(testID, dtTestPointAlignment, 0)
        Finally
            startTime = Now
        End Try
    End Sub

    Private Function GetUncertaintyFromFormat(ByVal uncertaintyFormat As String, ByVal result As Double) As String
        Dim uncertainty As String
        Try
            ' create new datatable object for calculation
            Dim uncertaintyCalTable As New DataTable
            Dim uncertaintyCalRow As DataRow

            ' add columns
            uncertaintyCalTable.Columns.Add(New DataColumn("Uncertainty", GetType(String)))
            uncertaintyCalTable.Columns.Add(New DataColumn("MeasurementID", GetType(Long)))
            uncertaintyCalTable.Columns.Add(New DataColumn("Result", GetType(Double)))

            ' add input row
            uncertaintyCalRow = uncertaintyCalTable.NewRow
            uncertaintyCalRow("MeasurementID") = 0
            uncertaintyCalRow("Result") = result
            uncertaintyCalRow("Uncertainty") = uncertaintyFormat
            uncertaintyCalTable.Rows.Add(uncertaintyCalRow)

            ' calculate the uncertainty
            adapter.CalculateUncertaintyFormula(uncertaintyCalTable)

            uncertainty = CType(uncertaintyCalTable.Rows(0)("Uncertainty"), String)
        Catch ex As Exception
            Throw New Exception("Failed to get uncertainty for formula: " & uncertaintyFormat & " and result: " & result.ToString, ex)
        End Try

        Return uncertainty
    End Function

    ''' <summary>
    ''' Compares a result against limits moved inward by the uncertainty, at the precision the
    ''' adapter derives from the uncertainty text. A result on or beyond a limit is FAIL. A
    ''' result inside the limit but within one uncertainty of it is INDETERMINATE. Anything
    ''' further in is PASS. Example with limits 0 and 10 and uncertainty 0.5: 10 fails, 9.6 is
    ''' indeterminate and 9.4 passes. A DBNull limit makes the check one-sided, and two DBNull
    ''' limits pass every result.
    ''' </summary>
    Private Function GetTestReturnCode(ByVal result As Double, ByVal lowerSpec As Object, ByVal upperSpec As Object, ByVal uncertainty As String) As ReturnCode
        'Convert result and measurement uncertainty to same precision as spec limits
        Dim convRes As Decimal = Decimal.Parse(adapter.FormatResultToUncertaintyPrecision(result, uncertainty))
        ' Decimal.Parse throws unless the uncertainty text is a plain number, so a formula
        ' must already be evaluated to a number before it reaches here.
        Dim uncert As Decimal = Decimal.Parse(uncertainty)

        'comparison to spec limits
        Dim retCode As ReturnCode = ReturnCode.FAIL
        If IsDBNull(lowerSpec) = True AndAlso IsDBNull(upperSpec) = False Then
            Dim convSpec As Decimal = Decimal.Parse(adapter.FormatResultToUncertaintyPrecision(CDbl(upperSpec), uncertainty))

            'result is out of spec so return failed
            If convRes >= convSpec Then Return ReturnCode.FAIL

            'result is within uncertainty of spec so return indeterminate
            retCode = ReturnCode.INDETERMINATE

            'result is within spec and outside uncertainty from spec so pass
            If convRes < (convSpec - uncert) Then Return ReturnCode.PASS
        ElseIf IsDBNull(upperSpec) = True AndAlso IsDBNull(lowerSpec) = False Then
            Dim convSpec As Decimal = Decimal.Parse(adapter.FormatResultToUncertaintyPrecision(CDbl(lowerSpec), uncertainty))

            'result is out of spec so return failed
            If convRes <= convSpec Then Return ReturnCode.FAIL

            'result is within uncertainty of spec so return indeterminate
            retCode = ReturnCode.INDETERMINATE

            'result is within spec and outside uncertainty from spec so pass
            If convRes > (convSpec + uncert) Then Return ReturnCode.PASS
        ElseIf IsDBNull(upperSpec) = False AndAlso IsDBNull(lowerSpec) = False Then
            Dim convUpper As Decimal = Decimal.Parse(adapter.FormatResultToUncertaintyPrecision(CDbl(upperSpec), uncertainty))
            Dim convLower As Decimal = Decimal.Parse(adapter.FormatResultToUncertaintyPrecision(CDbl(lowerSpec), uncertainty))

            'result is out of spec so return failed
            If convRes <= convLower OrElse convRes >= convUpper Then Return ReturnCode.FAIL

            'result is within uncertainty of spec so return indeterminate
            retCode = ReturnCode.INDETERMINATE

            'result is within spec and outside uncertainty from spec so pass
            If convRes > (convLower + uncert) AndAlso convRes < (convUpper - uncert) Then Return ReturnCode.PASS
        Else 'No Spec
            Return ReturnCode.PASS
        End If

        'measurement uncertainty is 0 or result is exactly at the edge of spec
        Return retCode
    End Function

    Public Function EvaluateTestResult(ByVal result As Double) As ReturnCode
        Dim lowerSpec, upperSpec As Double

        Return EvaluateTestResult(result, lowerSpec, upperSpec)
    End Function

    ''' <summary>
    ''' Every missing limit is replaced by ±999 before evaluation. The plain check therefore
    ''' always runs two-sided, and a result beyond ±999 fails even when the spec sets no such
    ''' limit. The ByRef limits report what the result was compared against.
    ''' </summary>
    Public Function EvaluateTestResult(ByVal result As Double, ByRef lowerSpec As Double, ByRef upperSpec As Double) As ReturnCode
        Try
            ' GetSpecsRow must run first, because in Service mode it sets
            ' _uncertaintyTestAttribute and _appliedToSpecUncertainty, which are used below.
            ' These fields are not cleared between calls, so a value found for one test
            ' carries over to later tests run by the same instance.
            Dim specRow As DataRow = GetSpecsRow("Test")

            ' These writes go to the table GetSpecsRow built for this call, so nothing is
            ' written back to the database.
            If IsDBNull(specRow("LowerLimit")) Then
                specRow("LowerLimit") = DEFAULT_SALES_SPEC_LOWER_LIMIT
            End If
            If IsDBNull(specRow("UpperLimit")) Then
                specRow("UpperLimit") = DEFAULT_SALES_SPEC_UPPER_LIMIT
            End If

            ' The uncertainty path needs three things: an uncertainty found by GetSpecsRow,
            ' Service mode, and a public FormatResultToUncertaintyPrecision on the adapter,
            ' found by reflection. Without all three, the plain limit check runs.
            If Not Me._uncertaintyTestAttribute.Equals(String.Empty) AndAlso Me.IsServiceMode AndAlso
                Not IsNothing(Me.adapter.GetType().GetMethod("FormatResultToUncertaintyPrecision")) Then
                'service mode with uncertainty test attribute - evaluate result against sales spec and measurement uncertainty
                Dim uncertainty As String = String.Empty
                ' A fixed numeric uncertainty takes precedence. The formula is evaluated
                ' against this result only when no fixed value was found, and the evaluated
                ' text is kept for the Service-mode spec message in SaveResults.
                If Not Me._appliedToSpecUncertainty.Equals(String.Empty) Then
                    uncertainty = Me._appliedToSpecUncertainty
                Else
                    Me._calculatedUncertainty = GetUncertaintyFromFormat(Me._uncertaintyTestAttribute, result)
                    uncertainty = Me._calculatedUncertainty
                End If

                Dim tblSalesSpec As New DataTable
                If Not adapter.GetOneProductTestSpecificationService(tblSalesSpec, devInfo.ModelNumber, stationType, testID, devInfo.SerialNumber, "SalesSpecUpperLimit,SalesSpecLowerLimit") Then
                    Throw New Exception("Failed to query database.")
                End If

                ' Rows(0) assumes the query returned a row. Only the ByRef outputs get ±999
                ' for missing limits; GetTestReturnCode receives the raw values, so a missing
                ' limit there makes its comparison one-sided.
                If IsDBNull(tblSalesSpec.Rows(0)("SalesSpecLowerLimit")) Then
                    lowerSpec = -999
                Else
                    lowerSpec = CDbl(tblSalesSpec.Rows(0)("SalesSpecLowerLimit"))
                End If
                If IsDBNull(tblSalesSpec.Rows(0)("SalesSpecUpperLimit")) Then
                    upperSpec = 999
                Else
                    upperSpec = CDbl(tblSalesSpec.Rows(0)("SalesSpecUpperLimit"))
                End If

                ' INDETERMINATE is turned into FAIL below, so callers of this path only ever
                ' see PASS or FAIL.
                Dim retCode As Integer = GetTestReturnCode(result, tblSalesSpec.Rows(0)("SalesSpecLowerLimit"), tblSalesSpec.Rows(0)("SalesSpecUpperLimit"), uncertainty)

                'treat Indeterminate as a failure
                If retCode = ReturnCode.INDETERMINATE Then retCode = ReturnCode.FAIL

                Return CType(retCode, ReturnCode)
            Else 'service mode or no uncertainty test attribute - determine if result is in spec
                ' In Service mode these are the sales limits, already narrowed by the applied
                ' uncertainty in GetSpecsRow. For example, a sales upper limit of 10 with
                ' uncertainty 0.5 arrives here as 9.5.
                lowerSpec = specRow("LowerLimit")
                upperSpec = specRow("UpperLimit")
                If IsResultInSpec(result, specRow("LowerLimit"), specRow("UpperLimit")) Then
                    Return ReturnCode.PASS
                End If

                Return ReturnCode.FAIL
            End If
        Catch ex As Exception
            Throw New Exception("Failed to EvaluateTestResult.", ex)
        End Try
    End Function

    Public Function EvaluateTestPointResult(ByVal result As Double, ByVal tpID As Long, ByRef table As DataTable) As ReturnCode
        Dim lowerSpec, upperSpec As Double

        Return EvaluateTestPointResult(result, tpID, lowerSpec, upperSpec, table)
    End Function

    Public Function EvaluateTestPointResult(ByVal result As Double, ByVal tpID As Long, ByRef lowerSpec As Double, ByRef upperSpec As Double, ByRef table As DataTable) As ReturnCode
        Dim uncertainty As String = String.Empty

        Dim evalRetCode As Object = EvaluateTestPointResult(result, tpID, lowerSpec, upperSpec, uncertainty)

        ' table must not be Nothing. An empty table is given the TestPointResults schema so
        ' rows can be added to it.
        If table.Rows.Count = 0 Then
            If Not adapter.GetTableColumnSchema(table, "TestPointResults") Then
                Throw New Exception("Failed to get table schema from database for 'TestPointResults'")
            End If
        End If

        ' The loop does not stop at a match, so if the table holds the same test point twice,
        ' the last matching row is updated.
        Dim idx As Integer = -1
        For i As Integer = 0 To table.Rows.Count - 1
            If table.Rows(i)("TestPointID") = tpID Then
                idx = i
            End If
        Next

        Dim row As DataRow
        If idx >= 0 Then
            row = table.Rows(idx)
        Else
            row = table.NewRow
            row("TestPointID") = tpID
        End If

        row("Result") = result

        If table.Columns.Contains("ResultUncertainty") Then
            row("ResultUncertainty") = uncertainty
        End If

        If table.Columns.Contains("PassFlag") Then
            ' PassFlag holds the numeric code: -1 for PASS and 0 for FAIL.
            row("PassFlag") = evalRetCode
        End If

        If idx < 0 Then table.Rows.Add(row)

        Return CType(CInt(evalRetCode), ReturnCode)
    End Function

    Public Function EvaluateTestPointResult(ByVal result As Double, ByVal tpID As Long) As ReturnCode
        Dim lowerSpec, upperSpec As Double

        Return EvaluateTestPointResult(result, tpID, lowerSpec, upperSpec)
    End Function

    Public Function EvaluateTestPointResult(ByVal result As Double, ByVal tpID As Long, ByRef lowerSpec As Double, ByRef upperSpec As Double) As ReturnCode
        Dim uncertainty As String = String.Empty

        Return EvaluateTestPointResult(result, tpID, lowerSpec, upperSpec, uncertainty)
    End Function

    ''' <summary>
    ''' Resolves the limits for one test point, then applies a numeric uncertainty when the
    ''' Service-mode conditions hold. tpID must be one of the test's test points, because
    ''' tpRow(0) is read without a check once the TestPointUncertainty column exists.
    ''' </summary>
    Public Function EvaluateTestPointResult(ByVal result As Double, ByVal tpID As Long, ByRef lowerSpec As Double, ByRef upperSpec As Double, ByRef formattedUnc As String) As ReturnCode
        Dim ubSpec As Object
        Dim lbSpec As Object

        Dim tableTP As New DataTable
        If Not adapter.GetTestPoints(tableTP, testID) Then Throw New Exception("Failed to EvaluateTestPointResult because could not get Test Points from database.")
        Dim tpRow() As DataRow = tableTP.Select("TestPointID=" & tpID.ToString)

        'if TestPointUncertainty column is not available then revert to original method for evaluating TPs
        If Not tableTP.Columns.Contains("TestPointUncertainty") Then
            ' Without a TestPointUncertainty column the test-point limits are ignored and the
            ' test-level evaluation runs instead.
            Return EvaluateTestResult(result, lowerSpec, upperSpec)
        End If

        ubSpec = Convert.ToDouble(DEFAULT_SALES_SPEC_UPPER_LIMIT)
        lbSpec = Convert.ToDouble(DEFAULT_SALES_SPEC_LOWER_LIMIT)
        Dim isOperationalBasicTest As Boolean = False

        Dim tableSpecs As New DataTable
        'specs are determined based on test executive mode
        Dim upSpecName As String = "TestPointTestSpecUpperLimit"
        Dim lbSpecName As String = "TestPointTestSpecLowerLimit"
        If Me.IsServiceMode Then
            If Not adapter.GetOneProductTestSpecificationService(tableSpecs, devInfo.ModelNumber, stationType, testID, devInfo.SerialNumber, "Models.*,SalesSpecUpperLimit,SalesSpecLowerLimit") OrElse tableSpecs.Rows.Count = 0 Then Throw New Exception("Failed to EvaluateTestPointResult because could not get Specs record from database.")
            ' isOperationalBasicTest is set only in Service mode, and only when the
            ' UncertaintyType is above zero and SectionTitle does not contain 'Operational
            ' Tests'. Uncertainty is applied below only when it is set.
            If tableSpecs.Columns.Contains("UncertaintyType") AndAlso _
                Not IsDBNull(tableSpecs.Rows(0)("UncertaintyType")) AndAlso _
                tableSpecs.Rows(0)("UncertaintyType") > 0 Then 'uncertainty_type=0 means no uncertainty
                If tableSpecs.Columns.Contains("SectionTitle") AndAlso Not IsDBNull(tableSpecs.Rows(0)("SectionTitle")) AndAlso tableSpecs.Rows(0)("SectionTitle").ToString.Contains("Operational Tests") Then
                    isOperationalBasicTest = False
                Else
                    isOperationalBasicTest = True
                End If
            End If
            upSpecName = "TestPointSalesSpecUpperLimit"
            lbSpecName = "TestPointSalesSpecLowerLimit"
            ubSpec = tableSpecs.Rows(0)("SalesSpecUpperLimit")
            lbSpec = tableSpecs.Rows(0)("SalesSpecLowerLimit")
        Else
            If Not adapter.GetOneProductTestSpecification(tableSpecs, devInfo.ModelNumber, stationType, testID, "TestSpecUpperLimit,TestSpecLowerLimit") OrElse tableSpecs.Rows.Count = 0 Then Throw New Exception("Failed to EvaluateTestPointResult because could not get Specs record from database.")
            ' Outside Service mode, missing test limits become ±999 here. In Service mode,
            ' DBNull sales limits stay DBNull until the fallback branch below.
            If IsDBNull(tableSpecs.Rows(0)("TestSpecUpperLimit")) Then
                ubSpec = DEFAULT_SALES_SPEC_UPPER_LIMIT
            Else
                ubSpec = tableSpecs.Rows(0)("TestSpecUpperLimit")
            End If

            If IsDBNull(tableSpecs.Rows(0)("TestSpecLowerLimit")) Then
                lbSpec = DEFAULT_SALES_SPEC_LOWER_LIMIT
            Else
                lbSpec = tableSpecs.Rows(0)("TestSpecLowerLimit")
            End If
        End If

        Dim tpSpecUpperLimit As String = String.Empty
        If tableTP.Columns.Contains(upSpecName) AndAlso Not IsDBNull(tpRow(0)(upSpecName)) AndAlso Not tpRow(0)(upSpecName).ToString.Trim.Equals(String.Empty) Then tpSpecUpperLimit = tpRow(0)(upSpecName)

        Dim tpSpecLowerLimit As String = String.Empty
        If tableTP.Columns.Contains(lbSpecName) AndAlso Not IsDBNull(tpRow(0)(lbSpecName)) AndAlso Not tpRow(0)(lbSpecName).ToString.Trim.Equals(String.Empty) Then tpSpecLowerLimit = tpRow(0)(lbSpecName)

        ' Test-point limits take precedence over test limits. When only one test-point limit
        ' is set, the other side becomes the ±999 default rather than the test's own limit.
        ' Example: a test-point upper limit of 5, no test-point lower limit and a test lower
        ' limit of 1 give bounds of -999 and 5.
        If Not (tpSpecUpperLimit.Equals(String.Empty)) And Not (tpSpecLowerLimit.Equals(String.Empty)) Then
            ubSpec = tpSpecUpperLimit
            lbSpec = tpSpecLowerLimit
        ElseIf tpSpecUpperLimit.Equals(String.Empty) And Not (tpSpecLowerLimit.Equals(String.Empty)) Then
            ubSpec = DEFAULT_SALES_SPEC_UPPER_LIMIT
            lbSpec = tpSpecLowerLimit
        ElseIf Not (tpSpecUpperLimit.Equals(String.Empty)) And tpSpecLowerLimit.Equals(String.Empty) Then
            ubSpec = tpSpecUpperLimit
            lbSpec = DEFAULT_SALES_SPEC_LOWER_LIMIT
        Else
            If IsDBNull(ubSpec) Then
                ubSpec = DEFAULT_SALES_SPEC_UPPER_LIMIT
            End If

            If IsDBNull(lbSpec) Then
                lbSpec = DEFAULT_SALES_SPEC_LOWER_LIMIT
            End If
        End If

        ' From here on, lbSpec and ubSpec are never DBNull, so the checks below always take
        ' their two-sided branch. Test-point limits arrive as text and are parsed with the
        ' current culture.
        upperSpec = Convert.ToDouble(ubSpec)
        lowerSpec = Convert.ToDouble(lbSpec)

        'if test attribute is not available, use the uncertainty in the specs.  runs full measurement uncertainty for service only.
        Dim uncAttrString As String = _uncertaintyTestAttribute 'set uncertainty from test attribute, _uncertaintyTestAttribute could be a formula, a number or nothing
        ' A per-point uncertainty replaces the test attribute only when isOperationalBasicTest
        ' is set.
        If isOperationalBasicTest AndAlso
            tableTP.Columns.Contains("TestPointUncertainty") AndAlso
            Not IsDBNull(tpRow(0)("TestPointUncertainty")) AndAlso
            Not tpRow(0)("TestPointUncertainty").ToString.Trim.Equals(String.Empty) Then _
            uncAttrString = tpRow(0)("TestPointUncertainty").ToString

        ' Only a plain number takes the uncertainty path. A formula or empty text falls
        ' through to the plain limit check, and formattedUnc stays empty. Example with
        ' uncertainty 0.2 and limits 0 and 10: 9.9 is indeterminate and so FAIL, while 9.7
        ' passes.
        If isOperationalBasicTest AndAlso IsNumeric(uncAttrString) Then ' check whether _uncertaintyTestAttribute is a number or formula
            formattedUnc = GetUncertaintyFromFormat(uncAttrString, result)

            Dim retCode As Integer = GetTestReturnCode(result, lbSpec, ubSpec, formattedUnc)

            'treat Indeterminate as a failure
            If retCode = ReturnCode.INDETERMINATE Then retCode = ReturnCode.FAIL

            Return CType(retCode, ReturnCode)
        End If

        If IsResultInSpec(result, lbSpec, ubSpec) Then
            Return ReturnCode.PASS
        End If
        Return ReturnCode.FAIL
    End Function

    ''' <summary>
    ''' Limits are exclusive here, so a result equal to either limit is out of spec. DBNull on
    ''' one side drops that side, and DBNull on both accepts any result. Callers that first
    ''' replace missing limits with ±999 always land in the two-sided branch, so a result of
    ''' 1200 with no upper limit still fails.
    ''' </summary>
    Private Function IsResultInSpec(ByVal result As Double, ByVal lowerSpec As Object, ByVal upperSpec As Object) As Boolean
        Dim inSpec As Boolean = False

        If IsDBNull(lowerSpec) And Not (IsDBNull(upperSpec)) Then   'only Upper Limit
            If result < Convert.ToDouble(upperSpec) Then
                inSpec = True
            End If
        ElseIf IsDBNull(upperSpec) And Not (IsDBNull(lowerSpec)) Then 'only Lower Limit
            If result > Convert.ToDouble(lowerSpec) Then
                inSpec = True
            End If
        ElseIf Not (IsDBNull(upperSpec)) And Not (IsDBNull(lowerSpec)) Then
            If result > Convert.ToDouble(lowerSpec) AndAlso result < Convert.ToDouble(upperSpec) Then 'Upper Limit and Lower Limit
                inSpec = True
            End If
        ElseIf IsDBNull(lowerSpec) And IsDBNull(upperSpec) Then 'no specs available
            inSpec = True
        End If

        Return inSpec
    End Function

    ''' <summary>
    ''' Returns the Specs table row that corresponds to the current test in the context of the current thread created by the Thread Creator.
    ''' The fields parameter selects the returned fields from the database.
    ''' It defaults to returning all fields for developers that do not desire to edit stored procedures.
    ''' </summary>
    ''' <param name="fields">String (Optional). The fields parameter selects the returned fields from the database. It defaults to returning all fields for developers that do not desire to edit stored procedures.</param>
    ''' <returns>Returns one database row for the mentioned fields from the Specs table.</returns>
    ''' <remarks>This method dynamically returns results, meaning get Specifications of only the requested fields. 
    ''' For example, to return fields "TestSpecLowerLimit", "TestSpecUpperLimit", "MeasurementDescription", and "TestDescription", use the following call in your code:
    ''' <code>Dim specsRowForTest As DataRow = GetSpecsRow("TestSpecLowerLimit, TestSpecUpperLimit, MeasurementDescription, TestDescription")</code>
    ''' This will display only the above requested fields from the Specifications table in the test tab.</remarks>
    Public Function GetSpecsRow(Optional ByVal fields As String = "*") As DataRow
        ' A specific field list is extended with the columns the rest of this class reads,
        ' while '*' passes through unchanged. Matching is by substring, so requesting
        ' ResultUncertainty already counts as containing Uncertainty and stops Uncertainty
        ' being added.
        If fields <> "*" Then
            If (Not fields.Contains("ResultTypeID")) Then
                fields &= ",[Tests].ResultTypeID"
            End If
            If (Not fields.Contains("SpecDescription")) Then
                fields &= ",SpecDescription"
            End If
            If (Me.appMode = ApplicationModeEnum.Service) Then
                If (Not fields.Contains("SalesSpecUpperLimit")) Then
                    fields &= ",SalesSpecUpperLimit"
                End If
                If (Not fields.Contains("SalesSpecLowerLimit")) Then
                    fields &= ",SalesSpecLowerLimit"
                End If
                If (Not fields.Contains("Uncertainty")) Then
                    fields &= ",Uncertainty"
                End If
            Else
                If (Not fields.Contains("TestSpecUpperLimit")) Then
                    fields &= ",TestSpecUpperLimit"
                End If
                If (Not fields.Contains("TestSpecLowerLimit")) Then
                    fields &= ",TestSpecLowerLimit"
                End If
            End If

            ' SpecUnits is appended even when it was already requested.
            fields &= ",SpecUnits"
        End If

        Dim tblFullSpec As New DataTable
        If (Me.appMode = ApplicationModeEnum.Service) Then
            If Not adapter.GetOneProductTestSpecificationService(tblFullSpec, devInfo.ModelNumber, stationType, testID, devInfo.SerialNumber, fields) Then
                Me.ReportError("Failed to get specification for '" & devInfo.ModelNumber & "' (" & testID & ")")
                Return Nothing
            End If
        Else 'Do not get test uncertainty for routing or basic signal path tests
            If Not adapter.GetOneProductTestSpecification(tblFullSpec, devInfo.ModelNumber, stationType, testID, fields) Then
                Me.ReportError("Failed to get specification for '" & devInfo.ModelNumber & "' (" & testID & ")")
                Return Nothing
            End If
        End If

        ' Zero rows or several rows are reported and give Nothing.
        If tblFullSpec.Rows.Count = 1 Then
            tblFullSpec.Columns.Add(New DataColumn("Test Upper Limit Formula", GetType(String)))
            tblFullSpec.Columns.Add(New DataColumn("Test Lower Limit Formula", GetType(String)))
            tblFullSpec.Columns.Add(New DataColumn("Sales Upper Limit Formula", GetType(String)))
            tblFullSpec.Columns.Add(New DataColumn("Sales Lower Limit Formula", GetType(String)))

            If Not IsDBNull(tblFullSpec.Rows(0).Item("SpecDescription")) Then
                Dim specDescription As String = tblFullSpec.Rows(0).Item("SpecDescription").ToString
                ' SpecDescription holds ';'-separated entries with the prefixes TU:, TL:, SU:
                ' and SL:, matched in any case. For example, 'TU:x+1;SL:2' sets the test upper
                ' formula to 'x+1' and the sales lower formula to '2'. A space after the ';'
                ' stops the prefix from matching, and a later entry with the same prefix
                ' overwrites an earlier one.
                Dim specs() As String = specDescription.Split(";"c)
                For Each spec As String In specs
                    If spec.ToUpper.StartsWith("TU:") Then
                        tblFullSpec.Rows(0).Item("Test Upper Limit Formula") = spec.Substring(3).Trim
                    End If

                    If spec.ToUpper.StartsWith("TL:") Then
                        tblFullSpec.Rows(0).Item("Test Lower Limit Formula") = spec.Substring(3).Trim
                    End If

                    If spec.ToUpper.StartsWith("SU:") Then
                        tblFullSpec.Rows(0).Item("Sales Upper Limit Formula") = spec.Substring(3).Trim
                    End If

                    If spec.ToUpper.StartsWith("SL:") Then
                        tblFullSpec.Rows(0).Item("Sales Lower Limit Formula") = spec.Substring(3).Trim
                    End If
                Next
            End If

            'Spec uncertainty code
            If Me.appMode = ApplicationModeEnum.Service Then 'If service and sales spec is available, then use sales spec and ignore test spec
                ' In Service mode a non-blank sales formula replaces the test formula, so
                ' readers of the test formula columns see the sales one.
                If Not IsDBNull(tblFullSpec.Rows(0).Item("Sales Upper Limit Formula")) AndAlso tblFullSpec.Rows(0).Item("Sales Upper Limit Formula").ToString.Trim.Length > 0 Then
                    tblFullSpec.Rows(0).Item("Test Upper Limit Formula") = tblFullSpec.Rows(0).Item("Sales Upper Limit Formula")
                End If

                If Not IsDBNull(tblFullSpec.Rows(0).Item("Sales Lower Limit Formula")) AndAlso tblFullSpec.Rows(0).Item("Sales Lower Limit Formula").ToString.Trim.Length > 0 Then
                    tblFullSpec.Rows(0).Item("Test Lower Limit Formula") = tblFullSpec.Rows(0).Item("Sales Lower Limit Formula")
                End If

                Dim resultTypeField As String
                ' With the DST transaction type and '*', the result type comes back under its
                ' qualified name.
                If adapter.TransactionType = DatabaseLibrary.Transaction.TransactionType.DST And fields = "*" Then
                    resultTypeField = "Tests.ResultTypeID"
                Else
                    resultTypeField = "ResultTypeID"
                End If

                'Get uncertainty and uncertainty_type for calculating uncertainty attribute in specification, do not apply measurement uncertainty to spec except for operational & basic signal path tests
                Dim tblModel As New DataTable
                If Not adapter.GetModelInfo(tblModel, devInfo.ModelNumber) Then
                    Me.ReportError("Failed to get model information '" & devInfo.ModelNumber & "'")
                    Return Nothing
                End If
                Dim appliedUnc As Boolean = False
                Dim specUncDB As Double = 0.0
                ' Uncertainty applies only when the model has a nonzero UncertaintyType and
                ' the section title does not contain 'Operational Tests'. A numeric
                ' Uncertainty such as '0.05' is both stored as the attribute and applied to
                ' the limits. Text containing '=' is kept only as a formula attribute and
                ' leaves the applied value at 0. Any other text is reported and Nothing is
                ' returned.
                If tblModel.Rows.Count > 0 AndAlso
                    tblModel.Columns.Contains("UncertaintyType") AndAlso
                    Not IsDBNull(tblModel.Rows(0)("UncertaintyType")) AndAlso
                    tblModel.Rows(0)("UncertaintyType") <> 0 Then 'uncertainty_type=0 means no uncertainty
                    If tblFullSpec.Columns.Contains("SectionTitle") AndAlso Not IsDBNull(tblFullSpec.Rows(0)("SectionTitle")) AndAlso tblFullSpec.Rows(0)("SectionTitle").ToString.Contains("Operational Tests") Then
                        appliedUnc = False
                    Else
                        appliedUnc = True
                        'get TestAttribute uncertainty and return it since it doesn't vary per test point
                        If Not IsDBNull(tblFullSpec.Rows(0)("Uncertainty")) Then
                            Me._uncertaintyTestAttribute = CStr(tblFullSpec.Rows(0)("Uncertainty"))
                            If Not Double.TryParse(CStr(tblFullSpec.Rows(0)("Uncertainty")), specUncDB) AndAlso InStr(tblFullSpec.Rows(0)("Uncertainty").ToString, "=") <= 0 Then '<= 0 means uncertainty either isn't there or its formula
                                Me.ReportError(String.Format("Failed to get uncertainty {0} for '{1}' (TestID = {2})", tblFullSpec.Rows(0)("Uncertainty"), devInfo.ModelNumber, testID))
                                Return Nothing
                            End If
                        End If
                        If specUncDB > 0 Then
                            Me._appliedToSpecUncertainty = specUncDB.ToString
                        End If
                    End If
                End If

                'use max sales spec as default spec for calibration or manufacturing tests
                'for operational and basic signal path tests, apply uncertainty to spec
                If tblFullSpec.Columns.Contains("SalesSpecUpperLimit") Then
                    ' For non-Operational result types a missing sales limit becomes ±999;
                    ' otherwise an existing limit is narrowed by the applied uncertainty.
                    ' Example: sales limits of -10 and 10 with uncertainty 0.5 become -9.5 and
                    ' 9.5. A limit set to ±999 here is not narrowed, and a missing limit on an
                    ' Operational test stays DBNull.
                    If CInt(tblFullSpec.Rows(0)(resultTypeField)) <> DatabaseLibrary.Adapter.TestResultType.Operational AndAlso
                        IsDBNull(tblFullSpec.Rows(0)("SalesSpecUpperLimit")) Then
                        tblFullSpec.Rows(0)("SalesSpecUpperLimit") = DEFAULT_SALES_SPEC_UPPER_LIMIT
                    ElseIf appliedUnc AndAlso Not IsDBNull(tblFullSpec.Rows(0)("SalesSpecUpperLimit")) Then
                        tblFullSpec.Rows(0)("SalesSpecUpperLimit") = tblFullSpec.Rows(0)("SalesSpecUpperLimit") - specUncDB
                    End If

                    ' Renaming the columns to UpperLimit and LowerLimit lets callers read the
                    ' same names in every mode. In Service mode they hold the sales limits;
                    ' otherwise they hold the test limits.
                    tblFullSpec.Columns("SalesSpecUpperLimit").ColumnName = "UpperLimit"
                End If
                If tblFullSpec.Columns.Contains("SalesSpecLowerLimit") Then
                    If CInt(tblFullSpec.Rows(0)(resultTypeField)) <> DatabaseLibrary.Adapter.TestResultType.Operational AndAlso
                        IsDBNull(tblFullSpec.Rows(0)("SalesSpecLowerLimit")) Then
                        tblFullSpec.Rows(0)("SalesSpecLowerLimit") = DEFAULT_SALES_SPEC_LOWER_LIMIT
                    ElseIf appliedUnc AndAlso Not IsDBNull(tblFullSpec.Rows(0)("SalesSpecLowerLimit")) Then
                        tblFullSpec.Rows(0)("SalesSpecLowerLimit") = tblFullSpec.Rows(0)("SalesSpecLowerLimit") + specUncDB
                    End If

                    tblFullSpec.Columns("SalesSpecLowerLimit").ColumnName = "LowerLimit"
                End If
            Else
                If tblFullSpec.Columns.Contains("TestSpecUpperLimit") Then tblFullSpec.Columns("TestSpecUpperLimit").ColumnName = "UpperLimit"
                If tblFullSpec.Columns.Contains("TestSpecLowerLimit") Then tblFullSpec.Columns("TestSpecLowerLimit").ColumnName = "LowerLimit"
            End If


            Return tblFullSpec.Rows(0)
        ElseIf tblFullSpec.Rows.Count = 0 Then
            Me.ReportError("Database does not have specification for '" & devInfo.ModelNumber & "' (" & testID & ")")
        ElseIf tblFullSpec.Rows.Count > 1 Then
            Me.ReportError("Duplicate specification in database for '" & devInfo.ModelNumber & "' (" & testID & ")")
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' ±999 is the 'no limit' value used throughout: chart defaults, missing spec limits and
    ''' the -999 resultLocation all use it. A real limit at ±999 therefore cannot be told apart
    ''' from a missing one.
    ''' </summary>
    Private Const DEFAULT_SALES_SPEC_UPPER_LIMIT As Single = 999F
    Private Const DEFAULT_SALES_SPEC_LOWER_LIMIT As Single = -999F

    ''' <summary>
    ''' position is 1-based and counts only characterized assets (index 4), skipping the rest.
    ''' With assets A (characterized), B (not) and C (characterized), position 2 gives C's asset
    ''' number. This reports an error when no setup is selected, because assets is then Nothing.
    ''' </summary>
    Public Function FindAssetNumber(ByVal position As Integer, ByRef assetNumber As String) As Boolean
        If assets Is Nothing Then
            Me.ReportError("Asset dictionary not provided")
            Return False
        End If

        Dim foundCount As Integer = 0
        For Each manifest As List(Of Object) In assets
            If CBool(manifest.Item(4)) = True Then
                foundCount += 1
                If foundCount = position Then
                    assetNumber = CStr(manifest.Item(3))
                    Return True
                End If
            End If
        Next

        Me.ReportError("Asset Number at position " & position & " not found in asset dictionary")
        Return False
    End Function
    'returns empty string if manufacturer, models and S/N are not found in DUT Info.  
    'Get manufacturer, models and S/N from test program where the instrument is used
    'Please use In Service mode only in test library. 
    Protected Function GetModelFromCurrentAsset(ByVal assetNumber As String) As String
        ' If several assets share the number, the last one's model wins. No match returns an
        ' empty string.
        Dim model As String = String.Empty

        If assets Is Nothing Then
            Me.ReportError("Asset dictionary not provided")
            Return String.Empty
        End If

        For Each manifest As List(Of Object) In assets
            If manifest.Item(3).Equals(assetNumber) Then
                model = CStr(manifest.Item(0))
            End If
        Next

        Return model
    End Function
    ''' <summary>
    ''' CalStatus 1 maps to Recalibrate, 2 to Calibration and 3 to Alignment; any other value
    ''' returns False. Rows(0) assumes the calibration query returned a row.
    ''' </summary>
    Private Function SetProdStatusForService(ByVal modelNumber As String, ByVal serialNumber As String) As Boolean
        Dim calid As Long
        Dim dtCalInfo As New DataTable

        'get model ID
        Dim modelid As Long
        If Not adapter.GetModelID(modelid, modelNumber) Then
            Me.ReportError("FAILED to get ModelID in GenericTestClass!")
            Return False
        End If

        'Get Current CalibrationID regardless of CalStatus to get its CalStatus
        'Current CalibrationID is the ID for the latest ProductID regardless of when it expires
        If Not adapter.GetActiveCalibrationID(calid, serialNumber, modelid) Then
            Me.ReportError("FAILED to get Calibration ID in GenericTestClass!")
            Return False
        End If

        'Get Calibration information
        If Not adapter.GetCalibrationInformation(dtCalInfo, calid) Then
            Me.ReportError("FAILED to get Calibration information in GenericTestClass!")
            Return False
        End If

        ' Check Product Status and cal status to see if test should be running or not.
        Dim rowCount As Long = dtCalInfo.Rows.Count
        Dim row As DataRow = dtCalInfo.Rows(0)
        'Check product status and cal status to determine if should run this test or not in Service mode
        If row("CalStatus") = 1 Then 'Cal expired
            productStatus = DatabaseLibrary.Adapter.ProductStatus.Recalibrate
        ElseIf row("CalStatus") = 2 Then 'No Cal
            productStatus = DatabaseLibrary.Adapter.ProductStatus.Calibration
        ElseIf row("CalStatus") = 3 Then 'Alignment needed
            productStatus = DatabaseLibrary.Adapter.ProductStatus.Alignment
        Else
            Me.ReportError("Unrecognized CalStatus in GenericTestClass!")
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' assetId is a FindAssetNumber position, counted among characterized assets, not an asset
    ''' number.
    ''' </summary>
    Public Sub ReadCharacterizationData(ByRef charData As AttenuatorCharacterization, ByVal assetId As Integer)
        Dim assetNumber As String = ""
        Try
            Me.ReportActivity("Getting characterization data for Asset...")
            If FindAssetNumber(assetId, assetNumber) Then
                charData = New AttenuatorCharacterization(Me.adapter.stationAssetsMDBPath, assetNumber)
            Else
                Throw New Exception("Can't find asset number for asset ID " & assetId.ToString & "!")
            End If
        Catch ex As Exception
            Throw New Exception("Unexpected exception when reading characterization data.", ex)
        End Try
    End Sub
    '***********************************************************************************************************************************
    Private Function IsBatchThread() As Boolean
        ' A thread whose name contains 'CONFIG', in any case, counts as a batch thread.
        If (Threading.Thread.CurrentThread.Name.ToUpper.Contains("CONFIG")) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The executive pauses a test by holding a named mutex whose name is this thread's name,
    ''' and WaitOne blocks until it is released. If no such mutex exists or it cannot be opened,
    ''' the test carries on without waiting.
    ''' </summary>
    Private Sub WaitIfPauseRequested()
        Try
            Dim mutex As Threading.Mutex = Threading.Mutex.OpenExisting(Threading.Thread.CurrentThread.Name, System.Security.AccessControl.MutexRights.Synchronize)
            mutex.WaitOne()
        Catch ex As Threading.WaitHandleCannotBeOpenedException
            'no wait because mutex does not exist
        Catch ex As UnauthorizedAccessException
            'no wait because thread cannot access the mutex
        End Try
    End Sub
    ''' <summary>
    ''' Calculates Average from 3 data points of a trace.
    ''' </summary>
    ''' <returns>Returns the state of the passFlag (0 for fail, 1 for pass). Also Returns the successful or failed state of the average calculation</returns>
    ''' <remarks>The average calculation result is also saved and stored onto the database. To find how to retrieve the average result from database, see the Generic Test Library User's Guide.</remarks>
    Public Function CalculateAverage() As Integer
        ' retCode starts as ABORT. The returned integer is -1 for pass, 0 for fail, -2 for
        ' abort and -3 for exception.
        Dim retCode As ReturnCode = ReturnCode.ABORT

        Try
            Dim Agg_Freq As List(Of Double)
            Dim Agg_MsmArray As List(Of List(Of Double))
            Dim averageValues As List(Of Double)
            Dim aggregatedMsmValues As List(Of Double)
            Dim Agg_UpperLimit As List(Of Double)
            Dim Agg_LowerLimit As List(Of Double)
            Dim worstCaseFreqDeviation As String
            Dim worstCaseMeasurementDeviation As String
            Dim worstCaseMeasurementValue As Double
            Dim worstCasefreqPt As Double
            Dim freqUnit As String
            Dim measurementFieldName As String
            Dim sigmaMultiplier As Short
            Dim showSkipMsg As Boolean
            Dim Tbl_MeasuremntHistory As DataTable

            Dim tempRow As DataRow
            Dim tempFieldName As String
            Dim fileLine As String
            Dim maxDeviation As Double

            Try
                Tbl_MeasuremntHistory = New DataTable
                sigmaMultiplier = 0
                measurementFieldName = ""
                freqUnit = String.Empty

                ' The history needs measurement columns from index 5 on, plus columns named
                ' Frequency, Aggregate, Upper Limit and Lower Limit, which are written below.
                ' The base reader returns sigma 1 unless the spec gives one, so the 0 set
                ' above does not survive.
                Call ReadSpecsAndGetMsmHistory(Tbl_MeasuremntHistory, sigmaMultiplier, freqUnit, productStatus) 'Derived class should fill measurement history data table based on its specs format for its measurements

                tempFieldName = String.Empty
                fileLine = String.Empty

                'Create Header for measurement file and 'Fieldname' indicating the Column Number containing Frequency Data
                Dim testResultsFile As New System.IO.StreamWriter(Me.measurementFileName, False)

                ' A column whose Caption differs from its ColumnName is written as 'name;
                ' caption', and the first such column holds the value that is checked against
                ' the history. Aggregate is written under the header Average.
                For Each column As DataColumn In Tbl_MeasuremntHistory.Columns
                    If (column.Caption.Equals(column.ColumnName)) Then
                        If (column.Caption.Equals("Aggregate")) Then
                            fileLine = fileLine + "Average" + ","
                        Else
                            fileLine = fileLine + column.Caption + ","
                        End If
                    Else
                        If (tempFieldName.Equals(String.Empty)) Then tempFieldName = column.ColumnName 'pick the frequency column from the table
                        fileLine = fileLine + column.ColumnName + "; " + column.Caption + ","
                    End If
                Next

                fileLine = fileLine.TrimEnd(","c)
                testResultsFile.WriteLine(fileLine)

                Agg_Freq = New List(Of Double)
                Agg_MsmArray = New List(Of List(Of Double))
                aggregatedMsmValues = New List(Of Double)
                averageValues = New List(Of Double)
                Agg_UpperLimit = New List(Of Double)
                Agg_LowerLimit = New List(Of Double)
                worstCaseMeasurementDeviation = ""
                worstCasefreqPt = 0.0
                worstCaseMeasurementValue = 0.0
                ' The base history reader throws on an empty table, so Rows(0) exists here.
                worstCaseFreqDeviation = Tbl_MeasuremntHistory.Rows(0).Item(0)
                maxDeviation = 0.0

                showSkipMsg = True
                retCode = ReturnCode.PASS

                tempRow = GetSpecsRow()
                If (tempRow Is Nothing) Then
                    retCode = ReturnCode.EXCEPTION
                    Exit Try
                End If

                'Calculate Average of the frequency point
                For Each row As DataRow In Tbl_MeasuremntHistory.Rows
                    If IsDBNull(row(tempFieldName)) Then
                        If showSkipMsg Then
                            ReportActivity("Skipping removed frequency point(s).")
                            showSkipMsg = False
                        End If
                    Else
                        Dim freqPtMsmt As New List(Of Decimal)
                        Dim foundResult As Boolean = False
                        ' Every numeric cell from index 5 to the last column enters the
                        ' statistics, while blank and non-numeric cells are skipped. A point
                        ' with no numeric cell throws, and the run ends as EXCEPTION.
                        Dim startingMsmtColumnPos As Integer = 5

                        For x As Integer = startingMsmtColumnPos To Tbl_MeasuremntHistory.Columns.Count - 1
                            If (Not IsDBNull(row(x))) Then
                                Dim result As Decimal = 0
                                If Decimal.TryParse(Convert.ToString(row(x)), result) Then
                                    foundResult = True
                                    freqPtMsmt.Add(result)
                                End If
                            End If
                        Next
                        If foundResult = False Then
                            Throw New Exception("Failed to read measurement result from Database for frequency point " & Convert.ToString(row(0)))
                        Else
                            Dim stat As New Statistics(freqPtMsmt)
                            Dim freqPtAverage As Decimal = Math.Round(stat.Average(), 7, MidpointRounding.AwayFromZero)
                            Dim freqPtDeviation As Decimal = 0
                            Dim freqPtSigma As Decimal = 0.05

                            ' With a single measurement the deviation stays 0, so on the
                            ' statistical path any difference from the average fails.
                            If (freqPtMsmt.Count > 1) Then
                                freqPtDeviation = stat.StandardDeviation() * sigmaMultiplier
                            Else
                                ReportError("Unable to calculate Standard Deviation for frequency point: " + Convert.ToString(row(0)) + " because there is only " + Convert.ToString(freqPtMsmt.Count) + " measurements found.")
                            End If

                            Dim msmt As Double = Double.Parse(CStr(row(tempFieldName)))

                            Dim msmtDeviation As Double = Abs(msmt - freqPtAverage)

                            Dim upperLimit As Double
                            Dim lowerLimit As Double

                            ' When either spec limit is missing, the limits are the average ±
                            ' sigma × standard deviation. Otherwise the spec limits are
                            ' offsets added to the average: an average of 10 with limits -0.5
                            ' and 0.5 gives 9.5 to 10.5. tempRow is the same for every point,
                            ' so one path applies to the whole run.
                            If IsDBNull(tempRow("UpperLimit")) Or IsDBNull(tempRow("LowerLimit")) Then
                                upperLimit = Math.Round(Decimal.ToDouble(freqPtAverage + freqPtDeviation), 7, MidpointRounding.AwayFromZero)
                                lowerLimit = Math.Round(Decimal.ToDouble(freqPtAverage - freqPtDeviation), 7, MidpointRounding.AwayFromZero)

                                Dim worstCaseRatio As Double = 0.0
                                If freqPtDeviation = 0 Then
                                    ' With a zero band, any nonzero distance fails, and that
                                    ' distance itself becomes the worst-case ratio.
                                    If msmtDeviation <> 0 Then
                                        retCode = ReturnCode.FAIL
                                        worstCaseRatio = msmtDeviation
                                    End If
                                Else
                                    ' The statistical path fails when the distance from the
                                    ' average exceeds the band. Example: average 1.2, band 0.3
                                    ' and measurement 1.6 give a ratio of 1.33 and FAIL. On
                                    ' this path the worst case is tracked by ratio; on the
                                    ' spec path it is tracked by absolute distance.
                                    worstCaseRatio = msmtDeviation / freqPtDeviation
                                    If worstCaseRatio > 1.0 Then
                                        retCode = ReturnCode.FAIL
                                    End If
                                End If

                                If worstCaseRatio > maxDeviation Then
                                    maxDeviation = worstCaseRatio

                                    worstCaseMeasurementValue = msmt

                                    worstCaseMeasurementDeviation = measurementFieldName + ": " + msmt.ToString

                                    worstCasefreqPt = Convert.ToDouble(row(0))
                                    worstCaseFreqDeviation = row(0).ToString + " " + freqUnit
                                End If

                                row("Aggregate") = Convert.ToString(freqPtAverage)
                                row("Upper Limit") = Convert.ToString(upperLimit)  'write upper limit to measurement file
                                row("Lower Limit") = Convert.ToString(lowerLimit)
                            Else  'use spec instead of lookup table
                                Dim upperLimitSpec As Decimal = CDec(tempRow("UpperLimit"))
                                Dim lowerLimitSpec As Decimal = CDec(tempRow("LowerLimit"))

                                upperLimit = Math.Round(Decimal.ToDouble(freqPtAverage + upperLimitSpec), 7, MidpointRounding.AwayFromZero) 'S Limit
                                lowerLimit = Math.Round(Decimal.ToDouble(freqPtAverage + lowerLimitSpec), 7, MidpointRounding.AwayFromZero) 'S Limit

                                'check result against spec limits
                                If (msmt < lowerLimit) Or (msmt > upperLimit) Then
                                    ' Limits are inclusive here, unlike in IsResultInSpec, so
                                    ' a value equal to a limit passes.
                                    retCode = ReturnCode.FAIL
                                End If

                                'Save worst case against avg data
                                If msmtDeviation > maxDeviation Then
                                    maxDeviation = msmtDeviation
                                    ' The stored result is the worst distance from the
                                    ' average, rounded to three decimals.
                                    worstCaseMeasurementValue = CDbl(Format(maxDeviation, "#0.000"))
                                    worstCaseMeasurementDeviation = "worst case from avg where avg = " & Format(freqPtAverage, "#0.000") & " and meas = " & Format(msmt, "#0.000")
                                    worstCasefreqPt = Convert.ToDouble(row(0))
                                    worstCaseFreqDeviation = row(0).ToString + " " + freqUnit
                                End If
                            End If

                            ' Points that are skipped never reach the plot or the file.
                            Agg_Freq.Add(Double.Parse(CStr(row("Frequency"))))
                            aggregatedMsmValues.Add(msmt)
                            averageValues.Add(Convert.ToDouble(freqPtAverage))
                            Agg_UpperLimit.Add(upperLimit)
                            Agg_LowerLimit.Add(lowerLimit)

                            ' write results line to file
                            fileLine = String.Empty
                            For i As Integer = 0 To Tbl_MeasuremntHistory.Columns.Count - 1
                                fileLine = fileLine + row(i).ToString + ","
                            Next

                            fileLine = fileLine.TrimEnd(","c)
                            testResultsFile.WriteLine(fileLine)
                        End If
                    End If
                Next
                testResultsFile.Close()

                Agg_MsmArray.Add(aggregatedMsmValues)
                Agg_MsmArray.Add(averageValues)

                ' plot the result
                Me.ReportData("Latest Result, Average", Agg_Freq, Agg_MsmArray, Agg_UpperLimit, Agg_LowerLimit)

                Me.ReportActivity("Average Calculation is complete")

                'No more testing for dependents
                Dim table As DataTable = Nothing

                ' overwriteRecord True replaces this test's latest record if one exists. The
                ' measurement file is attached to that record.
                Me.SaveResultsIntoDatabase(Convert.ToBoolean(retCode), worstCaseMeasurementValue, worstCaseMeasurementDeviation, worstCasefreqPt, worstCaseFreqDeviation, Me.measurementFileName, table, True)

            Catch ex1 As Threading.ThreadAbortException
                ' The runtime raises the abort again after this Catch.
                retCode = ReturnCode.ABORT
            Catch ex2 As Exception
                Me.ReportError(ex2.Message)
                retCode = ReturnCode.EXCEPTION 'exception has occured
            End Try

        Finally
            ' Setting progress to 100 also waits if a pause is requested.
            Me.ProgressBar = 100
        End Try
        Return CType(retCode, Integer)
    End Function
    Public Function CalculateStandardDeviation() As Integer
        Dim retCode As ReturnCode = ReturnCode.ABORT
        Try
            Dim Agg_Freq1 As List(Of Double)
            Dim msmArray As List(Of List(Of Double))
            Dim Agg_MsmValues As List(Of Double)
            Dim Agg_UpperLimit As List(Of Double)
            Dim worstCaseFreqDeviation As String
            Dim worstCaseMsmValue As Double
            Dim freqMsm As Double
            Dim worstCaseFreqText As String
            Dim updateFreqPointDeviation As Double
            Dim specsForTest As DataRow
            Dim frequencyUnit As String

            Dim checkedFreqFieldName As String
            Dim testDesc As String
            Dim specUnits As String
            Dim fileLine As String
            Dim sigmaMultiplier As Short
            Dim removedHFOption As Boolean

            Dim Tbl_MeasuremntHistory As DataTable

            Try
                Tbl_MeasuremntHistory = New DataTable
                sigmaMultiplier = 1
                frequencyUnit = String.Empty

                Call ReadSpecsAndGetMsmHistory(Tbl_MeasuremntHistory, sigmaMultiplier, frequencyUnit, productStatus) 'Derived class should fill measurement history data table based on its specs format for its measurements

                fileLine = ""
                Dim reportFile As New System.IO.StreamWriter(Me.measurementFileName, False) 'result file for this test will be overwritten every test run

                'Create Column to hold deviation (aka Standard deviation, Certainty ...) information
                Dim checkPos As Integer = 1
                ' The check column at index 1 is moved to a new last column with the same name
                ' and type Double. The original is renamed NotUsed first because a table
                ' cannot hold two columns with the same name, and it is then emptied.
                Dim stdDevColumn As New DataColumn
                stdDevColumn.Caption = Tbl_MeasuremntHistory.Columns.Item(checkPos).Caption
                stdDevColumn.ColumnName = Tbl_MeasuremntHistory.Columns.Item(checkPos).ColumnName
                stdDevColumn.DataType = Type.GetType("System.Double")
                Tbl_MeasuremntHistory.Columns(checkPos).ColumnName = "NotUsed"

                Tbl_MeasuremntHistory.Columns.Add(stdDevColumn)

                For Each row As DataRow In Tbl_MeasuremntHistory.Rows
                    row.Item(Tbl_MeasuremntHistory.Columns.Count - 1) = row.Item(checkPos)
                    row.Item(checkPos) = DBNull.Value
                Next

                'Create Header for measurement file and 'Fieldname' indicating the Column Number containing Frequency Data
                fileLine = String.Empty
                For Each column As DataColumn In Tbl_MeasuremntHistory.Columns
                    If (column.Caption.Equals(column.ColumnName)) Then
                        If (column.Caption.Equals("Aggregate")) Then
                            fileLine = fileLine + "Standard Deviation" + ","
                        Else
                            fileLine = fileLine + column.Caption + ","
                        End If
                    Else
                        If Not column.ColumnName.Equals("NotUsed") Then
                            fileLine = fileLine + column.ColumnName + "; " + column.Caption + ","
                        Else
                            fileLine = fileLine + column.ColumnName + ","
                        End If
                    End If
                Next
                fileLine = fileLine.TrimEnd(","c)
                reportFile.WriteLine(fileLine)

                Agg_Freq1 = New List(Of Double)
                msmArray = New List(Of List(Of Double))
                Agg_MsmValues = New List(Of Double)
                Agg_UpperLimit = New List(Of Double)

                worstCaseFreqDeviation = ""
                freqMsm = 0.0
                worstCaseMsmValue = 0.0
                worstCaseFreqText = Tbl_MeasuremntHistory.Rows(0).Item(0)
                updateFreqPointDeviation = 0.0

                retCode = ReturnCode.PASS

                'Find specs for current test
                specsForTest = GetSpecsRow("TestDescription,MeasurementDescription,SpecUnits")

                testDesc = specsForTest.Item("TestDescription").ToString
                checkedFreqFieldName = specsForTest.Item("MeasurementDescription").ToString
                specUnits = specsForTest.Item("SpecUnits").ToString

                removedHFOption = True
                For Each row As DataRow In Tbl_MeasuremntHistory.Rows
                    ' Points whose moved check value is missing are skipped.
                    If IsDBNull(row.Item(Tbl_MeasuremntHistory.Columns.Count - 1)) Then
                        If removedHFOption = True Then
                            ReportActivity("Skipping removed frequency point(s).")
                            removedHFOption = False
                        End If
                    Else
                        Dim freqPtMsmt As New List(Of Decimal)
                        Dim foundResult As Boolean = False
                        Dim startingMsmtColumnPos As Integer = 5

                        For i As Integer = startingMsmtColumnPos To Tbl_MeasuremntHistory.Columns.Count - 1
                            If (Not IsDBNull(row.Item(i))) Then
                                Dim result As Decimal = 0
                                If Decimal.TryParse(Convert.ToString(row.Item(i)), result) Then
                                    foundResult = True
                                    freqPtMsmt.Add(result)
                                End If
                            End If
                        Next
                        If foundResult = False Then
                            Throw New Exception("Failed to read CalFactor measurement result from Database for frequency point " & Convert.ToString(row(0)))
                        Else
                            Dim stat As New Statistics(freqPtMsmt)
                            Dim freqPtStdDeviationCalculated As Decimal = 0

                            ' Unlike in the average calculation, a point with one measurement
                            ' is a FAIL here and is left out of the file and the plot.
                            If (freqPtMsmt.Count > 1) Then
                                freqPtStdDeviationCalculated = Math.Round(stat.StandardDeviation(), 7, MidpointRounding.AwayFromZero)
                            Else
                                ReportError("Unable to calculate Standard Deviation for frequency point: " + Convert.ToString(row(0)) + " because there is only " + Convert.ToString(freqPtMsmt.Count) + " measurements found.")
                                retCode = ReturnCode.FAIL
                                Continue For
                            End If

                            Dim freqPtSpecTemp As Double
                            ' UpperLimit is the renamed limit from GetSpecsRow. A missing
                            ' limit gives empty text, and the parse then throws.
                            If Not Double.TryParse(Convert.ToString(specsForTest("UpperLimit")), freqPtSpecTemp) Then Throw New Exception("Failed to get Upper Limit from Database.")

                            Dim freqPtDeviationFromUpperLimitTemp As Double = freqPtSpecTemp - Convert.ToDouble(freqPtStdDeviationCalculated)

                            ' A standard deviation above the upper limit fails, while one
                            ' equal to it passes. Example: a limit of 0.1 and a deviation of
                            ' 0.12 fail.
                            If freqPtDeviationFromUpperLimitTemp < 0 Then
                                retCode = ReturnCode.FAIL
                            End If

                            If Convert.ToDouble(freqPtStdDeviationCalculated) > updateFreqPointDeviation Then
                                updateFreqPointDeviation = Convert.ToDouble(freqPtStdDeviationCalculated)
                                worstCaseMsmValue = CDbl(Format(freqPtStdDeviationCalculated, "#0.000"))
                                worstCaseFreqDeviation = Format(freqPtStdDeviationCalculated, "#0.000") + " " + specUnits
                                freqMsm = Convert.ToDouble(row(0))
                                worstCaseFreqText = row(0).ToString + " " + frequencyUnit
                            End If

                            row("Aggregate") = Convert.ToString(freqPtStdDeviationCalculated)
                            row("Upper Limit") = Convert.ToString(freqPtSpecTemp)  'Insert this row so that value will be written to measurement file

                            Agg_Freq1.Add(Double.Parse(CStr(row("Frequency"))))
                            Agg_MsmValues.Add(Convert.ToDouble(freqPtStdDeviationCalculated))
                            Agg_UpperLimit.Add(freqPtSpecTemp)

                            fileLine = String.Empty
                            For i As Integer = 0 To Tbl_MeasuremntHistory.Columns.Count - 1
                                fileLine = fileLine + row(i).ToString + ","
                            Next
                            fileLine = fileLine.TrimEnd(","c)
                            reportFile.WriteLine(fileLine)
                        End If
                    End If
                Next
                reportFile.Close()

                msmArray.Add(Agg_MsmValues)

                ' Only an upper limit is plotted.
                Me.ReportData("Standard Deviation", Agg_Freq1, msmArray, Agg_UpperLimit, Nothing)
                Me.ReportActivity("Standard Deviation calculation is complete")

                'No more testing for dependents
                Dim table As DataTable = Nothing

                Me.SaveResultsIntoDatabase(Convert.ToBoolean(retCode), worstCaseMsmValue, worstCaseFreqDeviation, freqMsm, worstCaseFreqText, Me.measurementFileName, table, True)

                ' calculations are complete with no major errors
            Catch ex1 As Threading.ThreadAbortException
                retCode = ReturnCode.ABORT
            Catch ex2 As Exception
                Me.ReportError(ex2.Message)
                retCode = ReturnCode.EXCEPTION
            End Try
        Finally
            Me.ProgressBar = 100
        End Try

        Return CType(retCode, Integer)
    End Function
    ''' <summary>
    ''' Function is used to read historical measurements for average and standard deviation calculation, tblMeasuremntHistory will be filled based on specs format
    ''' </summary>
    ''' <param name="tblMeasuremntHistory">DataTable for returning measurements</param>
    ''' <param name="sigma">sigma multiplier for calculating spec by using this formula min = Average -sigma*Standard Deviation, max = Average +sigma*Standard Deviation</param>
    ''' <param name="freqUnit">Frequency unit of the measurements</param>
    ''' <remarks></remarks>
    Protected Overridable Sub ReadSpecsAndGetMsmHistory(ByRef tblMeasuremntHistory As DataTable,
                                                        ByRef sigma As Short,
                                                        ByRef freqUnit As String,
                                                        ByVal historyProdStatus As DatabaseLibrary.Adapter.ProductStatus)
        Dim specsForTest As DataRow
        Dim stimulusArray() As String
        Dim measurementArray As String
        Dim msmtDescription As String
        Dim freqColumn As String
        Dim checkHFColumn As String
        Dim dataColumn As String

        ' Stimulas is a comma-separated list read by position: 0 measurement, 1 description, 2
        ' frequency column, 3 check column, 4 data column, 5 and 6 backup check and data
        ' columns, 7 sample size, 8 and 9 the earliest and latest DateRevised, and 10 sigma.
        ' At least five entries are required, and blank optional entries are ignored.
        specsForTest = GetSpecsRow("Measurement,Stimulas")
        If DBNull.Value.Equals(specsForTest("Stimulas")) Then Throw New NullReferenceException("Failed to get 'Stimulas' from Database")

        stimulusArray = Split(specsForTest("Stimulas").ToString, ",")
        measurementArray = stimulusArray(0).Trim
        msmtDescription = stimulusArray(1).Trim
        freqColumn = stimulusArray(2).Trim
        checkHFColumn = stimulusArray(3).Trim
        dataColumn = stimulusArray(4).Trim

        Dim backupFreqField As String = String.Empty
        Dim backupDataField As String = String.Empty
        ' The backup pair is read only when there are seven or more entries.
        If stimulusArray.Length > 6 Then
            backupFreqField = stimulusArray(5).Trim
            backupDataField = stimulusArray(6).Trim
        End If

        Dim selectedAssets As String
        Dim criteria As String

        selectedAssets = String.Empty
        criteria = String.Empty


        ' Requires a selected setup, because assets is Nothing without one. Non-DUT assets
        ' become the filter criteria, while every asset, the DUT included, is recorded as
        ' used.
        For Each asset As List(Of Object) In Me.assets
            Dim isDUT As Boolean = CBool(asset(7))
            If Not isDUT Then
                criteria = criteria + asset(3).ToString()
                criteria = criteria + ", "
            End If

            selectedAssets = selectedAssets + asset(3).ToString()
            selectedAssets = selectedAssets + ", "

            Me.ReportActivity(msmtDescription & "(" & freqColumn & ") measurement result will be filtered by asset: " & asset(3).ToString & " " & asset(0).ToString & " SN:" & asset(6).ToString)
        Next

        If selectedAssets.Length > 0 Then selectedAssets = selectedAssets.Substring(0, selectedAssets.Length - 2)
        If criteria.Length > 0 Then criteria = criteria.Substring(0, criteria.Length - 2)

        ' This replaces whatever ShowTestPrompt collected for assetsUsed.
        Me.OverwriteAssetUsed(selectedAssets)
        Dim freqFieldFound As String

        'Get Data
        Me.ReportActivity("Getting data from measurements. Frequency column: " & checkHFColumn & "; Data column: " & dataColumn)
        freqFieldFound = checkHFColumn
        If (Not adapter.GetMeasurementResultHistoryForProduct(tblMeasuremntHistory, DeviceSerialNumber, DeviceModelNumber, historyProdStatus, stationType, criteria, measurementArray, msmtDescription, freqColumn, checkHFColumn, dataColumn, True)) Then
            Throw New Exception(String.Format("Failed to get data from database for {0} SN: {1} {2} {3} {4} {5} {6}", DeviceModelNumber, DeviceSerialNumber, measurementArray, msmtDescription, freqColumn, checkHFColumn, dataColumn))
        End If

        ' If the primary columns return no rows, the backup pair is tried with the same
        ' filters.
        If tblMeasuremntHistory.Rows.Count = 0 Then
            Me.ReportActivity("Getting data from measurements. Frequency column: " & backupFreqField & "; Data column: " & backupDataField)
            If (Not adapter.GetMeasurementResultHistoryForProduct(tblMeasuremntHistory, DeviceSerialNumber, DeviceModelNumber, historyProdStatus, stationType, criteria, measurementArray, msmtDescription, freqColumn, backupFreqField, backupDataField, True)) Then
                Throw New Exception(String.Format("Failed to get data from database for {0} SN: {1} {2} {3} {4} {5} {6}", DeviceModelNumber, DeviceSerialNumber, measurementArray, msmtDescription, freqColumn, backupFreqField, backupDataField))
            End If
            freqFieldFound = backupFreqField
        End If

        'get frequency unit
        freqUnit = "MHz"
        ' The unit comes from the parentheses of the column actually used, kept as written;
        ' for example, 'Frequency (GHz)' gives 'GHz'. Any unit other than Hz, kHz or GHz, or
        ' no parentheses at all, leaves MHz.
        If freqFieldFound.Contains("(") Then
            Dim unitTemp As String = String.Empty
            unitTemp = freqFieldFound.Substring(freqFieldFound.IndexOf("(") + 1)
            If unitTemp.Contains(")") Then
                Dim unitString As String = unitTemp.Substring(0, unitTemp.IndexOf(")"))
                If unitString.Trim.ToLower.Equals("hz") Or _
                    unitString.Trim.ToLower.Equals("khz") Or _
                    unitString.Trim.ToLower.Equals("ghz") Then
                    freqUnit = unitString
                End If
            End If
        End If

        If tblMeasuremntHistory.Rows.Count = 0 Then
            Throw New Exception("Data was not found in database.")
        End If

        ' Measurement columns start at index 5, so fewer than six columns means there is no
        ' measurement at all.
        If tblMeasuremntHistory.Columns.Count < 6 Then
            Throw New Exception(msmtDescription & " test has to be run at least 3 times.")
        End If

        Dim dateFrom As DateTime
        Dim dateEnd As DateTime
        dateFrom = DateTime.MinValue
        dateEnd = DateTime.MaxValue
        If (stimulusArray.Length > 8) Then
            If Not stimulusArray(8).Trim.Equals(String.Empty) AndAlso Not DateTime.TryParse(stimulusArray(8), dateFrom) Then
                Throw New Exception("Restriction of minimum DateRevised could not be parsed: " + stimulusArray(8))
            End If

            If (stimulusArray.Length > 9) AndAlso Not stimulusArray(9).Trim.Equals(String.Empty) AndAlso Not DateTime.TryParse(stimulusArray(9), dateEnd) Then
                Throw New Exception("Restriction of maximum DateRevised could not be parsed: " + stimulusArray(9))
            End If

            ' Removing from the last column down keeps the indexes still to be visited valid.
            ' Only columns whose caption parses as a date are filtered, and both bounds are
            ' inclusive.
            For i As Integer = tblMeasuremntHistory.Columns.Count - 1 To 5 Step -1
                Dim dateRevised As DateTime
                If DateTime.TryParse(tblMeasuremntHistory.Columns(i).Caption, dateRevised) AndAlso (DateTime.Compare(dateRevised, dateFrom) < 0 OrElse DateTime.Compare(dateRevised, dateEnd) > 0) Then
                    tblMeasuremntHistory.Columns.RemoveAt(i)
                End If
            Next
        End If

        If Not DateTime.Compare(dateFrom, DateTime.MinValue) = 0 Then
            Me.ReportActivity("Beginning date: " + dateFrom.ToString)
        End If
        If Not DateTime.Compare(dateEnd, DateTime.MaxValue) = 0 Then
            Me.ReportActivity("Ending date: " + dateEnd.ToString)
        End If

        If stimulusArray.Length > 7 AndAlso Not stimulusArray(7).Trim.Equals(String.Empty) Then
            Dim sampleSize As Integer
            If Integer.TryParse(stimulusArray(7), sampleSize) Then
                If sampleSize < 1 Then
                    Throw New Exception("Sample size " & stimulusArray(7) & " isn't correct.  Sample size has to be a positive number.")
                End If

                Me.ReportActivity("Sample size: " & sampleSize.ToString)
                Dim msmtCount As Integer = 0
                ' Keeps the first sampleSize measurement columns by removing the column just
                ' past them once for each extra column. The loop bound is fixed when the loop
                ' starts. Example: five measurement columns at indexes 5 to 9 with sample size
                ' 3 remove index 8 twice, leaving 5, 6 and 7. msmtCount ends as the count
                ' before trimming, and having fewer columns than the sample size throws below.
                For i As Integer = 5 To tblMeasuremntHistory.Columns.Count - 1
                    msmtCount = msmtCount + 1
                    If msmtCount > sampleSize Then
                        tblMeasuremntHistory.Columns.RemoveAt(5 + sampleSize)
                    End If
                Next
                If Not (tblMeasuremntHistory.Columns.Count - 5 = sampleSize) Then
                    Throw New Exception("Sample size=" & stimulusArray(7) & " but there are only " & msmtCount.ToString + " CalFactor measurements found.")
                End If
            Else
                Throw New Exception("Sample size restriction is found, but it could not be parsed: " + stimulusArray(7))
            End If
        End If

        'Get sigma for calculating spec
        sigma = 1
        ' sigma is reset to 1, discarding the caller's value, and only an eleventh entry
        ' overrides it; non-integer text there throws.
        If stimulusArray.Length > 10 AndAlso Not Short.TryParse(stimulusArray(10), sigma) Then Throw New Exception("Invalid sigma multiplier (" & stimulusArray(10) & ")")
        Me.ReportActivity("Sigma multiplier for spec calculation = " & sigma.ToString)
    End Sub
    Public Function GetDeviceSessionStorage(ByVal storageName As String) As Object
        Dim handle As Runtime.InteropServices.GCHandle
        ' The pointer must come from SetDeviceSessionStorage in this process;
        ' GCHandle.FromIntPtr throws on a zero pointer.
        Dim objectPointer As IntPtr = exec.GetDeviceSessionStorageHandle(Threading.Thread.CurrentThread.Name, storageName)
        handle = Runtime.InteropServices.GCHandle.FromIntPtr(objectPointer)

        Return handle.Target
    End Function

    Public Sub SetDeviceSessionStorage(ByVal storageName As String, ByVal storage As Object)
        ' A normal GCHandle keeps storage from being collected until the handle is freed,
        ' without pinning it. Each call allocates a new handle.
        Dim handle As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(storage)
        Dim objectPointer As IntPtr = Runtime.InteropServices.GCHandle.ToIntPtr(handle)
        exec.SetDeviceSessionStorageHandle(Threading.Thread.CurrentThread.Name, storageName, objectPointer)
    End Sub

    Public Sub FreeDeviceSessionStorage(ByVal storageName As String)
        exec.FreeDeviceSessionStorageHandle(Threading.Thread.CurrentThread.Name, storageName)
    End Sub

    Public Function IsAllocated(ByVal storageName As String) As Boolean
        Return exec.IsDeviceSessionStorageHandleAllocated(Threading.Thread.CurrentThread.Name, storageName)
    End Function

End Class
