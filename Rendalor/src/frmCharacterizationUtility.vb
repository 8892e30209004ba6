Imports System.Threading
Imports Rendalor.DatabaseLibrary
Imports System.IO
Imports System.ComponentModel
''' <summary>
''' Performs characterization of an asset
''' </summary>
''' <remarks></remarks>
Friend Class frmCharacterizationUtility

    Const THREAD_NAME As String = "Characterization"
    Const CHARACTERIZATION_MDB As String = "Characterization.mdb"

    'Local storage for characterization info and data tables
    Private assetsTable As DataTable = New DataTable
    ''' <summary>
    ''' The field initializer runs before the constructor body, so the adapter in New already has
    ''' this path.
    ''' </summary>
    Private localAssetsFilePath As String = GeStationDataMdbPath()
    Private duAdapter As CharacterizationUtilityAdapter
    Private adp As DatabaseLibrary.Adapter
    Private stationMgr As StationManager
    Private charThread As Thread

    Public Sub New(ByRef adapter As DatabaseLibrary.Adapter, ByRef stationManager As StationManager)
        InitializeComponent()
        Me.adp = adapter
        Me.stationMgr = stationManager

        duAdapter = New CharacterizationUtilityAdapter(localAssetsFilePath)
        ' The asset list is read once, when the form is created, and is not refreshed while the
        ' form is open.
        duAdapter.GetCharacterizedAssets(assetsTable)
    End Sub

    Private Sub frmCharacterizationUtility_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim characterizationTable As DataTable
        Dim charTrans As CharacterizationTransaction
        Dim designTable As DataTable
        Dim designTrans As CharacterizationTransaction
        Dim rowProduct() As DataRow
        'Enable drop-down only if there are assets to characterize
        If assetsTable.Rows.Count = 0 Then
            StatusLabel.Text = "No assets require characterization"
        Else
            StatusLabel.Text = "Select an asset from the list"
        End If

        'Load list of all assets
        For Each row As DataRow In assetsTable.Rows
            lstAssets.Items.Add(row("AssetNumber"))
        Next
        ' Setting Sorted after the items are added still sorts them.
        lstAssets.Sorted = True

        'Move abort button below characterize button
        btnAbort.Location = New Point(btnAbort.Location.X, btnCharacterize.Location.Y + 2)

        'Test CharInfo for fields that don't exist
        charTrans = New CharacterizationTransaction(GeStationDataMdbPath())
        designTrans = New CharacterizationTransaction(IO.Path.Combine(GetDirAllAssetsFromSettings(), CHARACTERIZATION_MDB))

        designTable = New DataTable
        designTrans.GetSchemaForTable(designTable, "CharData")
        characterizationTable = New DataTable
        charTrans.GetSchemaForTable(characterizationTable, "CharData")

        ' Any CharData column that exists in the network database but not in the local one is
        ' added locally. Columns that exist only locally are left in place.
        For Each rowDefault As DataRow In designTable.Rows
            rowProduct = characterizationTable.Select(String.Format("COLUMN_NAME='{0}'", rowDefault.Item("COLUMN_NAME")))
            If rowProduct.Length = 0 Then
                ' If charMdb doesn't have this column then add it through Schema provided by General All Assets
                charTrans.InsertFieldToAccessTableFromAccessSchema("CharData", rowDefault)
            End If
        Next


    End Sub

    Private Sub frmCharacterizationUtility_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If charThread IsNot Nothing Then
            If charThread.IsAlive Then
                ' A thread that is still alive is aborted when the form closes.
                charThread.Abort()
            End If
        End If
    End Sub

    Private Sub lstAssets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAssets.SelectedIndexChanged
        Dim assets() As DataRow

        ' Enabled before the early return, so clearing the selection also disables Characterize.
        btnCharacterize.Enabled = lstAssets.SelectedItems.Count <> 0
        If lstAssets.SelectedItem Is Nothing Then
            Return
        End If
        btnViewData.Enabled = True

        ' Without wildcard characters, LIKE matches the whole asset number. Anything other than
        ' exactly one match is reported as not found.
        assets = assetsTable.Select(String.Format("AssetNumber like '{0}'", EscapeSql(lstAssets.SelectedItem)))
        If assets.Length = 1 Then
            Label1.Text = "Asset Number: " & assets(0).Item("AssetNumber")
            Label2.Text = "Model Number: " & assets(0).Item("ModelNumber")
            ' GetCharacterizedDate returns DateTime.MinValue when there is no CharDataInfo row or
            ' more than one.
            Dim lastTestedDate As DateTime = duAdapter.GetCharacterizedDate(Long.Parse(assets(0).Item("AssetID")))
            If lastTestedDate = DateTime.MinValue Then
                Label3.Text = "Date Characterized:  --/--/----"
            Else
                Label3.Text = "Date Characterized:  " & lastTestedDate.ToShortDateString
            End If
            ' Data can be viewed only for an asset that has a characterization date.
            btnViewData.Enabled = lastTestedDate <> DateTime.MinValue
        Else
            MsgBox("Asset Number '" & lstAssets.SelectedItem & "' was not found", MsgBoxStyle.Exclamation, "Contact Support Group")
        End If

        StatusLabel.Text = lstAssets.SelectedItems.Count & " asset(s) selected"
    End Sub

    Private Sub btnCharacterize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCharacterize.Click
        If lstAssets.SelectedItems.Count = 0 Then
            Return
        End If
        If Not Directory.Exists(My.Settings.DirTestLibrary) Then
            MsgBox("Test Library directory not found.", MsgBoxStyle.Exclamation, "Contact Support Group")
            Return
        End If

        btnCharacterize.Visible = False
        btnAbort.Visible = True

        charThread = New Thread(AddressOf BeginCharacterization)
        ' The name identifies the worker in the debugger and in thread listings.
        charThread.Name = THREAD_NAME
        ' The worker runs in a single-threaded apartment, so the test library code and the message
        ' boxes shown from this thread run under STA.
        charThread.SetApartmentState(ApartmentState.STA)
        charThread.Start()
    End Sub

    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        btnAbort.Visible = False
        btnCharacterize.Visible = True
        ' The Finally block in BeginCharacterization sets the buttons again once the thread ends.
        charThread.Abort()
    End Sub

    Private Sub btnViewData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewData.Click
        Dim dataViewer As DataGridView
        Dim results As DataTable
        Dim viewer As Form
        Dim recCount As Integer

        results = New DataTable
        recCount = duAdapter.GetAssetCharacterization(results, lstAssets.SelectedItem)
        ' Nothing is shown when the asset has no data rows.
        If recCount = 0 Then
            Return
        End If

        'Create viewer
        viewer = New Form
        With viewer
            .Text = "Characterization: " & lstAssets.SelectedItem
            .MaximizeBox = False
            .MinimizeBox = False
            .StartPosition = FormStartPosition.CenterParent
        End With

        'Configure DataGridView
        dataViewer = New DataGridView
        With dataViewer
            .AllowUserToAddRows = False
            .AllowUserToResizeRows = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .Dock = DockStyle.Fill
            .ReadOnly = True
            .RowHeadersVisible = False
        End With
        viewer.Controls.Add(dataViewer)

        'Load data and freeze columns
        dataViewer.DataSource = results
        ' The grid needs a Frequency column. Header sorting is turned off afterwards so the
        ' ascending order stays fixed.
        dataViewer.Sort(dataViewer.Columns("Frequency"), ComponentModel.ListSortDirection.Ascending)
        For Each column As DataGridViewColumn In dataViewer.Columns
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        viewer.ShowDialog()
        viewer.Dispose()
    End Sub

    ''' <summary>
    ''' Retrieves 2 lists of assets that are near expiration and up to expiration
    ''' </summary>
    ''' <param name="expiredChars">Characterized more than 180 days ago</param>
    ''' <param name="expiringChars">Characterized between 173 and 180 days ago</param>
    ''' <returns>false if error encountered</returns>
    '''<remarks></remarks>
    Friend Function GetAssetsByCharacterizedDate(ByRef expiredChars As List(Of StationManager.AssetInfo), ByRef expiringChars As List(Of StationManager.AssetInfo)) As Boolean
        Dim charDate As DateTime
        Dim thisInfo As StationManager.AssetInfo

        expiredChars = New List(Of StationManager.AssetInfo)
        expiringChars = New List(Of StationManager.AssetInfo)

        Try
            For Each row As DataRow In assetsTable.Rows
                'Get date
                charDate = duAdapter.GetCharacterizedDate(Long.Parse(row.Item("AssetID")))
                ' A never-characterized asset returns DateTime.MinValue, so its age is huge and it
                ' counts as expired.
                If Now.Subtract(charDate).TotalDays > 180 Then
                    thisInfo = New StationManager.AssetInfo
                    thisInfo.AssetNumber = row.Item("AssetNumber")
                    thisInfo.Manufacturer = row.Item("Manufacturer")
                    thisInfo.ModelNumber = row.Item("ModelNumber")
                    expiredChars.Add(thisInfo)
                ElseIf Now.Subtract(charDate).TotalDays > 173 Then
                    thisInfo = New StationManager.AssetInfo
                    thisInfo.AssetNumber = row.Item("AssetNumber")
                    thisInfo.Manufacturer = row.Item("Manufacturer")
                    thisInfo.ModelNumber = row.Item("ModelNumber")
                    expiringChars.Add(thisInfo)
                End If
            Next
        Catch ex As Exception
            ' On any error the method returns False, and the lists may already hold some entries.
            WriteLog(ex.Message, TraceEventType.Error)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Entry point to merge all characterization data from/to the network.
    ''' </summary>
    ''' <remarks>
    ''' The station name and old key code is grabbed from the Characterization.mdb.
    ''' If the local CharInfo entry is more recent (greater date_characterized), then
    ''' all the local CharData is transfered to the network (all the old CharData is deleted).
    ''' Alternatively, if the network CharInfo is more recent, then all the old local Data is
    ''' purged and replaced with the more recent network CharInfo and Data. The deleting and
    ''' replacement of CharInfo also cascades to deleting and replacement of CharData.
    ''' If the database doesn't contain a CharInfo entry for the given asset number and model
    ''' number, then a new CharInfo is created in the database with the date characterized found
    ''' in the Characterization.mdb and assuming the defaults of CharData exist.
    ''' </remarks>
    Friend Shared Sub SynchronizeCharacterizationData()
        ' Does nothing when network use is turned off in settings.
        If Not My.Settings.UseNetwork Then
            Return
        End If

        'Assets
        Dim assetsTable As DataTable
        'Characterization
        Dim localTrans As CharacterizationTransaction
        Dim remoteTrans As CharacterizationTransaction
        Dim query As String
        Dim localCharInfo As DataTable
        Dim remoteCharInfo As DataTable
        Dim updateNetwork As Boolean
        Dim updateLocal As Boolean
        Dim charInfoRow As DataRow
        Dim compare As Integer
        Dim remoteCharData As DataTable
        Dim localCharData As DataTable


        Try

            localTrans = New CharacterizationTransaction(GeStationDataMdbPath())
            remoteTrans = New CharacterizationTransaction(IO.Path.Combine(GetDirAllAssetsFromSettings(), CHARACTERIZATION_MDB))

            assetsTable = New DataTable

            'Retreive all assets from local DB having calibration data
            query = "SELECT AssetID,AssetNumber,ModelNumber FROM Assets WHERE IsCharacterized=True"
            localTrans.QueryRecordFromTable(assetsTable, query)
            For Each assetRow As DataRow In assetsTable.Rows

                'Query CharDataInfo of current asset 
                localCharInfo = New DataTable
                ' Local rows are keyed by AssetID, while network rows are keyed by AssetNumber and
                ' ModelNumber, because IDs are not shared between the two databases.
                query = "SELECT * FROM CharDataInfo WHERE AssetID=" & assetRow.Item("AssetID")
                localTrans.QueryRecordFromTable(localCharInfo, query)

                'Query network CharInfo of current asset
                remoteCharInfo = New DataTable
                query = "SELECT * FROM CharDataInfo WHERE AssetNumber='" & EscapeSql(assetRow.Item("AssetNumber")) & "' AND ModelNumber='" & EscapeSql(assetRow.Item("ModelNumber")) & "'"
                remoteTrans.QueryRecordFromTable(remoteCharInfo, query)

                updateNetwork = False
                updateLocal = False
                'Case when neither L or N contains a CharInfo of current asset.
                If localCharInfo.Rows.Count = 0 And remoteCharInfo.Rows.Count = 0 Then

                ElseIf localCharInfo.Rows.Count = 0 And remoteCharInfo.Rows.Count > 0 Then
                    updateLocal = True
                    'Case when L contains a CharInfo of current asset, but N doesn't.
                ElseIf localCharInfo.Rows.Count > 0 And remoteCharInfo.Rows.Count = 0 Then
                    updateNetwork = True
                Else
                    'Case when both L and N contains a CharInfo of current asset.
                    'Compare the latest DateCharacterized of the CharInfo(s) from L and N.
                    compare = Date.Parse(localCharInfo.Rows(0).Item("DateCharacterized")).CompareTo(Date.Parse(remoteCharInfo.Rows(0).Item("DateCharacterized")))
                    'Case when DateCharacterized of N 's CharInfo >  DateCharacterized of L 's CharInfo,
                    'delete the out-dated CharInfo and its associated CharData from L.
                    If compare < 0 Then
                        'Delete local Info and data of asset
                        localTrans.DeleteDataAndInfo(Long.Parse(localCharInfo.Rows(0).Item("InfoID")))
                        'Set flag to insert network info and data to local
                        updateLocal = True
                        'Case when DateCharacterized of N 's CharInfo <  DateCharacterized of L 's CharInfo,
                        'delete the out-dated CharInfo and its associated CharData from N .
                    ElseIf compare > 0 Then
                        remoteTrans.DeleteDataAndInfo(Long.Parse(remoteCharInfo.Rows(0).Item("InfoID")))
                        'Set flag to insert local info and data to network
                        updateNetwork = True
                    End If
                End If

                'Need to insert local data to network
                If updateNetwork Then
                    'Insert Info to network
                    remoteCharInfo.Rows.Clear()
                    charInfoRow = remoteCharInfo.NewRow
                    charInfoRow.Item("AssetNumber") = assetRow.Item("AssetNumber")
                    charInfoRow.Item("ModelNumber") = assetRow.Item("ModelNumber")
                    charInfoRow.Item("DateCharacterized") = localCharInfo.Rows(0).Item("DateCharacterized")
                    remoteCharInfo.Rows.Add(charInfoRow)
                    If remoteTrans.InsertRecordToTable(remoteCharInfo, "CharDataInfo") <> 1 Then
                        MsgBox("Failed to insert characterization information in network." & vbCrLf & "Asset Number: " & assetRow.Item("AssetNumber"), MsgBoxStyle.Exclamation, "Upload Characterization")
                        ' A failed insert ends the whole synchronization, so later assets in the
                        ' list are not processed.
                        Return
                    End If
                    remoteCharInfo = New DataTable
                    ' The new network InfoID is read back by AssetNumber and ModelNumber. Rows(0)
                    ' is then used as the key for the copied CharData.
                    query = "SELECT InfoID FROM CharDataInfo WHERE AssetNumber='" & EscapeSql(assetRow.Item("AssetNumber")) & "' AND ModelNumber='" & EscapeSql(assetRow.Item("ModelNumber")) & "'"
                    remoteTrans.QueryRecordFromTable(remoteCharInfo, query)

                    'Insert CharData to network
                    remoteCharData = New DataTable
                    query = "SELECT * FROM CharData WHERE InfoID=" & localCharInfo.Rows(0).Item("InfoID")
                    localTrans.QueryRecordFromTable(remoteCharData, query)
                    For Each rowData As DataRow In remoteCharData.Rows
                        ' Each copied data row is re-pointed at the InfoID of the info row just
                        ' inserted on the other side.
                        rowData.Item("InfoID") = remoteCharInfo.Rows(0).Item("InfoID")
                    Next
                    ' AcceptChanges clears the Modified state left by the InfoID edits.
                    remoteCharData.AcceptChanges()
                    ' The insert count must equal the row count. An asset with no data rows
                    ' passes, since 0 equals 0.
                    If remoteTrans.InsertRecordToTable(remoteCharData, "CharData") <> remoteCharData.Rows.Count Then
                        MsgBox("Failed to insert characterization data in network." & vbCrLf & "Asset Number: " & assetRow.Item("AssetNumber"), MsgBoxStyle.Exclamation, "Upload Characterization")
                        Return
                    End If
                End If

                'Need to insert network data to local
                If updateLocal Then
                    'Insert Info to local
                    localCharInfo.Rows.Clear()
                    charInfoRow = localCharInfo.NewRow
                    charInfoRow.Item("AssetID") = assetRow.Item("AssetID")
                    charInfoRow.Item("DateCharacterized") = remoteCharInfo.Rows(0).Item("DateCharacterized")
                    localCharInfo.Rows.Add(charInfoRow)
                    If localTrans.InsertRecordToTable(localCharInfo, "CharDataInfo") <> 1 Then
                        MsgBox("Failed to insert characterization information in local." & vbCrLf & "Asset Number: " & assetRow.Item("AssetNumber"), MsgBoxStyle.Exclamation, "Download Characterization")
                        Return
                    End If
                    localCharInfo = New DataTable
                    query = "SELECT InfoID FROM CharDataInfo WHERE AssetID=" & assetRow.Item("AssetID")
                    localTrans.QueryRecordFromTable(localCharInfo, query)

                    'Insert CharData to local
                    localCharData = New DataTable
                    ' remoteCharInfo still holds the network row queried for this asset, so its
                    ' InfoID selects the network data to copy.
                    query = "SELECT * FROM CharData WHERE InfoID=" & remoteCharInfo.Rows(0).Item("InfoID")
                    remoteTrans.QueryRecordFromTable(localCharData, query)
                    For Each rowData As DataRow In localCharData.Rows
                        rowData.Item("InfoID") = localCharInfo.Rows(0).Item("InfoID")
                    Next
                    localCharData.AcceptChanges()
                    If localTrans.InsertRecordToTable(localCharData, "CharData") <> localCharData.Rows.Count Then
                        MsgBox("Failed to insert characterization data in local." & vbCrLf & "Asset Number: " & assetRow.Item("AssetNumber"), MsgBoxStyle.Exclamation, "Download Characterization")
                        Return
                    End If
                End If

            Next

        Catch ex As DatabaseLibrary.Transaction.TransactionException
            MsgBox(ex.Message & vbCrLf & "Check log for details.", MsgBoxStyle.Critical, "Unexpected Exception")
            WriteLog(ex.ToString, TraceEventType.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Update Progress bar
    ''' </summary>
    ''' <param name="args">Progress %</param>
    ''' <remarks></remarks>
    Private Sub UpdateProgress(ByVal args As Object)
        If DesignStatusStrip.InvokeRequired Then
            ' Invoke is synchronous, so the worker waits until the UI thread has applied the
            ' change. The test library reports progress through this same path.
            DesignStatusStrip.Invoke(New DesignProgressDelegate(AddressOf UpdateProgress), New Object() {args})
        Else
            ' The first element of args must parse as an integer within the bar's Minimum to
            ' Maximum range (0 to 100 by default). Zero hides the bar.
            ProgressBar.Value = Integer.Parse(args(0))
            ProgressBar.Visible = ProgressBar.Value <> 0
        End If
    End Sub

    ''' <summary>
    ''' Set Button visibilities for every thread start/end
    ''' </summary>
    ''' <param name="showAbort">Show Abort button and hide Characterize button</param>
    ''' <remarks></remarks>
    Private Sub SetButtons(ByVal showAbort As Boolean, ByVal enableViewData As Boolean)
        If btnAbort.InvokeRequired Then
            ' Button state may only be changed on the UI thread, so calls from the
            ' characterization thread are marshalled there.
            btnAbort.Invoke(New DesignButtonDelegate(AddressOf SetButtons), showAbort, enableViewData)
        Else
            btnCharacterize.Visible = Not showAbort
            btnAbort.Visible = showAbort
            btnViewData.Enabled = enableViewData
        End If
    End Sub

    Private Sub SetLabels(ByVal assetNumber As String, ByVal modelNumber As String, ByVal charDate As String)
        If Label1.InvokeRequired Then
            Label1.Invoke(New DesignLabelDelegate(AddressOf SetLabels), New Object() {assetNumber, modelNumber, charDate})
        Else
            Label1.Text = assetNumber
            Label2.Text = modelNumber
            Label3.Text = charDate
        End If
    End Sub

    Private Function GetSelectedAsset() As String
        If lstAssets.InvokeRequired Then
            ' The selection is read on the UI thread so the worker never touches the ListBox
            ' directly.
            Return lstAssets.Invoke(New GetSelectedAssetDelegate(AddressOf GetSelectedAsset))
        Else
            Return lstAssets.SelectedItem
        End If
    End Function

    ''' <summary>
    ''' Handle characterization process and UI during Characterization
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BeginCharacterization()
        Dim isSuccess As Boolean = False
        Dim args(0) As Object
        Dim allocatedAssets As New List(Of ArrayList)
        Dim assignedAssets As New Dictionary(Of Long, List(Of List(Of Object)))

        Dim testEquipment As String
        Dim charData() As DataRow

        Try
            ' List items hold only the asset number, so without a comma Split returns the whole
            ' text as info(0).
            Dim info() As String = GetSelectedAsset.Split(",")
            Dim name As String = info(0)
            Dim number As Integer

            Dim selectedAssetDR() As DataRow = assetsTable.Select(String.Format("AssetNumber like '{0}'", EscapeSql(name)))

            If selectedAssetDR.Length = 1 Then
                'Start getting test info from design database
                Dim testsTable As New DataTable
                If Not adp.GetAllProductTestSpecifications(testsTable, "DESIGN", stnType, , "Tests.TestID AS TestID,Test,LibraryName,ClassName,MethodName") Then
                    MsgBox("Failed to get specifications for 'DESIGN'", MsgBoxStyle.Critical, "Database error")
                    Return
                End If

                'Find test associated with product
                charData = testsTable.Select("Test='" & selectedAssetDR(0).Item("ModelNumber") & "'")

                ' The test must be named exactly after the model number, and only a single match
                ' is run.
                If charData.Length = 1 Then
                    'Get 1 Test and run it
                    Dim number2 As Long = Long.Parse(charData(0).Item("TestID").ToString)
                    'Get test equipment
                    testEquipment = GetTestEquipment(number2)
                    Dim serialNumber As String = ""
                    Dim testIDList As New List(Of Long)
                    testIDList.Add(number2) 'Single test
                    Dim setupIDsDictionary As New Dictionary(Of Long, String)

                    If Not testExecutive.GetAllSetupIDs(testIDList, setupIDsDictionary) Then
                        MsgBox("Adapter failed to get setup IDs for selected tests", MsgBoxStyle.Exclamation, "Abort Characterization")
                        Return
                    Else
                        If Not stationMgr.AllocateAssets(setupIDsDictionary, assignedAssets, serialNumber) Then
                            ' When allocation fails, serialNumber carries the message that is
                            ' shown.
                            MsgBox(serialNumber, MsgBoxStyle.Exclamation, "Equipment Allocation")
                            Return
                        End If
                    End If
                    For Each TestID As Long In setupIDsDictionary.Keys
                        If setupIDsDictionary.Count = 0 Then
                            number = 0
                        Else
                            number = TestID
                        End If
                    Next
                    Dim assignedAssetList As New List(Of List(Of Object))
                    ' With no setup IDs the test receives an empty asset list.
                    If Not number = 0 Then
                        assignedAssetList = assignedAssets(number)
                    End If
                    If Not InvokeTest(charData(0).Item("LibraryName"), charData(0).Item("ClassName"), charData(0).Item("MethodName"), Long.Parse(charData(0).Item("TestID")), assignedAssetList, selectedAssetDR(0).Item("AssetNumber"), selectedAssetDR(0).Item("ModelNumber")) Then
                        MsgBox("Characterization was not completed.", MsgBoxStyle.Exclamation, "Abort Characterization")
                        Return
                    End If

                    ' The labels are refreshed only while the characterized asset is still
                    ' selected.
                    If GetSelectedAsset() = name Then
                        SetLabels("Asset Number: " & selectedAssetDR(0).Item("AssetNumber"), "Model Number: " & selectedAssetDR(0).Item("ModelNumber"), "Date Characterized:  " & Now.Today.ToShortDateString)
                    End If

                    isSuccess = True
                    MsgBox("Completed characterizing '" & name & "'.", MsgBoxStyle.Information, "Characterization Complete")
                Else
                    MsgBox("Test not found for '" & selectedAssetDR(0).Item("ModelNumber") & "'", MsgBoxStyle.Critical, "Contact Support Group")
                    Return
                End If
            Else
                MsgBox("Asset Number '" & GetSelectedAsset() & "' was not found", MsgBoxStyle.Exclamation, "Contact Support Group")
                Return
            End If
        Catch ex As ThreadAbortException
            ' Resetting the abort lets the thread end normally after Finally has released the
            ' station assets and restored the buttons.
            Thread.ResetAbort()
            WriteLog("Characterization thread aborted", TraceEventType.Information)
        Catch ex As Exception
            WriteLog(ex.Message, TraceEventType.Critical)
            MsgBox("An unexpected error occurred while performing characterization.", MsgBoxStyle.Critical, "Contact Support Group")
        Finally

            ' Finally always runs, so station assets are released, the progress bar is hidden
            ' (value 0) and the buttons are reset, whether the run succeeded, failed or was
            ' aborted.
            If allocatedAssets IsNot Nothing Then
                If allocatedAssets.Count = 1 Then
                    allocatedAssets.RemoveAt(0)
                End If

                stationMgr.ReleaseAssets()
            End If
            args(0) = 0
            UpdateProgress(args)
            ' View Data is enabled only when the run reached success.
            SetButtons(False, isSuccess)
        End Try
    End Sub

    ''' <summary>
    ''' Load external test library and call the characterization method
    ''' </summary>
    ''' <param name="libraryName">Library name</param>
    ''' <param name="className">Class name of test</param>
    ''' <param name="methodName">Characterization method</param>
    ''' <param name="testID">TestID</param>
    ''' <returns>False if failed to execute successfully</returns>
    ''' <remarks></remarks>
    Private Function InvokeTest(ByVal libraryName As String, ByVal className As String, ByVal methodName As String, ByVal testID As Long, ByVal assets As List(Of List(Of Object)), ByVal assetNumber As String, ByVal modelNumber As String) As Boolean
        Dim testInstance As Object = Nothing
        Dim testMethodInfo As System.Reflection.MethodInfo
        Dim testReturned As Integer = -2
        ' The order and types of these arguments must match a public constructor of the test
        ' class, because Activator.CreateInstance picks the constructor from them.
        Dim ctorParams As Object() = New Object() {testID, adp, New SendOrPostCallback(AddressOf UpdateProgress), localAssetsFilePath, assets, assetNumber, modelNumber}
        Dim dynamicLib As Reflection.Assembly
        Dim dynamicClass As Type = Nothing

        Try
            WriteLog("Loading assembly '" & My.Settings.DirTestLibrary & libraryName & "'...", TraceEventType.Information)
            ' The path is plain concatenation, so DirTestLibrary must end with a directory
            ' separator. The Directory.Exists check before the thread starts passes either way.
            dynamicLib = System.Reflection.Assembly.LoadFrom(My.Settings.DirTestLibrary & libraryName)
            WriteLog("Loading class '" & className & "'...", TraceEventType.Information)
            ' With throwOnError True a missing class throws and lands in the generic handler. The
            ' class name match ignores case.
            dynamicClass = dynamicLib.GetType(className, True, True)
            WriteLog("Loading method '" & methodName & "'...", TraceEventType.Information)
            ' GetMethod finds only a public method and throws if the name is overloaded.
            testMethodInfo = dynamicClass.GetMethod(methodName)
            If testMethodInfo Is Nothing Then
                MsgBox("Could not find " & methodName & " method in " & libraryName & ".", MsgBoxStyle.Critical, "Contact Support Group")
                Return False
            End If

            'Characterize the DUT
            testInstance = Activator.CreateInstance(dynamicClass, ctorParams)
            ' The method is called with no arguments, so it must take no parameters. Its return
            ' value must parse as an integer, or the generic handler turns the run into -3.
            testReturned = Integer.Parse(testMethodInfo.Invoke(testInstance, Nothing))

        Catch ex As ThreadAbortException
            ' ResetAbort stops the abort from being raised again at the end of this handler.
            ' InvokeTest then returns False, and the caller reports an incomplete characterization
            ' instead of unwinding.
            Thread.ResetAbort()
            testReturned = -2
            WriteLog("Characterization thread aborted", TraceEventType.Information)
        Catch ex As Exception
            WriteLog(ex.Message, TraceEventType.Critical)
            MsgBox("An unexpected error occurred while performing characterization.", MsgBoxStyle.Critical, "Contact Support Group")
            testReturned = -3
        End Try
        ' Only -1 from the invoked method counts as success. -2 marks an abort (also the starting
        ' value), -3 an unexpected error, and any other returned number also fails.
        Return testReturned = -1
    End Function

    Private Function GetTestEquipment(ByVal testID As Long) As String
        Dim equipment As String = ""
        Dim setupIDs As IList(Of Long) = New List(Of Long)

        If adp.GetSetupIDs(setupIDs, testID) Then
            For Each setupid As Long In setupIDs
                Dim testSetup As New DataTable
                If adp.GetTestSetupFromSetupID(testSetup, setupid) Then
                    ' Any setup that does not return exactly one row stops the search and yields
                    ' an empty string.
                    If testSetup.Rows.Count <> 1 Then
                        MsgBox("Check SetupID(" & setupid & ") in database", MsgBoxStyle.Critical, "Test Equipment Invalid")
                        Return String.Empty
                    End If
                    ' Setups with a null or empty Equipment value are skipped.
                    If Not testSetup.Rows(0).IsNull("Equipment") AndAlso testSetup.Rows(0).Item("Equipment") <> "" Then
                        equipment &= testSetup.Rows(0).Item("Equipment") & ";"
                    End If
                Else
                    MsgBox("Could not get test setup from SetupID(" & setupid & ")", MsgBoxStyle.Exclamation, "Test Equipment Invalid")
                    Return String.Empty
                End If
            Next
        Else
            MsgBox("Failed to get SetupIDs for TestID(" & testID & ")", MsgBoxStyle.Exclamation, "Test Equipment Invalid")
        End If

        'Final trim
        If equipment.Length > 0 Then
            ' Removes the trailing separator. Example: "A;B;" becomes "A;B".
            equipment = equipment.Remove(equipment.Length - 1)
        End If
        Return equipment
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can be placed inside a quoted SQL literal
    ''' </summary>
    ''' <param name="value">Value to place in the query</param>
    ''' <returns>Escaped text</returns>
    ''' <remarks></remarks>
    Private Shared Function EscapeSql(ByVal value As Object) As String
        ' Example: O'Neil becomes O''Neil. Nothing or DBNull becomes an empty string.
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    Private Delegate Sub DesignProgressDelegate(ByVal args As Object)
    Private Delegate Sub DesignButtonDelegate(ByVal showAbort As Boolean, ByVal enableViewData As Boolean)
    Private Delegate Sub DesignLabelDelegate(ByVal assetNumber As String, ByVal modelNumber As String, ByVal charDate As String)
    Private Delegate Function GetSelectedAssetDelegate() As String

    ''' <summary>
    ''' Deleting and inserting CharData when doing synchronization
    ''' </summary>
    ''' <remarks></remarks>
    Private Class CharacterizationTransaction
        Inherits DatabaseLibrary.Transaction

        Public Sub New(ByVal filename As String)
            MyBase.new(filename)
        End Sub

        ''' <summary>
        ''' Delete all CharData entries of the given infoID and the CharInfo entry
        ''' </summary>
        ''' <param name="infoID">CharInfo key</param>
        ''' <remarks></remarks>
        Public Sub DeleteDataAndInfo(ByVal infoID As Long)
            ' CharData rows are deleted before their CharDataInfo row, so child rows never point
            ' at a missing info row.
            NonQuery("DELETE FROM CharData WHERE InfoID=" & infoID)
            NonQuery("DELETE FROM CharDataInfo WHERE InfoID=" & infoID)
        End Sub
    End Class

    ''' <summary>
    ''' Mini-adapter for querying the Characterization tables
    ''' </summary>
    ''' <remarks></remarks>
    Private Class CharacterizationUtilityAdapter

        Private trans As DatabaseLibrary.Transaction

        Public Sub New(ByVal filename As String)
            Me.trans = New DatabaseLibrary.Transaction(filename)
        End Sub

        ''' <summary>
        ''' Retreives all assets having calibration data
        ''' </summary>
        ''' <param name="assets">DataTable to populate</param>
        ''' <returns>Record count</returns>
        ''' <remarks></remarks>
        Public Function GetCharacterizedAssets(ByRef assets As DataTable) As Integer
            Return trans.QueryRecordFromTable(assets, "SELECT * FROM Assets WHERE IsCharacterized=True")
        End Function

        ''' <summary>
        ''' Retrieves date of last calibration for specified asset. 
        ''' </summary>
        ''' <param name="assetID">AssetID</param>
        ''' <returns>DateTime of the last calibration (Date.minvalue if no date exists)</returns>
        ''' <remarks></remarks>
        Public Function GetCharacterizedDate(ByVal assetID As Long) As Date
            Dim results As New DataTable
            trans.QueryRecordFromTable(results, "SELECT * FROM CharDataInfo WHERE AssetID=" & assetID)
            ' Exactly one info row is required; zero or several give DateTime.MinValue.
            If results.Rows.Count = 1 Then
                Return CDate(results.Rows(0).Item("DateCharacterized"))
            Else
                Return DateTime.MinValue
            End If
        End Function

        ''' <summary>
        ''' Retrieves the most recent calibration data for the specified asset. 
        ''' </summary>
        ''' <param name="charData">DataTable to populate</param>
        ''' <returns>Record count</returns>
        ''' <remarks></remarks>
        Public Function GetAssetCharacterization(ByRef charData As DataTable, ByVal assetNumber As String) As Integer
            ' If an asset has several CharDataInfo rows, the data of all of them is returned.
            Dim query As String = "SELECT CharData.* FROM CharData INNER JOIN (CharDataInfo INNER JOIN Assets ON CharDataInfo.AssetID=Assets.AssetID) ON CharData.InfoID=CharDataInfo.InfoID WHERE AssetNumber='" & EscapeSql(assetNumber) & "'"
            Return trans.QueryRecordFromTable(charData, query)
        End Function
    End Class
End Class
