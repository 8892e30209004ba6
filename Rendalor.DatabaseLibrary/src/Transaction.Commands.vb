Imports System.Data.Common
Imports System.Data.OleDb

#If Not NETCF And Not MONO And Not __MOBILE__ Then
Imports System.Data.SqlClient
#End If

Partial Public Class Transaction

#Region "Methods"

    ''' <summary>
    ''' Runs one statement outside any explicit transaction and returns the affected-row count from
    ''' ExecuteNonQuery. Only OLE DB and SQL Server errors are wrapped in TransactionException
    ''' together with the statement text. Any other exception propagates unchanged. Whichever way
    ''' the Try ends, the Finally block hands the connection to Disconnect.
    ''' </summary>
    Protected Function NonQuery(ByVal commandText As String) As Integer

        Dim connection As DbConnection = Nothing
        Dim command As DbCommand = Nothing

        Dim result As Integer

        ' Connect is called before the Try, so an exception raised while connecting is neither
        ' wrapped nor followed by Disconnect.
        Connect(connection, command)

        Try
            command.Connection = connection
            command.CommandText = commandText
            result = command.ExecuteNonQuery()
        Catch ex As OleDbException
            Throw New TransactionException("Failed to execute OLE query", commandText, ex)
#If Not NETCF And Not MONO And Not __MOBILE__ Then
        Catch ex As SqlException
            Throw New TransactionException("Failed to execute SQL query", commandText, ex)
#End If
        Finally
            Disconnect(connection)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Drops every user table in one transaction and reports the outcome as a Boolean instead of
    ''' throwing. For each table it first removes the foreign keys that point at it, so the order of
    ''' the tables does not matter. If A references B and B comes first, A's constraint is removed
    ''' before B is dropped. If A comes first, dropping A takes its own constraint with it, and
    ''' sp_fkeys then finds nothing for B.
    ''' </summary>
    Public Function DropAllUserTablesSQL() As Boolean

        Dim connection As DbConnection = Nothing
        Dim command As DbCommand = Nothing
        Dim sqltr As SqlTransaction = Nothing

        Try

            Dim TableTable As New DataTable()
            ' The table list is read through QueryRecordFromTable before the transaction starts;
            ' xtype 'U' in sysobjects selects user tables on SQL Server.
            QueryRecordFromTable(TableTable, "select name FROM sysobjects WHERE xtype='U'", CommandBehavior.KeyInfo)

            Connect(connection, command)
            ' The cast requires a SqlClient connection. With any other provider it throws, sqltr
            ' stays Nothing, no rollback is attempted and the method returns False.
            sqltr = CType(connection.BeginTransaction(), SqlTransaction)
            command.Transaction = sqltr
            command.Connection = connection
            command.CommandText = Nothing

            For Each row As DataRow In TableTable.Rows

                Dim DeleteTable As New DataTable()
                ' Square brackets let names with spaces or reserved words through; for example, a
                ' table named Order Items becomes [Order Items].
                Dim exTableName As String = "[" + row("name") + "]"

                ' Given a table name, sp_fkeys lists the foreign keys that reference that table,
                ' with the referencing table in FKTABLE_NAME and the constraint in FK_NAME.
                command.CommandText = "exec sp_fkeys " + (exTableName)
                Dim reader1 As DbDataReader = command.ExecuteReader(CommandBehavior.KeyInfo)

                DeleteTable.Load(reader1)

                If DeleteTable.Rows.Count <> 0 Then
                    For Each ForeignRow As DataRow In DeleteTable.Rows
                        ' A self-referencing key also appears in this list, so it is dropped
                        ' before the table itself.
                        command.CommandText = "alter table [" + ForeignRow("FKTABLE_NAME") + "]" + " drop constraint [" + ForeignRow("FK_NAME") + "]"
                        command.ExecuteNonQuery()
                    Next
                End If

                command.CommandText = "drop table " & exTableName
                command.ExecuteNonQuery()

                If reader1 IsNot Nothing AndAlso Not reader1.IsClosed Then
                    reader1.Close()
                End If

            Next

            sqltr.Commit()

            Return True

        Catch ex As Exception

            ' Any failure undoes every constraint and table already dropped in this call, and the
            ' exception itself is discarded.
            If sqltr IsNot Nothing Then
                sqltr.Rollback()
            End If
            Return False

        Finally
            Disconnect(connection)
        End Try

    End Function

    ''' <summary>
    ''' Executes the statements in list order on one command inside a single SQL Server transaction.
    ''' The first failing statement stops the loop, rolls back all earlier ones and leaves its
    ''' message in exceptionMsg; callers that omit that argument only see False. An empty list
    ''' commits an empty transaction and returns True.
    ''' </summary>
    Public Function RunInTransaction(ByVal queryList As List(Of String), Optional ByRef exceptionMsg As String = "") As Boolean
        Dim connection As DbConnection = Nothing
        Dim command As DbCommand = Nothing

        Dim sqltr As SqlTransaction = Nothing
        Try
            Connect(connection, command)
            ' As in DropAllUserTablesSQL, a connection that is not SqlClient fails this cast and
            ' ends in the Catch with sqltr still Nothing.
            sqltr = CType(connection.BeginTransaction(), SqlTransaction)


            command.Transaction = sqltr
            command.Connection = connection
            For Each q As String In queryList
                command.CommandText = q
                command.ExecuteNonQuery()
            Next
            sqltr.Commit()

            Return True
        Catch ex As Exception
            exceptionMsg = ex.Message
            If sqltr IsNot Nothing Then
                sqltr.Rollback()
            End If
            Return False
        Finally
            Disconnect(connection)
        End Try
    End Function

    ''' <summary>
    ''' Returns an empty string instead of throwing when ordinal is at or past the column count,
    ''' e.g. ordinal 3 on a three-column table. A negative ordinal passes the check and reaches the
    ''' Columns indexer.
    ''' </summary>
    Public Function GetColumnName(ByVal row As DataRow, ByVal ordinal As Integer) As String

        Dim colName As String = String.Empty

        If (ordinal < row.Table.Columns.Count) Then
            colName = row.Table.Columns(ordinal).ColumnName
        End If

        Return colName

    End Function


    ''' <summary>
    ''' Appends one new row per call, creating colName and TABLENAME as string columns on first use.
    ''' Any other columns stay DBNull in the new row. Repeated calls with the same colName give one
    ''' row per value, which is how the fixed cases build a table shaped like the schema query
    ''' result.
    ''' </summary>
    Private Sub AddStringValueToDataColumn(ByVal table As DataTable, ByVal colName As String, ByVal value As String, ByVal tableName As String)

        If Not table.Columns.Contains(colName) Then
            table.Columns.Add(New DataColumn(colName, GetType(String)))
        End If

        If Not table.Columns.Contains("TABLENAME") Then
            table.Columns.Add(New DataColumn("TABLENAME", GetType(String)))
        End If

        Dim dr As DataRow = table.NewRow
        dr.Item("TABLENAME") = tableName
        dr.Item(colName) = value

        table.Rows.Add(dr)

    End Sub

    ''' <summary>
    ''' Returns a table's key columns as a comma-separated string and fills tableKeys with one
    ''' TABLENAME/PRIMARYKEYCOLUMN row per key column. The listed tables are answered from fixed key
    ''' lists, including composite keys such as ModelID, SpecsID, Revision. Any other table is
    ''' looked up in INFORMATION_SCHEMA, where only a single-column primary key is accepted.
    ''' </summary>
    Public Function GetListOfIdentifyingColumns(ByVal table As String, ByRef tableKeys As DataTable) As String

        tableKeys = New DataTable()

        Select Case table
            Case "ModelSpecsJoin"
                AddStringValueToDataColumn(tableKeys, "PRIMARYKEYCOLUMN", "ModelID", table)
                AddStringValueToDataColumn(tableKeys, "PRIMARYKEYCOLUMN", "SpecsID", table)
                AddStringValueToDataColumn(tableKeys, "PRIMARYKEYCOLUMN", "Revision", table)
                Return "ModelID, SpecsID, Revision"
            Case "AssetGroups"
                AddStringValueToDataColumn(tableKeys, "PRIMARYKEYCOLUMN", "GroupName", table)
                Return "GroupName"
            Case "TestPointSet"
                AddStringValueToDataColumn(tableKeys, "PRIMARYKEYCOLUMN", "TestID", table)
                Return "TestID"
            Case "TestSetupJoin"
                AddStringValueToDataColumn(tableKeys, "PRIMARYKEYCOLUMN", "TestID", table)
                AddStringValueToDataColumn(tableKeys, "PRIMARYKEYCOLUMN", "SetupSequence", table)
                Return "TestID, SetupSequence"
            Case "TestPointsExtension"
                AddStringValueToDataColumn(tableKeys, "PRIMARYKEYCOLUMN", "TestPointID", table)
                Return "TestPointID"
            Case "TestPointSetExtension"
                AddStringValueToDataColumn(tableKeys, "PRIMARYKEYCOLUMN", "SetID", table)
                Return "SetID"
            Case "TestLibraries"
                AddStringValueToDataColumn(tableKeys, "PRIMARYKEYCOLUMN", "TestLibraryID", table)
                Return "TestLibraryID"
            Case Else

                ' The lookup below relies on INFORMATION_SCHEMA, so an Access database is rejected
                ' before any connection is opened.
                If (transType = TransactionType.MSAccess) Then
                    Throw New InvalidOperationException("GetListOfIdentifyingColumns is not implemented for Access database " & transType)
                End If

                Dim connection As DbConnection = Nothing
                Dim command As DbCommand = Nothing

                Connect(connection, command)

                Try

                    ' Single quotes in the table name are doubled so it stays one string literal;
                    ' for example, ab'c becomes 'ab''c'. Key columns come back in ORDINAL_POSITION
                    ' order.
                    QueryRecordFromTable(tableKeys, "SELECT KU.table_name as TABLENAME,column_name as PRIMARYKEYCOLUMN FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS AS TC INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE AS KU ON TC.CONSTRAINT_TYPE = 'PRIMARY KEY' AND TC.CONSTRAINT_NAME = KU.CONSTRAINT_NAME AND  KU.table_name = '" + table.Replace("'", "''") + "' ORDER BY KU.TABLE_NAME, KU.ORDINAL_POSITION;", CommandBehavior.Default)

                    ' Exactly one row means a single-column key, and its name is returned. No key
                    ' or a composite key gives zero or several rows and throws
                    ' InvalidOperationException. That exception is not one of the caught types, so
                    ' it leaves through Finally only.
                    If (tableKeys.Rows.Count = 1) Then
                        Return tableKeys.Rows(0).Item("PRIMARYKEYCOLUMN")
                    Else
                        Throw New InvalidOperationException("Failed GetListOfIdentifyingColumns for table: " & table)
                    End If

                Catch ex As OleDbException
                    Throw New TransactionException("Failed to get table names from Access database", ex)
#If Not NETCF And Not MONO And Not __MOBILE__ Then
                Catch ex As SqlException
                    Throw New TransactionException("Failed to get table names from SQL database", ex)
#End If
                Finally
                    Disconnect(connection)
                End Try

        End Select


    End Function

    ''' <summary>
    ''' Saves one test point set, its test points and their extension rows in one transaction, keyed
    ''' by the TestID in the first row of tblTPSet. A new TestID gets a fresh SetID. For an existing
    ''' TestID the stored points are compared with the new ones. If they match apart from IDs and
    ''' Reported, the old SetID is kept and at most Reported is updated; otherwise the set moves to
    ''' a fresh SetID and all points are inserted again. Returns False only after an
    ''' InvalidOperationException.
    ''' </summary>
    Public Overridable Function InsertTestPointsAndExtensions(ByRef tblTPSet As DataTable, ByRef tblTP As DataTable, ByRef tblTPSetExt As DataTable, ByRef tblTPExt As DataTable) As Boolean

        Dim table As String = Nothing

        Dim connection As DbConnection = Nothing
        Dim command As DbCommand = Nothing

        Connect(connection, command)

        Dim Tr As DbTransaction = connection.BeginTransaction
        command.Connection = connection
        command.Transaction = Tr

        Dim bSameSets As Boolean = False

        Dim dupflag As Boolean = False

        Dim tblTPSetDup As New DataTable
        Dim tblTPDup As New DataTable

        Try
            '----------------------------------------------------- Inserting Test Point Record -------------------------------------------------
            'Check if TestPoint Set exists

            Dim tblSearch As New DataTable
            ' A fresh SetID is one more than the largest SetID in any of the three tables; for
            ' example, maxima 7, 9 and 4 give 10. It stays 1 while TestPointSet is empty.
            Dim intSetID As Integer = 1
            command.CommandText = "select count (*) from testpointset"
            ExecuteDBCommand(command, tblSearch)
            If tblSearch.Rows(0)(0) <> 0 Then
                ' The outer MAX ignores the NULL that an empty table contributes to the union.
                command.CommandText = "select max(SetID) as SetID From (  select max(SetID) as SetID from testpointset union  select max(SetID) as SetID from testpoints  union  select max(SetID) as SetID from TestPointSetExtension ) as q"
                ExecuteDBCommand(command, tblSearch)
                If tblSearch.Rows.Count > 0 Then intSetID = tblSearch.Rows(0)(0) + 1
            End If

            Dim tblSetSearch = New DataTable
            command.CommandText = "Select * from TestPointSet where TestID = " + tblTPSet.Rows(0).Item("TestID").ToString
            ExecuteDBCommand(command, tblSetSearch)
            ' More than one set for a TestID throws a plain Exception, which none of the catches
            ' below handle, so it passes out through Finally.
            If tblSetSearch.rows.count > 1 Then
                Throw New Exception("More than one record is found in TestPointSet table for TestID = " + tblTPSet.Rows(0).Item("TestID").ToString)


            ElseIf tblSetSearch.rows.count = 0 Then
                'No corresponding testpointset record exists in database so insert the TestPointSet record 
                tblTPSet.Rows(0).Item("SetID") = intSetID
                ' The ignore list holds only "none", so every column, SetID included, is written.
                ' Null columns are left out because explicitlyInsertNul is False.
                command.CommandText = BuildInsertFromTable(tblTPSet, "TestPointSet", New List(Of String)(New String() {"none"}), False)
                command.ExecuteNonQuery()
                'end of inserting tblTPSet
                '-------------Inserting corresponding records in TestPointSetExtension Table--------------
                If (tblTPSetExt.Rows.Count = 1) Then

                    ' An extension row is written only when exactly one is supplied, and it takes
                    ' the same SetID as its set.
                    tblTPSetExt.Rows(0).Item("SetID") = intSetID

                    command.CommandText = BuildInsertFromTable(tblTPSetExt, "TestPointSetExtension", New List(Of String)(New String() {"none"}), False)

                    command.ExecuteNonQuery() 'end of inserting tblTPSetExt
                End If

            Else

                ' corresponding set exists in database
                command.CommandText = "SELECT * from TestPoints where SetID=" + tblSetSearch.rows(0)("SetID").ToString + " order by TestPointSequence"
                ' Both stored tables are ordered by TestPointSequence so that AreTablesSame and
                ' the Reported update further down can pair rows by position.
                ExecuteDBCommand(command, tblTPDup)

                command.CommandText = "select TestPointsExtension.* from TestPoints inner join  TestPointsExtension on TestPoints.TestPointID=TestPointsExtension.TestPointID Where SetID = " + tblSetSearch.rows(0)("SetID").ToString + " order by TestPointSequence"
                ExecuteDBCommand(command, tblTPSetDup)


                ' The first comparison ignores Reported and the IDs, so it asks whether the point
                ' definitions are unchanged; the second asks the same of the extensions.
                Dim blnTPsExist As Boolean = AreTablesSame(tblTP, tblTPDup, New List(Of String)(New String() {"TestPointID", "Reported", "SetID"}), "")
                Dim blnTPExtsExist As Boolean = AreTablesSame(tblTPExt, tblTPSetDup, New List(Of String)(New String() {"TestPointID", "SetID"}), "")

                If blnTPsExist And blnTPExtsExist Then 'Set did not change and contains the same testpoints
                    bSameSets = True
                    ' Comparing again with Reported included tells an identical set from one where
                    ' only Reported differs; only the latter sets dupflag.
                    If Not AreTablesSame(tblTP, tblTPDup, New List(Of String)(New String() {"TestPointID", "SetID"}), "") Then
                        dupflag = True
                    End If
                End If

                ' When the points changed, intSetID keeps the fresh value. The existing
                ' TestPointSet row then moves to a new SetID, and the old points stay under the
                ' old one.
                If bSameSets Then
                    intSetID = tblSetSearch.rows(0)("SetID")
                End If

                tblTPSet.Rows(0).Item("SetID") = intSetID

                ' The row is matched by TestID, and every column except TestID is rewritten,
                ' including the new or kept SetID.
                command.CommandText = BuildUpdateFromRow(tblTPSet.Rows(0), "TestPointSet", "TestID=" + tblTPSet.Rows(0).Item("TestID").ToString, New List(Of String)(New String() {"TestID"}))
                command.ExecuteNonQuery()

                If (tblTPSetExt.Rows.Count = 1) Then

                    tblTPSetExt.Rows(0).Item("SetID") = intSetID

                    ' The stored extension is found by the old SetID. The row now carries
                    ' intSetID, so the update below also moves it to the new SetID.
                    command.CommandText = "SELECT * from TestPointSetExtension where SetID=" + tblSetSearch.rows(0)("SetID").ToString

                    Dim tblExtSearch As New DataTable
                    ExecuteDBCommand(command, tblExtSearch)

                    If (tblExtSearch.Rows.Count = 0) Then
                        command.CommandText = BuildInsertFromRow(tblTPSetExt.Rows(0), "TestPointSetExtension", New List(Of String)(New String() {"none"}), False)
                        command.ExecuteNonQuery()
                    Else
                        command.CommandText = BuildUpdateFromRow(tblTPSetExt.Rows(0), "TestPointSetExtension", "SetID=" + tblSetSearch.rows(0)("SetID").ToString, New List(Of String)(New String() {"none"}))
                        command.ExecuteNonQuery()

                    End If
                ElseIf tblTPSetExt.Rows.Count = 0 Then
                    ' Supplying no extension row deletes the stored one, while more than one row
                    ' leaves it untouched.
                    command.CommandText = "DELETE from TestPointSetExtension where SetID=" + tblSetSearch.rows(0)("SetID").ToString
                    command.ExecuteNonQuery()
                End If
            End If

            If Not bSameSets Then
                Dim i As Integer
                For i = 0 To tblTP.Rows.Count - 1 Step 1
                    Dim dr As DataRow
                    dr = tblTP.Rows(i)
                    dr.Item("SetID") = intSetID
                    Dim tblTPTemp As New DataTable

                    ' TestPointID is left out of the insert, and InsertFromRow reads the stored
                    ' row back so the database-assigned ID is available in tblTPTemp.
                    InsertFromRow(tblTPTemp, command, dr, "TestPoints", New List(Of String)(New String() {"TestPointID"}))

                    If tblTPExt.Rows.Count > 0 Then
                        Dim drTPExt As DataRow
                        ' Extension rows are paired with points by index, so when any are
                        ' supplied, tblTPExt needs at least as many rows as tblTP.
                        drTPExt = tblTPExt.Rows(i)
                        drTPExt.Item("TestPointID") = tblTPTemp.Rows(0).Item("TestPointID")

                        command.CommandText = BuildInsertFromRow(drTPExt, "TestPointsExtension", New List(Of String)(New String() {"none"}), False)

                        command.ExecuteNonQuery()
                    End If ' Skip testpointext records not available - needed to suport the old setup    
                Next

            ElseIf dupflag = True Then
                Dim ii As Integer
                For ii = 0 To tblTP.Rows.Count - 1 Step 1
                    Dim sInt As Integer = Nothing
                    ' Points are paired with the stored ones by position in TestPointSequence
                    ' order, relying on AreTablesSame having matched both tables row for row.
                    sInt = tblTPDup.Rows(ii).Item("TestPointID")

                    command.CommandText = "UPDATE TestPoints set Reported='" + tblTP.Rows(ii).Item("Reported").ToString.Replace("'", "''") + "' WHERE TestPointID=" + sInt.ToString
                    command.ExecuteNonQuery()

                Next
            End If

            ' Every insert, update and delete above becomes permanent only here.
            Tr.Commit()

        Catch ex As OleDbException
            Tr.Rollback()
            Throw New TransactionException("Failed to execute OLE query", table, ex)
#If Not NETCF And Not MONO And Not __MOBILE__ Then
        Catch ex As SqlException
            Tr.Rollback()
            Throw New TransactionException("Failed to execute SQL query", table, ex)
#End If
        Catch ex1 As InvalidOperationException
            ' An InvalidOperationException rolls everything back and is reported as False rather
            ' than rethrown.
            Tr.Rollback()
            Return False
        Finally
            command.Connection = connection
            command.CommandText = Nothing
            Disconnect(connection)
        End Try

        Return True
    End Function

#Region " Create Sql statements "

#Region "Private"

    ''' <summary>
    ''' Builds an UPDATE by appending GetSetValue for each column not in ignoreFields, in column
    ''' order, then adds conditions verbatim after WHERE. Column names are matched case-sensitively,
    ''' since String.Equals compares ordinally.
    ''' </summary>
    Private Function BuildUpdateFromRow( _
                ByVal row As DataRow, _
                ByVal tableName As String, _
                ByVal conditions As String, _
                ByVal ignoreFields As List(Of String) _
                        ) As String

        Dim commandText As String = "UPDATE  " + tableName + " SET "

        For i As Integer = 0 To row.Table.Columns.Count - 1 Step 1

            Dim colName As String = GetColumnName(row, i)
            Dim bIgnore As Boolean = False

            For Each sIgnore As String In ignoreFields
                If (colName.Equals(sIgnore)) Then
                    bIgnore = True
                End If
            Next

            If bIgnore = False Then

                commandText += GetSetValue(colName, row.Item(i)) + ", "

            End If

        Next

        ' At least one column must survive the ignore list, because the last two characters are
        ' cut unconditionally to drop the trailing comma and space.
        commandText = commandText.Substring(0, commandText.Length - 2)

        commandText += " WHERE " + conditions


        Return commandText

    End Function

    ''' <summary>
    ''' Inserts the row with an OUTPUT inserted.* clause, so the statement itself returns the stored
    ''' row, including values set by the database. ExecuteDBCommand places that row in a new
    ''' destTable, and the SQL text is returned. This OUTPUT syntax is specific to SQL Server.
    ''' </summary>
    Private Function InsertFromRowWithOutput( _
                                ByRef destTable As DataTable, _
                                ByVal command As DbCommand, _
                                ByVal row As DataRow, _
                                ByVal tableName As String, _
                                ByVal ignoreFields As List(Of String), _
                        Optional ByVal explicitlyInsertNul As Boolean = False _
                                ) As String


        command.CommandText = BuildInsertFromRow(row, tableName, ignoreFields, explicitlyInsertNul, True)
        Dim s As String = command.CommandText

        'run the command and return the newly added row(s) in the destination table

        destTable = New DataTable()

        ExecuteDBCommand(command, destTable)

        Return s

    End Function

    ''' <summary>
    ''' Inserts the row, then reads it back with a SELECT whose WHERE is built from the same row and
    ''' ignore list. This makes values the database filled in, such as columns left out through
    ''' ignoreFields, available in destTable. Returns the INSERT text.
    ''' </summary>
    Private Function InsertFromRow( _
                                ByRef destTable As DataTable, _
                                ByVal command As DbCommand, _
                                ByVal row As DataRow, _
                                ByVal tableName As String, _
                                ByVal ignoreFields As List(Of String), _
                        Optional ByVal explicitlyInsertNul As Boolean = False, _
                        Optional ByVal binInd As Integer = 0 _
                                ) As String

        Dim p As System.Data.Common.DbParameter = Nothing
        ' A byte-array column comes back as a parameter named @Data plus binInd, which has to be
        ' on the command before it runs.
        command.CommandText = BuildInsertFromRow(row, tableName, ignoreFields, explicitlyInsertNul, False, p, binInd)
        Dim s As String = command.CommandText
        If (Not IsNothing(p)) Then command.Parameters.Add(p)

        command.ExecuteNonQuery()

        'get the added row
        destTable = New DataTable()
        command.CommandText = "SELECT * from " + tableName + " " + BuildWhereFromRow(row, ignoreFields)

        ExecuteDBCommand(command, destTable)

        Return s

    End Function

    ''' <summary>
    ''' Builds an INSERT whose column list and VALUES list grow together, so both stay aligned. A
    ''' column is included when it is not ignored and either holds a value or explicitlyInsertNul is
    ''' True. Values are written as literals by runtime type, except byte arrays, which go through
    ''' the ByRef parameter. At least one column must be included, since both lists always lose
    ''' their last two characters.
    ''' </summary>
    Private Function BuildInsertFromRow( _
        ByVal row As DataRow, _
        ByVal tableName As String, _
        ByVal ignoreFields As List(Of String), _
Optional ByVal explicitlyInsertNul As Boolean = False, _
Optional ByVal withoutput As Boolean = False, _
Optional ByRef parameter As System.Data.Common.DbParameter = Nothing, _
Optional ByVal binInd As Integer = 0 _
        ) As String

        Dim commandText As String = "INSERT INTO  " + tableName + " ("
        Dim commandValueText As String = ") values ("

        ' SQL Server expects the OUTPUT clause between the column list and VALUES, which is where
        ' this places it.
        If withoutput Then commandValueText = ") output inserted.* values ("

        For i As Integer = 0 To row.Table.Columns.Count - 1 Step 1

            Dim colName As String = GetColumnName(row, i)

            Dim bIgnore As Boolean = False

            For Each sIgnore As String In ignoreFields
                If (colName.Equals(sIgnore)) Then
                    bIgnore = True
                End If
            Next

            If bIgnore = False And (Not IsDBNull(row.Item(colName)) Or explicitlyInsertNul) Then

                'If Not ignore this fields then make sure either we explicitly insert null or the value is not null

                commandText += colName + ", "

                ' Dates use an ISO 8601 layout with milliseconds and the invariant culture, so the
                ' literal does not depend on the machine's regional settings.
                If row.Item(i).GetType() Is GetType(Date) Then
                    commandValueText += " '" + CType(row.Item(colName), Date).ToString("yyyy-MM-dd'T'HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture) + "', "
                ElseIf row.Item(i).GetType() Is GetType(String) Then
                    ' Doubling single quotes keeps a value like it's inside one literal, as
                    ' 'it''s'.
                    commandValueText += " '" + row.Item(colName).ToString().Replace("'", "''") + "', "

                ElseIf (row.Item(i).GetType() Is GetType(Boolean)) Then
                    ' Booleans become 1 or 0, the form a SQL Server bit column accepts.
                    If (row.Item(colName)) Then
                        commandValueText += " 1, "
                    Else
                        commandValueText += " 0, "
                    End If
                ElseIf (IsDBNull(row.Item(i))) Then
                    ' This branch is reached only when explicitlyInsertNul let a DBNull through.
                    commandValueText += "null, "
                ElseIf (row.Item(i).GetType() Is GetType(Byte())) Then
                    ' With binInd 2, the placeholder is @Data2.
                    Dim ParaName As String = "@Data" + binInd.ToString
                    commandValueText += ParaName + ", "
                    parameter = CreateDBParameter(ParaName, row.Item(i))
                Else
                    ' Other types, such as numbers, go through the invariant culture, so 1.5 is
                    ' written as 1.5 and not 1,5.
                    commandValueText += Convert.ToString(row.Item(colName), Globalization.CultureInfo.InvariantCulture) + ", "
                End If
            End If
        Next

        'removing comma from first build of string
        commandText = commandText.Substring(0, commandText.Length - 2)
        ' Both trims remove the trailing ", " added after each column name and value.
        commandValueText = commandValueText.Substring(0, commandValueText.Length - 2)

        commandText += commandValueText
        commandText += ")"

        Return commandText

    End Function
#End Region

#End Region

#End Region

End Class
