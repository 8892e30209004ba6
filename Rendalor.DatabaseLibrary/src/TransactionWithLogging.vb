Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' Generate a transaction with logging functionality,
''' which can be used to retrieve and push data to a specific database
''' </summary>
''' <remarks></remarks>
Public Class TransactionWithLogging
    Inherits Rendalor.DatabaseLibrary.Transaction
    Private _dbHasLogTable As Boolean
    Sub New(ByVal server As String, ByVal databaseName As String, Optional ByVal username As String = Nothing,
            Optional ByVal password As String = Nothing)
        MyBase.New(server, databaseName, username, password)
        Dim testtable As New DataTable
        ' Determine if the db contains a Log table
        Me.GetSchemaForTable(testtable, LOGTABLENAME)
        If testtable.Rows.Count = 0 Then
            _dbHasLogTable = False
        Else
            _dbHasLogTable = True
        End If
    End Sub
    ''' <summary>
    ''' This table will provide a list of specific tables for which updates should be logged.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function SpecificationTables() As IList(Of String)
        ' Tables needing to be logged
        Return New String() {"ModelSpecsJoin", "Models", "Specifications", "TestSetupJoin", "TestPointSet", "Tests", "ExtReportDetail", "TestGroup", "TestListModifiers", "TestFlow", "TestResultType", "TestPoints", "TestPointSetExtension", "TestPointsExtension", "TestLibraries", "TestSetup", "ModelSpecsFilter", "ServiceTestGroup", "TestAttributes", "AssetGroups", "Reports"}
    End Function

    Private Function CanLogUpdates(ByVal tablename As String) As Boolean
        ' if there is no log table the we can not log the updates.
        If Not _dbHasLogTable Then
            Return False
        End If
        If Not SpecificationTables.Contains(tablename) Then
            Return False
        End If
        Return True
    End Function

    Private Function ExecuteQueryAndLogUpdates(ByRef table As DataTable, ByVal query As String,
                                               ByVal tablename As String) As Boolean
        Dim tx As SqlTransaction
        Dim cmd As DbCommand
        Dim cxn As DbConnection = Nothing
        cmd = Nothing
        Try
            Connect(cxn, cmd)
            tx = cxn.BeginTransaction()
            cmd.Transaction = tx
            cmd.Connection = cxn
            cmd.CommandText = query
            ExecuteDBCommand(cmd, table)
            If _dbHasLogTable Then
                ' Determine the command to log the changes
                cmd.CommandText = PutTogetherLogQuery(cmd, table, query, tablename)
                cmd.ExecuteNonQuery()
            End If
            tx.Commit()
            Return True
        Catch ex As Exception
            If tx IsNot Nothing Then
                tx.Rollback()
            End If
            Return False
        Finally
            Me.Disconnect(cxn)
        End Try
    End Function
    Private Sub SetLogParameter(ByVal cmd As DbCommand, ByVal name As String, ByVal value As String)
        If cmd.Parameters.Contains(name) Then
            cmd.Parameters.RemoveAt(name)
        End If
        Dim param As DbParameter = cmd.CreateParameter()
        param.ParameterName = name
        param.Value = value
        cmd.Parameters.Add(param)
    End Sub
    Private Function PutTogetherLogQuery(ByVal cmd As DbCommand, ByVal table As DataTable, ByVal query As String, ByVal tablename As String) As String
        Dim dset As DataSet
        Dim ExecutingAssembly As String
        Dim LogQuery As String
        Dim isExecutingAssembly As Boolean
        Dim currentAssembly As String
        Dim writer As StringWriter
        Dim currStackTrace As StackTrace
        Dim assyCurr As Assembly
        Dim assyName As String
        Dim assyVer As String
        Dim assyMethod As String
        Dim currFrame As StackFrame

        ' convert DataTable to XML, putting that in the log's QueryOutput column
        ' First add the table into a dataset
        dset = New DataSet
        dset.Tables.Add(table)
        ' Next change the dataset into an xml through a stringwriter
        writer = New StringWriter
        dset.WriteXml(writer)
        currStackTrace = New StackTrace
        ' This section is to check to see if the frame is from the assembly.  This prevent some other
        ' DLL executing the call
        ExecutingAssembly = Assembly.GetEntryAssembly().GetName().Name
        ' Default value
        currentAssembly = ExecutingAssembly
        isExecutingAssembly = False
        ' Loop through the stack trace until we find the first frame from the executing assembly
        For Each currFrame In currStackTrace.GetFrames
            ' Get the assembly of the currently executing block of code
            assyCurr = currFrame.GetMethod.DeclaringType.Assembly
            ' Get name and version number of the currently executing assembly
            assyName = assyCurr.GetName().Name
            assyVer = assyCurr.GetName().Version.ToString()
            assyMethod = currFrame.GetMethod.Name
            ' Check if we are in the assembly that initiated this program's execution
            If assyName.Equals(ExecutingAssembly) Then
                currentAssembly = assyName + " " + assyVer + " " + assyMethod
                isExecutingAssembly = True
                Exit For
            End If
        Next
        ' Assemble the log query based on assembly and dataset XML.  
        SetLogParameter(cmd, "@LogUserName", Environment.UserName)
        SetLogParameter(cmd, "@LogAppName", currentAssembly)
        SetLogParameter(cmd, "@LogQuery", query)
        SetLogParameter(cmd, "@LogTableName", tablename)
        SetLogParameter(cmd, "@LogQueryOutput", writer.ToString)
        LogQuery = "INSERT INTO Log ( UserName, AppName, Query, QueryDate, TableName, QueryOutput  ) " + "VALUES (@LogUserName, @LogAppName, @LogQuery, GETDATE(), @LogTableName, @LogQueryOutput)"
        Return LogQuery
    End Function
    ''' <summary>
    ''' Insert one record to the table: tableName; the field values is fieldValues, and the field names is fieldNames, combined with SQL language
    ''' </summary>
    ''' <param name="tableName"></param>
    ''' <param name="fieldNames"></param>
    ''' <param name="fieldValues"></param>
    ''' <returns>1 if the insertion succeeds, 0 if it fails</returns>
    ''' <remarks></remarks>
    Public Overrides Function InsertRecordToTable(ByVal tableName As String, ByVal fieldNames As String,
                                       ByVal fieldValues As String) As Integer
        If Not CanLogUpdates(tableName) Then
            Return MyBase.InsertRecordToTable(tableName, fieldNames, fieldValues)
        End If
        Dim sqlCommandStr = "INSERT INTO " + tableName + " (" + fieldNames +
                            ") OUTPUT Inserted.* VALUES (" + fieldValues + ")"

        Dim table As New DataTable
        If ExecuteQueryAndLogUpdates(table, sqlCommandStr, tableName) Then
            Return table.Rows.Count
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Insert one record to the table TableName, the field values and field names get from the input data table
    ''' </summary>
    ''' <param name="table"></param>
    ''' <param name="tableName"></param>
    ''' <returns>Return 1 if the insertion succeeds, 0 if it fails</returns>
    ''' <remarks></remarks>
    Public Overrides Function InsertRecordToTable(ByVal table As DataTable, ByVal tableName As String) As Integer
        If Not CanLogUpdates(tableName) Then
            Return MyBase.InsertRecordToTable(table, tableName)
        End If
        Dim date_mdy As Date
        Dim result As New DataTable
        If table.Rows.Count = 0 Or table.Columns.Count = 0 Then
            Return 0
        End If
        Dim test_name As String = "SELECT * FROM " + tableName + " WHERE NULL=NULL"

        Me.QueryRecordFromTable(result, test_name, CommandBehavior.KeyInfo)

        ' Get begin with the insert command.  Note on SQL Server Compact 3.5, only one row of data can be inserted at a time,
        ' using INSERT INTO... VALUES...)
        ' SSCE doesn't cope with SELECT without a FROM, and it's May 2019 and SSCE 4.0 is not 100% with Microsoft
        ' on the MS roadmap.
        Dim insertCommands As String = Nothing
        Dim cnt As Integer
        Dim dc As Integer  ' column number loop iterator
        Dim field_created As String
        Dim value_created As String
        Dim tx As SqlTransaction
        Dim cmd As DbCommand
        Dim cxn As DbConnection = Nothing
        cmd = Nothing
        Try
            Connect(cxn, cmd)
            tx = cxn.BeginTransaction()
            cmd.Transaction = tx
            If Not cmd Is Nothing AndAlso cmd.Parameters.Count > 0 Then
                cmd.Parameters.Clear()
            End If
            For Each rowInstance As DataRow In table.Rows
                field_created = ""
                value_created = ""
                For dc = 0 To table.Columns.Count - 1
                    If result.Columns(table.Columns(dc).ColumnName).AutoIncrement Then
                        Continue For
                    End If
                    field_created = field_created + table.Columns(dc).ColumnName + ","
                    If TypeOf (rowInstance(dc)) Is DBNull Then
                        value_created &= "NULL,"
                    ElseIf TypeOf (rowInstance(dc)) Is String Then
                        Dim str1 As String = CType(rowInstance(dc), String)
                        str1 = str1.Replace("'", "''")
                        value_created = value_created + "'" + str1 + "'" + ","
                    ElseIf TypeOf (rowInstance(dc)) Is Boolean Then
                        If CType(rowInstance(dc), Boolean) Then
                            value_created &= "1,"
                        Else
                            value_created &= "0,"
                        End If
                    ElseIf TypeOf (rowInstance(dc)) Is DateTime Then
                        date_mdy = CType(rowInstance(dc), Date)
                        value_created = value_created + "'" + ConvertDateToStringNonRegional(date_mdy) + "',"
                    ElseIf TypeOf (rowInstance(dc)) Is Array Then
                        ' form parameterized query for BCP
                        ' First build up the parameter and add it to the query string
                        value_created = value_created + "@Image" & cnt & "_" & dc & ","
                        Dim paramImage As DbParameter
                        ' generate and add the paramater to the query
                        paramImage = New SqlParameter("@Image" & cnt & "_" & dc, SqlDbType.Image, rowInstance(dc).Length)
                        paramImage.Value = rowInstance(dc)
                        cmd.Parameters.Add(paramImage)
                    Else
                        value_created &= Convert.ToString(rowInstance(dc), System.Globalization.CultureInfo.InvariantCulture) & ","
                    End If

                Next
                field_created = field_created.Remove(field_created.Length - 1)
                value_created = value_created.Remove(value_created.Length - 1)
                If insertCommands = Nothing Then
                    insertCommands = "INSERT INTO " + tableName + " (" + field_created + ") OUTPUT INSERTED.* SELECT " +
                                     value_created
                Else
                    insertCommands = insertCommands + " UNION ALL SELECT " + value_created
                End If
                cnt += 1
            Next

            test_name = insertCommands
            cmd.Connection = cxn
            cmd.CommandText = insertCommands

            Dim outputTable As New DataTable
            ExecuteDBCommand(cmd, outputTable)

            cnt = outputTable.Rows.Count
            If _dbHasLogTable Then
                cmd.CommandText = PutTogetherLogQuery(cmd, outputTable, insertCommands, tableName)
                cmd.ExecuteNonQuery()

            End If
            tx.Commit()
        Catch ex As Exception
            If tx IsNot Nothing Then
                tx.Rollback()
            End If
            cnt = 0
        Finally
            Me.Disconnect(cxn)
        End Try
        Return cnt
    End Function

    ''' <summary>
    ''' Update the value of certain field of record
    ''' </summary>
    ''' <param name="tableName"></param>
    ''' <param name="setValues">The field values that needs to be updated are included in setValues</param>
    ''' <param name="conditions">The conditions which the records need to meet</param>
    ''' <returns>The number of records which are modified</returns>
    ''' <remarks></remarks>
    Public Overrides Function UpdateRecordInTable(ByVal tableName As String, ByVal setValues As String,
                                                  ByVal conditions As String) As Integer
        If Not CanLogUpdates(tableName) Then
            Return MyBase.UpdateRecordInTable(tableName, setValues, conditions)
        End If

        Dim update_sequence As Boolean = True
        For Each update_subtext As String In setValues.Split(New Char() {","c})
            If Not update_subtext.Contains("Sequence") Then
                update_sequence = False
            End If
        Next
        ' Note that the update command isn't logged if only the "Sequence" column was updated.
        ' This is because that update command only takes place as a part of a sequence number bump.
        ' Other update commands should be logged.
        If update_sequence Then
            Return MyBase.UpdateRecordInTable(tableName, setValues, conditions)
        End If

        Dim sqlCommand As String
        Dim numRowsUpdated As Integer

        sqlCommand = "UPDATE " + tableName + " SET " + setValues + " OUTPUT DELETED.*, INSERTED.* WHERE " + conditions
        Dim table As New DataTable
        If ExecuteQueryAndLogUpdates(table, sqlCommand, tableName) Then
            numRowsUpdated = table.Rows.Count
        Else
            numRowsUpdated = 0
        End If

        Return numRowsUpdated
    End Function

    ''' <summary>
    ''' This will execute a DDL command on the specified database
    ''' </summary>
    ''' <param name="ddl">This is an SQL DDL command to be executed</param>
    ''' <returns>Return 1 if the DDL execution succeeds, 0 if it fails</returns>
    ''' <remarks></remarks>
    Friend Overrides Function DDLCommand(ByVal ddl As String) As Integer
        ' see if the DDL we are execute is just a delete statement from a table that has logging
        Dim command As String = ddl.Trim
        Dim commandtokens() As String = command.Split(New Char() {" "c})
        If commandtokens.Length > 2 AndAlso commandtokens(0).ToUpper.Equals("DELETE") AndAlso commandtokens(1).ToUpper.Equals("FROM") AndAlso
            CanLogUpdates(commandtokens(2)) Then
            Dim tablename As String = commandtokens(2)
            commandtokens(2) = commandtokens(2) + " OUTPUT DELETED.*"
            ddl = String.Join(" ", commandtokens)
            Dim table As New DataTable
            If ExecuteQueryAndLogUpdates(table, ddl, tablename) Then
                Return 1
            Else
                Return 0
            End If
        Else
            Return MyBase.DDLCommand(ddl)
        End If
    End Function
    ''' <summary>
    ''' This function will insert the content inside certain DataTable to certain table: TestPointSet,TestPoints, TestPointSetExtension and
    ''' TestPointsExtension; Inherited From Class Transaction
    ''' The table is dropped before the information is inserted in when the versions are altered
    ''' The data tables includes the data:
    ''' tblTPSet: store the test point set information
    ''' tblTP: store the test point information
    ''' tblTPSetExt: store the table point set extension information
    ''' tblTPExt: store the table point extension information
    ''' </summary>
    ''' <param name="tblTPSet"></param>
    ''' <param name="tblTP"></param>
    ''' <param name="tblTPSetExt"></param>
    ''' <param name="tblTPExt"></param>
    ''' <returns>Return True if the insertion operation completes successfully; the insertion operation needs to drop the old
    ''' test group version and insert the new test group version into database. If the two calls can not be completed successfully,
    ''' return False</returns>
    ''' <remarks></remarks>
    Public Overrides Function InsertTestPointsAndExtensions(ByRef tblTPSet As DataTable, ByRef tblTP As DataTable, ByRef tblTPSetExt As DataTable, ByRef tblTPExt As DataTable) As Boolean
        Dim cmdLog = "Select * from TestPointSet where TestID = " & tblTPSet.Rows(0).Item("TestID").ToString

        Dim beforeTPSet As New DataTable
        QueryRecordFromTable(beforeTPSet, cmdLog)

        ' Insert the data
        Dim result As Boolean = MyBase.InsertTestPointsAndExtensions(tblTPSet, tblTP, tblTPSetExt, tblTPExt)

        If result And _dbHasLogTable Then

            Dim afterPTSet As New DataTable
            QueryRecordFromTable(afterPTSet, cmdLog)
            ' This will add logging if there are any.
            If afterPTSet.rows.count > 0 Then
                beforeTPSet.Rows.Add(afterPTSet.rows(0).ItemArray)
            End If
            Dim logCmd As DbCommand = Nothing
            Dim logCxn As DbConnection = Nothing
            Try
                Connect(logCxn, logCmd)
                If logCmd.Parameters.Count > 0 Then
                    logCmd.Parameters.Clear()
                End If
                logCmd.Connection = logCxn
                logCmd.CommandText = PutTogetherLogQuery(logCmd, beforeTPSet, "TestPointsAndExtensions TestID=" & tblTPSet.Rows(0).Item("TestID").ToString, "TestPointSet")
                logCmd.ExecuteNonQuery()
            Catch ex As Exception
            Finally
                Me.Disconnect(logCxn)
            End Try
        End If
        Return result
    End Function


End Class
