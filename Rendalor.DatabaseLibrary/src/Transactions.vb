' Copies one product, with its manufacturing row, measurements, sessions, test point results and
' assets, from the source database reached through srcTran into this instance's destination
' database. All destination writes run inside one SqlTransaction, while source reads go through
' srcTran. Rows that depend on database-specific IDs are matched in the destination by their
' content, and missing ones are created. A separate status thread owns a progress window that is
' updated through BeginInvoke. Two helpers support this: GetOrCreateIDForTable maps a lookup text
' to a destination ID, and AddTextParameter adds null-safe parameters that callers must clear
' themselves.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data.OleDb

Imports ADODB
Imports ADOX
Imports System.Threading

Partial Public Class Transaction

#Region "DB Modifications Operations"
    ''' <summary>
    ''' Returns False only when an InvalidOperationException was caught and rolled back. OLE DB and
    ''' SQL errors are rethrown as TransactionException; every other path returns True.
    ''' </summary>
    Public Function CopyProductFromSQLToSQL(ByVal srcTran As Transaction, ByVal srcModel As String, ByVal srcSN As String, ByVal prodStatus As Adapter.ProductStatus, _
                                            ByVal destModel As String, ByVal destSN As String) As Boolean
        Dim actionText As String
        Dim command As DbCommand = Nothing
        Dim connection As DbConnection = Nothing
        command = Nothing
        ' Set only in the InvalidOperationException handler; it chooses the return value and
        ' whether MarkTaskCompleted is posted.
        Dim IsModelSNExists = False

        Connect(connection, command)
        Dim tran As SqlTransaction
        ' Every statement run through command below is enlisted here, so all destination inserts
        ' commit or roll back together.
        tran = connection.BeginTransaction
        command.Connection = connection
        command.CommandText = Nothing
        command.Transaction = tran

        Try
            Dim srcProductID As Integer
            Dim destProductTable As DataTable
            Dim measurementCounter As Integer

            ' TaskStatus runs the status window on its own thread; BeginInvoke queues each update
            ' on that thread and does not wait for it.
            Dim statusThread As New System.Threading.Thread(AddressOf TaskStatus)
            statusThread.Start()
            ' The status thread must have made the window before statusWindow is first used
            ' through BeginInvoke.
            WaitForStatusWindow()
            statusWindow.BeginInvoke(New Action(AddressOf ShrinkWindowAgain))

            Dim srcProductTable As New DataTable
            Dim srcConnection As DbConnection = Nothing
            Dim srcCommand As DbCommand = Nothing
            ' The source connection is opened only for the product lookup and is closed in the
            ' Finally below even if the query throws.
            srcTran.Connect(srcConnection, srcCommand)
            Try
                srcCommand.Connection = srcConnection
                srcCommand.Parameters.Clear()
                AddTextParameter(srcCommand, "@model", srcModel)
                AddTextParameter(srcCommand, "@serial", srcSN)
                ' Model and serial go as parameters, but the status filter text from
                ' Adapter.GetSQLProductStatus is appended as SQL; LIKE lets wildcards in the
                ' inputs match several rows.
                srcCommand.CommandText = "select Products.* from products inner join models on products.ModelID=models.ModelID where ModelDescription like @model and SerialNumber like @serial AND " & Adapter.GetSQLProductStatus(prodStatus)
                srcTran.ExecuteDBCommand(srcCommand, srcProductTable)
                srcCommand.Parameters.Clear()
            Finally
                srcTran.Disconnect(srcConnection)
            End Try
            ' The first column of the first matching row is taken as the source ProductID; an
            ' empty result throws here before any destination write.
            srcProductID = srcProductTable.Rows(0).Item(0)

            destProductTable = New DataTable
            command.Parameters.Clear()
            AddTextParameter(command, "@model", destModel)
            AddTextParameter(command, "@serial", destSN)
            command.CommandText = "select Products.* from products inner join models on products.ModelID=models.ModelID where ModelDescription like @model and SerialNumber like @serial"
            ExecuteDBCommand(command, destProductTable)
            command.Parameters.Clear()
            ' An existing destination product is reused unchanged; the product and manufacturing
            ' rows are created only when it is missing.
            If destProductTable.Rows.Count = 0 Then
                Dim modelTable As New DataTable
                AddTextParameter(command, "@model", destModel)
                command.CommandText = "select * from models where ModelDescription like @model"
                ExecuteDBCommand(command, modelTable)
                command.Parameters.Clear()

                ' Copy leaves the source row untouched; ModelID is replaced by the destination's
                ' ID for destModel, because the same description can have different IDs in the two
                ' databases.
                Dim newProductTable As DataTable = srcProductTable.Copy()
                newProductTable.Rows(0).Item("ModelID") = modelTable.Rows(0).Item("ModelID")
                newProductTable.Rows(0).Item("SerialNumber") = destSN

                ' ProductID is excluded so the destination assigns a new one; later steps read
                ' that new ID from destProductTable.Rows(0), so this insert must fill
                ' destProductTable.
                reportStatus(InsertFromRow(destProductTable, command, newProductTable.Rows(0), "Products", New List(Of String)(New String() {"ProductID"})))

                Dim manufacturingTable As New DataTable
                srcTran.QueryRecordFromTable(manufacturingTable, "select * from Manufacturing where productid=" & srcProductID.ToString(), CommandBehavior.Default)
                ' Only the first Manufacturing row of the source product is copied.
                If manufacturingTable.Rows.Count > 0 Then
                    newProductTable = New DataTable
                    newProductTable = manufacturingTable.Copy()
                    newProductTable.Rows(0).Item("ProductID") = destProductTable.Rows(0).Item("ProductID")
                    Dim destProdInsertRowTable As New DataTable
                    reportStatus(InsertFromRow(destProdInsertRowTable, command, newProductTable.Rows(0), "Manufacturing", New List(Of String)(New String() {"ManufacturingID"})))
                End If
            End If

            Dim MeasurementTable As New DataTable
            srcTran.QueryRecordFromTable(MeasurementTable, "select * from measurements where productid=" & srcProductID.ToString(), CommandBehavior.Default)
            ' The running count is passed to InsertFromRow for the measurement and asset inserts
            ' of this iteration.
            measurementCounter = 0
            For Each measurementRecord As DataRow In MeasurementTable.Rows
                measurementCounter += 1

                Dim specsTable As New DataTable
                Dim specsQuery As String
                specsQuery = "Select * from Specifications inner join tests on Specifications.testid=Tests.testid  inner join  testgroup on tests.GroupID=testgroup.groupID "
                srcTran.QueryRecordFromTable(specsTable, specsQuery + " WHERE Specifications.SpecsID=" + measurementRecord.Item("SpecsID").ToString(), CommandBehavior.Default)

                Dim destSpecsTable As New DataTable
                ' ID columns, including the duplicates that the joins add with a 1 suffix, are
                ' left out so the destination spec is found by its content rather than by source
                ' IDs.
                Dim destSpecQuery As String = specsQuery + BuildWhereFromTable(specsTable, New List(Of String)(New String() {"TestID", "SpecsID", "TestID1", "GroupID", "GroupID1", "ServiceGroupID", "ServiceGroupID1", "SetupID", "ModelID", "ModelID1", "SpecsID1"}))
                QueryRecordFromTable(destSpecsTable, destSpecQuery, System.Data.CommandBehavior.Default)
                Dim destSpecsID As Integer
                If destSpecsTable.Rows.Count = 0 Then
                    ' Cancel rolls back and Exit Try jumps to Finally, skipping the remaining
                    ' measurements and the commit; OK skips only this measurement.
                    If MsgBox("Can't find SpecsID in destinatin database. Click OK to continue, or Cancel to abort Copy Product." & vbNewLine & vbNewLine & destSpecQuery, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                        tran.Rollback()
                        Exit Try
                    Else
                        Continue For
                    End If
                Else
                    destSpecsID = destSpecsTable.Rows(0).Item("SpecsID")
                End If
                ' A destination match whose SpecsID equals the source one wins over the first
                ' match. Example: source SpecsID 42 with matches 17 and 42 gives 42; with only 17
                ' it gives 17.
                Dim result() As DataRow = destSpecsTable.Select("SpecsID = " & measurementRecord.Item("SpecsID"))
                If result.Length > 0 Then
                    destSpecsID = measurementRecord.Item("SpecsID")
                End If


                Dim destMeasurementTable As New DataTable

                ' Looks for measurements already stored for the destination product under the
                ' mapped spec, to detect copies made earlier.
                command.CommandText = "Select * from measurements where ProductID=" & destProductTable.Rows(0).Item("ProductID").ToString() & " and SpecsID=" & destSpecsID.ToString()
                ExecuteDBCommand(command, destMeasurementTable)

                Dim ProductAlreadyMeasuredDateRevised As Boolean = False
                ' Any existing measurement with the same DateRevised marks this source measurement
                ' as already copied.
                For Each mesurementRecord1 As DataRow In destMeasurementTable.Rows
                    If mesurementRecord1.Item("DateRevised") = measurementRecord.Item("DateRevised") Then
                        reportStatus(vbNewLine & vbNewLine & "Skip copy for this measuremnt because destination PRODUCT already contains Measurement " _
                            & "(DateRevised=" & mesurementRecord1.Item("DateRevised").ToString() & ")" & ";  " & "Query: " & command.CommandText)
                        ProductAlreadyMeasuredDateRevised = True
                    End If
                Next

                If ProductAlreadyMeasuredDateRevised Then
                    Continue For
                End If

                Dim SessionTable As New DataTable
                ' Gives the source session's station, library, tester, program and firmware texts,
                ' which are then re-mapped by value.
                srcTran.QueryRecordFromTable(SessionTable, "select * from SessionDetail left join StationList on SessionDetail.StationID=StationList.StationID  left join LibraryDetail on LibraryDetail.LibraryID=SessionDetail.LibraryID left join TesterList on TesterList.TesterID=SessionDetail.TesterID  left join ProgramDetail on ProgramDetail.ProgramID=SessionDetail.ProgramID left join FirmwareDetail on FirmwareDetail.FirmwareID=SessionDetail.FirmwareID WHERE SessionID=" & measurementRecord.Item("SessionID").ToString())

                ' Each text is turned into a destination ID and inserted when absent, because the
                ' lookup IDs differ between the databases.
                Dim stationID As Integer = GetOrCreateIDForTable(command, "StationList", "StationID", "Station", Convert.ToString(SessionTable.Rows(0).Item("Station")))
                Dim libraryID As Integer = GetOrCreateIDForTable(command, "LibraryDetail", "LibraryID", "LibraryVersion", Convert.ToString(SessionTable.Rows(0).Item("LibraryVersion")))
                Dim testerID As Integer = GetOrCreateIDForTable(command, "TesterList", "TesterID", "Tester", Convert.ToString(SessionTable.Rows(0).Item("Tester")))
                Dim programID As Integer = GetOrCreateIDForTable(command, "ProgramDetail", "ProgramID", "AMSVersion", Convert.ToString(SessionTable.Rows(0).Item("AMSVersion")))
                Dim firmwareID As Integer = GetOrCreateIDForTable(command, "FirmwareDetail", "FirmwareID", "FirmwareVersion", Convert.ToString(SessionTable.Rows(0).Item("FirmwareVersion")))

                ' A session is reused only when all five IDs match; the first such row supplies
                ' SessionID.
                command.CommandText = "SELECT * from SessionDetail WHERE StationID=" & stationID.ToString() & " AND LibraryID=" & libraryID.ToString() & _
                    " AND TesterID=" & testerID.ToString() & " AND ProgramID=" & programID.ToString() & " AND FirmwareID=" & firmwareID.ToString()

                Dim destSessionTable As New DataTable

                ExecuteDBCommand(command, destSessionTable)
                If destSessionTable.Rows.Count = 0 Then
                    destSessionTable = New DataTable

                    ' OUTPUT inserted.* returns the new row, so SessionID is read the same way as
                    ' from the SELECT.
                    command.CommandText = "insert into SessionDetail(StationID,LibraryID,TesterID,ProgramID,FirmwareID) output inserted.* values (" & _
                        stationID.ToString() & "," & libraryID.ToString & "," & testerID.ToString() & "," & programID.ToString() & "," & _
                        firmwareID.ToString() & ")"

                    ExecuteDBCommand(command, destSessionTable)
                End If

                Dim sessionID As Integer = destSessionTable.Rows(0).Item("SessionID")


                ' Only the in-memory source row is changed; MeasurementID is kept so the
                ' TestPointResults and asset queries below still find the source rows.
                measurementRecord.Item("SpecsID") = destSpecsID
                measurementRecord.Item("SessionID") = sessionID
                measurementRecord.Item("ProductID") = destProductTable.Rows(0).Item("ProductID")

                Dim destMeasurementInsertTable As New DataTable
                ' MeasurementID is excluded, and destMeasurementInsertTable's first row then
                ' supplies the new MeasurementID for test points and asset links.
                reportStatus(InsertFromRow(destMeasurementInsertTable, command, measurementRecord, "Measurements", New List(Of String)(New String() {"MeasurementID"}), , measurementCounter))

                Dim TestPointResultsTable As New DataTable
                srcTran.QueryRecordFromTable(TestPointResultsTable, "select * from TestPointResults WHERE MeasurementID=" & measurementRecord.Item("MeasurementID").ToString(), CommandBehavior.Default)
                For Each TestPointResultRecord As DataRow In TestPointResultsTable.Rows
                    ' TestPointID and Result are carried over as literal values; only
                    ' MeasurementID is re-mapped.
                    command.CommandText = "INSERT INTO TestPointResults(TestPointID, Result, MeasurementID) values (" & TestPointResultRecord.Item("TestPointID") & "," & _
                        TestPointResultRecord.Item("Result") & "," & destMeasurementInsertTable.Rows(0).Item("MeasurementID").ToString() & ")"

                    command.ExecuteNonQuery()
                Next

                Dim assetsTable As New DataTable
                srcTran.QueryRecordFromTable(assetsTable, "select  Assets.* from MeasurementAssetJoin inner join Assets on MeasurementAssetJoin.AssetID=Assets.AssetID where MeasurementID=" & measurementRecord.Item("MeasurementID").ToString(), CommandBehavior.Default)
                For Each assetRecord As DataRow In assetsTable.Rows
                    ' An asset counts as present when every column except AssetID matches;
                    ' otherwise it is inserted.
                    command.CommandText = "SELECT * from Assets " & BuildWhereFromRow(assetRecord, New List(Of String)(New String() {"AssetID"}))

                    Dim destAssetsTable As New DataTable

                    ExecuteDBCommand(command, destAssetsTable)
                    If destAssetsTable.Rows.Count = 0 Then
                        destAssetsTable = New DataTable
                        reportStatus(InsertFromRow(destAssetsTable, command, assetRecord, "Assets", New List(Of String)(New String() {"AssetID"}), , measurementCounter))
                    End If

                    ' destAssetsTable holds either the found or the inserted asset, so its first
                    ' row supplies the AssetID for the link.
                    command.CommandText = "INSERT INTO MeasurementAssetJoin(MeasurementID,AssetID) VALUES(" _
                        & destMeasurementInsertTable.Rows(0).Item("MeasurementID").ToString() & "," _
                        & destAssetsTable.Rows(0).Item("AssetID").ToString() & ")"
                    command.ExecuteNonQuery()
                Next
            Next

            ' ShowCommitting is queued before Commit so the window can show it while the commit
            ' runs.
            statusWindow.BeginInvoke(New Action(AddressOf ShowCommitting))
            tran.Commit()

            statusWindow.BeginInvoke(New Action(AddressOf ShowDoneNotice))
        Catch objException As OleDbException
            statusWindow.BeginInvoke(New Action(AddressOf ShowRollbackNotice))
            ' OLE DB and SQL errors roll back, update the window and rethrow wrapped, so the
            ' Finally still disconnects.
            tran.Rollback()
            Throw New TransactionException("Failed to execute OLE query", actionText, objException)
        Catch objException As SqlException
            statusWindow.BeginInvoke(New Action(AddressOf ShowRollbackWarning))
            tran.Rollback()
            Throw New TransactionException("Failed to execute SQL query", actionText, objException)
        Catch objException As InvalidOperationException
            statusWindow.BeginInvoke(New Action(AddressOf ShowRollbackAbort))
            ' This error is rolled back and not rethrown, so the method returns False.
            tran.Rollback()
            IsModelSNExists = True
        Finally
            ' Runs on every path, including Exit Try and the rethrows, so the destination
            ' connection is always released.
            command.Connection = connection
            command.CommandText = Nothing
            Disconnect(connection)
            ' MarkTaskCompleted is not posted after an InvalidOperationException, where the
            ' rollback notice is the last update.
            If Not IsModelSNExists Then
                statusWindow.BeginInvoke(New Action(AddressOf MarkTaskCompleted))
            End If
        End Try
        If IsModelSNExists Then
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' Returns the idField value of the row whose txtField equals text, inserting that row first if
    ''' none exists. Example: Station "ST-3" stored with StationID 12 gives 12; an absent text is
    ''' inserted and its new ID is returned.
    ''' </summary>
    Private Function GetOrCreateIDForTable(ByVal command As DbCommand, ByVal tableName As String, ByVal idField As String, _
                                           ByVal txtField As String, ByVal text As String) As Integer
        Dim id As Integer = 0
        Dim result As New DataTable

        command.Parameters.Clear()
        Dim textParameter As DbParameter = command.CreateParameter()
        textParameter.ParameterName = "@text"
        ' A null text is stored and matched as an empty string, so every caller gets a row.
        textParameter.Value = If(text, String.Empty)
        command.Parameters.Add(textParameter)

        ' Table and column names are concatenated while the text is a parameter; equality is exact
        ' here, unlike the LIKE lookups in the copy method.
        command.CommandText = "SELECT * FROM " & tableName & " WHERE " & txtField & " = @text"
        ExecuteDBCommand(command, result)
        If result.Rows.Count = 0 Then

            command.CommandText = "INSERT INTO " & tableName & "(" & txtField & ") output inserted.* VALUES (@text)"

            result = New DataTable
            ExecuteDBCommand(command, result)
        End If
        ' Clearing stops @text from carrying into the next statements that reuse the same command.
        command.Parameters.Clear()
        id = result.Rows(0).Item(idField)

        Return id
    End Function

    ''' <summary>
    ''' Adds a parameter without clearing existing ones, so callers clear before and after; a null
    ''' value becomes an empty string, which with LIKE matches only empty values.
    ''' </summary>
    Private Shared Sub AddTextParameter(ByVal cmd As DbCommand, ByVal name As String, ByVal value As String)
        Dim parameter As DbParameter = cmd.CreateParameter()
        parameter.ParameterName = name
        parameter.Value = If(value, String.Empty)
        cmd.Parameters.Add(parameter)
    End Sub

#End Region
End Class
