Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading

Partial Public Class Transaction

#Region "Attributes"

    Private transType As TransactionType

    Private source As String

    Private dbName As String

    Private user As String

    Private pass As String

    Public Const LOGTABLENAME As String = "Log"

    Private statusWindow As StatusWin

#End Region


#Region "Properties"

    Public ReadOnly Property DataSource As String
        Get
            Return source
        End Get
    End Property

    Public ReadOnly Property DatabaseName As String
        Get
            Return dbName
        End Get
    End Property

    Public ReadOnly Property Type As TransactionType
        Get
            Return transType
        End Get
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Constructor for the Access database usage
    ''' </summary>
    ''' <param name="filename">Database file name</param>
    Public Sub New(filename As String)
        transType = TransactionType.MSAccess
        If Not File.Exists(filename) Then
            Throw New FileNotFoundException("Failed to construct Transaction object.", filename)
        End If

        source = filename
    End Sub

    ''' <summary>
    ''' Constructor for the SQL database usage
    ''' </summary>
    ''' <param name="server">Name of the server</param>
    ''' <param name="databaseName">Name of the database</param>
    ''' <param name="username">(Optional) User name</param>
    ''' <param name="password">(Optional) Password</param>
    Public Sub New(server As String, databaseName As String, Optional username As String = Nothing, Optional password As String = Nothing)
        transType = TransactionType.SQL
        source = server
        dbName = databaseName
        user = username
        pass = password
    End Sub

    Public Sub New(trans As Transaction)
        transType = trans.transType
        source = trans.source

        If transType = TransactionType.MSAccess Then
            If Not File.Exists(source) Then
                Throw New FileNotFoundException("Failed to construct Transaction object.", source)
            End If
        ElseIf transType = TransactionType.SQL Then
            dbName = trans.dbName
            user = trans.user
            pass = trans.pass
        Else
            Throw New ArgumentException("Invalid Transaction Type: " & transType, "trans")
        End If
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Connect to a specific database if it exists.
    ''' </summary>
    Protected Sub Connect(ByRef conn As DbConnection, ByRef command As DbCommand)

        Dim connectionString As String

        If transType = TransactionType.MSAccess Then
            If Path.GetExtension(source) = ".accdb" Then
                connectionString = "Provider=Microsoft.ACE.OLEDB.12.0; Data Source=" & source
            Else
                connectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & source
            End If

            conn = New OleDb.OleDbConnection()
            command = New OleDb.OleDbCommand()

        ElseIf transType = TransactionType.SQL Then
            If String.IsNullOrEmpty(user) Then
                connectionString = "Server=" & source & "; Database=" & dbName & "; Trusted_Connection=True;Min Pool Size=0; Max Pool Size=5;Connect Timeout=5"
            Else
                connectionString = "Server=" & source & "; Database=" & dbName & "; User Id=" & user & "; Password=" & pass & "; Min Pool Size=0; Max Pool Size=5;Connect Timeout=5"
            End If

            conn = New SqlClient.SqlConnection()
            command = New SqlClient.SqlCommand()
            command.CommandTimeout = 300
        Else
            Throw New InvalidOperationException("Unknown TransactionType value: " & transType)
        End If

        conn.ConnectionString = connectionString

        Dim isRetryNeeded As Boolean = False

        Do
            Try
                conn.Open()
                ' reset for possible repeats of the loop
                If isRetryNeeded Then isRetryNeeded = False
                If transType = TransactionType.SQL Then
                    Dim oSqlCmd As SqlCommand = New SqlCommand("SELECT COUNT(*) from information_schema.tables WHERE table_type = 'base table'", conn)
                    Dim oReader As DbDataReader = oSqlCmd.ExecuteReader()

                    If oReader IsNot Nothing AndAlso Not oReader.IsClosed Then
                        oReader.Close()
                    End If

                End If
            Catch ex As OleDb.OleDbException
                ' catch Access exceptions to ignore sudden invalid handle issue
                If Not isRetryNeeded Then
                    Thread.Sleep(1000)
                    ' after the delay, set to true and try the rest of the steps
                    isRetryNeeded = True
                Else
                    Throw New OpenDBFailedException("Failed to connect to Access database", connectionString, ex)
                End If

            Catch ex As SqlException
                Throw New OpenDBFailedException("Failed to connect to SQL database", connectionString, ex)
            End Try

        Loop While isRetryNeeded

    End Sub


    ''' <summary>
    ''' Connect to a SQL only database if it exists.
    ''' </summary>
    Protected Sub GetSqlConnect(ByRef conn As SqlConnection, ByRef command As SqlCommand)

        Dim connectionString As String

        If transType = TransactionType.SQL Then
            If String.IsNullOrEmpty(user) Then
                connectionString = "Server=" & source & "; Database=" & dbName & "; Trusted_Connection=True;Min Pool Size=0; Max Pool Size=5;Connect Timeout=5"
            Else
                connectionString = "Server=" & source & "; Database=" & dbName & "; User Id=" & user & "; Password=" & pass & "; Min Pool Size=0; Max Pool Size=5;Connect Timeout=5"
            End If

            conn = New SqlClient.SqlConnection()
            command = New SqlClient.SqlCommand()
            command.CommandTimeout = 300
        Else
            Throw New InvalidOperationException("Unknown TransactionType value: " & transType)
        End If

        conn.ConnectionString = connectionString

        Dim isRetryNeeded As Boolean = False

        Do
            Try
                conn.Open()
                ' reset for possible repeats of the loop
                If isRetryNeeded Then isRetryNeeded = False
                If transType = TransactionType.SQL Then
                    Dim oSqlCmd As SqlCommand = New SqlCommand("SELECT COUNT(*) from information_schema.tables WHERE table_type = 'base table'", conn)
                    Dim oReader As DbDataReader = oSqlCmd.ExecuteReader()

                    If oReader IsNot Nothing AndAlso Not oReader.IsClosed Then
                        oReader.Close()
                    End If

                End If
            Catch ex As OleDb.OleDbException
                ' catch Access exceptions to ignore sudden invalid handle issue
                If Not isRetryNeeded Then
                    Thread.Sleep(1000)
                    ' after the delay, set to true and try the rest of the steps
                    isRetryNeeded = True
                End If

            Catch ex As SqlException
                Throw New OpenDBFailedException("Failed to connect to SQL database", connectionString, ex)
            End Try

        Loop While isRetryNeeded
    End Sub

    ''' <summary>
    ''' Close the connection to a database.
    ''' </summary>
    Protected Sub Disconnect(ByRef conn As DbConnection)
        If conn IsNot Nothing Then
            ' close the connection if it's opened
            If conn.State = ConnectionState.Open Then
                conn.Close()
                conn = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Retrieve table names from the database.
    ''' </summary>
    Public Function GetTableNames(ByRef table As DataTable) As Integer
        If transType = TransactionType.MSAccess Then
            Dim restriction(3) As String
            restriction(0) = Nothing
            restriction(1) = Nothing
            restriction(2) = Nothing
            restriction(3) = "Table"

            Dim connection As DbConnection = Nothing
            Dim cmd As DbCommand = Nothing

            Connect(connection, cmd)

            Try
                table = connection.GetSchema("Tables", restriction)
            Catch ex As OleDb.OleDbException
                Throw New TransactionException("Failed to get table names from Access database", ex)
            Catch ex As SqlException
                Throw New TransactionException("Failed to get table names from SQL database", ex)
            Finally
                Disconnect(connection)
            End Try

        ElseIf transType = TransactionType.SQL Then
            QueryRecordFromTable(table, "SELECT name as TABLE_NAME FROM sys.tables WHERE objectproperty(object_id,'IsMSShipped') = 0")
        Else
            Throw New InvalidOperationException("Unknown TransactionType value: " & transType)
        End If
        Return table.Rows.Count
    End Function

    ''' <summary>
    ''' Add the column information(table schema) to the table
    ''' </summary>
    ''' <param name="schema">
    ''' Various columns is defined for columns of each row.
    ''' </param>
    Public Sub GetSchemaForTable(ByRef schema As DataTable, tableName As String)

        Dim connection As DbConnection = Nothing
        Dim cmd As DbCommand = Nothing

        Connect(connection, cmd)

        Try
            Dim restriction(3) As String
            restriction(0) = Nothing
            restriction(1) = Nothing
            restriction(2) = tableName

            schema = connection.GetSchema("Columns", restriction)
        Catch ex As Exception
            Throw New TransactionException("Failed to get table schema for table: " & tableName, ex)
        Finally
            Disconnect(connection)
        End Try

    End Sub

    ''' <summary>
    ''' Add a new field to an existing table in the Access database based on a given field schema.
    ''' </summary>
    ''' <param name="tableName">Existing table name.</param>
    ''' <param name="columnSchema">Column schema of new field to add.</param>
    Public Sub InsertFieldToAccessTableFromAccessSchema(tableName As String, columnSchema As DataRow)
        If (transType <> TransactionType.MSAccess) Then
            Throw New TransactionException("Method InsertFieldToAccessTableFromAccessSchema is not implemented for the transaction type: " & transType.ToString())
        End If

        Dim alterSql As String = String.Format("ALTER TABLE {0} ADD {1} ", tableName, columnSchema("COLUMN_NAME"))

        Dim dataType As OleDb.OleDbType = columnSchema("DATA_TYPE")
        Select Case dataType
            Case OleDb.OleDbType.WChar
                If columnSchema("CHARACTER_MAXIMUM_LENGTH") = 0 Then
                    alterSql &= "LONGTEXT"
                Else
                    alterSql = String.Format("{0}Text({1})", alterSql, columnSchema("CHARACTER_MAXIMUM_LENGTH"))
                End If

            Case OleDb.OleDbType.Boolean
                alterSql &= "BIT"
            Case OleDb.OleDbType.Integer
                alterSql &= "Long"
            Case OleDb.OleDbType.UnsignedTinyInt
                alterSql &= "Byte"
            Case OleDb.OleDbType.SmallInt
                alterSql &= "Smallint"
            Case OleDb.OleDbType.Double
                alterSql &= "Double"
            Case OleDb.OleDbType.Single
                alterSql &= "Single"
            Case OleDb.OleDbType.Date
                alterSql &= "DATE"
            Case Else
                Throw New TransactionException(String.Format("Unsupported field type: Table: {0}; Field: {1}", tableName, columnSchema("COLUMN_NAME")))
        End Select

        If CBool(columnSchema("COLUMN_HASDEFAULT")) Then
            alterSql = String.Format("{0} DEFAULT {1}", alterSql, columnSchema("COLUMN_DEFAULT"))
        End If

        If Not columnSchema("IS_NULLABLE") Then
            alterSql &= " NOT NULL"
        End If

        NonQuery(alterSql)
    End Sub

    ''' <summary>
    ''' Return a new DataTable after retrieving records from a database.
    ''' </summary>
    ''' <param name="table">New table after retrieval</param>
    ''' <param name="query">String representation of query to be executed</param>
    ''' <param name="behavior">Table data will be retrived using designated CommandBehavior type.</param>
    ''' <returns>Number of retrieved records</returns>
    Public Overloads Function QueryRecordFromTable(ByRef table As DataTable, query As String, _
        Optional behavior As CommandBehavior = CommandBehavior.Default) As Integer
        If table Is Nothing Then
            table = New DataTable()
        End If

        Dim connection As DbConnection = Nothing
        Dim cmd As DbCommand = Nothing

        Connect(connection, cmd)

        Dim reader As DbDataReader
        Try

            cmd.Connection = connection
            cmd.CommandText = query

            reader = cmd.ExecuteReader(behavior)

            table.Load(reader)

        Catch ex As OleDb.OleDbException
            Throw New TransactionException("OLE query failed", query, ex)

        Catch ex As SqlException
            Throw New TransactionException("SQL query failed", query, ex)
        Finally
            Disconnect(connection)
        End Try

        ' loop through all the fields and set AllowDBNull to true
        For Each column As DataColumn In table.Columns
            column.AllowDBNull = True
            column.ReadOnly = False ' set ReadOnly to false
        Next

        If reader IsNot Nothing AndAlso Not reader.IsClosed Then
            reader.Close()
        End If

        Return table.Rows.Count
    End Function

    Public Function QueryRecordFromProc(ByRef table As DataTable, ByVal storeProcName As String, ByVal listOfargs As Array, ByVal storeProcReturnType As String) As Integer

        If table Is Nothing Then
            table = New DataTable()
        End If

        Dim iTableVal As Integer = 0
        Dim reader As DbDataReader = Nothing

        Dim dbConnection As SqlConnection = Nothing
        Dim cmd As SqlCommand = Nothing

        GetSqlConnect(dbConnection, cmd)

        Dim arg As String
        Try

            cmd.Connection = dbConnection
            cmd.CommandText = storeProcName
            cmd.CommandType = CommandType.StoredProcedure
            Dim splitArgs() As String
            For Each arg In listOfargs
                splitArgs = arg.Split(New Char() {":"c}, 2)
                If String.IsNullOrEmpty(splitArgs(0).ToString()) Then
                    Continue For
                End If
                cmd.Parameters.Add(New SqlParameter(splitArgs(0), splitArgs(1)))
            Next

            If storeProcReturnType = "ReturnVal" Then
                Dim retValParam As SqlParameter = New SqlParameter()
                retValParam.Direction = ParameterDirection.ReturnValue
                retValParam.ParameterName = "ReturnValue"
                cmd.Parameters.Add(retValParam)
                cmd.ExecuteNonQuery()

                iTableVal = Convert.ToInt32(cmd.Parameters("ReturnValue").Value)
            Else
                reader = cmd.ExecuteReader()
                table.Load(reader)
            End If

        Catch ex As SqlException
            Return 0
        Finally
            Disconnect(dbConnection)
        End Try

        ' loop through all the fields in set AllowDBNull to true
        For Each column As DataColumn In table.Columns
            column.AllowDBNull = True
            column.ReadOnly = False ' set ReadOnly to false
        Next

        If reader IsNot Nothing AndAlso Not reader.IsClosed Then
            reader.Close()
        End If

        If storeProcReturnType = "ReturnVal" Then
            QueryRecordFromProc = iTableVal
        Else
            QueryRecordFromProc = table.Rows.Count
        End If

    End Function

    ''' <summary>
    ''' Insert new records into the existing table.
    ''' </summary>
    ''' <param name="tableName">Table name</param>
    ''' <param name="fieldNames">Field names to be inserted</param>
    ''' <param name="fieldValues">Field values to be inserted</param>
    Public Overridable Function InsertRecordToTable(tableName As String, fieldNames As String, fieldValues As String) As Integer
        Return NonQuery("INSERT INTO " & tableName & " (" & fieldNames & ") VALUES (" & fieldValues & ")")
    End Function


    ''' <summary>
    ''' Update the local storehouse table.
    ''' </summary>
    ''' <param name="tableName">Table Name</param>
    ''' <param name="setValues">The set of values to be updated</param>
    ''' <param name="conditions">The conditions to be met for the update to be successful</param>
    ''' <returns>The number of rows affected.</returns>
    Public Overridable Function UpdateRecordInTable(ByVal tableName As String, ByVal setValues As String, ByVal conditions As String) As Integer
        ' replace all the single quotes with double when inserting field values to string
        Dim FixedString As String = setValues.Replace("'", "''")
        FixedString.Replace("=''", "='")
        FixedString.Replace("'',", "',")
        ' there might a hanging extra quote not in value string
        If CStr(FixedString.Chars(FixedString.Length - 1)) = "'" Then
            FixedString.Remove(FixedString.Length - 1)
        End If
        Return NonQuery("UPDATE " & tableName & " SET " & setValues & " WHERE " & conditions)
    End Function

    ''' <summary>
    ''' Creates a new DBParameter object using the given name and value. The real object type is selected depends on conntection stype.
    ''' </summary>
    ''' <param name="field">An value used to assign.</param>
    ''' <returns>A new DBParameter object created</returns>
    Public Overridable Function CreateDBParameter(ByVal name As String, ByVal field As Object) As DbParameter

        If IsNothing(field) Then
            'empty field
            Return Nothing
        End If

        If IsDBNull(field) Then
            'empty field
            Return Nothing
        End If
        Dim newParam As DbParameter

        If transType = TransactionType.MSAccess Then
            newParam = New OleDb.OleDbParameter(name, OleDb.OleDbType.VarBinary, field.Length)
            newParam.Value = field
        ElseIf transType = TransactionType.SQL Then
            newParam = New SqlClient.SqlParameter(name, SqlDbType.Image, field.Length)
            newParam.Value = field
        Else
            Throw New Exception("Unrecognized transaction type is used.")
        End If

        Return newParam

    End Function


    ''' <summary>
    ''' Execute update query with parameters.
    ''' </summary>
    ''' <param name="tableName">Table name</param>
    ''' <param name="setValues">Field name and array name of field type which is assigned to the field.</param>
    ''' <param name="Conditions">Condition value.</param>
    ''' <param name="params">List of parameter objects.</param>
    Public Overridable Function UpdateRecordInTableWithParam(ByVal tableName As String, ByVal setValues As String, _
                                                             ByVal Conditions As String, _
                                                             ByVal params As List(Of DbParameter)) As Boolean

        Dim connection As DbConnection = Nothing
        Dim cmd As DbCommand = Nothing

        Connect(connection, cmd)

        Try
            If cmd IsNot Nothing AndAlso cmd.Parameters.Count > 0 Then
                cmd.Parameters.Clear()
            End If

            ' replace all the single quotes with double when inserting field values to string
            Dim FixedString As String = setValues.Replace("'", "''")
            FixedString.Replace("=''", "='")
            FixedString.Replace("'',", "',")
            ' there might a hanging extra quote not in value string
            If CStr(FixedString.Chars(FixedString.Length - 1)) = "'" Then
                FixedString.Remove(FixedString.Length - 1)
            End If

            cmd.CommandText = "UPDATE " & tableName & " SET " & setValues & " WHERE " & Conditions

            cmd.Connection = connection
            For Each p As DbParameter In params
                cmd.Parameters.Add(p)
            Next

            cmd.ExecuteNonQuery()

        Catch ex As OleDb.OleDbException
            Throw New TransactionException("Failed to execute OLE query", cmd.CommandText, ex)
        Catch ex As SqlException
            Throw New TransactionException("Failed to execute SQL query", cmd.CommandText, ex)
        Finally
            Disconnect(connection)
        End Try

        Return True

    End Function

    Friend Overridable Function DDLCommand(ddl As String) As Integer
        NonQuery(ddl)
        Return 1
    End Function

    Public Overridable Function InsertRecordToTable(table As DataTable, tableName As String) As Integer
        Dim params As String
        Dim tempString As String
        Dim i As Integer
        Dim k As Integer = 0
        Dim row As DataRow
        Dim imageParam As DbParameter
        Dim fullTable As DataTable = New DataTable
        Dim sqlquery As String
        Dim fixedString3 As String

        If table.Rows.Count = 0 Or table.Columns.Count = 0 Then
            ' no data to update
            Return 0
        End If

        ' get schema by querying an empty table
        sqlquery = "SELECT * FROM " + tableName + " WHERE NULL=NULL"
        QueryRecordFromTable(fullTable, sqlquery, CommandBehavior.KeyInfo)

        Dim sqllineSQL As String = Nothing

        Dim connection As DbConnection = Nothing
        Dim cmd As DbCommand = Nothing

        Connect(connection, cmd)

        Try
            If cmd IsNot Nothing AndAlso cmd.Parameters.Count > 0 Then
                cmd.Parameters.Clear()
            End If

            For Each row In table.Rows
                params = ""
                tempString = ""

                For i = 0 To (table.Columns.Count - 1)
                    If fullTable.Columns(table.Columns(i).ColumnName).AutoIncrement Then
                        Continue For
                    End If

                    params += table.Columns(i).ColumnName + ","

                    If TypeOf (row(i)) Is DBNull Then
                        tempString += "NULL,"
                    ElseIf TypeOf (row(i)) Is String Then
                        ' a string can have single quote in it
                        ' it would corrupt the query string
                        fixedString3 = row(i)
                        fixedString3 = fixedString3.Replace("'", "''")
                        tempString += "'" + fixedString3 + "',"
                    ElseIf TypeOf (row(i)) Is Boolean Then
                        If transType = TransactionType.MSAccess Then
                            tempString &= row(i) & ","
                        ElseIf transType = TransactionType.SQL Then
                            If row(i) Then
                                tempString &= "1" & ","
                            Else
                                tempString &= "0" & ","
                            End If
                        Else
                            Throw New InvalidOperationException("Unknown TransactionType value: " & transType)
                        End If
                    ElseIf TypeOf (row(i)) Is DateTime Then
                        Dim d As DateTime = row(i)
                        tempString &= "'" & ConvertDateToStringNonRegional(d) & "',"
                    ElseIf TypeOf (row(i)) Is Array Then
                        tempString += "@Image" & k & "_" & i & ","

                        If transType = TransactionType.MSAccess Then
                            imageParam = New OleDb.OleDbParameter("@Image" & k & "_" & i, OleDb.OleDbType.VarBinary, row(i).Length)
                            imageParam.Value = row(i)
                        ElseIf transType = TransactionType.SQL Then
                            imageParam = New SqlClient.SqlParameter("@Image" & k & "_" & i, SqlDbType.Image, row(i).Length)
                            imageParam.Value = row(i)
                        Else
                            params = params.Replace(table.Columns(i).ColumnName + ",", "")
                            Continue For
                        End If
                        cmd.Parameters.Add(imageParam)

                    Else
                        tempString &= Convert.ToString(row(i), System.Globalization.CultureInfo.InvariantCulture) & ","
                    End If
                Next

                'get rid of extra characters
                params = params.Remove(params.Length - 1)
                tempString = tempString.Remove(tempString.Length - 1)

                If transType = TransactionType.MSAccess Then

                    sqlquery = "INSERT INTO " & tableName & " (" & params & ") VALUES (" & tempString & ")"
                    cmd.Connection = connection
                    cmd.CommandText = sqlquery
                    cmd.ExecuteNonQuery()
                    cmd.Parameters.Clear()
                ElseIf transType = TransactionType.SQL Then
                    If sqllineSQL = Nothing Then
                        sqllineSQL = "INSERT INTO " & tableName & " (" & params & ") SELECT " & tempString
                    Else
                        sqllineSQL += " UNION ALL SELECT " & tempString
                    End If
                End If

                k += 1
            Next

            If transType = TransactionType.SQL Then
                sqlquery = sqllineSQL
                cmd.Connection = connection
                cmd.CommandText = sqllineSQL
                k = cmd.ExecuteNonQuery()
            End If

        Catch ex As OleDb.OleDbException
            Throw New TransactionException("Failed to execute OLE query", sqlquery, ex)
        Catch ex As SqlException
            Throw New TransactionException("Failed to execute SQL query", sqlquery, ex)
        Finally
            Disconnect(connection)
        End Try

        Return k

    End Function

    ''' <summary>
    ''' Delete all entries in the TestPointSet table matching a TestID
    ''' </summary>
    ''' <param name="testID">The TestID of all the test point set data to be deleted</param>
    ''' <returns>Boolean value to inidicate true of false</returns>
    Public Overridable Function DeleteTestIDFromTestPointSet(ByVal testID As Long) As Boolean

        Dim connection As DbConnection = Nothing
        Dim cmd As DbCommand = Nothing

        Connect(connection, cmd)

        Try
            cmd.Connection = connection
            ' delete all entries where the TestID matches
            cmd.CommandText = "DELETE FROM TestPointSet WHERE TestID=" & testID
            cmd.ExecuteNonQuery()

        Catch ex As OleDb.OleDbException
            Throw New TransactionException("Failed to execute OLE query", cmd.CommandText, ex)
        Catch ex As SqlException
            Throw New TransactionException("Failed to execute SQL query", cmd.CommandText, ex)
        Finally
            Disconnect(connection)
        End Try
        Return True
    End Function


    Public Function ConvertDateToStringNonRegional(d As DateTime) As String
        If transType = TransactionType.SQL Then
            Return Util.ConvertDateToStringSQL(d)
        ElseIf transType = TransactionType.MSAccess Then
            Return Util.ConvertDateToStringAccess(d)
        Else
            Return d.ToString("G")
        End If
    End Function

#End Region

End Class
