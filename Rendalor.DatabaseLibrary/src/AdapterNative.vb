Imports System.Collections.Generic
Imports Rendalor.DatabaseLibrary.Adapter
Imports System.Text.RegularExpressions

Partial Public Class Adapter

#Region " Public Enums  =========================================================================================="
    ''' <summary>
    ''' Global Setting for Test Point Result's Update Type
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum MeasurementHistoryColumn As Integer
        ''' <summary>
        ''' Members after the first take the next integer, so inserting a member in the middle
        ''' of any of these enums renumbers all that follow it.
        ''' </summary>
        LatestResult = 1
        Aggregate
        UpperLimit
        LowerLimit
    End Enum

    ''' <summary>
    ''' Only Production is accepted by the backup upload and sync functions; both throw for any
    ''' other value.
    ''' </summary>
    Public Enum StationType As Integer
        Production = 0
        Service
        Pilot
        Utility
        ' Stations the callers name beyond the four above. Each name gives its own columns
        ' (<name>Test, <name>Sequence), so none of them shares a value.
        Engineering
        Troubleshooting
        Calibration
        VNACommon
        OCASSEMBLYMODULE
    End Enum

    Public Enum TestFlow As Integer
        Model1 = 1
        Model2
        Simple = Model1
        Aggregate = Model2
    End Enum

    Public Enum ServiceTestType As Integer
        Adjustments = 1
        PreAndPostCal
        PreCalOnly
        PostCalOnly
    End Enum

    Public Enum CalibrationType As Integer
        Premium = 1
        Accredited
    End Enum

    Public Enum CertificateType As Integer
        NotRequired = 0
        Required
        Accredited
    End Enum

    Public Enum TestListModifiers As Integer
        Normal = 1
        RunAlways
        GroupDependent
        Initialization
        OptionalTest
        Required = RunAlways
        Optional_ = OptionalTest
        MustInitialize = Initialization
    End Enum

    <Flags()> _
    Public Enum ProductStatus As Integer
        ''' <summary>
        ''' Flags: values are combined with Or and split again by GetSQLProductStatus, which
        ''' writes each matching value into an IN list as its integer. Changing a value changes
        ''' the filter text built from it.
        ''' </summary>
        Uninitialized = 1
        Production = 2
        Shipped = 4
        PreCal = 8
        MidCal = 16
        PostCal = 32
        CalCompleted = 64
        Abandoned = 128
        Hold = 258
        Engineering = 512
        Demo = 1024
        Dummy = 2048
        Quarantine = 4096
        Evaluation = 8192
        Trade_In = 16384
        ' Names the callers use for the statuses above.
        PreCalibration = PreCal
        PreCalProduct = PreCal
        IntegratedCalibrationStep1 = PreCal
        Recalibrate = PreCal
        Recalled = PreCal
        MidCalProduct = MidCal
        RepairAndAdjustment = MidCal
        Calibration = MidCal
        Repair = MidCal
        OnRepair = MidCal
        PostCalProduct = PostCal
        IntegratedCalibrationStep2 = PostCal
        Alignment = PostCal
        Complete = CalCompleted
        ProductComplete = CalCompleted
        TestPassedServiceCal = CalCompleted
        Begining = Uninitialized
        Prototype = Uninitialized
        FullyTested = Production
        Produced = Production
        Modified = Production
        ManualTest = Production
        Troubleshooting = Production
        Retest = Production
        Completed = Production
        Simulation = Production
        TestPassed = Production
        TestPassedWithAlarmCal = Production
        Released = Shipped
        OnHold = Hold
        Obsolete = Abandoned
        Engineering_RD = Engineering
        DevelopmentUnit = Engineering
        Reserved = Engineering
        AllStatus = -1
    End Enum

    Public Enum CalibrationStatus As Integer
        PreCal = 1
        MidCal
        PostCal
        Complete
        Aborted
    End Enum

    ''' <summary>
    ''' Column names of the Calibrations table (used through ToString).
    ''' </summary>
    Public Enum Calibration As Integer
        ModelID
        RendalorReference
        Customer
        SerialNumber
        CalStatus
        CalDate
        PreCalProductID
    End Enum

    ''' <summary>
    ''' Column names of the Products table (used through ToString).
    ''' </summary>
    Public Enum Product As Integer
        ModelID
        SerialNumber
        Options
        FWVersion
        FirstPassYield
        ProductStatus
    End Enum
#End Region

#Region " Public Delegate   ======================================================================================"
    Public Delegate Sub DatabaseDisconnectedEventHandler()
    Public Delegate Sub DatabaseReconnectedEventHandler()
    Public Delegate Sub AdapterErrorEventHandler(ByVal message As String)
    Public Delegate Sub ActivityUpdateEventHandler(ByVal update As String)
#End Region

#Region " Public Members  ========================================================================================"
    '' Preference to only pass the error out to the application (Warning or Error result string)
    '' Preference to only pass the activity updates to the application (for @ least during development stages of the project) 
#End Region

#Region " Protected Members  ====================================================================================="
#End Region

#Region " Private Variables  ====================================================================================="

#End Region

#Region " Helper functions for other types' joined schemae table  ================================================"
    Private Function GetMeasurementsTableSchema(ByRef table As DataTable, _
                                                ByVal joinedSchema As Boolean) As Boolean
        ' NULL=NULL is never true in SQL, so no rows come back. The query only delivers the
        ' column set and, with KeyInfo, the primary key.
        Dim commandText As String = "SELECT * FROM Measurements WHERE NULL=NULL"
        If QueryDB(table, commandText, True, CommandBehavior.KeyInfo) = False Then Return False

        If joinedSchema = True Then
            Dim columnNamesFromOtherTables As IList(Of String) = New String() {"StationList", "TesterList", _
                                                                               "LibraryDetail", "ProgramDetail", "FirmwareDetail"}

            ''add the columns of the joined tables
            For Each tableName As String In columnNamesFromOtherTables
                If Not GetTableColumnSchema(table, tableName) Then Return False
            Next

            'remove unwanted columns
            For Each tableName As String In columnNamesFromOtherTables
                Dim tempTable As New DataTable
                If Not GetTableColumnSchema(tempTable, tableName) Then Return False
                For Each primaryColumn As DataColumn In tempTable.PrimaryKey
                    ' CanRemove is False for a column not in the table, so a key name missing
                    ' from the merged schema is skipped instead of throwing.
                    If table.Columns.CanRemove(table.Columns(primaryColumn.ColumnName)) Then
                        table.Columns.Remove(table.Columns(primaryColumn.ColumnName))
                    End If
                Next
            Next

            ' SessionID goes the same way as the joined tables' keys, and only if it is
            ' present and removable.
            If table.Columns.CanRemove(table.Columns("SessionID")) Then
                table.Columns.Remove(table.Columns("SessionID"))
            End If
        End If
        Return True
    End Function
#End Region

#Region " Private Helper Functions  =============================================================================="
    Private Function GetProductsTableSchema(ByRef table As DataTable, _
                                            ByVal joinedSchema As Boolean) As Boolean
        ' This is the same zero-row query as for Measurements: columns and key only.
        Dim commandText As String = "SELECT * FROM Products WHERE NULL=NULL"
        If QueryDB(table, commandText, True, CommandBehavior.KeyInfo) = False Then Return False

        If joinedSchema = True Then
            'get schema for table MANUFACTURING 
            If GetTableColumnSchema(table, "Manufacturing") = False Then Return False

            'remove unwanted column
            If table.Columns.CanRemove(table.Columns("ManufacturingID")) Then _
            table.Columns.Remove(table.Columns("ManufacturingID"))
        End If
        Return True
    End Function

    ''' <summary>
    ''' Checks for which status flags have been set in the argument, and 
    ''' returns a string that can be used in a WHERE clause to filter by
    ''' only the specified statuses.
    ''' </summary>
    ''' <param name="status">One or more ProductStatus enumerators used to filter product query results.</param>
    ''' <returns>Returns a portion of an SQL WHERE clause to filter by the selected status flags.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSQLProductStatus(ByVal status As ProductStatus) As String
        ' Zero selects no status and returns an empty string, so the caller must leave the
        ' condition out of its WHERE clause.
        If status = 0 Then Return String.Empty
        Dim rtn As String = "(ProductStatus IN ("

        ' Every defined ProductStatus value whose bits overlap status goes into the list.
        ' Example: PreCal Or PostCal (8 + 32 = 40) gives "(ProductStatus IN (8, 32))".
        For Each flag As Integer In [Enum].GetValues(GetType(ProductStatus))
            If CType(flag, ProductStatus) And status Then
                rtn = rtn & (flag & ", ")
            End If
        Next

        ' Drops the trailing ", " after the last value.
        rtn = rtn.Remove(rtn.Length - 2)
        rtn = rtn & "))"
        Return (rtn)

    End Function
#End Region

#Region " Public Functions to Transfer Backup Results  ==========================================================="
    ''' <summary>
    ''' RaiseEvent does nothing without a handler, so updates and errors are lost unless the
    ''' application subscribes.
    ''' </summary>
    Private Sub SendUpdate(ByVal update As String)
        RaiseEvent ActivityUpdate(update)
    End Sub

    Private Sub SendError(ByVal message As String)
        RaiseEvent AdapterError(message)
    End Sub

    ''' <summary>
    ''' This function will upload test results from the backup database to the network SQL server database
    ''' And then rebuilds the backup database with a fresh copy of specifications
    ''' </summary>
    ''' <returns>Returns boolean value reflecting the success (or failure) of the 
    ''' SQL queries used to transfer the test results and synchronize the 
    ''' backup database with the network SQL server database.
    ''' </returns>
    ''' <remarks>Only supported in Production Mode</remarks>
    Public Function SyncBackupWithNetworkDatabase(ByVal station As StationType, _
                                                  Optional ByVal backupFilename As String = "") As Boolean
        '' Throw an unhandled exception if this is not in production mode
        If station <> StationType.Production Then
            Throw New NotSupportedException("Backup feature is only supported in Production mode")
        End If

        '' If the network is not available, do not continue to regain of the backup sync
        If TestMasterConnectivity() = False Then Return False

        '' If this is the master database, do not continue to regain of the backup sync
        If BackupMode = True Then
            SendError("Switch to master database before uploading backup results")
            Return False
        End If

        Dim tmpBackupDataSource As String
        If String.IsNullOrEmpty(backupFilename) Then
            If backupTrans Is Nothing Then
                SendError("Backup database is not available for synchronization")
                Return False
            Else
                tmpBackupDataSource = backupTrans.DataSource
            End If
        Else
            tmpBackupDataSource = backupFilename
        End If

        '' Attempt to upload the results of the backup database
        Try
            ' When the file is missing nothing is uploaded, but a fresh backup is still built
            ' at the same path below.
            If IO.File.Exists(tmpBackupDataSource) Then

                '' Note that this will attempt to upload the backup database results regardless of 
                '' when the last time backup results were transfered.

                SendUpdate("Uploading Backup Results...")
                ' A failed upload returns before backupTrans is dropped and the file deleted,
                ' so the backup results stay on disk for a later attempt.
                If UploadBackupResults(station, tmpBackupDataSource) = False Then Return False

                '' Uploading the backup results has completed successfully, so the backup database can be synchronized
                backupTrans = Nothing
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()

                '' The NET Garbage Collection Mechanism prevents deletion of B-Tree.accdb
                '' This causes the Accounts.BDWCutoffTime value to not be saved to the backup database
                '' Call the garbage collector manually before deleting the backup database
                IO.File.Delete(tmpBackupDataSource)
            End If
        Catch ex As Exception
            'Backup database will issue disconnect errors on occasion, but should not impact final functionality
            SendError(ex.ToString)
            Return False
        End Try

        ' Create New Database
        Dim backupBuilder As New Builder()
        ' Builder errors reach the application through AdapterError, the same as this class's
        ' own errors.
        AddHandler backupBuilder.BuilderError, AddressOf SendError

        ' Create New Database
        If (Me.trans.Type = Transaction.TransactionType.SQL) Then
            '' First copy the latest SCHEMA from the network SQL Server to the new backup MS ACCESS database
            SendUpdate("Synchronizing database schemas...")
            If backupBuilder.ConvertSQLDatabaseToAccess(Me.trans.DataSource, Me.trans.DatabaseName, tmpBackupDataSource) = False Then Return False

            '' The only data that needs to be copied into the backup is the Specification data so that it can
            '' be used as a fall back (it is retained between BDW Releases)
            SendUpdate("Copying specifications from SQL database to local...")
            If backupBuilder.CopySQLSpecificationsToLocal(Me.trans.DataSource, Me.trans.DatabaseName, tmpBackupDataSource) = False Then Return False

        Else
            '' For the case of using the MS Access Network DB as the service test database.
            '' Data both the SCHEMA and the specifications from the network will be copied to the backup database
            '' If this is called, this means the Network has just come back online, so the SCHEMA of the network is 
            '' the same regardless, and all the specs are different.  It is much easier to just re-copy the whole
            '' SCHEMA and all the data of the network into the backup database

            SendUpdate("Copying specifications from network MS Access to local...")
            If backupBuilder.ConvertAccessDatabaseToAccess(Me.trans.DataSource, tmpBackupDataSource) = False Then Return False

        End If

        ' Insure Disposal of Builder
        backupBuilder = Nothing

        '' Assign a new instance of the Backup Transaction Object to the newly created backup database
        backupTrans = New Transaction(tmpBackupDataSource)

        SendUpdate("Completed backup synchronization.")
        Return True
    End Function

    ''' <summary>
    ''' This acts as an interface between the Backup and Network databases.
    ''' This function reads in the test results from the Backup database and then builds a data table 
    ''' for each table where test results have been collected. Then the data tables are sent to the network 
    ''' database using their respective method to store the data
    ''' </summary>
    ''' <returns>Returns boolean value reflecting the success (or failure) of the 
    ''' SQL queries used to transfer the test results and synchronize the 
    ''' backup database with the network SQL server database.
    ''' </returns>
    ''' <remarks>This should only be called when in Production Mode</remarks>
    Public Function UploadBackupResults(ByVal station As StationType, _
                                        Optional ByVal backupFilename As String = "") As Boolean

        '' If this Function was called by mistake when not in production mode
        If station <> Adapter.StationType.Production Then
            Throw New NotSupportedException("Backup feature is only supported in Production mode")
        End If

        '' Determine that this is not part of the master database
        If BackupMode = True Then
            SendError("Switch to master database before uploading backup results")
            Return False
        End If

        Dim tmpBackupDataSource As String
        '' Verify that a local database to upload is available 
        If String.IsNullOrEmpty(backupFilename) Then
            If backupTrans Is Nothing Then
                SendError("Backup database is not available for upload")
                Return False
            Else
                tmpBackupDataSource = backupTrans.DataSource
            End If
        Else
            ' A named file replaces backupTrans, so the queries below and
            ' VerifyLocalResultsUploaded read that file. A missing file returns False without
            ' raising AdapterError.
            If System.IO.File.Exists(backupFilename) Then
                backupTrans = New Transaction(backupFilename)
            Else
                Return False
            End If
            tmpBackupDataSource = backupFilename
        End If

        ' Start with Product types

        '' Data Table that stores all the product data stored in both the Manufacturing()
        '' and Product() tables within the backup database
        Dim sqlProductProducts As New DataTable

        '' Data Table that stores all the measurement data stored in both the SessionDetail()
        '' and Measurements() tables within the backup database
        Dim sqlProductMeasurements As New DataTable

        '' These strings will store the SQL Query() strings used to read in the
        '' desired information out of the backup database
        Dim commandText As String

        '' Data Table that stores the counter value stored in the TestPointResults() tables
        '' within the backup database
        Dim numberOfResults As New DataTable

        '' This String will store all the combined column names from all the tables that
        '' make up the Measurement table and any joining tables
        Dim columns As String = ""

        '' This object will store all the columns from each of the tables from the backup database
        '' that will end up creating the final DataTable of all results of the measurement table for the network database
        Dim columnsTable As New DataTable
        '' This will store the reference to for each Column of the columsTable object
        Dim col As DataColumn

        '' If no columns can be found from the columnTable, Return false because we do not want to 
        '' creat a network table later with no columns
        If Not GetTableColumnSchema(columnsTable, "Measurements") Then Return False

        '' Build a command text string composed of a concatenated list of all the column names
        '' that this function will read from the backup database
        For Each col In columnsTable.Columns
            columns = columns & col.ColumnName & ","
        Next
        ' Drops the trailing comma, e.g. "MeasurementID,ProductID,SessionID," becomes
        ' "MeasurementID,ProductID,SessionID".
        If Not String.IsNullOrEmpty(columns) Then columns = columns.Remove(columns.Length - 1)

        SendUpdate("Querying for records in 'Products', 'Manufacturing', 'Measurements', 'TestPointResults'...")

        '' Try to read in all of the raw data from the backup database
        Try
            '' Use the SQL Server like JOIN operator on the 'Manufacturing' and 'Products' table and select all columns
            commandText = "SELECT * FROM Products INNER JOIN Manufacturing ON Products.ProductID=Manufacturing.ProductID"
            backupTrans.QueryRecordFromTable(sqlProductProducts, commandText, CommandBehavior.Default)

            'remove Duplicate ProductID column
            If sqlProductProducts.Columns.Contains("ProductID") = False Then
                sqlProductProducts.Columns.Remove("Manufacturing.ProductID")
                sqlProductProducts.Columns("Products.ProductID").ColumnName = "ProductID"
            End If

            '' Build the Query like JOIN operator for all the tables from the list of the 
            '' Measurements table and the tables that that to the measurement table.
            commandText = "SELECT " & columns & " FROM Measurements" _
                                & " INNER JOIN (((((SessionDetail " _
                                & "INNER JOIN StationList ON SessionDetail.StationID=StationList.StationID) " _
                                & "INNER JOIN LibraryDetail ON SessionDetail.LibraryID=LibraryDetail.LibraryID) " _
                                & "INNER JOIN TesterList ON SessionDetail.TesterID=TesterList.TesterID) " _
                                & "INNER JOIN ProgramDetail ON SessionDetail.ProgramID=ProgramDetail.ProgramID) " _
                                & "INNER JOIN FirmwareDetail ON SessionDetail.FirmwareID=FirmwareDetail.FirmwareID)" _
                                & " ON Measurements.SessionID=SessionDetail.SessionID"
            backupTrans.QueryRecordFromTable(sqlProductMeasurements, commandText, CommandBehavior.Default)

            '' The 'TestPointResults' just require a counter to get the number of columns.
            '' This count was used to mark the jagged array better.
            commandText = "SELECT COUNT(MeasurementID) AS ResultsCount FROM TestPointResults"
            ' The count only chooses the upload path below; the result rows are read per
            ' measurement later.
            backupTrans.QueryRecordFromTable(numberOfResults, commandText, CommandBehavior.Default)
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        End Try

        '' PRODUCTS AND MEASUREMENT RECORD UPLOAD SECTION ===========================================
        '' If Product() records were read, then go ahead an upload them.
        '' If no more conditions (results of testPointResults) had to be met, upload the 
        '' rest of the records to the network database

        If sqlProductProducts.Rows.Count > 0 Then
            SendUpdate("Saving " & sqlProductProducts.Rows.Count & " product records...")
        Else
            SendUpdate("No product records available for upload...")
        End If

        ' Products go up first so the network lookup in CorrectProductIDOfTable can find each
        ' measurement's product. A measurement whose product is not found stops the whole
        ' upload with False.
        If AddProducts(sqlProductProducts) = False Then Return False

        '' Before the product records are uploaded. A list of products needs to be created, 
        '' the correct ProductID of the network SQL needs to be assigned to the corresponding
        '' Measurements ProductIDs and uploaded to the network SQL database.

        ' Collect the Results on the Measurements

        '' Pass in a table of the Products that are currently in the network SQL Server database as a reference
        '' only change the ProductID if the Products table does not contain the ProductID.
        '' change this to the network SQL servers ProductID then upload the corresponding Measurements records.
        '' Otherwise do not upload the product or the measurement.

        If CorrectProductIDOfTable(sqlProductProducts, sqlProductMeasurements) = False Then Return False

        '' Upload all the records in the Measurements table if no test point results were recored.
        If sqlProductMeasurements.Rows.Count > 0 Then
            SendUpdate("Saving " & sqlProductMeasurements.Rows.Count & " measurement records...")
        Else
            SendUpdate("No measurement records available for upload...")
        End If


        ' Any TestPointResults row sends the measurements one by one, each with its results.
        ' Otherwise all measurements go in one call.
        If (numberOfResults.Rows.Count = 1) AndAlso (numberOfResults.Rows(0)("ResultsCount") > 0) Then
            If UploadTestPointResults(sqlProductMeasurements, sqlProductProducts) = False Then Return False
        Else
            If AddMeasurements(sqlProductMeasurements, sqlProductProducts) = False Then Return False
        End If

        ' Verification runs only when something was read. An empty backup returns True without
        ' querying the network again.
        If (sqlProductProducts.Rows.Count > 0) Or (sqlProductMeasurements.Rows.Count > 0) Then
            If VerifyLocalResultsUploaded() = False Then Return False

            SendUpdate("Backup database records were successfully uploaded to network.")
        End If

        Return True

    End Function

    ''' <summary>
    ''' Compares the Records from the Product table and the table argument via the ProductID.
    ''' If the record exists in the network then the ProductID is replaced with the network's
    ''' if the record encountered does not exists then this function returns FALSE.
    ''' </summary>
    ''' <param name="productRecords">Table containing Product, serial number, firmware, and option information</param>
    ''' <param name="table">Table containing Product, serial number, firmware, and option information</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CorrectProductIDOfTable(ByVal productRecords As DataTable, _
                                             ByRef table As DataTable) As Boolean

        For Each rowRecord As DataRow In table.Rows
            ' productRecords still holds backup ProductIDs. Each measurement's backup
            ' ProductID must match exactly one product row; no match or several matches
            ' returns False and skips all remaining rows.
            Dim selectedRow() As DataRow = productRecords.Select("ProductID = " & rowRecord("ProductID"))

            ' We Retrieved the Extra information from the Manufacturing table
            ' relative to the information held by the Measurements tables
            ' Given a Product Serial Number, Model, Options and Status, the Adaptor's GetProductID()
            ' will find the matching network SQL Server ProductID

            Try
                If selectedRow.Length = 1 Then
                    Dim compiledProductID As Long
                    Dim compiledOptions As String
                    Dim compiledSerialNumber As String
                    Dim compiledModelID As Long
                    Dim compiledProductStatus As ProductStatus

                    '' Retrieve the Serial Number from the selected Product record
                    If Not selectedRow(0).IsNull("SerialNumber") AndAlso _
                    selectedRow(0).Item("SerialNumber") <> "" Then
                        compiledSerialNumber = selectedRow(0).Item("SerialNumber")
                    Else
                        Return False
                    End If

                    '' Retrieve the Options from the selected Product record
                    If Not selectedRow(0).IsNull("Options") AndAlso _
                    selectedRow(0).Item("Options") <> "" Then
                        compiledOptions = selectedRow(0).Item("Options")
                    Else
                        compiledOptions = ""
                    End If

                    'Retrieve the ModelID for the selected product record
                    compiledModelID = Long.Parse(selectedRow(0).Item("ModelID"))

                    If compiledModelID <= 0 Then Return False

                    'Retrieve the Product Status of the selected product record
                    compiledProductStatus = Integer.Parse(selectedRow(0).Item("ProductStatus"))

                    If GetProductID(compiledProductID, _
                                     compiledSerialNumber, _
                                     compiledModelID, _
                                     compiledOptions, _
                                     compiledProductStatus) = False Then Return False

                    If compiledProductID > 0 Then
                        ' The backup ProductID is overwritten with the network's in the
                        ' caller's table. Rows changed before a later failure stay changed.
                        rowRecord.Item("ProductID") = compiledProductID
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Catch ex As Transaction.TransactionException
                SendError(ex.TransactionString & vbCrLf & ex.ToString)
                Return False
            End Try

        Next
        Return True
    End Function

    ''' <summary>
    ''' This function is called only when there are Test Results that need to be uploaded 
    ''' </summary>
    ''' <param name="measRecords">Measurement Records with results ready for Upload to the Network Database</param>
    ''' <param name="productRecords">Product Records containing the corresponding Measurement Records of a Product</param>
    ''' <returns>Whether or not Results Successfully uploaded to the Network Database.</returns>
    ''' <remarks>For each Measurement record 
    ''' </remarks>
    Private Function UploadTestPointResults(ByVal measRecords As DataTable, _
                                            ByVal productRecords As DataTable) As Boolean
        Try
            ' Clone copies the schema only. tempMeasRecords holds exactly one measurement row
            ' per pass, so AddMeasurement sees that measurement with just its own results.
            Dim tempMeasRecords As DataTable = measRecords.Clone
            For Each oldRowRecord As DataRow In measRecords.Rows
                tempMeasRecords.ImportRow(oldRowRecord)
                Dim resultsTable As New DataTable

                '' Obtain the TestPointResults Table corresponding to the Measurement Record
                '' 
                '' ** NOTE **
                ''
                '' The SQL condition is NOT LIMITED to "MeasurementID" and hence not "unique" 

                Dim commandText As String = "SELECT * FROM TestPointResults WHERE MeasurementID=" & oldRowRecord("MeasurementID")
                backupTrans.QueryRecordFromTable(resultsTable, commandText, CommandBehavior.Default)

                ' A measurement without TestPointResults rows is sent on its own.
                If resultsTable.Rows.Count > 0 Then
                    If AddMeasurement(tempMeasRecords, resultsTable, productRecords, StationType.Production) = False Then Return False
                Else
                    If AddMeasurements(tempMeasRecords, productRecords) = False Then Return False
                End If
                ' Clearing before the next pass keeps the one-row rule.
                tempMeasRecords.Rows.Clear()
            Next
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reads from the local Transaction.mdb and gets all of the Measurement() records from
    ''' the backup database and verifies that those measurements are in the network SQL Server 
    ''' database and nothing has been missed.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This utility function is used to confirm that the uploaded results were uploaded.  
    ''' Primarily used to confirm if there was an Disconnect while a record was uploading</remarks>
    Private Function VerifyLocalResultsUploaded() As Boolean

        ' If a Transaction object does not exist when this function is call, 
        If (backupTrans Is Nothing) OrElse (IO.File.Exists(backupTrans.DataSource) = False) Then Return False

        ' Each list names the columns left out of the comparison in VerifyTable. A backup row
        ' passes when some network row matches all its other columns. ProductID is left out
        ' because CorrectProductIDOfTable replaced it with the network's value.
        Dim findResults As New Dictionary(Of String, ArrayList)
        findResults.Add("Products", New ArrayList( _
        {"ProductID", _
        "ProductStatus", _
        "FWVersion", _
        "Options"}))

        findResults.Add("StationList", New ArrayList( _
                {"StationID"}))

        findResults.Add("TesterList", New ArrayList( _
                {"TesterID"}))

        findResults.Add("LibraryDetail", New ArrayList( _
                {"LibraryID"}))

        findResults.Add("ProgramDetail", New ArrayList( _
                {"ProgramID"}))

        findResults.Add("FirmwareDetail", New ArrayList( _
        {"FirmwareID"}))

        findResults.Add("Measurements", New ArrayList( _
                {"MeasurementID", _
                 "ProductID", _
                 "SessionID", _
                 "MeasurementFile"}))

        findResults.Add("TestPointResults", New ArrayList( _
                {"MeasurementID"}))

        ' The first table with an unmatched row ends the check with False; which table failed
        ' is not reported.
        For Each keyPair As KeyValuePair(Of String, ArrayList) In findResults
            If (VerifyTable(keyPair.Key, keyPair.Value) = False) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Goes through the list of the given table var and
    ''' Confirms that each record exists in the network based on its information is complete duplicate.
    ''' Excludes Columns that are unique or do not need to be carried over..
    ''' </summary>
    ''' <param name="tableName">String containing the name of the table to be veified</param>
    ''' <param name="ignoreList">ArrayList containing a list of columns that should be skipped</param>
    ''' <returns></returns>
    ''' <remarks>Used by the VerifyLocalResultsUploaded() function to insure no measurements were missed after Connectivity is regained.</remarks>
    Private Function VerifyTable(ByVal tableName As String, _
                                 ByVal ignoreList As ArrayList) As Boolean

        Dim backupTable As New DataTable
        Dim commandText As String

        ' The same SELECT reads from backupTrans and, with a WHERE added, runs on trans.
        commandText = "SELECT * FROM " + tableName

        Try
            backupTrans.QueryRecordFromTable(backupTable, commandText, CommandBehavior.Default)
            For Each records As DataRow In backupTable.Rows
                Dim tmpCondition As String = ""
                For Each column As DataColumn In backupTable.Columns
                    If ignoreList.Contains(column.ColumnName) = False Then
                        tmpCondition += column.ColumnName
                        ' NULL is tested with IS NULL, since "= NULL" never matches.
                        If TypeOf records(column.ColumnName) Is DBNull Then
                            tmpCondition += " IS NULL"
                        ElseIf TypeOf records(column.ColumnName) Is DateTime Then
                            ' The non-regional date text keeps the literal independent of the
                            ' station's culture settings.
                            tmpCondition += "= " & DBDateDelimiter(Me.trans) & _
                            Me.trans.ConvertDateToStringNonRegional(CType(records(column.ColumnName), DateTime)) _
                            & DBDateDelimiter(Me.trans)
                        ElseIf TypeOf records(column.ColumnName) Is String Then
                            ' Quotes are doubled for SQL, so Bay's 3 becomes 'Bay''s 3'.
                            tmpCondition &= "='" & Replace(records(column.ColumnName).ToString, "'", "''") & "'"
                        ElseIf TypeOf records(column.ColumnName) Is Boolean Then
                            tmpCondition += "=" & DBBool(CBool(records(column.ColumnName)), Nothing)
                        Else
                            tmpCondition &= "=" & records(column.ColumnName)
                        End If
                        tmpCondition += " AND "
                    End If
                Next
                ' A table whose columns are all ignored cannot be compared, so it fails.
                If String.IsNullOrEmpty(tmpCondition) = False Then
                    ' Removes the final " AND ": "A=1 AND B=2 AND " becomes "A=1 AND B=2".
                    tmpCondition = tmpCondition.Remove(tmpCondition.Length - 5)
                    Dim localResults As New DataTable
                    trans.QueryRecordFromTable(localResults, commandText + " WHERE " + tmpCondition, CommandBehavior.Default)
                    ' One backup row without a network match fails the whole table. An empty
                    ' backup table passes.
                    If localResults.Rows.Count = 0 Then Return False
                Else
                    Return False
                End If
            Next
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Retrieve AssetGroups table information. Added to get all contained test equipment
    ''' item Models in support of DBPopulation program.
    ''' </summary>
    ''' <param name="table">Table to hold AssetGroups table</param>
    ''' <returns>success flag</returns>
    ''' <remarks></remarks>
    Public Function GetAssetGroupsDetail(ByRef table As DataTable) As Boolean

        Dim comdText As String = "SELECT * FROM AssetGroups"
        SendUpdate("Querying AssetGroups table for Info...")
        Return QueryDB(table, comdText, True, CommandBehavior.Default)
    End Function

    ''' <summary>
    ''' For each SpecsID with a non-null Uncertainty, the first such row is kept and later ones
    ''' are removed, and every row of that SpecsID is marked "More". Example: SpecsID 7 with
    ''' "0.1" and "0.2" leaves one row reading "More". Returns False when there is no
    ''' Uncertainty column or anything throws.
    ''' </summary>
    Public Function RemoveUncertaintyDuplicate(ByRef table As DataTable) As Boolean

        Try
            If table.Columns.Contains("Uncertainty") Then

                ' Create a Hashtable for reading out Uncertainty that correspond to multiple SpecsID
                Dim dupHashtable As New Hashtable
                ' Create a ArrayList for storing Uncertainty that correspond to multiple SpecsID
                ' and remove them from the Table.
                Dim dupArraylist As New ArrayList

                For Each row As DataRow In table.Rows
                    ' Check that the Uncertainty Field is not Database.Null
                    If Not (TypeOf row("Uncertainty") Is DBNull) Then

                        ' If the SpecsID already exists add the Row to the duplicate ArrayList
                        ' else add the SpecsID to the HashTable
                        If dupHashtable.Contains(row("SpecsID")) Then
                            dupArraylist.Add(row)

                            ' Later rows of this SpecsID already read "More", so they are not
                            ' null and are collected too.
                            Dim tmpDupRows As DataRow() = table.Select("SpecsID=" & row("SpecsID"))
                            For Each dupRow As DataRow In tmpDupRows
                                If Not (dupRow("Uncertainty") = "More") Then
                                    dupRow("Uncertainty") = "More"
                                End If
                            Next

                        Else
                            dupHashtable.Add(row("SpecsID"), String.Empty)
                        End If
                    End If
                Next

                ' Remove Duplicate Rows that Correspond to the Same 
                ' Uncertainty and Specs ID values
                For Each row As DataRow In dupArraylist
                    ' Rows are removed after the scan, because removing them while For Each
                    ' runs over table.Rows would throw.
                    table.Rows.Remove(row)
                Next

                ' Accept the Changes
                table.AcceptChanges()
                Return True
            End If
        Catch ex As Exception
            ' If anything bad happens this should make that be known
            Return False
        End Try
    End Function

    Public Function FormatResultToUncertaintyPrecision(ByVal result As Double, _
                                                        ByVal uncertainty As String) As String
        Dim rtnValue As String = String.Empty
        Dim precision As Integer
        Dim moveDecimal As Integer

        Dim uncertaintyToStr As String = uncertainty.Trim
        ' An empty or zero uncertainty returns the result unformatted. Text that is not a
        ' decimal number throws out of this function.
        If uncertaintyToStr = String.Empty Then
            Return result.ToString
        End If
        Dim uncertaintyValue As Decimal = Decimal.Parse(uncertaintyToStr, Globalization.NumberStyles.Number Or Globalization.NumberStyles.AllowExponent)
        If uncertaintyValue = 0 Then
            Return result.ToString
        End If

        ' Uncertainty Format EXP.VALUE
        ' 1.0 3... 4.2e-03... 6.7987e01
        moveDecimal = CInt(Math.Floor(Math.Log10(Convert.ToDouble(uncertaintyValue))))
        Dim uncertaintyText As String = uncertaintyValue.ToString(Globalization.CultureInfo.InvariantCulture)
        moveDecimal = -(moveDecimal - 1)

        ' The uncertainty value defines the result's required precision 
        ' Only keeps decimal places down to Uncertainty's most significant decimal value
        ' The length of the desired decimal places
        ' desired presicion is length of decimal places
        If InStr(uncertaintyText, ".") > 0 Then
            ' get length of decimal places
            precision = Len(uncertaintyText) - InStr(uncertaintyText, ".")
        Else
            precision = 0
        End If

        ' Compare the result's value and the uncertainty's most significant decimal 
        ' place. If the result's most significant decimal value is greater than the uncertainty's 
        ' use the uncertainty 
        If moveDecimal > precision Then
            moveDecimal = precision
        End If

        ' Round result to the most significant decimal place
        If moveDecimal < 0 Then
            Dim i As Integer
            Dim divideFactor As Integer = 1
            For i = 1 To -moveDecimal
                divideFactor *= 10
            Next
            result /= divideFactor
            result = Math.Round(result)
            result *= divideFactor
        Else
            result = Math.Round(result, moveDecimal, MidpointRounding.AwayFromZero)
        End If

        ' There is no "F" format for negative places, so the rounded value is written with
        ' default formatting.
        If moveDecimal < 0 Then
            rtnValue = result.ToString
        Else
            ' Format result to the most significant decimal place
            rtnValue = result.ToString("F" + moveDecimal.ToString)
        End If

        Return rtnValue
    End Function

    Public Function CalculateUncertaintyFormula(ByRef table As DataTable) As Boolean
        ' Create a ScriptControl variable for calculating uncertainty formulas
        Dim sc As New MSScriptControl.ScriptControl
        ' Evaluation is limited to objects marked safe for scripting, and no dialog can open
        ' on the station.
        sc.UseSafeSubset = True
        sc.AllowUI = False
        sc.Language = "VBScript"

        If table.Columns.Contains("Uncertainty") Then

            For Each row As DataRow In table.Rows
                Try
                    ' Rows with a null Uncertainty or MeasurementID keep their text.
                    If Not (TypeOf row("Uncertainty") Is DBNull) And _
                    Not (TypeOf row("MeasurementID") Is DBNull) Then


                        If InStr(row("Uncertainty").ToString, "=") > 0 Then
                            Dim uncertainty As String = row("Uncertainty").ToString
                            ' Only the text between the first and second "=" is used, so
                            ' "=[Reading]*0.01" gives "[Reading]*0.01".
                            Dim formula As String = uncertainty.Split("=")(1) ' Pick any formulas that starts with "="

                            ' Each [Name] is replaced with this row's value of column Name.
                            ' With Reading 12.5, "[Reading]*0.01+0.002" becomes
                            ' "12.5*0.01+0.002", which evaluates to 0.127 and is stored as
                            ' text.
                            Dim pattern As String = "\[(\s*(\b\w+\s*\b)+\s*)\]" ' Match to double bracketed variable: \[\b\s*\w+\s*\b\]
                            ' Variable to hold detected variables
                            Dim tmpVarName As String = String.Empty
                            Dim tmpVarVal As String = String.Empty
                            ' Replace matched bracketed variable with value of
                            ' corresponding variable of same name (if exists)
                            For Each regexMatch As Match In Regex.Matches(formula, pattern)
                                tmpVarName = regexMatch.Groups(1).Value.Trim
                                ' A name that is not a column throws. A null value becomes an
                                ' empty string in the formula.
                                tmpVarVal = row(tmpVarName).ToString

                                formula = Replace(formula, regexMatch.Value, tmpVarVal)

                            Next


                            Dim calcResult As Object = sc.Eval(formula)
                            row("Uncertainty") = calcResult.ToString

                        End If
                    End If

                Catch ex As Exception
                    ' A failing row stops the loop with False; rows before it keep their
                    ' computed values.
                    SendError("'Uncertainty' value = " + row("Uncertainty").ToString)
                    Return False
                End Try
            Next

        End If

        Return True
    End Function
#End Region
End Class
