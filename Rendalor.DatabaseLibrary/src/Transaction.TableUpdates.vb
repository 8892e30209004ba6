' Copies the tables of a DataSet into database tables inside one transaction, and renumbers the
' tests of a model. RefillSQLTables turns off constraint checking on every listed table and
' optionally empties the targets. It then inserts each source row as literal SQL, one row at a
' time for Access and in UNION ALL batches for SQL Server. Unless told to only insert, it passes
' the same command to UpdateTables, which issues one statement per row, keyed by the WHERE text
' from GetWhereExpressionWithKeysForRow. Progress lines go to a status window that TaskStatus runs
' on its own thread, and WaitForStatusWindow is called before anything is posted to it.
' ReSequenceTestsAsInATE checks a model's service tests and then leaves the ordering to
' ReSequenceAsInATEWithCondition, all inside its own transaction.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Threading

Partial Public Class Transaction

    ''' <summary>
    ''' Builds the text after WHERE that picks out one row: every row of tableKeys names a key
    ''' column, and each key becomes "column = value", joined with AND. For example, keys ModelID
    ''' (Int32) and Code (String) with values 7 and O'Neil give "ModelID = 7 AND Code = 'O''Neil'".
    ''' An empty tableKeys gives an empty string.
    ''' </summary>
    Public Shared Function GetWhereExpressionWithKeysForRow(ByVal tableKeys As DataTable, ByVal row As DataRow) As String

        Dim WhereExpression As String = String.Empty
        Dim MyPrimaryKeyColumn As String

        For Each keyrow As DataRow In tableKeys.Rows
            MyPrimaryKeyColumn = CStr(keyrow.Item("PRIMARYKEYCOLUMN"))
            ' A separator goes in only after the first condition, so the text never starts or ends
            ' with AND.
            If Not WhereExpression.Equals(String.Empty) Then
                WhereExpression &= " AND "
            End If

            ' Only columns whose .NET type is String are quoted, with single quotes doubled so the
            ' value cannot end the literal early. Every other type goes in as its raw ToString()
            ' text.
            If (row.Table.Columns(MyPrimaryKeyColumn).DataType.Name = "String") Then
                WhereExpression &= MyPrimaryKeyColumn & " = '" & row.Item(MyPrimaryKeyColumn).ToString().Replace("'", "''") & "'"
            Else
                WhereExpression &= MyPrimaryKeyColumn & " = " & row.Item(MyPrimaryKeyColumn).ToString()
            End If
        Next

        Return WhereExpression
    End Function

    'Original code used a single command to update each row.  It should work but the databases can get a bit large.
    Public Function UpdateTables(ByVal command As System.Data.Common.DbCommand, ByVal targetDataSet As DataSet, ByVal tableNames As DataTable, ByVal dataSetIdentifyingColumns As DataSet) As Boolean

        ' RefillSQLTables calls this with its window open, which goes on showing the progress.
        If statusWindow Is Nothing OrElse Not statusWindow.IsHandleCreated Then
            Dim StatusThread As System.Threading.Thread = New System.Threading.Thread(AddressOf TaskStatus)
            StatusThread.Start()
            ' This waits for the thread running TaskStatus to make the window before statusWindow is used below.
            WaitForStatusWindow()
        End If

        ' For each table that has rows, this finds its identifying-columns table, checks that it
        ' is listed in tableNames, and then runs one statement per row on the caller's command, so
        ' the statements join whatever transaction that command carries.
        For Each SrcTable As DataTable In targetDataSet.Tables
            Dim message As String = SrcTable.TableName & " " & SrcTable.Rows.Count.ToString() & " rows ...." & vbCrLf
            statusWindow.BeginInvoke(New System.Action(Sub() statusWindow.TxtStatus.AppendText(message)))
            Dim n As Integer
            Dim allIndexRows() As DataRow
            If SrcTable.Rows.Count = 0 Then
                'table is empty, nothing to update
            Else
                Dim i As Integer = -1
                Dim primaryKeyList As New List(Of String)

                ' Each table in dataSetIdentifyingColumns is matched by the TABLENAME in its first
                ' row, so every such table needs at least one row. The search stops at the first
                ' match, and i keeps its index.
                For n = 0 To dataSetIdentifyingColumns.Tables.Count - 1
                    If (i > -1) Then Exit For
                    If (dataSetIdentifyingColumns.Tables(n).Rows(0).Item("TABLENAME") = SrcTable.TableName) Then
                        i = n
                        ' The Exit For leaves this loop after its first row, so primaryKeyList
                        ' gets only that row's column. The WHERE expression built below still uses
                        ' every row of the matched table.
                        For Each keyrow As DataRow In dataSetIdentifyingColumns.Tables(n).Rows
                            primaryKeyList.Add(CStr(keyrow.Item("PRIMARYKEYCOLUMN")))
                            Exit For
                        Next
                    End If
                Next

                If i < 0 Then
                    Throw New TransactionException("Failed to find identifying columns.")
                End If

                ' The table must match exactly one row of tableNames under LIKE, or the update
                ' stops with an exception. This is the same check that RefillSQLTables makes
                ' before it inserts.
                allIndexRows = tableNames.Select(String.Format("name like '{0}'", SrcTable.TableName))
                If allIndexRows.Length <> 1 Then
                    Throw New TransactionException("Failed to find dest. table" & SrcTable.TableName)
                End If

                For Each row As DataRow In SrcTable.Rows
                    Dim whereExpression As String
                    whereExpression = Transaction.GetWhereExpressionWithKeysForRow(dataSetIdentifyingColumns.Tables(i), row)
                    ' BuildUpdateFromRow turns the row, the table name, the WHERE text and the key
                    ' list into the command text, which is executed once for each row.
                    command.CommandText = BuildUpdateFromRow(row, SrcTable.TableName, whereExpression, primaryKeyList)
                    command.ExecuteNonQuery()
                Next
            End If

        Next

        ' Returns True whenever no exception escapes. Failures surface as exceptions, not as
        ' False.
        Return True
    End Function

    Public Function UpdateSQLSpecTables(ByVal targetDataSet As DataSet, ByVal tableNames As DataTable, Optional ByVal insertOnly As Boolean = False, Optional ByVal updateTargetDataSet As DataSet = Nothing, Optional ByVal updateDataSetIdentifyingColumns As DataSet = Nothing) As Boolean
        ' Identical to RefillSQLTables except that copyDatabase is False, so target rows are kept
        ' rather than deleted before the insert.
        Return RefillSQLTables(targetDataSet, tableNames, False, insertOnly, updateTargetDataSet, updateDataSetIdentifyingColumns)
    End Function

    Public Function RefillSQLTables(ByVal targetDataSet As DataSet, ByVal tableNames As DataTable, Optional ByVal copyDatabase As Boolean = True, Optional ByVal insertOnly As Boolean = False, Optional ByVal updateTargetDataSet As DataSet = Nothing, Optional ByVal dataSetIdentifyingColumns As DataSet = Nothing) As Boolean
        Dim NewTable As DataTable = New DataTable()
        Dim strSqlStatement As String
        ' These variables are the targets of the Catch clauses below, which name them without As.
        Dim oleEx As OleDb.OleDbException
        Dim sqlEx As SqlException
        Dim invalidOpEx As InvalidOperationException
        Dim reader As Common.DbDataReader
        Dim bFailed As Boolean = False
        Dim n As Integer
        Dim allIndexRows() As DataRow
        Dim hasIdentity As Boolean

        ' Nothing here means no SQL Server batch has been started yet for the current table, which
        ' the test before the first INSERT relies on.
        Dim strSQLCmd As String = Nothing

        Dim cnn As Common.DbConnection = Nothing
        Dim cmd As Common.DbCommand = Nothing

        Connect(cnn, cmd)
        Dim txn As Common.DbTransaction
        txn = cnn.BeginTransaction

        cmd.Connection = cnn
        cmd.CommandText = Nothing
        cmd.Transaction = txn

        'Disable all constraints
        For Each row As DataRow In tableNames.Rows
            ' All the ALTER statements are joined into one batch and run inside the new
            ' transaction. The Finally block builds the matching CHECK batch for the same tables.
            cmd.CommandText = cmd.CommandText + "alter table [" + row.Item("name") + "] nocheck constraint all "
        Next

        cmd.ExecuteNonQuery()

        Try
            ' A new status window is always started here. UpdateTables, called later, sees that it
            ' is open and reuses it.
            Dim StatusThread As System.Threading.Thread = New System.Threading.Thread(AddressOf TaskStatus)
            StatusThread.Start()
            WaitForStatusWindow()

            If (copyDatabase) Then
                For Each SrcTable As DataTable In targetDataSet.Tables
                    cmd.Connection = cnn
                    ' In copy mode every target table is emptied before any insert, so the tables
                    ' end up holding only the DataSet rows.
                    cmd.CommandText = "delete from [" & SrcTable.TableName & "]"
                    cmd.ExecuteNonQuery()
                Next
            Else
                System.Threading.Thread.Sleep(200)
            End If

            For Each SrcTable As DataTable In targetDataSet.Tables
                Dim message As String = SrcTable.TableName & " " & SrcTable.Rows.Count.ToString() & " rows ...." & vbCrLf
                statusWindow.BeginInvoke(New System.Action(Sub() statusWindow.TxtStatus.AppendText(message)))
                Dim n2 As Integer
                If SrcTable.Rows.Count = 0 Then
                    'table is empty, nothing to update
                Else
                    allIndexRows = tableNames.Select(String.Format("name like '{0}'", SrcTable.TableName))
                    If allIndexRows.Length <> 1 Then
                        Throw New TransactionException("Failed to find dest. table" & SrcTable.TableName)
                    End If

                    ' When the listed table has an identity column, explicit values may be
                    ' inserted into it until the matching "off" after this table's rows.
                    hasIdentity = CBool(allIndexRows(0)("TableHasIdentity"))
                    If hasIdentity Then
                        cmd.Connection = cnn
                        cmd.CommandText = "set identity_insert [" & SrcTable.TableName & "] on"
                        cmd.ExecuteNonQuery()
                    End If

                    cmd.CommandText = "SELECT * FROM [" & SrcTable.TableName & "] WHERE NULL=NULL"
                    reader = cmd.ExecuteReader(CommandBehavior.KeyInfo)

                    'Let the DataTable figure out the table schema from the reader.
                    'The reader does not report the real datatypes of the columns in the database,
                    'it reports them as DBNull type, what we really need is a copy of the database
                    'with no rows.  Fortunately, there's a simple query we can use to just copy the schema.
                    'SELECT * FROM TABLENAME WHERE NULL=NULL is your friend.
                    'Other queries, for example "SELECT TOP 1 * FROM TABLENAME", will actually grab a row
                    'and any strings in that row will be replaced with empty strings of equal length.

                    NewTable.Load(reader)
                    For Each Col As DataColumn In NewTable.Columns
                        Col.AllowDBNull = True
                        Col.ReadOnly = False
                    Next

                    ' The reader is closed before the command runs anything else, because the next
                    ' statements reuse the same command and connection.
                    If Not reader Is Nothing Then
                        If Not reader.IsClosed Then
                            reader.Close()
                        End If
                    End If

                    n = 0
                    Dim cntr As Integer = 0
                    Dim cntr2 As Integer = 0

                    ' Parameters left from an earlier table are cleared so that only this table's
                    ' byte-array parameters go with its statements.
                    If Not cmd Is Nothing Then
                        If cmd.Parameters.Count > 0 Then
                            cmd.Parameters.Clear()
                        End If
                    End If

                    ' For each row, the column list and the value list are built side by side,
                    ' with one entry per column and a trailing comma that is trimmed afterwards.
                    For Each Line As DataRow In SrcTable.Rows

                        Dim strSQLColumns As String = ""
                        Dim strSQLValues As String = ""

                        For n2 = 0 To SrcTable.Columns.Count - 1
                            strSQLColumns = strSQLColumns & "[" & SrcTable.Columns(n2).ColumnName & "],"

                            If TypeOf (Line(n2)) Is DBNull Then
                                strSQLValues = strSQLValues & "NULL,"
                            ElseIf TypeOf (Line(n2)) Is String Then
                                Dim TempString As String = CType(Line(n2), String)
                                TempString = TempString.Replace("'", "''")
                                strSQLValues = strSQLValues & "'" & TempString & "',"
                            ElseIf TypeOf (Line(n2)) Is Boolean Then
                                ' Access receives the Boolean's own string form, unquoted; SQL
                                ' Server receives 1 or 0. Any other transaction type stops the
                                ' copy with an exception.
                                If transType = TransactionType.MSAccess Then
                                    strSQLValues &= Line(n2) & ","
                                ElseIf transType = TransactionType.SQL Then
                                    If CBool(Line(n2)) Then
                                        strSQLValues &= "1,"
                                    Else
                                        strSQLValues &= "0,"
                                    End If
                                Else
                                    Throw New InvalidOperationException("Unknown TransactionType value: " & CInt(transType))
                                End If
                            ElseIf TypeOf (Line(n2)) Is Date Then
                                Dim datevalue As Date = CDate(Line(n2))
                                ' Written in the database's own culture-free form, so the PC's
                                ' date format does not change the value stored.
                                strSQLValues = strSQLValues & "'" & ConvertDateToStringNonRegional(datevalue) & "',"
                            ElseIf TypeOf (Line(n2)) Is Array Then
                                ' Byte arrays are sent as parameters rather than literals. The
                                ' name uses cntr2, the row's position within this table, and the
                                ' column number n2. cntr2 is not reset between batches, so names do
                                ' not repeat within a table.
                                strSQLValues = strSQLValues & "@Image" & CStr(cntr2) & "_" & CStr(n2) & ","
                                Dim param As Common.DbParameter
                                If transType = TransactionType.MSAccess Then
                                    param = New OleDb.OleDbParameter("@Image" & CStr(cntr2) & "_" & CStr(n2), OleDb.OleDbType.VarBinary, CInt(Line(n2).Length))
                                    param.Value = Line(n2)
                                ElseIf transType = TransactionType.SQL Then
                                    param = New SqlClient.SqlParameter("@Image" & CStr(cntr2) & "_" & CStr(n2), SqlDbType.Image, CInt(Line(n2).Length))
                                    param.Value = Line(n2)
                                Else
                                    strSQLColumns = strSQLColumns.Replace(SrcTable.Columns(n2).ColumnName & ",", "")
                                    Continue For
                                End If
                                cmd.Parameters.Add(param)
                            Else
                                ' Any other type is written in its invariant-culture form,
                                ' unquoted.
                                strSQLValues &= Convert.ToString(Line(n2), System.Globalization.CultureInfo.InvariantCulture) & ","
                            End If
                        Next n2

                        ' The trailing commas are removed here, so each table must have at least
                        ' one column.
                        strSQLColumns = strSQLColumns.Remove(strSQLColumns.Length - 1)
                        strSQLValues = strSQLValues.Remove(strSQLValues.Length - 1)

                        ' For Access each row is inserted at once, and its parameters are cleared
                        ' so they do not carry over to the next row.
                        If transType = TransactionType.MSAccess Then
                            strSqlStatement = "INSERT INTO " & SrcTable.TableName & " (" & strSQLColumns & ") VALUES (" & strSQLValues & ")"
                            cmd.Connection = cnn
                            cmd.CommandText = strSqlStatement
                            cmd.ExecuteNonQuery()
                            cmd.Parameters.Clear()
                        ElseIf transType = TransactionType.SQL Then
                            ' For SQL Server the rows accumulate into one statement, INSERT INTO
                            ' [t] (cols) SELECT v1 UNION ALL SELECT v2 ..., which is executed when
                            ' a batch ends.
                            If strSQLCmd = Nothing Then
                                strSQLCmd = "INSERT INTO [" & SrcTable.TableName & "] (" & strSQLColumns & ") SELECT " & strSQLValues
                            Else
                                strSQLCmd = strSQLCmd & " UNION ALL SELECT " & strSQLValues
                            End If
                        End If

                        cntr2 = cntr2 + 1
                        cntr = cntr + 1

                        ' A batch ends after every 5000 rows or at the table's last row. For a
                        ' table of 12000 rows, statements run at cntr2 = 5000, 10000 and 12000;
                        ' cntr restarts at 0 each time, while cntr2 keeps counting.
                        If cntr = 5000 Or cntr2 = SrcTable.Rows.Count Then
                            Dim startMessage As String = "   .... " & SrcTable.TableName & " inserting " & cntr2.ToString() & vbCrLf
                            statusWindow.BeginInvoke(New System.Action(Sub() statusWindow.TxtStatus.AppendText(startMessage)))
                            If transType = TransactionType.SQL Then
                                strSqlStatement = strSQLCmd
                                cmd.Connection = cnn
                                cmd.CommandText = strSQLCmd
                                ' DoEvents is called around the long-running insert to let this
                                ' thread's message queue be processed.
                                Windows.Forms.Application.DoEvents()
                                ' n adds up the rows reported as affected, across all batches of
                                ' the current table.
                                n = n + cmd.ExecuteNonQuery()
                                Windows.Forms.Application.DoEvents()
                            End If
                            Dim endMessage As String = "   .... " & SrcTable.TableName & " inserted " & cntr2.ToString() & vbCrLf & vbCrLf
                            statusWindow.BeginInvoke(New System.Action(Sub() statusWindow.TxtStatus.AppendText(endMessage)))
                            ' The batch's parameters are dropped together with its text, because
                            ' the next batch builds new statement text along with its own
                            ' parameters.
                            If Not cmd Is Nothing Then
                                If cmd.Parameters.Count > 0 Then
                                    cmd.Parameters.Clear()
                                End If
                            End If
                            strSQLCmd = Nothing
                            cntr = 0
                        End If
                    Next

                    If hasIdentity Then
                        cmd.Connection = cnn
                        cmd.CommandText = String.Format("set identity_insert [{0}] off", SrcTable.TableName)
                        cmd.ExecuteNonQuery()
                    End If

                    ' The per-table counters are reset so the next table's parameter names and
                    ' batches start from zero.
                    cntr2 = 0
                    strSQLCmd = Nothing
                End If
            Next

            'if not just copying the database, handle the sql spec tables with special care.
            If Not copyDatabase AndAlso Not insertOnly Then
                UpdateTables(cmd, updateTargetDataSet, tableNames, dataSetIdentifyingColumns)
            End If

            txn.Commit()
        Catch oleEx
            ' Both database errors roll back and are wrapped together with strSqlStatement, the
            ' last statement that was assigned.
            txn.Rollback()
            Throw New TransactionException("Failed to execute OLE query", strSqlStatement, oleEx)
        Catch sqlEx
            txn.Rollback()
            Throw New TransactionException("Failed to execute SQL query", strSqlStatement, sqlEx)
        Catch invalidOpEx
            ' An InvalidOperationException is not rethrown. The method rolls back and returns
            ' False.
            txn.Rollback()
            bFailed = True
        Finally
            cmd.Connection = cnn
            cmd.CommandText = Nothing

            ' Constraint checking is turned back on for every listed table, whether the work was
            ' committed or rolled back.
            For Each row As DataRow In tableNames.Rows
                cmd.CommandText = cmd.CommandText + "alter table [" + row.Item("name") + "] check constraint all "
            Next

            cmd.ExecuteNonQuery()

            Disconnect(cnn)

            ' The status window is marked stopped and closed on every path except the
            ' InvalidOperationException path, where it stays open.
            If bFailed = False Then
                statusWindow.BeginInvoke(New System.Action(AddressOf MarkTaskStopped))
                statusWindow.BeginInvoke(New System.Action(AddressOf CloseWindow))
            End If

        End Try

        If bFailed = True Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Renumbers the tests of one model in a single transaction. It returns True only after a
    ''' commit, and False after a validation failure or an InvalidOperationException.
    ''' </summary>
    Public Function ReSequenceTestsAsInATE(ByVal model As String, ByVal stationType As Adapter.StationType) As Boolean
        Dim bSuccess As Boolean = False

        Dim cnn As Common.DbConnection = Nothing
        Dim cmd As Common.DbCommand = Nothing

        Connect(cnn, cmd)

        Dim txn As Common.DbTransaction
        txn = cnn.BeginTransaction

        cmd.Connection = cnn
        cmd.CommandText = Nothing
        cmd.Transaction = txn
        ' The true value is written as 1 for SQL Server and as the quoted 'True' for Access.
        Dim trueString As String = "1"

        If transType = TransactionType.MSAccess Then
            trueString = "'True'"
        End If

        Dim dt As DataTable = New DataTable
        ' Numbering starts at 1, and the same variable is passed to every resequencing pass.
        Dim testSequenceNum As Integer = 1

        Try

            ' For service stations, the tests of the model that have no TestType or ServiceGroupID
            ' are found first. ModelDescription is matched with LIKE after quotes are doubled, so
            ' LIKE wildcards in the model still apply.
            If stationType = Adapter.StationType.Service Then
                'FIRST: find all of the tests that have TestType=0 or ServiceGroupID=0.  A test with TestType=0 is implied to be a Level 1 test in
                'many cases.  A ServiceGroupID=0 is not valid and should not ever be 0.
                cmd.CommandText = "SELECT Tests.TestID, Specifications.SpecsID, TestDescription, MeasurementDescription " & _
                " from Models INNER JOIN  ModelSpecsJoin ON Models.ModelID = ModelSpecsJoin.ModelID " & _
                "INNER JOIN  Specifications ON ModelSpecsJoin.SpecsID = Specifications.SpecsID " & _
                "INNER JOIN Tests ON Specifications.TestID = Tests.TestID " & _
                 " where (TestType is null or ServiceGroupID is null) and ModelDescription like '" & model.Replace("'", "''") & "' and ServiceTest=" & trueString

                ExecuteDBCommand(cmd, dt)

                ' If any such tests exist, every column of each one is listed in a message box.
                ' Exit Try then skips the commit, and the Finally block still disconnects.
                If dt.Rows.Count > 0 Then
                    Dim errorInfo As String = "Please fix TestType and/or ServiceGroupDescription for the following tests: " & vbCrLf

                    For Each row As DataRow In dt.Rows
                        For Each col As DataColumn In dt.Columns
                            errorInfo = errorInfo & col.ColumnName & "=" & row.Item(col.ColumnName).ToString() & ", "
                        Next
                        errorInfo = errorInfo & vbCrLf
                    Next

                    MsgBox(errorInfo)
                    txn.Rollback()
                    bSuccess = False
                    Exit Try
                End If

                ' Service tests are renumbered in two passes: first those whose TestType is not 1,
                ' then those whose TestType is 1.
                ReSequenceAsInATEWithCondition(cmd, model, stationType, " and TestType <> 1 ", testSequenceNum)
                ReSequenceAsInATEWithCondition(cmd, model, stationType, " and TestType = 1 ", testSequenceNum)
            Else
                ' Other station types are renumbered in one pass with no extra condition.
                ReSequenceAsInATEWithCondition(cmd, model, stationType, "", testSequenceNum)
            End If

            txn.Commit()
            bSuccess = True
        Catch oleEx As OleDb.OleDbException
            txn.Rollback()
            ' The command text at the moment of failure is attached to the wrapped exception.
            Throw New TransactionException("Failed to execute OLE query", cmd.CommandText, oleEx)
        Catch sqlEx As SqlException
            txn.Rollback()
            Throw New TransactionException("Failed to execute SQL query", cmd.CommandText, sqlEx)
        Catch invalidOpEx As InvalidOperationException
            ' Rolled back without rethrowing, so bSuccess stays False.
            txn.Rollback()
        Finally
            cmd.Connection = cnn
            cmd.CommandText = Nothing

            Disconnect(cnn)
        End Try

        Return bSuccess
    End Function

End Class
