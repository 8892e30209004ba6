Imports System.Data.OleDb

Public Class Builder
#Region "Variables"
    ''' <summary>
    ''' Tables that the Access copy methods fill with data, in this order. All other tables are
    ''' copied as schema only.
    ''' </summary>
    Private RequiredTables As IList(Of String) = New String() {"Models", "TestGroup", "TestListModifiers", "TestFlow", "TestResultType", "ExtReportDetail", "TestSetup", "TestPoints", "Tests", "Specifications", "ModelSpecsJoin", "TestSetupJoin", "TestPointSet", "ModelSpecsFilter", "ProductStatus", "AssetGroups"}
#End Region

#Region "Events"
    ''' <summary>
    ''' Failures are reported only through this event. Methods return False, and raising with no
    ''' handler attached does nothing.
    ''' </summary>
    Public Delegate Sub BuilderErrorEventHandler(ByVal message As String)
    Public Event BuilderError As BuilderErrorEventHandler
#End Region

#Region "Public Methods"

#Region "SQL Methods"

    ''' <summary>
    ''' Creates a SQL database given a dataset containing the schema for that database
    ''' </summary>
    ''' <param name="dbSchema">A dataset containing the schema for the database</param>
    ''' <param name="server">The SQL server to create the database on</param>
    ''' <param name="database">The name of the database to be created</param>
    ''' <returns>True on success and false is there were any issues</returns>
    ''' <remarks></remarks>
    Public Function CreateSQLDBFromDataset(ByVal dbSchema As DataSet, ByVal server As String, ByVal database As String, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing, Optional ByVal indexesPrimaryKeys As DataTable = Nothing) As Boolean
        Dim trans As New Transaction(server, database, username, password)
        Dim tbl As New DataTable

        Try
            trans.GetTableNames(tbl)
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        End Try

        For Each tblRow As DataRow In tbl.Rows
            ' If any schema table already exists, nothing is created. The first clash is reported
            ' and the method stops.
            If dbSchema.Tables.Contains(tblRow("TABLE_NAME")) Then
                SendError("'" & tblRow("TABLE_NAME") & "' exists in database. Please remove before continuing." & vbCrLf & _
                           "Server: " & server & ", Database: " & database)
                Return False
            End If
        Next

        Return CreateDBFromDataSet(dbSchema, trans, indexesPrimaryKeys)
    End Function

    ''' <summary>
    ''' Creates a SQL database including schema given an existing SQL database containing the schema for that database
    ''' </summary>
    ''' <param name="server">The SQL server of the existing database.</param>
    ''' <param name="database">The name of the database with the schema.</param>
    ''' <param name="destServer">The SQL server of the new database to be created.</param>
    ''' <param name="destDatabase">The name of the database to be created.</param>
    ''' <returns>True on success and false is there were any issues</returns>
    ''' <remarks></remarks>
    Public Function CreateSQLDatabaseFromAnotherSQL(ByVal server As String, ByVal database As String, ByVal destServer As String, ByVal destDatabase As String, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing) As Boolean
        Dim DBTables As New DataTable
        ' Primary key rows only, used later to give the new tables the same key type.
        If Not GetDatabaseIndexes(DBTables, primaryKeyOnly:=True, server:=server, database:=database, username:=username, password:=password) Then
            Return False
        End If

        Dim trans As New Transaction(server, database, username, password)
        Dim tables As New DataTable
        Dim dbSchema As New DataSet
        Dim query As String = ""

        Try
            trans.GetTableNames(tables)
            If tables.Rows.Count = 0 Then
                Return False
            End If

            For Each tbl As DataRow In tables.Rows
                ' Under ANSI null rules NULL=NULL is never true, so no rows come back. KeyInfo
                ' still fills columns, types and primary keys, so each table holds schema only.
                query = "SELECT * FROM [" & tbl("TABLE_NAME") & "] WHERE NULL=NULL"
                Dim schema As New DataTable
                trans.QueryRecordFromTable(schema, query, CommandBehavior.KeyInfo)
                dbSchema.Tables.Add(schema)
            Next
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            trans = Nothing
            Return False
        End Try

        ' Each source table must have produced exactly one schema table, or the relations below
        ' could refer to a table that is not there.
        If tables.Rows.Count <> dbSchema.Tables.Count Then
            SendError("Some tables could not be added to the schema dataset")
            Return False
        End If

        query = "SELECT tblAll.table_name AS PrimaryKeyTableName, " & _
                "tblAll.column_name AS PrimaryKeyTableColumn," & _
                "tblFK.table_name AS ForeignKeyTableName, " & _
                "tblFK.column_name AS ForeignKeyTableColumn " & _
                "FROM information_schema.constraint_column_usage tblAll " & _
                "INNER JOIN information_schema.referential_constraints tblAllFK " & _
                "ON tblAllFK.unique_constraint_name = tblAll.constraint_name " & _
                "INNER JOIN information_schema.constraint_column_usage tblFK " & _
                "ON tblAllFK.constraint_name=tblFK.constraint_name"
        Dim TableRelationships As New DataTable
        Try
            trans.QueryRecordFromTable(TableRelationships, query, CommandBehavior.KeyInfo)
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        Finally
            trans = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try

        If TableRelationships.Rows.Count > 0 Then
            For Each row As DataRow In TableRelationships.Rows
                ' Tables and columns are looked up by the names returned from information_schema,
                ' so each schema DataTable must carry its database table name.
                ' DataSet.Relations.Add also adds a foreign key constraint, so the parent column
                ' must be unique in the schema.
                dbSchema.Relations.Add(dbSchema.Tables(row("PrimaryKeyTableName")).Columns(row("PrimaryKeyTableColumn")), dbSchema.Tables(row("ForeignKeyTableName")).Columns(row("ForeignKeyTableColumn")))
            Next
        End If

        ' DBTables holds the source primary key rows, so the new tables are created with the same
        ' clustered or nonclustered key type.
        Return CreateSQLDBFromDataset(dbSchema, destServer, destDatabase, username, password, DBTables)
    End Function

    ''' <summary>
    ''' Gets the list of databases in the specified SQL server
    ''' </summary>
    ''' <param name="server">Name of SQL server location</param>
    ''' <param name="databases">Table to receive names of databases in server</param>
    ''' <returns>True on successful search; False otherwise</returns>
    ''' <remarks></remarks>
    Public Function GetDatabaseList(ByVal server As String, ByRef databases As DataTable, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing) As Boolean
        Try
            Dim trans As New Transaction(server, "master", username, password)

            ' System databases are left out. Any failure returns False without raising
            ' BuilderError.
            trans.QueryRecordFromTable(databases, "select * from sys.databases WHERE name NOT IN ('master', 'tempdb', 'model', 'msdb') order by name", CommandBehavior.Default)
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Gets the list of models in the specified database
    ''' </summary>
    ''' <param name="server">Name of SQL server location</param>
    ''' <param name="database">Specifies the database to query</param>
    ''' <param name="models">Table to receive data on devices</param>
    ''' <returns>True on successful search; False otherwise</returns>
    ''' <remarks></remarks>
    Public Function GetModelsList(ByVal server As String, ByVal database As String, ByRef models As DataTable, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing) As Boolean
        Try
            Dim trans As New Transaction(server, database, username, password)
            trans.QueryRecordFromTable(models, "select * from Models order by ModelDescription", CommandBehavior.Default)
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Moves all tests for the specified model that were not tested to a NonTested table.
    ''' </summary>
    ''' <param name="server">Name of SQL server location</param>
    ''' <param name="database">Database to perform the clean-up on</param>
    ''' <param name="model">The model to clean-up</param>
    ''' <param name="logfilename">File name to create a log of moved items for</param>
    ''' <param name="username"></param>
    ''' <param name="password"></param>
    ''' <returns>True on success; False otherwise</returns>
    ''' <remarks></remarks>
    Public Function CleanUpNonTested(ByVal server As String, ByVal database As String, ByVal model As String, ByVal logfilename As String, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing) As Boolean
        Try
            Dim trans As New Transaction(server, database, username, password)

            trans.CleanUpNonTested(model, logfilename)
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    Public Function DropAllUserTablesSQL(ByVal server As String, ByVal database As String, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing) As Boolean
        Dim trans As New Transaction(server, database, username, password)
        Return trans.DropAllUserTablesSQL()
    End Function

    Public Function AreUserTablesEmpty(ByVal server As String, ByVal database As String, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing) As Boolean
        Dim trans As New Transaction(server, database, username, password)
        Dim tables As New DataTable

        ' Stops at the first table that has rows. With no user tables at all, the result is True.
        ' Exceptions are not caught.
        trans.QueryRecordFromTable(tables, "select name FROM sysobjects WHERE xtype='U'", CommandBehavior.Default)

        For Each tblRow As DataRow In tables.Rows
            Dim tbl As DataTable

            tbl = New DataTable
            trans.QueryRecordFromTable(tbl, "select count(*) as cnt from [" + tblRow("name") + "]", CommandBehavior.Default)

            If tbl.Rows(0).Item("cnt") <> 0 Then
                Return False
            End If
        Next

        Return True
    End Function

    Public Function GetNumberOfUserTables(ByVal server As String, ByVal database As String, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing) As Boolean
        Dim trans As New Transaction(server, database, username, password)
        Dim tbl As New DataTable

        trans.QueryRecordFromTable(tbl, "select COUNT (*) FROM sysobjects WHERE xtype='U'", CommandBehavior.Default)

        ' Returns True when at least one user table exists, not the count itself.
        Return Convert.ToInt32(tbl.Rows(0).Item(0)) <> 0
    End Function


    Public Function CopySQLSpecificationsForTables(ByVal srcServer As String, ByVal srcDatabase As String, _
                                                   ByVal destServer As String, ByVal destDatabase As String, _
                                                   ByVal tableList As String, _
                                                   Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing) As Boolean
        Dim srcDb As New Transaction(srcServer, srcDatabase, username, password)
        Dim destDb As New Transaction(destServer, destDatabase, username, password)
        Dim dataSet As New DataSet
        Dim tables As New DataTable

        ' It might have been simpler to use the dataSet.Merge method.  However, I realized that later
        ' when I wrote this fore WIP tracking copy script.  Thus I kept the implementation.

        destDb.QueryRecordFromTable(tables, String.Format("select name, OBJECTPROPERTY(id, 'TableHasIdentity') AS TableHasIdentity from sysobjects where xtype = 'U' and name in ({0})", tableList), CommandBehavior.Default)
        ' tableList goes straight into the IN list, so it must already be a comma-separated list
        ' of quoted names. Names that are not destination user tables are silently dropped.
        If tables.Rows.Count = 0 Then
            SendError("Error occured in CopySQLSpecificationsToSQL: destination database does not contain user tables")
            Return False
        End If

        For Each tblRow As DataRow In tables.Rows
            Dim tbl As New DataTable
            Dim tblName As String = tblRow("name")

            Try
                srcDb.QueryRecordFromTable(tbl, "SELECT * FROM " & tblName, CommandBehavior.Default)
            Catch ex As Transaction.TransactionException
                SendError(ex.TransactionString & vbCrLf & ex.ToString)
                Return False
            End Try

            tbl.TableName = tblName
            dataSet.Tables.Add(tbl)
        Next

        ' Only tables present in both the list and the destination are copied.
        Return destDb.RefillSQLTables(dataSet, tables, True, False, Nothing, Nothing)
    End Function

    Public Function UpdateSpecsFromAnotherSQL(ByVal srcServer As String, ByVal srcDatabase As String, _
                                              ByVal destServer As String, ByVal destDatabase As String, _
                                              ByVal insertOnly As Boolean, _
                                              Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing) As Boolean
        Dim undoDataSet As DataTable
        Dim tables As DataTable
        Dim destDb As Transaction
        Dim tablesToSkip As IList(Of String) = New String() {"Manufacturing", "Measurements", "MACAddressList", "TestPointResults", "AssetUsed", _
                                                             "ProgramDetail", "Products", "SessionDetail", "StationList", "TesterList", "LibraryDetail", "FirmwareDetail", _
                                                             "Calibrations", "Assets", "MeasurementAssetJoin", "Log"}

        ' Check dest db
        Dim srcDb As New Transaction(srcServer, srcDatabase, username, password)
        destDb = New Transaction(destServer, destDatabase, username, password)
        tables = New DataTable
        destDb.QueryRecordFromTable(tables, "select name, OBJECTPROPERTY(id, 'TableHasIdentity') AS TableHasIdentity from sysobjects where xtype = 'U'", CommandBehavior.Default)
        If tables.Rows.Count = 0 Then
            SendError("Error occured in UpdateSpecsFromAnotherSQL: destination database does not contain user tables")
            Return False
        End If

        Dim srcTables As DataTable = New DataTable()
        Try
            srcDb.GetTableNames(srcTables)
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        End Try

        If srcTables.Rows.Count = 0 Then
            SendError("Error occured in UpdateSpecsFromAnotherSQL: source database does not contain user tables")
            Return False
        End If

        ' Build list of src db relationships because source database gets updated first.
        Dim srcDataSet As New DataSet()
        Dim srcIndexes As New DataSet()
        Dim srcIdNames As New DataSet()

        For Each srcTblRow As DataRow In srcTables.Rows
            Dim IdentifyingNames As DataTable
            Dim Tbl As DataTable
            Dim tblName As String
            Dim tbl_pw_PK As DataTable
            Dim whereExpression As String
            Dim destTblCount As DataRow()

            tblName = srcTblRow("TABLE_NAME")
            ' These tables hold measurement data and are not spec tables, so they are never
            ' compared or sent.
            If tablesToSkip.Contains(tblName) Then
                Continue For
            End If

            ' Compare indexes of given table and copy relationship tables.
            IdentifyingNames = New DataTable()
            ' The columns returned here form the key used to match a source row to a destination
            ' row.
            srcDb.GetListOfIdentifyingColumns(tblName, IdentifyingNames)
            srcIdNames.Tables.Add(IdentifyingNames)

            tbl = New DataTable
            undoDataSet = New DataTable
            tbl_pw_PK = New DataTable

            Dim query As String = "SELECT * FROM " & tblName

            srcDb.QueryRecordFromTable(tbl, query, CommandBehavior.Default)
            ' The same query is run against the destination so both sides are read alike.
            destDb.QueryRecordFromTable(tbl_pw_PK, query, CommandBehavior.Default)

            ' Copy keeps the same rows in the same order, so one index points at the same row in
            ' both tables.
            undoDataSet = tbl.Copy()


            ' find any entries in the BIG table that violate a constraint in the deliverable table
            ' IE, the user has created an element in the big table with the same PK as something in the deliverable table
            ' BUT its was created independently, so all other data is different, and thus not an exact match
            ' if we do not remove it from the "update table" all the linking tables will link to the WRONG value
            ' we need, in essence an UPDATE that will handle this primary/unique index constraint for us
            For rowindex2 As Integer = tbl.Rows.Count - 1 To 0 Step -1
                ' Rows are walked from the last index down so that RemoveAt on tbl and on
                ' undoDataSet never shifts an index not yet visited. The two tables stay in step
                ' because undoDataSet starts as an exact copy of tbl.
                whereExpression = Transaction.GetWhereExpressionWithKeysForRow(IdentifyingNames, tbl.Rows(rowindex2))
                destTblCount = tbl_pw_PK.Select(whereExpression)

                ' More than one destination row for one identifying key means the key does not
                ' identify rows. This exception is not caught in this method, so it reaches the
                ' caller instead of being reported through BuilderError.
                If destTblCount.Length > 1 Then
                    Throw New InvalidOperationException("UpdateSpecsFromAnotherSQL failed because it expected 0 or 1, but found " + destTblCount.Length.ToString + " rows in " + tblName + " Dest databse. " + whereExpression)
                ElseIf destTblCount.Length = 1 Then
                    'Check if exact matches are already in the database
                    Dim bAreFieldsSame As Boolean = True

                    ' Fields are compared by ordinal below, so source and destination columns must
                    ' be in the same order, not just equal in number.
                    If tbl.Columns.Count <> tbl_pw_PK.Columns.Count Then
                        Throw New InvalidOperationException("UpdateSpecsFromAnotherSQL failed because source and destination tables have different number of columns." + tblName)
                    End If

                    For colIndex As Integer = 0 To tbl.Columns.Count - 1
                        If Not Transaction.areFieldsSame(tbl.Rows(rowindex2).Item(colIndex), destTblCount(0).Item(colIndex)) Then
                            bAreFieldsSame = False
                        End If
                    Next

                    If bAreFieldsSame = True Then
                        undoDataSet.Rows.RemoveAt(rowindex2)
                    End If

                    ' remove the row from the BIG table before we update the deliverable so we do not violate a unique (or primary) index constraint
                    ' this is an done to keep the user SPECS that were NOT touched separate from those that were updated.
                    tbl.Rows.RemoveAt(rowindex2)
                Else
                    undoDataSet.Rows.RemoveAt(rowindex2)
                End If
            Next 'For rowindex2 As Integer = tbl.Rows.Count - 1 To 0 Step -1

            ' Names are set so the tables can be looked up by name, for example ModelSpecsJoin
            ' below.
            tbl.TableName = tblName
            undoDataSet.TableName = tblName
            srcDataSet.Tables.Add(tbl)
            srcIndexes.Tables.Add(undoDataSet)
        Next

        ' Handle insertOnly option
        If insertOnly Then
            ' Tables("ModelSpecsJoin") returns Nothing if the source has no such table, and this
            ' loop then throws. Only rows still in srcDataSet get the four flags cleared, which
            ' means only rows new to the destination.
            For Each modelSpecRow As DataRow In srcDataSet.Tables("ModelSpecsJoin").Rows
                With modelSpecRow
                    .Item("ProductionTest") = False
                    .Item("ServiceTest") = False
                    .Item("UtilityTest") = False
                    .Item("PilotTest") = False
                End With
            Next modelSpecRow
        End If

        ' srcIndexes holds the rows whose keys exist in the destination with different data, and
        ' srcIdNames holds the key columns per table.
        Return destDb.UpdateSQLSpecTables(srcDataSet, tables, insertOnly, srcIndexes, srcIdNames)
    End Function

    ''' <summary>
    ''' Will copy a device and reference tables used by the device.
    ''' </summary>
    ''' <param name="srcServer">Name of SQL server location of the source database</param>
    ''' <param name="srcDatabase">Specifies the source database</param>
    ''' <param name="destServer">Name of SQL server location of the destination database</param>
    ''' <param name="destDatabase">Specifies the destination database</param>
    ''' <param name="srcModel">The name of the source model</param>
    ''' <param name="srcSN">The serial number of the source product</param>
    ''' <param name="prodStatus">The production status of the source product</param>
    ''' <param name="destModel">The name of the destination model</param>
    ''' <param name="destSN">The serial number to use for the product in the destination database</param>
    ''' <param name="username">The SQL user login name</param>
    ''' <param name="password">The SQL user login password</param>
    ''' <returns>False on failure; true otherwise</returns>
    ''' <remarks></remarks>
    Public Function CopyProductFromSQLToSQL(ByVal srcServer As String, ByVal srcDatabase As String, ByVal destServer As String, ByVal destDatabase As String, ByVal srcModel As String, ByVal srcSN As String, ByVal prodStatus As Adapter.ProductStatus, ByVal destModel As String, ByVal destSN As String, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing) As Boolean
        Dim trans1 As New Transaction(srcServer, srcDatabase, username, password)
        Dim trans2 As New Transaction(destServer, destDatabase, username, password)

        Try
            ' Only TransactionException is reported through BuilderError. Other exceptions reach
            ' the caller.
            Return trans2.CopyProductFromSQLToSQL(trans1, srcModel, srcSN, prodStatus, destModel, destSN)
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        End Try
    End Function

    Public Function CopyIndexes(ByVal srcServer As String, ByVal srcDatabase As String, _
                                ByVal destServer As String, ByVal destDatabase As String, _
                                Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing, Optional ByVal sendErrBeginning As String = Nothing) As Boolean
        Dim srcIndexes As New DataTable
        If Not GetDatabaseIndexes(srcIndexes, False, srcServer, srcDatabase, username, password) Then
            Return False
        End If

        Dim destIndexes As New DataTable
        If Not GetDatabaseIndexes(destIndexes, False, destServer, destDatabase, username, password) Then
            Return False
        End If

        Dim queryView = New DataView(srcIndexes)
        ' ToTable with True keeps one row per table, index and type, so each index is handled once
        ' however many columns it has.
        Dim distinctValues As DataTable = queryView.ToTable(True, "TableName", "indexName", "type_desc") ' This distincts the values.

        queryView = New DataView(destIndexes)
        Dim destIndexesTbl As DataTable = queryView.ToTable(True, "TableName", "indexName", "type_desc") ' This distincts the values.

        Dim srcCountTable As New DataTable
        If Not GetIndexCountByTable(srcCountTable, srcServer, srcDatabase, username, password) Then
            Return False
        End If

        Dim destCountTable As New DataTable
        If Not GetIndexCountByTable(destCountTable, destServer, destDatabase, username, password) Then
            Return False
        End If


        ' A blank prefix becomes empty. Any other prefix is followed by a blank line before each
        ' error text.
        If (IsNothing(sendErrBeginning) OrElse sendErrBeginning.Trim.Equals(String.Empty)) Then
            sendErrBeginning = ""
        Else
            sendErrBeginning = sendErrBeginning + vbCrLf + vbCrLf
        End If


        ' Resolve all the conflicting indexes and combine all indexes to one string.
        Dim successIndexes As New List(Of String)
        For Each row As DataRow In distinctValues.Rows
            'Get rows for the given index for each table.
            Dim srcKeyRows As DataRow() = srcIndexes.Select("TableName='" + row("TableName").ToString + "' AND indexName = '" + row("indexName").ToString + "'", "key_ordinal ASC")
            Dim destMatchFound As Boolean = False

            For Each destRow As DataRow In destIndexesTbl.Rows
                ' Table names are matched without regard to case here.
                If (Not (destRow("TableName").ToUpper.Equals(row("TableName").ToUpper))) Then
                    Continue For
                End If

                Dim destKeyRows As DataRow() = destIndexes.Select("TableName='" + destRow("TableName").ToString + "' AND indexName = '" + destRow("indexName").ToString + "'", "key_ordinal ASC")
                ' A destination index counts as the same index when it has the same number of
                ' columns with the same names in the same key_ordinal order. Index names are not
                ' compared.
                If (srcKeyRows.Length = destKeyRows.Length) Then
                    ' Check if all the values in destKeyRows and srcKeyRows are same. If not, then there is an index missing.
                    Dim allColumnsMatch As Boolean = True
                    Dim columnNames As String = String.Empty

                    For idx As Integer = 0 To srcKeyRows.Length - 1
                        If (Not (srcKeyRows(idx)("ColumnName").ToUpper.Equals(destKeyRows(idx)("ColumnName").ToUpper))) Then
                            allColumnsMatch = False
                        End If
                        columnNames = columnNames + destKeyRows(idx)("ColumnName") + ", "
                    Next

                    If (allColumnsMatch) Then
                        destMatchFound = True

                        ' Verify the index type, then is_included_column for all the idx
                        If (Not (srcKeyRows(0)("type_desc").Equals(destKeyRows(0)("type_desc")))) Then
                            SendError(sendErrBeginning + "CopyIndexes: Table '" + srcKeyRows(0)("TableName") +
                            "' Index on columns '" + columnNames + "' is already found in destination, but it's a wrong type.")
                            Return False
                        End If


                        For colIdx As Integer = 0 To srcKeyRows.Length - 1
                            If (Not (srcKeyRows(colIdx)("is_included_column") = destKeyRows(colIdx)("is_included_column"))) Then
                                SendError(sendErrBeginning + "CopyIndexes: Table '" + srcKeyRows(0)("TableName") +
                                          "' Index: '" + srcKeyRows(0)("IndexName") + "' Column: '" + srcKeyRows(0)("ColumnName") + "' is_included_column expected to be " + srcKeyRows(colIdx)("is_included_column").ToString)
                                Return False
                            End If
                        Next
                        Exit For
                    End If
                End If
            Next
            ' If match is found already then no need to proceed further.
            If (destMatchFound) Then
                Continue For
            End If

            Dim CreateIndexQuery As String = String.Empty

            'Key doesn't already exist, so lets deal with it.
            If (srcKeyRows(0)("is_primary_key")) Then
                CreateIndexQuery = "ALTER TABLE [" + srcKeyRows(0)("TableName") + "] ADD CONSTRAINT [" + srcKeyRows(0)("IndexName") + "] PRIMARY KEY " + srcKeyRows(0)("type_desc") + " ("

                For Each Keyrow As DataRow In srcKeyRows
                    CreateIndexQuery = CreateIndexQuery + " [" + Keyrow("ColumnName") + "],"
                Next

                CreateIndexQuery = CreateIndexQuery.Trim.TrimEnd(",")
                CreateIndexQuery += " )"
            Else
                CreateIndexQuery = GetInsertIndexQueryFromKeyRows(srcKeyRows)
            End If


            ' If index is inserted, mark it in eDesignDB.
            ' If table is conflicting in src & dest eDesignDBs, mark it so. Don't add it.
            Dim tmp As DataRow() = destCountTable.Select("TableName='" + row("TableName").ToString + "'")
            If (tmp.Length = 0) Then
                ' Maybe the table itself is missing in Dest
                Dim destDb = New Transaction(destServer, destDatabase, username, password)
                Dim dt = New DataTable
                destDb.GetSchemaForTable(dt, row("TableName"))

                If (dt.Rows.Count = 0) Then
                    ' This is a modal prompt inside library code, and the run blocks until it is
                    ' answered. Yes skips only the current index. Each further index on the same
                    ' missing table prompts again.
                    If (MsgBox("Destination database does not have table '" + row("TableName") + "'.  Would you like to skip this table and continue copy indexes?", MsgBoxStyle.YesNo) = MsgBoxResult.No) Then
                        Return False
                    End If
                    Continue For
                Else
                    Dim newRow As DataRow = destCountTable.NewRow()
                    newRow("TableName") = row("TableName")
                    ' A table that exists but has no counted indexes starts its tally at 1 for the
                    ' index now being queued.
                    newRow("IndexCount") = 1
                    destCountTable.Rows.Add(newRow)
                End If
            Else
                tmp(0).Item("IndexCount") = tmp(0).Item("IndexCount") + 1
            End If

            successIndexes.Add(CreateIndexQuery)
        Next

        ' For each table Check the IndexCount, if they don't match, some index is missed and if matches, if all the indexes copied then display a success message.
        For Each srcCountRow As DataRow In srcCountTable.Rows
            For Each destCountRow As DataRow In destCountTable.Rows
                If (srcCountRow("TableName").Equals(destCountRow("TableName"))) Then
                    If (srcCountRow("IndexCount") <> destCountRow("IndexCount")) Then
                        SendError(sendErrBeginning + "Found a conflict between indexes for table '" & srcCountRow("TableName") & "' in source and destination databases.  Indexes are not copied.")
                        Return False
                    End If
                End If
            Next
        Next

        Dim success As Boolean = True
        If (successIndexes.Count > 0) Then
            Dim destDb = New Transaction(destServer, destDatabase, username, password)
            Dim sErrMsg As String = String.Empty

            ' All queued statements are handed to RunInTransaction together, and any failure text
            ' comes back through sErrMsg.
            success = destDb.RunInTransaction(successIndexes, sErrMsg)

            If (Not (success)) Then
                SendError(sendErrBeginning + "Failed to copy indexes from " + srcServer + " " + srcDatabase + " to " + destServer + " " + destDatabase + vbCrLf + sErrMsg)
            End If
        End If

        Return success
    End Function

    Public Sub AddNonPrimaryIndexes(ByVal tblIndexes As DataTable, ByVal destServer As String, ByVal destDatabase As String, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing)
        Dim queryView As DataView = tblIndexes.DefaultView
        Dim distinctValues As DataTable = queryView.ToTable(True, "TableName", "IndexName") ' This distincts the values.

        For Each row As DataRow In distinctValues.Rows
            ' Rows are picked by table and index name, and primary key rows are left out.
            Dim nonPrimaryIndexKeyRows As DataRow() = tblIndexes.Select("TableName='" + row("TableName").ToString + "' AND IndexName='" + row("IndexName").ToString + "' AND is_primary_key=0")

            If (nonPrimaryIndexKeyRows.Length = 0) Then
                Continue For
            End If

            Dim addNonPrimaryIndexStr As String = GetInsertIndexQueryFromKeyRows(nonPrimaryIndexKeyRows)
            ' Each index gets its own Transaction and DDL call, so indexes created before a
            ' failure stay in place.
            Dim nonPrimaryTrans As New Transaction(destServer, destDatabase, username, password)
            nonPrimaryTrans.DDLCommand(addNonPrimaryIndexStr)
        Next
    End Sub

    ''' <summary>
    ''' At least one row is required, because row 0 supplies the type, uniqueness, index name and
    ''' table. Key columns are listed in array order and always written ASC, and included columns go in a
    ''' separate INCLUDE list. Example: key A and included B on T give CREATE NONCLUSTERED INDEX
    ''' [IX] ON [T] (  [A] ASC ) INCLUDE ( [B] ).
    ''' </summary>
    Public Function GetInsertIndexQueryFromKeyRows(ByVal srcIndexColumns As DataRow()) As String
        Dim addIndexStr As String = String.Empty
        addIndexStr = "CREATE " + If(srcIndexColumns(0)("is_unique"), "UNIQUE ", "") + srcIndexColumns(0)("type_desc") + " INDEX [" + srcIndexColumns(0)("IndexName") + "] ON [" + srcIndexColumns(0)("TableName") + "] ( "

        Dim isIncludeCol As Boolean = False

        For Each row As DataRow In srcIndexColumns
            If (Not (row("is_included_column"))) Then
                addIndexStr = addIndexStr + " [" + row("ColumnName") + "] ASC,"
            Else
                isIncludeCol = True
            End If
        Next

        ' This strips the comma after the last key column. If every row is an included column, the
        ' key list is left empty.
        addIndexStr = addIndexStr.Trim.TrimEnd(",")
        addIndexStr += " )"

        If (isIncludeCol) Then
            addIndexStr += " INCLUDE ("
            For Each row As DataRow In srcIndexColumns
                If (row("is_included_column")) Then
                    addIndexStr = addIndexStr + " [" + row("ColumnName") + "],"
                End If
            Next

            addIndexStr = addIndexStr.Trim.TrimEnd(",")
            addIndexStr += " )"
        End If

        Return addIndexStr
    End Function

    ''' <summary>
    ''' Get all indexes in the given database
    ''' </summary>
    ''' <param name="table">The table which stores the result.</param>
    ''' <param name="primaryKeyOnly">Get indexes for Primary key column groups only.</param>
    ''' <param name="server">Specify the server file. </param>
    ''' <param name="database">Specify the database file.</param>
    ''' <param name="username">The sql user username. null for Integrate Authentication.</param>
    ''' <param name="password">The sql user password. null for Integrate Authentication</param>
    ''' <returns>False on failure; true otherwise</returns>
    ''' <remarks>This function returns all the indexes in a database for primary key and record the sequence number.</remarks>
    Public Function GetDatabaseIndexes(ByRef table As DataTable, ByVal primaryKeyOnly As Boolean, ByVal server As String, ByVal database As String, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing) As Boolean
        Try
            Dim query As String
            ' System-shipped tables and heaps are left out. A heap is not an index, so it has no
            ' key columns to copy.
            Dim condition As String = " t.is_ms_shipped = 0  and not ind.type_desc like 'HEAP' "

            If (primaryKeyOnly) Then
                condition += " AND ind.is_primary_key = 1 "
            End If

            Dim trans As New Transaction(server, database, username, password)

            query = "SELECT TableName = t.name, IndexName = ind.name, ind.type_desc, ColumnName = col.name, ic.is_included_column, ind.is_primary_key, ind.is_unique, ind.is_unique_constraint, ic.key_ordinal " &
                    "FROM sys.indexes ind INNER JOIN sys.index_columns ic ON  ind.object_id = ic.object_id and ind.index_id = ic.index_id " &
                    "INNER JOIN sys.columns col ON ic.object_id = col.object_id and ic.column_id = col.column_id " &
                    "INNER JOIN sys.tables t ON ind.object_id = t.object_id " &
                    "WHERE " + condition +
                    "ORDER BY t.name, type_desc, ind.name, ic.is_included_column, ColumnName"

            trans.QueryRecordFromTable(table, query, CommandBehavior.Default)
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Get number of indexes in each table in a database
    ''' </summary>
    ''' <param name="table">The table which stores the result.</param>
    ''' <param name="server">Specify the server file. </param>
    ''' <param name="database">Specify the database file.</param>
    ''' <param name="username">The sql user username. null for Integrate Authentication.</param>
    ''' <param name="password">The sql user password. null for Integrate Authentication</param>
    ''' <returns>False on failure; true otherwise</returns>
    ''' <remarks></remarks>
    Public Function GetIndexCountByTable(ByRef table As DataTable, ByVal server As String, ByVal database As String, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing) As Boolean
        Try
            Dim trans As New Transaction(server, database, username, password)
            ' This gives one count per index, not per column, because sys.indexes is not joined to
            ' index_columns here. Tables holding only a heap do not appear.
            Dim query As String = "SELECT TableName = t.name, count(*) as IndexCount " &
                                  " FROM sys.indexes ind INNER JOIN " &
                                  " sys.tables t ON ind.object_id = t.object_id " &
                                  " WHERE t.is_ms_shipped = 0  and not ind.type_desc like 'HEAP' " &
                                  " GROUP BY t.name "
            trans.QueryRecordFromTable(table, query, CommandBehavior.Default)
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Will copy specification tables (excluding measurement tables).
    ''' </summary>
    ''' <param name="srcServer">Name of SQL server location of the source database</param>
    ''' <param name="srcDatabase">Specifies the source database</param>
    ''' <param name="destServer">Name of SQL server location of the destination database</param>
    ''' <param name="destDatabase">Specifies the destination database</param>
    ''' <param name="username">Optional SQL login user name</param>
    ''' <param name="password">Optional SQL login password</param>
    ''' <param name="clearMeasurements">Indicates whether to clear measurement tables or not</param>
    ''' <param name="allTests">Indicates whether to copy ALL tests from the source or just based on models</param>
    ''' <param name="productionTest">Optional argument to query tests having productionTests=1 when allTests=False</param>
    ''' <param name="serviceTest">Optional argument to query tests having serviceTests=1 when allTests=False</param>
    ''' <param name="pilotTest">Optional argument to query tests having pilotTests=1 when allTests=False</param>
    ''' <param name="troubleTest">Optional argument to query tests having troubleTests=1 when allTests=False</param>
    ''' <returns>False on failure; true otherwise</returns>
    ''' <remarks></remarks>
    Public Function CopySQLSpecificationsToSQL(ByVal srcServer As String, ByVal srcDatabase As String, _
                                               ByVal destServer As String, ByVal destDatabase As String, _
                                               Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing, _
                                               Optional ByVal clearMeasurements As Boolean = False, _
                                               Optional ByVal allTests As Boolean = False, Optional ByVal productionTest As Boolean = True, _
                                               Optional ByVal serviceTest As Boolean = True, Optional ByVal pilotTest As Boolean = True, Optional ByVal troubleTest As Boolean = True) As Boolean


        'Define all the measurment tables
        Dim exceptTables As IList(Of String) = New String() {"Manufacturing", "Measurements", "MACAddressList", "TestPointResults", "AssetUsed", _
                                                             "ProgramDetail", "Products", "SessionDetail", "StationList", "TesterList", _
                                                             "LibraryDetail", "FirmwareDetail", "Calibrations", _
                                                             "Assets", "MeasurementAssetJoin", "Log"}
        ' Special considerations for Board Tracking database
        ' In Board Tracking, only three tables with keys are populated automatically by SQL Activator
        ' and these tables can't be defined in exceptTables because all other tables can't be populated without
        ' these three tables.  They should not be cleared by the Clear Measurements command because they are
        ' effectively "Specifications" tables and need to be maintained INCREMENTALLY from one database to the other.
        If srcDatabase.Contains("WIP_Tracking") Then
            exceptTables = New String() {"Board", "Board History", "Product Board", "PackagingSystem", "Product", "Product Board"}
        ElseIf srcDatabase.Contains("HH_OvenMonitor") Then
            exceptTables = New String() {"Monitor_Dut", "Monitor_Dut_Corrupted_DeleteIt", "Monitor_Error_Log", "Monitor_Log", "Transition_Log"}
        End If

        Dim srcDb As New Transaction(srcServer, srcDatabase, username, password)
        Dim destDb As New Transaction(destServer, destDatabase, username, password)
        Dim tables As New DataTable

        ' TableHasIdentity comes from the destination, so identity handling follows the
        ' destination schema.
        destDb.QueryRecordFromTable(tables, "select name, OBJECTPROPERTY(id, 'TableHasIdentity') AS TableHasIdentity from sysobjects where xtype = 'U'", CommandBehavior.Default)
        If tables.Rows.Count = 0 Then
            SendError("Error occured in CopySQLSpecificationsToSQL: destination database does not contain user tables")
            Return False
        End If

        ' It might have been simpler to use the dataSet.Merge method.  However, I realized that later
        ' when I wrote this fore WIP tracking copy script.  Thus I kept the implementation.
        Dim srcTables As DataTable = New DataTable()
        Try
            srcDb.GetTableNames(srcTables)
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        End Try

        If srcTables.Rows.Count = 0 Then
            SendError("Error occured in CopySQLSpecificationsToSQL: source database does not contain user tables")
            Return False
        End If

        Dim dataSet As New DataSet

        For Each tblRow As DataRow In srcTables.Rows
            Dim tblName As String
            Dim tbl As DataTable
            Dim query As String

            'If an exception to a table type exists, handle it as such, if not handle table as normal.
            tblName = tblRow("TABLE_NAME")

            ' Always exclude the Log table from copy.  It's like measurements.
            ' We wouldn't want Log tables from different locations to be merged.
            If tblName.Equals("Log") Then
                Continue For
            End If

            ' Measurement-type tables are copied only when clearMeasurements is set, and then only
            ' as empty schema tables.
            If exceptTables.Contains(tblName) And Not clearMeasurements Then
                Continue For
            End If

            tbl = New DataTable
            Try
                If exceptTables.Contains(tblName) Then
                    ' An empty schema table is what goes to the destination for these tables.
                    query = "SELECT * FROM [" & tblName & "] WHERE NULL=NULL"
                Else
                    If allTests Then
                        'Copies all test specific tables
                        query = "SELECT * FROM [" & tblName & "]"
                    Else
                        'Only pull items from the database base on the list of tests, only copy product specific test or utility test
                        query = BuildSelectQueryBasedOnTableName(tblName, productionTest, serviceTest, pilotTest, troubleTest)
                    End If
                End If

                srcDb.QueryRecordFromTable(tbl, query, CommandBehavior.Default)
            Catch ex As Transaction.TransactionException
                SendError(ex.TransactionString & vbCrLf & ex.ToString)
                Return False
            End Try

            tbl.TableName = tblName
            dataSet.Tables.Add(tbl)
        Next

        Return destDb.RefillSQLTables(dataSet, tables, True, False, Nothing, Nothing)
    End Function

    Public Function CopyTestsSQLToSQL(ByVal srcServer As String, ByVal srcDatabase As String, ByVal destServer As String, ByVal destDatabase As String, ByVal srcModel As String, ByVal destModel As String, ByVal tests As List(Of String), ByVal station As Adapter.StationType, ByVal verbose As Boolean, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing) As Boolean
        Dim srcDb As New Transaction(srcServer, srcDatabase, username, password)
        Dim destDb As New Transaction(destServer, destDatabase, username, password)

        Try
            Return destDb.CopyTestsSQLToSQLWithTPExtensions(srcDb, srcModel, destModel, tests, station, False, verbose)
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        End Try

    End Function

    Public Sub MoveToNonTested(ByVal server As String, ByVal database As String, ByVal model As String, ByVal specs As DataTable, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing)
        Dim destDb As New Transaction(server, database, username, password)

        destDb.MoveToNonTested(model, specs)
    End Sub

    Public Sub GetDatabaseDiffs(ByVal server As String, ByVal srcDatabase As String, ByVal destDatabase As String, ByVal srcModel As String, ByVal destModel As String, ByRef tblToCopy As DataTable, ByRef tblToMoveNonTested As DataTable, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing)
        Dim srcDb As New Transaction(server, srcDatabase, username, password)
        Dim destDb As New Transaction(server, destDatabase, username, password)

        destDb.GetDatabaseDiffs(srcDb, srcModel, destModel, tblToCopy, tblToMoveNonTested)
    End Sub

    Public Function FixTestSequenceSQLToSQL(ByVal srcServer As String, ByVal srcDatabase As String, ByVal destServer As String, ByVal destDatabase As String, ByVal srcModel As String, ByVal destModel As String, ByVal productionT As Boolean, ByVal serviceT As Boolean, ByVal pilotT As Boolean, ByVal utilityT As Boolean, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing) As Boolean
        Dim srcDb As New Transaction(srcServer, srcDatabase, username, password)
        Dim destDb As New Transaction(destServer, destDatabase, username, password)

        Try
            Return destDb.FixTestSequenceSQLToSQL(srcDb, srcModel, destModel, productionT, serviceT, pilotT, utilityT)
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        End Try
    End Function

    Public Function MergeTestsSQLToSQL(ByVal srcServer As String, ByVal srcDatabase As String, _
                                       ByVal destServer As String, ByVal destDatabase As String, _
                                       ByVal srcModel As String, ByVal destModel As String, _
                                       ByVal tests As List(Of String), _
                                       ByVal importantFields As IList(Of String), _
                                       ByVal editableFields As IList(Of String), _
                                       ByVal matchFields As IList(Of String), _
                                       ByVal productionT As Boolean, ByVal serviceT As Boolean, ByVal pilotT As Boolean, ByVal utilityT As Boolean, _
                                       ByVal logFile As String, _
                                       ByVal commit As Boolean, ByVal copyOnFailure As Boolean, ByVal moveUnmatchedToNonTested As Boolean, ByRef failedTbl As DataTable, _
                                       Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing) As Boolean
        Dim srcDb As New Transaction(srcServer, srcDatabase, username, password)
        Dim destDb As New Transaction(destServer, destDatabase, username, password)

        Try
            Return destDb.MergeTests(srcDb, srcModel, destModel, tests, importantFields, editableFields, matchFields, productionT, serviceT, pilotT, utilityT, logFile, commit, copyOnFailure, moveUnmatchedToNonTested, failedTbl)
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' troubleTest selects on the UtilityTest column. Tables not listed in the Select Case get no
    ''' WHERE clause.
    ''' </summary>
    Private Function BuildSelectQueryBasedOnTableName(ByVal tbl As String, ByVal productionTest As Boolean, ByVal serviceTest As Boolean, ByVal pilotTest As Boolean, ByVal troubleTest As Boolean) As String
        Dim selectQuery As String
        Dim productionCriteria As String

        ' With no category selected there is nothing to filter on, so an empty query string is
        ' returned.
        If Not productionTest And Not serviceTest And Not pilotTest And Not troubleTest Then
            Return String.Empty
        End If

        selectQuery = "SELECT * FROM " & tbl
        productionCriteria = " WHERE "

        If productionTest Then
            productionCriteria += " ModelSpecsJoin.ProductionTest = 1 OR "
        End If

        If serviceTest Then
            productionCriteria += " ModelSpecsJoin.ServiceTest = 1  OR "
        End If

        If pilotTest Then
            productionCriteria += " ModelSpecsJoin.PilotTest = 1  OR "
        End If

        If troubleTest Then
            productionCriteria += " ModelSpecsJoin.UtilityTest = 1  OR "
        End If

        ' This strips the trailing "OR ". Example: " WHERE  ModelSpecsJoin.ProductionTest = 1 OR "
        ' becomes " WHERE  ModelSpecsJoin.ProductionTest = 1 ".
        productionCriteria = productionCriteria.Substring(0, productionCriteria.Length - 3)

        Select Case tbl
            Case "TestPoints"
                ' TestPoints is reached through TestPointSet, then Specifications, then
                ' ModelSpecsJoin, so only points of selected specs are copied.
                selectQuery &= " WHERE SetID IN (SELECT DISTINCT SetID FROM dbo.TestPointSet WHERE TestID IN(SELECT DISTINCT TestID FROM dbo.Specifications WHERE SpecsID IN(SELECT DISTINCT SpecsID FROM dbo.ModelSpecsJoin " & productionCriteria & ")))"
            Case "TestPointSet"
                selectQuery &= " WHERE TestID IN (SELECT DISTINCT TestID FROM dbo.Specifications WHERE SpecsID IN(SELECT DISTINCT SpecsID FROM dbo.ModelSpecsJoin " & productionCriteria & "))"
            Case "ExtReportDetail"
                ' ExtReportDetail rows are kept when their ID appears as an ExtReportID attribute
                ' of a selected test.
                selectQuery &= " WHERE ExtReportID IN (SELECT DISTINCT ta.TestValue FROM dbo.TestAttributes AS ta WHERE ta.TestKey = 'ExtReportID' AND ta.TestID IN (SELECT DISTINCT TestID FROM dbo.Specifications WHERE SpecsID IN (SELECT DISTINCT SpecsID FROM dbo.ModelSpecsJoin " & productionCriteria & "))) "
            Case "Tests"
                selectQuery &= " WHERE TestID IN(SELECT DISTINCT TestID FROM dbo.Specifications WHERE SpecsID IN(SELECT DISTINCT SpecsID FROM dbo.ModelSpecsJoin " & productionCriteria & "))"
            Case "TestAttributes"
                selectQuery &= " WHERE TestAttributes.TestID IN (SELECT DISTINCT TestID FROM dbo.Specifications WHERE SpecsID IN(SELECT DISTINCT SpecsID FROM dbo.ModelSpecsJoin " & productionCriteria & ")) "
            Case "TestSetupJoin"
                selectQuery &= " WHERE TestID IN(SELECT DISTINCT TestID FROM dbo.Specifications WHERE SpecsID IN(SELECT DISTINCT SpecsID FROM dbo.ModelSpecsJoin " & productionCriteria & "))"
            Case "Specifications"
                selectQuery &= " WHERE SpecsID IN(SELECT DISTINCT SpecsID FROM dbo.ModelSpecsJoin " & productionCriteria & ")"
            Case "ModelSpecsJoin"
                selectQuery &= productionCriteria
        End Select

        Return selectQuery
    End Function

#End Region

#Region "Access Methods"
    Public Function AddColumnForAccessDBIfDoesNotExist(ByVal filename As String, ByVal table As String, ByVal column As String, ByVal type As String) As Boolean
        Try
            Dim trans As New Transaction(filename)
            ' No existence check is made. If the column already exists the ALTER fails, so False
            ' covers both that case and any other failure.
            trans.DDLCommand(String.Format("ALTER TABLE {0} ADD COLUMN {1} {2}", table, column, type))
        Catch ex As Transaction.TransactionException
            GoTo ErrHandler
        End Try

        Return True

ErrHandler:
        Return False
    End Function

    Public Function AddTableForAccessDBIfDoesNotExist(ByVal filename As String, ByVal table As String, ByVal columns As String) As Boolean
        Try
            Dim trans As New Transaction(filename)

            Dim list As New DataTable
            trans.GetTableNames(list)

            For Each row As DataRow In list.Rows
                ' The comparison is case-sensitive, so a name differing only in case is not
                ' treated as existing.
                If row("TABLE_NAME").Equals(table) Then
                    Return True ' It already exists.
                End If
            Next

            ' Create new table.
            Dim dataTbl As DataTable = New DataTable()

            If (dataTbl.Rows.Count = 0) Then
                trans.DDLCommand("CREATE TABLE " + table + "(" + columns + ")")
            End If

            Return True
        Catch ex As Exception
        End Try

        Return False
    End Function

    Public Function CreateAccessDBFromDataset(ByVal dbSchema As DataSet, ByVal filename As String) As Boolean
        If System.IO.File.Exists(filename) Then
            SendError("Please specify another filename since it already exists:" + vbCrLf +
                      filename)
            Return False
        End If

        Dim cat As ADOX.Catalog = New ADOX.Catalog()

        Try
            ' The Jet provider creates an empty .mdb file. Its connection is closed and the COM
            ' object released before the file is reopened through Transaction below.
            cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + filename)

            CType(cat.ActiveConnection, ADODB.Connection).Close()
        Catch ex As Exception
            SendError(ex.ToString)
            Return False
        Finally
            ' ReleaseComObject drops the runtime wrapper's hold at once instead of waiting for a
            ' collection. A catalog that is not a COM object has no wrapper to release.
            If Runtime.InteropServices.Marshal.IsComObject(cat) Then Runtime.InteropServices.Marshal.ReleaseComObject(cat)
            cat = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try

        Dim trans As New Transaction(filename)

        Return CreateDBFromDataSet(dbSchema, trans)
    End Function

    ''' <summary>
    ''' Create Access database from give dataset which contains tables and relations. 
    ''' </summary>
    ''' <param name="dbSchema">The dataset which contains tables to create table and relations to add foreign key constraints.</param>
    ''' <param name="trans">Use transaction and link the file to transaction before calling this function.</param>
    ''' <returns>false on failure to create table. true if tables and relations are created.</returns>
    ''' <remarks></remarks>
    Private Function CreateDBFromDataSet(ByVal dbSchema As DataSet, ByRef trans As Transaction, Optional ByVal indexes As DataTable = Nothing) As Boolean
        Try
            ' CREATE TABLES
            Dim sQuery As String = Nothing
            Dim sErr As String = Nothing
            For Each dbTable As DataTable In dbSchema.Tables
                ' We only allow one primary key to be created per table per current Sql definitions
                ' in reality, there may be more than one column in the primary key
                Dim sKeyType As String = ""
                If Not IsNothing(indexes) Then
                    ' The key type comes from the first primary key row of the table. Tables with
                    ' no such row get no type keyword.
                    Dim keyRows() As DataRow = indexes.Select("TableName='" & dbTable.TableName & "' and is_primary_key")
                    ' somtimes we get asked to make a DB from a dataset which didnt come from Sql
                    If keyRows.Length > 0 Then
                        sKeyType = keyRows(0)("type_desc")
                    End If
                End If

                ' Make the definition and create the table
                If Not MakeTableDefinitionString(dbTable, sQuery, trans.Type, sKeyType, sErr) Then
                    SendError("Failed to create definition for '" & dbTable.TableName & "'" & vbCrLf & sErr)
                    Return False
                End If

                trans.DDLCommand(sQuery)

            Next ' each table

            ' CREATE RELATIONS
            Dim sTempQuery As String
            ' Relations are added only after every table has been created, so a foreign key can
            ' refer to any table in the set.
            For Each dbRelation As DataRelation In dbSchema.Relations
                For Each newParentColumn As DataColumn In dbRelation.ParentColumns
                    For Each newChildColumn As DataColumn In dbRelation.ChildColumns
                        sTempQuery = "ALTER TABLE [" & dbRelation.ChildTable.TableName & "] ADD Foreign Key(" & newChildColumn.ColumnName & ") REFERENCES [" & dbRelation.ParentTable.TableName & "](" & newParentColumn.ColumnName & ")"
                        sQuery = sTempQuery
                        trans.DDLCommand(sQuery)
                    Next
                Next
            Next
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        Finally
            ' trans is ByRef, so the caller's reference is cleared as well. The forced collection
            ' runs finalizers of the dropped objects before returning.
            trans = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
        Return True
    End Function


    Public Function CreateLinkedResultDatabase(ByVal source As String, ByRef ds As DataSet, ByVal specTables As IList(Of String), ByVal resultTables As IList(Of String)) As Boolean
        Dim trans As New Transaction(source)

        ' A results file has the same name as specifications, but with the word Specifications missing
        Dim destAccessFilePath As String = source.Replace("_Specifications.mdb", ".mdb")

        ' Because this is occuring after a build, this file should not exist
        If Not System.IO.File.Exists(destAccessFilePath) Then
            ' First, create an empty database (CreateAccessDBFromDataSet will reject if its not empty)
            If Not CreateAccessDBFromDataset(ds, destAccessFilePath) Then
                Return False
            End If
        End If

        Dim accessCon As New ADODB.Connection
        Dim accessCat As New ADOX.Catalog
        accessCon.Provider = "Microsoft.Jet.OLEDB.4.0"
        accessCon.Open(destAccessFilePath)
        accessCat.ActiveConnection = accessCon

        Try
            ' We need to remove empty results tables, and empty specs tables before we resynchronize and add a link to the Specification table in the destination MDB
            ' Otherwise the table will come over TOTALLY Empty, (with all its column information lost)
            For Each table As String In resultTables
                ' trans is still bound to the source file here, so result tables are dropped from
                ' the specifications side.
                trans.DDLCommand("DROP TABLE " & table)
            Next

            ' new transaction (that will lock the table)
            trans = New Transaction(destAccessFilePath)

            For Each table As String In specTables
                ' get rid of the specifications table
                trans.DDLCommand("DROP TABLE " & table)

                ' Link the specifications table to the newly created result MDB
                Dim destTable As New ADOX.Table()
                destTable.Name = table            ' < each table has the same name in the specifications and results file 
                ' ParentCatalog must be set before the Jet provider properties below can be read
                ' or written.
                destTable.ParentCatalog = accessCat

                ' Its very important to have both options set to ensure it doesnt claim a blank (column defined) table is inwritable even though we believe we have Read/Write access
                destTable.Properties("Jet OLEDB:Create Link").Value = True
                destTable.Properties("Jet OLEDB:Link Datasource").Value = source
                destTable.Properties("Jet OLEDB:Remote Table Name").Value = table

                accessCat.Tables.Append(destTable)
            Next

            CType(accessCat.ActiveConnection, ADODB.Connection).Close()
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        Finally
            If Runtime.InteropServices.Marshal.IsComObject(accessCat) Then Runtime.InteropServices.Marshal.ReleaseComObject(accessCat)
            accessCat = Nothing
            ' 1 is the ADO open state.
            If accessCon.State = 1 Then ' Open state
                accessCon.Close()
            End If
            accessCon = Nothing

            ' This will release the File on the Specifications side of the Linked DB.
            trans = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
        Return True
    End Function

    Public Function ConvertSQLDatabaseToAccess(ByVal server As String, ByVal database As String, ByVal destFilename As String) As Boolean
        Dim trans As New Transaction(server, database, Nothing, Nothing)
        Dim tables As New DataTable
        Dim dbSchema As New DataSet
        Dim query As String = ""

        ' This is checked before any database work, so an existing file is never touched.
        If IO.File.Exists(destFilename) Then
            SendError("Filename already exists. Specify another one." + vbCrLf + destFilename)
            Return False
        End If

        Try
            trans.GetTableNames(tables)
            If tables.Rows.Count = 0 Then
                Return False
            End If

            For Each tbl As DataRow In tables.Rows
                ' Schema only, as in CreateSQLDatabaseFromAnotherSQL. Names here are not
                ' bracketed.
                query = "SELECT * FROM " & tbl("TABLE_NAME") & " WHERE NULL=NULL"
                Dim schema As New DataTable
                trans.QueryRecordFromTable(schema, query, CommandBehavior.KeyInfo)
                dbSchema.Tables.Add(schema)
            Next
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            trans = Nothing
            Return False
        End Try

        If tables.Rows.Count <> dbSchema.Tables.Count Then
            SendError("Some tables could not be added to the schema dataset")
            Return False
        End If

        query = "SELECT tblAll.table_name AS PrimaryKeyTableName, " & _
                "tblAll.column_name AS PrimaryKeyTableColumn," & _
                "tblFK.table_name AS ForeignKeyTableName, " & _
                "tblFK.column_name AS ForeignKeyTableColumn " & _
                "FROM information_schema.constraint_column_usage tblAll " & _
                "INNER JOIN information_schema.referential_constraints tblAllFK " & _
                "ON tblAllFK.unique_constraint_name = tblAll.constraint_name " & _
                "INNER JOIN information_schema.constraint_column_usage tblFK " & _
                "ON tblAllFK.constraint_name=tblFK.constraint_name"
        Dim TableRelationships As New DataTable
        Try
            trans.QueryRecordFromTable(TableRelationships, query, CommandBehavior.KeyInfo)
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        Finally
            trans = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try

        If TableRelationships.Rows.Count > 0 Then
            For Each row As DataRow In TableRelationships.Rows
                dbSchema.Relations.Add(dbSchema.Tables(row("PrimaryKeyTableName")).Columns(row("PrimaryKeyTableColumn")), dbSchema.Tables(row("ForeignKeyTableName")).Columns(row("ForeignKeyTableColumn")))
            Next
        End If

        Return CreateAccessDBFromDataset(dbSchema, destFilename)
    End Function

    Public Function ConvertAccessDatabaseToAccess(ByVal sourceFilename As String, ByVal destFilename As String) As Boolean
        Dim trans As New Transaction(sourceFilename)
        Dim tables As New DataTable
        Dim query As String = ""

        If IO.File.Exists(destFilename) Then
            SendError("Filename already exists. Specify another one." + vbCrLf + destFilename)
            Return False
        End If

        Try
            trans.GetTableNames(tables)
            If tables.Rows.Count = 0 Then
                SendError("No tables in the source database: " + sourceFilename)
                Return False
            End If

        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            trans = Nothing
            Return False
        End Try

        Dim schemaDS As New DataSet
        ' An empty DataSet creates an empty .mdb that the SELECT INTO statements below fill.
        If Not CreateAccessDBFromDataset(schemaDS, destFilename) Then
            Return False
        End If

        Dim cn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + destFilename)
        Try
            cn.Open()
        Catch ex As OleDbException
            SendError(ex.ToString)
            Return False
        End Try

        Dim cmd As New OleDbCommand
        cmd.Connection = cn

        Try
            For Each requiredTable As String In RequiredTables
                ' Jet's IN clause reads straight from the source file. RequiredTables are copied
                ' with their data, and a missing table ends the method with the new file left in
                ' place.
                cmd.CommandText = "SELECT * INTO [" & requiredTable & "] FROM [" & requiredTable & "] IN """ & sourceFilename & """"
                cmd.ExecuteNonQuery()
            Next

            For Each tbl As DataRow In tables.Rows
                Dim tblName As String = tbl("TABLE_NAME")

                If Not RequiredTables.Contains(tblName) Then
                    ' Other tables are created empty, because NULL=NULL selects no rows.
                    cmd.CommandText = "SELECT * INTO [" & tblName & "] FROM [" & tblName & "] IN """ & sourceFilename & """ WHERE NULL=NULL"
                    cmd.ExecuteNonQuery()
                End If

                Dim schema As New DataTable
                query = "SELECT * FROM " & tblName & " WHERE NULL=NULL"

                ' SELECT INTO does not carry primary keys, so they are read from the source schema
                ' and added afterwards, one ALTER with all the key columns.
                If trans.QueryRecordFromTable(schema, query, CommandBehavior.KeyInfo) = 0 Then
                    Dim keyColumns As String = String.Empty
                    For Each ColumnName As DataColumn In schema.PrimaryKey
                        keyColumns += ColumnName.ColumnName & ","
                    Next
                    If keyColumns <> String.Empty Then
                        cmd.CommandText = "ALTER TABLE " & tblName & " ADD PRIMARY KEY (" & keyColumns.TrimEnd(",") & ")"
                        cmd.ExecuteNonQuery()
                    End If
                End If
            Next
        Catch ex As OleDbException
            SendError(ex.ToString)
            Return False
        Finally
            If (cn.State = ConnectionState.Open) Then
                cn.Close()
            End If
            cmd = Nothing
            cn = Nothing
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Copy specifications tables from a SQL database into an MDB
    ''' </summary>
    ''' <param name="server">Name of SQL server location</param>
    ''' <param name="database">Source SQL database</param>
    ''' <param name="destFilename">Destination MDB file</param>
    ''' <returns>False on failure; true otherwise.</returns>
    ''' <remarks></remarks>
    Friend Function CopySQLSpecificationsToLocal(ByVal server As String, ByVal database As String, ByVal destFilename As String) As Boolean
        Dim cn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + destFilename)
        Try
            cn.Open()
        Catch ex As OleDbException
            SendError(ex.ToString)
            Return False
        End Try

        Dim cmd As New OleDbCommand
        cmd.Connection = cn

        Try
            ' Tables inserted before a failure keep their rows.
            For Each requiredTable As String In RequiredTables
                ' Jet reads SQL Server through ODBC with Trusted_Connection, so only Windows
                ' authentication is used. The destination tables must already exist for INSERT
                ' INTO.
                cmd.CommandText = "INSERT INTO [" & requiredTable & "] SELECT * FROM [" & requiredTable & "] IN '' [ODBC;Driver={SQL Server};Server=" & server & ";Database=" & database & ";Trusted_Connection=True];"
                cmd.ExecuteNonQuery()
            Next
        Catch ex As OleDbException
            SendError(ex.ToString)
            Return False
        Finally
            If (cn.State = ConnectionState.Open) Then
                cn.Close()
            End If
            cmd = Nothing
            cn = Nothing
        End Try

        Return True
    End Function

#End Region

#End Region

#Region "Private Methods"

#Region "Common Methods"

    ' Converts a SQL table to an Access table
    Private Function MakeTableDefinitionString(ByVal table As DataTable, ByRef definition As String, ByVal transType As Transaction.TransactionType, Optional ByVal primaryKeyType As String = "", Optional ByRef errorMessage As String = Nothing, Optional ByVal sqlSchemaName As String = "dbo") As Boolean
        Dim definitionStart As String = Nothing
        Dim primKeyFieldsString As String = Nothing

        definition = Nothing
        ' In VB, comparing a string with = Nothing is also true for an empty string, so blank
        ' names are rejected too.
        If table.TableName = Nothing Then
            errorMessage = "Table name is blank"
            Return False
        End If

        ' Get name of table
        Dim fullName As String
        If (transType = Transaction.TransactionType.SQL) Then
            fullName = sqlSchemaName + ".[" + table.TableName + "]"
        Else
            fullName = table.TableName
        End If

        ' Initiate the table definiton
        definitionStart = "CREATE TABLE " & fullName & "("

        ' Start with column definitions
        For Each dbColumn As DataColumn In table.Columns
            ' = Nothing also matches an empty column name here.
            If (dbColumn.ColumnName = Nothing) Then
                errorMessage = "Column " & dbColumn.Ordinal & " is blank"
                Return False
            End If

            definitionStart += "[" & dbColumn.ColumnName & "] "
            If transType = Transaction.TransactionType.SQL Then
                ' If this is a table that is going to be maintained by SQL
                If dbColumn.AutoIncrement = True Then
                    ' Maintained
                    If dbColumn.DataType Is GetType(Long) Then
                        definitionStart += "bigint "
                    Else
                        definitionStart += "int "
                    End If
                    definitionStart += "IDENTITY(1,1)"
                ElseIf (dbColumn.DataType Is GetType(String)) Then
                    ' Lengths of 8000 or more become varchar(MAX). Shorter ones keep the exact
                    ' MaxLength.
                    If dbColumn.MaxLength >= 8000 Then
                        definitionStart += "varchar(MAX)"
                    Else
                        definitionStart += "varchar(" & dbColumn.MaxLength & ")"
                    End If
                ElseIf (dbColumn.DataType Is GetType(Byte)) Then
                    definitionStart += "tinyint"
                ElseIf (dbColumn.DataType Is GetType(Long)) Then
                    definitionStart += "bigint"
                ElseIf (dbColumn.DataType Is GetType(Integer)) Then
                    definitionStart += "int"
                ElseIf (dbColumn.DataType Is GetType(Single) Or (dbColumn.DataType Is GetType(Double))) Then
                    definitionStart += "float"
                ElseIf (dbColumn.DataType Is GetType(Boolean)) Then
                    definitionStart += "bit"
                ElseIf (dbColumn.DataType Is GetType(DateTime)) Then
                    definitionStart += "datetime"
                ElseIf (dbColumn.DataType Is GetType(Byte())) Then
                    definitionStart += "varbinary(MAX)"
                ElseIf (dbColumn.DataType Is GetType(Short)) Then
                    definitionStart += "smallint"
                Else
                    errorMessage = "Column " & dbColumn.Ordinal & " has invalid datatype '" & dbColumn.DataType.ToString & "'"
                    Return False
                End If
            ElseIf transType = Transaction.TransactionType.MSAccess Then
                ' Any auto-increment column becomes counter, whatever its .NET type.
                If dbColumn.AutoIncrement = True Then
                    definitionStart += "counter"
                ElseIf (dbColumn.DataType Is GetType(String)) Then
                    ' Lengths above 255 become longtext, which is the Jet memo type. Otherwise
                    ' text keeps the column's MaxLength.
                    If dbColumn.MaxLength > 255 Then
                        definitionStart += "longtext"
                    Else
                        definitionStart += "text(" & dbColumn.MaxLength & ")"
                    End If
                ElseIf (dbColumn.DataType Is GetType(Byte)) Then
                    definitionStart += "byte"
                ElseIf (dbColumn.DataType Is GetType(Integer)) Then
                    ' The Access branch has no case for Long or Short, so such non-auto-increment
                    ' columns fail with the invalid datatype message.
                    definitionStart += "long"
                ElseIf (dbColumn.DataType Is GetType(Single) Or (dbColumn.DataType Is GetType(Double))) Then
                    definitionStart += "double"
                ElseIf (dbColumn.DataType Is GetType(Boolean)) Then
                    definitionStart += "bit"
                ElseIf (dbColumn.DataType Is GetType(DateTime)) Then
                    definitionStart += "datetime"
                ElseIf (dbColumn.DataType Is GetType(Byte())) Then
                    definitionStart += "oleobject"
                Else
                    errorMessage = "Column " & dbColumn.Ordinal & " has invalid datatype '" & dbColumn.DataType.ToString & "'"
                    Return False
                End If
            Else
                errorMessage = "Invalid transaction type '" & transType.ToString & "' specified"
                Return False
            End If

            If dbColumn.AllowDBNull = False Then
                definitionStart += " NOT NULL"
            End If

            definitionStart += ","
        Next

        ' Add the primary key field(s) to the table definition
        primKeyFieldsString = String.Empty

        For Each parentColumn As DataColumn In table.PrimaryKey
            ' Caption falls back to ColumnName when no caption was set.
            primKeyFieldsString += "[" & parentColumn.Caption & "],"
        Next

        If Not primKeyFieldsString.Equals(String.Empty) Then
            ' Remove the last trailing comma
            primKeyFieldsString = primKeyFieldsString.Remove(primKeyFieldsString.Length - 1)

            ' Add the primary key field(s) to the table definition
            definitionStart += "PRIMARY KEY " & primaryKeyType & " (" & primKeyFieldsString & "),"
        End If


        ' Remove the last trailing comma
        definitionStart = definitionStart.Remove(definitionStart.Length - 1)

        ' Finish the table creation command
        definition = definitionStart & ")"
        Return True
    End Function

    Private Sub SendError(ByVal message As String)
        ' Raising with no handlers attached is a no-op.
        RaiseEvent BuilderError(message)
    End Sub
#End Region

#End Region

End Class
