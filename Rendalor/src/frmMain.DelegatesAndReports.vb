Imports System.IO
Imports System.Threading
Imports Rendalor.DatabaseLibrary
Imports Rendalor.DatabaseLibrary.Adapter
Imports TreeView = Rendalor.Forms.TreeView
Imports TreeNode = Rendalor.Forms.TreeNode

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Delegates and types"
    ''' <summary>
    ''' Colours of the traffic light on the test control strip (and of the USB busy light).
    ''' </summary>
    Public Enum TrafficLightColor
        Green
        Red
        Yellow
    End Enum

    ' Delegates used to re-run UI updates on the thread that owns the control.
    Private Delegate Sub UIDelegate()
    Private Delegate Sub UIDelegateArgs(ByVal args As Object)
    ''' <summary>
    ''' Matches ReloadTreeView, which re-invokes itself through this delegate with devStatus as its
    ''' only argument.
    ''' </summary>
    Friend Delegate Sub TreeViewReloadDelegate(ByRef devStatus As DeviceStatus)
    ''' <summary>
    ''' The parameter order matches UpdateDeviceStatusActivity, which receives its arguments as a
    ''' five-element Object array built in this order.
    ''' </summary>
    Friend Delegate Sub ActivityUpdateDelegate(ByVal message As String, ByVal insertTimestamp As Boolean, ByVal textColor As Color, ByVal bold As Boolean, ByRef devStatus As DeviceStatus)
    Friend Delegate Sub ProgressBarUpdateDelegate(ByVal value As Integer, ByRef devStatus As DeviceStatus)
    Friend Delegate Sub ChartUpdateDelegate(ByVal args As Object, ByRef devStatus As DeviceStatus)
    Friend Delegate Sub ChartAxisLabelsDelegate(ByVal threadName As String, ByVal axisXlabel As String, ByVal axisYlabel As String)
    Friend Delegate Sub ChartLogarithmicDelegate(ByVal threadName As String, ByVal isLogarithmic As Boolean)
    ''' <summary>
    ''' This is a function delegate, so Control.Invoke hands the dialog's DialogResult back to the
    ''' thread that asked for it.
    ''' </summary>
    Friend Delegate Function ShowDialogDelegate() As DialogResult
    Private Delegate Sub NodeStatusDelegate(ByVal tree As TreeView, ByRef node As TreeNode, ByVal status As TreeNode.StatusType)
    Private Delegate Sub NodeCheckedDelegate(ByVal tree As TreeView, ByRef node As TreeNode, ByVal check As Boolean)
    Private Delegate Sub TreeViewPaintDelegate(ByRef tree As TreeView, ByVal enable As Boolean)
    Private Delegate Sub TestControlButtonDelegate(ByVal enableRunTest As Boolean, ByVal enableAbortTest As Boolean, ByVal checkSelectedTabIsActive As Boolean)
    Private Delegate Function MsgBoxDelegate(ByVal message As String, ByVal style As MsgBoxStyle, ByVal title As String) As MsgBoxResult
    Private Delegate Sub TrafficLightOnDelegate(ByVal color As TrafficLightColor)
    Private Delegate Sub TrafficLightOffDelegate()
#End Region

#Region "Backup database"
    ''' <summary>
    ''' Background worker started when InitializeAdapter asks for the backup database to be
    ''' updated: uploads the local backup results to the network database, rebuilds the local
    ''' backup from it and records the date of this backup.
    ''' </summary>
    ''' <param name="adapter">The database adapter (thread start argument)</param>
    Private Sub BkupLocalToDbThread(ByVal adapter As Object)
        ' The thread start argument arrives as Object and must be an Adapter for this cast to
        ' succeed.
        Dim adp As Adapter = CType(adapter, Adapter)
        Try
            WriteLog("Updating the local backup database " & GetBackupMDBPath(), TraceEventType.Information)
            ' The backup date file is written only when the sync reports success, so a failed sync
            ' leaves the previous date in place.
            If adp.SyncBackupWithNetworkDatabase(stnType, GetBackupMDBPath()) Then
                ' Formatting with the invariant culture keeps the stored text independent of the
                ' machine's regional settings.
                File.WriteAllText(GetBackupDatePath(), Date.Now.ToString(GetBackupDateFormat(), System.Globalization.DateTimeFormatInfo.InvariantInfo))
                WriteLog("Local backup database updated", TraceEventType.Information)
            Else
                WriteLog("Failed to update the local backup database", TraceEventType.Warning)
            End If
        Catch ex As NotSupportedException
            ' The backup is kept for production stations only.
            WriteLog(ex.Message, TraceEventType.Information)
        Catch ex As Exception
            ' Every other exception is logged with its stack trace and swallowed here, since an
            ' unhandled exception on a background thread would end the process.
            WriteLog(ex.ToString, TraceEventType.Error)
        End Try
    End Sub
#End Region

#Region "Products"
    ''' <summary>
    ''' True when the database holds the unit with status Shipped.
    ''' </summary>
    Friend Function IsUnitShipped(ByVal modelDescription As String, ByVal serialNumber As String) As Boolean
        Dim dt As New DataTable
        ' A failed query is logged and returned as False, so callers see a read failure the same
        ' way as an unshipped unit.
        If Not dbAdapter.GetProductInformation(dt, serialNumber, modelDescription, ProductStatus.Shipped, "") Then
            WriteLog("Failed to read the shipping status of " & modelDescription & " S/N: " & serialNumber, TraceEventType.Error)
            Return False
        End If
        ' Any returned row counts, because the Shipped status flag passed above already limits the
        ' query to shipped units.
        Return dt.Rows.Count > 0
    End Function
#End Region

#Region "Reports"
    ''' <summary>
    ''' These report file names are passed to CreateOption99Report along with the caller's main
    ''' report file.
    ''' </summary>
    Private Const OPTION99_ASSET_USED_REPORT As String = "Option99_AssetUsed.rpt"
    Private Const ALL_ASSETS_USED_REPORT As String = "AllAssetsUsed.rpt"

    ''' <summary>
    ''' Asks for a model and serial number (only shipped units for the Shipped report) and shows the
    ''' manufacturing test report of the unit's latest results.
    ''' </summary>
    Private Sub GenerateManufacturingTestReport(ByVal status As ProductStatus)
        ' The second argument is True only for the Shipped report, which limits the dialog's
        ' choices to shipped units.
        Dim frmSelectModel As New frmSelectModelSerialNumber(dbAdapter, status = ProductStatus.Shipped)
        frmSelectModel.Text = "Manufacturing Test Report"
        ' A form shown with ShowDialog is not disposed when it closes, so the cancel path disposes
        ' it explicitly.
        If frmSelectModel.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            frmSelectModel.Dispose()
            Exit Sub
        End If
        ' The model and serial texts are copied out before the dialog is disposed two lines below.
        Dim modelNumber As String = frmSelectModel.cmbModel.Text
        Dim serialNumber As String = frmSelectModel.cmbSN.Text
        frmSelectModel.Dispose()

        Try
            Me.Cursor = Cursors.WaitCursor
            ReportActivity("Loading Manufacturing Test Report... ", -1, "Black", False, True)
            ' DoEvents lets the wait cursor and activity text paint before the blocking database
            ' calls.
            Application.DoEvents()

            ' The station is derived from the product status, so results are read for the station
            ' that matches the report type.
            Dim station As StationType = GetStationTypeFromProductStatus(status)
            Dim latestResults As New DataTable
            If Not dbAdapter.GetMeasurementResultLatest(latestResults, serialNumber, modelNumber, station, "*", 0, status) Then
                MsgBox("Failed to get the test results of " & modelNumber & " S/N: " & serialNumber, MsgBoxStyle.Critical, "Manufacturing Test Report")
                ' Exit Sub inside the Try still runs Finally, so the cursor is restored and Done
                ' is written.
                Exit Sub
            End If
            Dim productID As Int64
            dbAdapter.GetProductID(productID, serialNumber, modelNumber, status)
            Dim testPointResults As New DataTable("TestPointResults")
            dbAdapter.GetProductTestPointResults(testPointResults, productID, station, "TestPoints.*, Specifications.*, TestPointResults.*, TestPointSet.*", False)

            Dim report As New ReportManager(My.Settings.SQLServerName, GetDatabaseNameFromSettings(), dbAdapter)
            ' Show opens the viewer without blocking, so this method returns while the viewer
            ' stays open.
            Dim viewer As New frmReportViewer(report.CreateManufacturingTestReport(latestResults, testPointResults))
            viewer.Text = "Manufacturing Test Report (" & modelNumber & " S/N: " & serialNumber & ")"
            viewer.Show()
        Catch ex As Exception
            WriteLog(ex.ToString, TraceEventType.Error)
            ' vbOKOnly and Critical are bit flags, and adding them combines them into one style.
            MsgBox("Unexpected problem occurred. Please contact support group.", vbOKOnly + MsgBoxStyle.Critical, "Rendalor Test Executive")
        Finally
            ' This runs on every path out of the Try, including an early exit, an exception or
            ' normal completion.
            Me.Cursor = Cursors.Default
            ReportActivity("Done" & vbCrLf, -1, "Black", False, False)
            Application.DoEvents()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the Option 99 / 97 report of one unit from the report file given.
    ''' </summary>
    Private Sub GenerateTestReport(ByVal modelNumber As String, ByVal serialNumber As String, ByVal reportTitle As String, ByVal reportFileName As String, ByVal startPage As Integer)
        Try
            Me.Cursor = Cursors.WaitCursor
            ReportActivity("Loading " & reportTitle & "... ", -1, "Black", False, True)
            Application.DoEvents()

            Dim report As New ReportManager(My.Settings.SQLServerName, GetDatabaseNameFromSettings(), dbAdapter)
            Dim latestResults As DataTable = Nothing
            Dim testPointResults As DataTable = Nothing
            Dim measurementFile As DataTable = Nothing
            Dim measurementFileMultiCols As DataTable = Nothing
            Dim assetUsed As DataTable = Nothing
            ' GetUnitTestData fills the five tables. When it returns False, the method leaves
            ' without a message box, and Finally still restores the UI.
            If Not report.GetUnitTestData(modelNumber, serialNumber, latestResults, testPointResults, measurementFile, measurementFileMultiCols, assetUsed) Then
                Exit Sub
            End If

            Dim reportDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument = report.CreateOption99Report(latestResults, testPointResults, measurementFile, measurementFileMultiCols, assetUsed, reportFileName, OPTION99_ASSET_USED_REPORT, ALL_ASSETS_USED_REPORT)
            ' The report file given must define a reportStartPage parameter. If it does not, the
            ' exception is caught below and reported to the user.
            reportDoc.SetParameterValue("reportStartPage", startPage)
            Dim viewer As New frmReportViewer(reportDoc)
            viewer.Text = reportTitle & " (" & modelNumber & " S/N: " & serialNumber & ")"
            viewer.Show()
        Catch ex As Exception
            WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", vbOKOnly + MsgBoxStyle.Critical, "Rendalor Test Executive")
        Finally
            Me.Cursor = Cursors.Default
            ReportActivity("Done" & vbCrLf, -1, "Black", False, False)
            Application.DoEvents()
        End Try
    End Sub
#End Region

#Region "Busylight"
    ''' <summary>
    ''' Steady green on the USB busy light while a unit is being tested.
    ''' </summary>
    Public Sub SetBusyLightTestingUnit()
        ' The Global prefix resolves Busylight from the root namespace, because VB is
        ' case-insensitive and would otherwise find the busylight field first.
        busylight.Light(Global.Busylight.BusylightColor.Green)
    End Sub
#End Region

End Class
