' Aligns one model's per-station test sequence numbers in a second database with a source model,
' and removes unreferenced rows from the test-definition tables. FixTestSequenceSQLToSQL reads
' from srcTran and writes through this instance, with one transaction per enabled station kind.
' CleanUpNonTested asks for confirmation and starts a status thread, whose window it then drives
' through BeginInvoke. It runs an ordered chain of deletes inside a single transaction, with
' CleanUpNonTestedLogAndDelete handling each delete. That helper turns a selection query and the
' command's parameters into a T-SQL DELETE with OUTPUT deleted.*, then appends the command and the
' removed rows to a log file.
Imports System.IO
Imports Rendalor.DatabaseLibrary.SharedDefinitions
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.Common
Imports System.Data.SqlClient
Imports Rendalor.DatabaseLibrary.Adapter

Partial Public Class Transaction

#Region "DB Convert"
    ''' <summary>
    ''' Copies sequence order from srcModel in srcTran to destModel in this database, for each
    ''' station kind whose flag is True. The function has no declared return type, so callers get an
    ''' Object: True when the loop finishes, or Nothing if an InvalidOperationException stopped it.
    ''' </summary>
    Public Function FixTestSequenceSQLToSQL(ByVal srcTran As Transaction, ByVal srcModel As String, ByVal destModel As String,
                                            ByVal productionT As Boolean, ByVal serviceT As Boolean, ByVal pilotT As Boolean, ByVal utilityT As Boolean)
        ' Single quotes are doubled so model names can sit inside the quoted SQL literals below,
        ' and a Nothing model becomes an empty string.
        Dim srcModelSql As String = If(srcModel, String.Empty).Replace("'", "''")
        Dim destModelSql As String = If(destModel, String.Empty).Replace("'", "''")
        ' colCount 1 to 4 maps to Production, Service, Pilot and Utility. A kind whose flag is
        ' False hits Continue For, so it gets no query and no transaction.
        For colCount As Integer = 1 To 4
            Dim seqName As String = String.Empty
            Dim testName As String = String.Empty
            Dim stationKind As StationType
            If colCount = 1 Then
                stationKind = StationType.Production
                seqName = "ProductionSequence"
                testName = "ProductionTest"
                If productionT = True Then
                    'Do nothing
                Else
                    Continue For
                End If
            ElseIf colCount = 2 Then
                stationKind = StationType.Service
                seqName = "ServiceSequence"
                testName = "ServiceTest"
                If serviceT = True Then
                    'Do nothing
                Else
                    Continue For
                End If
            ElseIf colCount = 3 Then
                stationKind = StationType.Pilot
                seqName = "PilotSequence"
                testName = "PilotTest"
                If pilotT = True Then
                    'Do nothing
                Else
                    Continue For
                End If
            ElseIf colCount = 4 Then
                stationKind = StationType.Utility
                seqName = "UtilitySequence"
                testName = "UtilityTest"
                If utilityT = True Then
                    'Do nothing
                Else
                    Continue For
                End If
            End If

            ' These columns are selected and also used as the ORDER BY, so source and destination
            ' rows come back in the same order for comparison.
            Dim testRule = " TestDescription, MeasurementDescription, Test, Measurement,OptionCode,GroupDescription,ServiceOptionCode, ServiceGroupDescription"
            ' Placeholders: {0} is the sequence column added to the select list, {1} is the flag
            ' column that must equal 1, and {2} is the escaped model description.
            Dim selectSpec As String = "SELECT " + testRule + ", {0} FROM " &
                " Models inner join ModelSpecsJoin on Models.ModelID=ModelSpecsJoin.ModelID " &
                " inner join " &
                " Specifications on Specifications.SpecsID=ModelSpecsJoin.SpecsID inner join " &
                " Tests on Tests.TestID=Specifications.TestID inner join " &
                " TestGroup on TestGroup.GroupID=Tests.GroupID left join " &
                " ModelSpecsFilter on ModelSpecsJoin.FilterID=ModelSpecsFilter.FilterID left join " &
                " ServiceTestGroup on ServiceTestGroup.ServiceGroupID=Tests.ServiceGroupID " &
                " WHERE {1} =1 and ModelDescription='{2}' ORDER BY " + testRule
            Dim srcSpecVetTable As New DataTable
            Dim destSpecVetTable As New DataTable

            'get testRules.RuleOrder from model
            srcTran.QueryRecordFromTable(srcSpecVetTable, String.Format(selectSpec, seqName, testName, srcModelSql), CommandBehavior.Default)
            ' The destination is read through this instance and the source through srcTran, so the
            ' two tables may come from different databases.
            QueryRecordFromTable(destSpecVetTable, String.Format(selectSpec, seqName, testName, destModelSql), CommandBehavior.Default)
            Dim connOleDb As DbConnection = Nothing
            Dim command As DbCommand = Nothing
            Dim myTrans As SqlTransaction = Nothing
            Try
                Connect(connOleDb, command)
                ' The result is stored as SqlTransaction, so the connection from Connect is
                ' expected to be SQL Server. The Commit and Rollback calls below act on this
                ' transaction.
                myTrans = connOleDb.BeginTransaction()
                command.Connection = connOleDb
                command.CommandText = Nothing
                command.Transaction = myTrans
                Dim message As String = String.Empty
                ' seqName is passed to AreTablesSame as a column list. When it reports a
                ' difference, destination sequence numbers are first shifted past the source range
                ' before being overwritten.
                If Not AreTablesSame(srcSpecVetTable, destSpecVetTable, New List(Of String)(New String() {seqName}), message) Then
                    Dim maxSrcSpecVetLine As Object
                    ' The DataTable.Select expression returns the row or rows whose sequence
                    ' equals the column maximum. Only the first is used.
                    Dim srcSpecVet() As DataRow = srcSpecVetTable.Select(String.Format("{0}=MAX({0})", seqName))
                    ' An empty source table matches nothing here, so no shift is applied.
                    If srcSpecVet.Length > 0 Then
                        ' Example: the source maximum is 12, so the offset is 13 and destination
                        ' values 1..5 become 14..18. Matched rows then receive source values
                        ' 1..12, while unmatched ones stay above 12 and cannot collide with them.
                        maxSrcSpecVetLine = srcSpecVet(0)(seqName) + 1

                        selectSpec = "UPDATE ModelSpecsJoin " &
                                        "set {0} = {0} + {1} " &
                                        "FROM ModelSpecsJoin inner join Models on ModelSpecsJoin.ModelID=Models.ModelID  " &
                                        "WHERE {2}=1 and ModelDescription = '{3}'"
                        NonQuery(String.Format(selectSpec, seqName, maxSrcSpecVetLine.ToString(), testName, destModelSql))
                    End If
                End If
                ' Each source row writes its sequence value onto the destination rows of this
                ' model that match the WHERE clause BuildWhereFromRow builds from that row.
                For Each srcSpecVetRow As DataRow In srcSpecVetTable.Rows
                    selectSpec = "UPDATE ModelSpecsJoin " &
                                   "set {0} = {1} " &
                                   "FROM ModelSpecsJoin inner join Models on ModelSpecsJoin.ModelID=Models.ModelID  " &
                                   "inner join Specifications on Specifications.SpecsID=ModelSpecsJoin.SpecsID " &
                                   "inner join Tests on Specifications.TestID=Tests.TestID  " &
                                   "inner join TestGroup on Tests.GroupID=TestGroup.GroupID " &
                                   "left join ServiceTestGroup on Tests.ServiceGroupID=ServiceTestGroup.ServiceGroupID "
                    ' The flag and model filters are appended after the row-based WHERE, so only
                    ' this station kind's rows of the destination model change.
                    selectSpec = selectSpec & BuildWhereFromRow(srcSpecVetRow, New List(Of String)(New String() {seqName})) &
                                    " AND {2}=1 and ModelDescription = '{3}'"
                    NonQuery(String.Format(selectSpec, seqName, srcSpecVetRow(seqName).ToString(), testName, destModelSql))
                Next
                ' Commits once per station kind, so kinds processed earlier stay committed if a
                ' later one fails.
                myTrans.Commit()
            Catch ex As OleDb.OleDbException
                ' The transaction is rolled back and the error rethrown wrapped; the Finally block
                ' still disconnects.
                If myTrans IsNot Nothing Then myTrans.Rollback()
                Throw New TransactionException("Failed to execute OLE query ", ex)
            Catch ex As SqlException
                If myTrans IsNot Nothing Then myTrans.Rollback()
                Throw New TransactionException("Failed to execute SQL query ", ex)
            Catch ex As InvalidOperationException
                ' This path returns Nothing instead of True and leaves the loop, so the remaining
                ' station kinds are not processed.
                myTrans.Rollback()
                Return Nothing
            Finally
                ' Runs on success and after every catch, clearing the command text before the
                ' connection is closed.
                command.Connection = connOleDb
                command.CommandText = Nothing
                Disconnect(connOleDb)
            End Try
        Next colCount
        Return True
    End Function

    ''' <summary>
    ''' Deletes unreferenced test-definition rows after a Yes/No prompt. It returns True only when
    ''' the transaction committed; a No answer, an unknown model, or a swallowed
    ''' InvalidOperationException all give False.
    ''' </summary>
    Public Function CleanUpNonTested(ByVal model As String, ByVal logfilename As String) As Boolean
        Dim resultOK As Boolean = False

        Dim messageString As String = "You are about to permanently remove unused rows from tables in " &
        DataSource & " " & DatabaseName & vbNewLine & vbNewLine &
        "Deleting records is dangerous and may cause unpredictable results especially if " &
        "structural changes were made to the database."

        ' Answering No returns before any connection, thread or log write.
        Dim rslt As MsgBoxResult = MsgBox(messageString & vbNewLine + vbNewLine + "Would you like to continue?", vbYesNo, "Clean Up Non-Tested list")

        If rslt = MsgBoxResult.No Then
            Return False
        End If

        ' An empty model, or one containing "All Models", means every model: no ModelID filter is
        ' applied, and the extra orphan passes at the end run.
        model = model.Trim
        Dim ModelTable As New DataTable
        Dim OperationName As String = "Delete unused records from " & DataSource & " " & DatabaseName
        If Not model.Equals(String.Empty) AndAlso Not model.Contains("All Models") Then
            OperationName = OperationName + " Model: " & model

            ' LIKE makes wildcards in model act as a pattern. Exactly one model must match,
            ' otherwise the user is told and False is returned.
            QueryRecordFromTable(ModelTable, "SELECT ModelID FROM Models WHERE ModelDescription like '" & model.Replace("'", "''") & "'", CommandBehavior.Default)

            If ModelTable.Rows.Count <> 1 Then
                MsgBox("Failed to find a model: " & model, MsgBoxStyle.OkOnly, "Clean Up Non-Tested list")
                Return False
            End If
        End If
        ' The status thread starts before connecting. statusWindow is only touched after
        ' WaitForStatusWindow.
        Dim statThread As Threading.Thread = New Threading.Thread(AddressOf TaskStatus)
        statThread.Start()
        Dim connOleDb As DbConnection = Nothing
        Dim command As DbCommand = Nothing
        Dim myTrans As SqlTransaction

        ' The log begins with a header and a "begin tran" line. Commands written later carry a
        ' "--" prefix so they read as SQL comments.
        File.AppendAllText(logfilename, "--Clean Up Non-Tested List for " & DataSource & " " & DatabaseName & " " & Now.ToString)

        File.AppendAllText(logfilename, vbNewLine & "begin tran")
        Dim sQuery As String
        Dim sSpecsQuery As String
        Dim sTestQuery As String

        Try
            Connect(connOleDb, command)
            myTrans = connOleDb.BeginTransaction()
            command.Connection = connOleDb
            command.CommandText = Nothing
            command.Transaction = myTrans
            ' statusWindow is used through BeginInvoke from here on; the thread started above
            ' must have made the window first.
            WaitForStatusWindow()

            statusWindow.BeginInvoke(New Action(AddressOf ExpandWindow))

            reportStatus(OperationName, "", True)

            reportStatus(vbNewLine & "--- ModelSpecsJoin records which are not found in Measurements table.", "", True)
            ' Selects (ModelID, SpecsID) pairs whose four test flags are all 0 and which have no
            ' measurement on any product of that model.
            sQuery = "( " &
    " SELECT Models.ModelID, ModelSpecsJoin.SpecsID" &
    " FROM " &
    " Models" &
    " INNER JOIN " &
    " ModelSpecsJoin ON Models.ModelID=ModelSpecsJoin.ModelID " &
    " WHERE ProductionTest=0 AND ServiceTest=0 AND UtilityTest=0 AND PilotTest=0 " &
     " ) " &
     " EXCEPT " &
     " ( " &
     " SELECT Models.ModelID, Measurements.SpecsID" &
     " FROM " &
    " Measurements" &
    " INNER JOIN " &
    " Products ON Measurements.ProductID = Products.ProductID" &
    " INNER JOIN " &
    " Models ON Products.ModelID=Models.ModelID " &
     " )"

            ' Parameter names double as column names: the helper strips the '@' and adds
            ' ModelSpecsJoin.ModelID = @ModelID and the four flag tests to its WHERE clause,
            ' limiting this delete to the chosen model and zero flags.
            If ModelTable.Rows.Count > 0 Then
                command.Parameters.Add(New SqlParameter("@ModelID", ModelTable.Rows(0)("ModelID")))
            End If

            command.Parameters.Add(New SqlParameter("@ProductionTest", 0))
            command.Parameters.Add(New SqlParameter("@ServiceTest", 0))
            command.Parameters.Add(New SqlParameter("@UtilityTest", 0))
            command.Parameters.Add(New SqlParameter("@PilotTest", 0))

            CleanUpNonTestedLogAndDelete(command, "ModelSpecsJoin", logfilename, sQuery, New List(Of String)(New String() {"SpecsID", "ModelID"}))
            ' Clearing the parameters makes every later delete run without these filters, across
            ' all models even when one model was chosen.
            command.Parameters.Clear()

            reportStatus(vbNewLine & vbNewLine & "--- Specifications rows which are not referenced in ModelSpecsJoin or in Measurements tables.", "", True)

            ' This runs after the ModelSpecsJoin delete in the same transaction, so specifications
            ' released by that step count as unreferenced here.
            sQuery = "SELECT SpecsID" &
    " from Specifications " &
     " EXCEPT " &
     " ( " &
     " SELECT SpecsID" &
     " FROM" &
    " Measurements " &
     " UNION " &
    " SELECT SpecsID" &
    " FROM" &
    " ModelSpecsJoin " &
     " )"
            CleanUpNonTestedLogAndDelete(command, "Specifications", logfilename, sQuery, New List(Of String)(New String() {"SpecsID"}))

            reportStatus(vbNewLine & vbNewLine & "--- Tests which are not referenced in Specifications table.", "", True)
            ' sSpecsQuery lists tests used by no specification. It is embedded as a subquery in
            ' the next four deletes.
            sSpecsQuery = "( SELECT TestID FROM Tests" &
            " EXCEPT" &
            " SELECT TestID FROM Specifications )"

            reportStatus("", "", True)
            ' TestAttributes, TestSetupJoin and TestPointSet are cleared before Tests. Deleting
            ' Tests first would drop those TestIDs from the EXCEPT's left side, so their child
            ' rows would no longer match.
            sQuery = "SELECT TestID " &
    "FROM TestAttributes " &
    "WHERE TestID IN " & sSpecsQuery
            CleanUpNonTestedLogAndDelete(command, "TestAttributes", logfilename, sQuery, New List(Of String)(New String() {"TestID"}))

            reportStatus("", "", True)
            sQuery = "SELECT *" &
                    " FROM TestSetupJoin" &
                    " WHERE TestID IN " & sSpecsQuery
            CleanUpNonTestedLogAndDelete(command, "TestSetupJoin", logfilename, sQuery, New List(Of String)(New String() {"TestID"}))

            reportStatus("", "", True)
            sQuery = "SELECT *" &
                    " FROM TestPointSet" &
                    " WHERE TestID IN " & sSpecsQuery
            CleanUpNonTestedLogAndDelete(command, "TestPointSet", logfilename, sQuery, New List(Of String)(New String() {"TestID"}))

            reportStatus("", "", True)
            sQuery = "SELECT *" &
                    " FROM Tests" &
                    " WHERE TestID IN " & sSpecsQuery
            CleanUpNonTestedLogAndDelete(command, "Tests", logfilename, sQuery, New List(Of String)(New String() {"TestID"}))

            ' The orphan passes below run only when no single model was chosen.
            If model.Equals(String.Empty) Or model.Contains("All Models") Then
                'Delete Data sections which could reference the Models table

                reportStatus(vbNewLine & vbNewLine & "--- TestAttributes which are not referenced in Tests table.", "", True)
                sQuery = "SELECT TestID" &
                " FROM TestAttributes" &
                " EXCEPT" &
                " SELECT TestID" &
                " FROM Tests"
                CleanUpNonTestedLogAndDelete(command, "TestAttributes", logfilename, sQuery, New List(Of String)(New String() {"TestID"}))

                reportStatus(vbNewLine & vbNewLine & "--- TestAttributes which are not referenced in Models table.", "", True)
                sQuery = "SELECT ModelID" &
    " FROM TestAttributes" &
    " EXCEPT" &
     " SELECT ModelID" &
     " FROM Models"
                CleanUpNonTestedLogAndDelete(command, "TestAttributes", logfilename, sQuery, New List(Of String)(New String() {"ModelID"}))

                reportStatus(vbNewLine & vbNewLine & "--- TestSetupJoin which are not referenced in Tests table.", "", True)
                sQuery = "SELECT TestID" &
    " FROM TestSetupJoin" &
    " EXCEPT" &
     " SELECT TestID" &
     " FROM Tests"
                CleanUpNonTestedLogAndDelete(command, "TestSetupJoin", logfilename, sQuery, New List(Of String)(New String() {"TestID"}))

                reportStatus(vbNewLine & vbNewLine & "--- TestPointSet if TestID is not in Tests.", "", True)
                sQuery = "SELECT TestID" &
    " FROM TestPointSet" &
    " EXCEPT" &
    " SELECT TestID" &
    " FROM Tests"
                CleanUpNonTestedLogAndDelete(command, "TestPointSet", logfilename, sQuery, New List(Of String)(New String() {"TestID"}))

                reportStatus(vbNewLine & vbNewLine & "--- TestPointSetExtension for SetID if no TestPointSet.", "", True)
                ' Runs after the TestPointSet deletes above, so extensions of sets removed there
                ' are caught here too.
                sQuery = "SELECT SetID" &
                    " FROM TestPointSetExtension" &
    " EXCEPT" &
    " SELECT SetID" &
    " FROM TestPointSet"
                CleanUpNonTestedLogAndDelete(command, "TestPointSetExtension", logfilename, sQuery, New List(Of String)(New String() {"SetID"}))

                ' sTestQuery lists test points that have no results and whose SetID is in no
                ' TestPointSet.
                sTestQuery = " ( SELECT TestPointID " &
                "FROM TestPoints " & vbTab &
                "WHERE TestPointID NOT IN ( SELECT TestPointID FROM TestPointResults ) " &
                " INTERSECT " &
                " SELECT TestPointID FROM TestPoints WHERE SetID NOT IN (SELECT SetID FROM TestPointSet) ) "

                reportStatus(vbNewLine & vbNewLine & "--- TestPoints if TestPointID is not in TestPointResults and not in TestPointSet.", "", True)

                reportStatus("", "", True)
                ' Extension rows are removed before their TestPoints, because sTestQuery reads
                ' TestPoints and would no longer return those IDs afterwards.
                sQuery = "SELECT TestPointID" &
    " FROM TestPointsExtension" &
    " WHERE TestPointID IN " & sTestQuery
                CleanUpNonTestedLogAndDelete(command, "TestPointsExtension", logfilename, sQuery, New List(Of String)(New String() {"TestPointID"}))

                reportStatus("", "", True)
                sQuery = "SELECT TestPointID" &
    " FROM TestPoints" &
    " WHERE TestPointID IN " & sTestQuery
                CleanUpNonTestedLogAndDelete(command, "TestPoints", logfilename, sQuery, New List(Of String)(New String() {"TestPointID"}))


                ' Catches extension rows whose test point was already missing, apart from the ones
                ' removed just above.
                reportStatus(vbNewLine & vbNewLine & "--- TestPointsExtension if TestPointID is not in TestPoints.", "", True)
                sQuery = "SELECT TestPointID" &
    " from TestPointsExtension" &
    " EXCEPT" &
    " SELECT TestPointID" &
    " from TestPoints"
                CleanUpNonTestedLogAndDelete(command, "TestPointsExtension", logfilename, sQuery, New List(Of String)(New String() {"TestPointID"}))

                reportStatus(vbNewLine & vbNewLine & "--- TestSetup where SetID is not used in TestSetupJoin.", "", True)
                sQuery = "SELECT SetupID" &
                    " FROM TestSetup" &
        " EXCEPT" &
        " SELECT SetupID" &
        " FROM TestSetupJoin"
                CleanUpNonTestedLogAndDelete(command, "TestSetup", logfilename, sQuery, New List(Of String)(New String() {"SetupID"}))

                reportStatus(vbNewLine & vbNewLine & "--- ExtReportDetail where ExtReportID is not used in TestAttributes.", "", True)
                ' An ExtReportDetail row is kept while any TestAttributes row with key ExtReportID
                ' holds its ID as TestValue.
                sQuery = "SELECT ExtReportID" &
                    " FROM ExtReportDetail" &
        " EXCEPT" &
        " SELECT TestValue FROM TestAttributes WHERE TestKey='ExtReportID'"
                CleanUpNonTestedLogAndDelete(command, "ExtReportDetail", logfilename, sQuery, New List(Of String)(New String() {"ExtReportID"}))
            End If

            ' The log ends with a "rollback tran" line, and then the database transaction is
            ' committed.
            File.AppendAllText(logfilename, vbNewLine & "rollback tran")
            myTrans.Commit()
            resultOK = True
        Catch ex As OleDb.OleDbException
            ' Each catch reports the message and shows a rollback state on the status window
            ' before rolling back. OleDb and SQL errors are rethrown wrapped, while
            ' InvalidOperationException is swallowed and resultOK stays False.
            reportStatus(vbNewLine & vbNewLine & ex.Message, "", True)
            statusWindow.BeginInvoke(New Action(AddressOf ShowRollbackStart))
            myTrans.Rollback()
            Throw New TransactionException("Failed to execute OLE query ", ex)
        Catch ex As SqlException
            reportStatus(vbNewLine & vbNewLine & ex.Message, "", True)
            statusWindow.BeginInvoke(New Action(AddressOf ShowRollbackStep))
            myTrans.Rollback()
            Throw New TransactionException("Failed to execute SQL query ", ex)
        Catch ex As InvalidOperationException
            reportStatus(vbNewLine & vbNewLine & ex.Message, "", True)
            statusWindow.BeginInvoke(New Action(AddressOf ShowRollbackEnd))
            myTrans.Rollback()
        Finally
            ' Runs whether the deletes committed or failed, so the connection is always closed
            ' here.
            command.Connection = connOleDb
            command.CommandText = Nothing

            Disconnect(connOleDb)
        End Try

        ' Reached only when no exception escaped, so after a rethrow the status window is not
        ' marked complete.
        statusWindow.BeginInvoke(New Action(AddressOf MarkTaskComplete))
        Return resultOK
    End Function

    ''' <summary>
    ''' Runs one logged delete on the shared command and transaction, and appends each removed row
    ''' to the log. It always returns 0.
    ''' </summary>
    Private Function CleanUpNonTestedLogAndDelete(ByVal command As System.Data.Common.DbCommand, ByVal tblName As String, ByVal logfilename As String,
        ByVal selectionQuery As String, ByVal joinFields As List(Of String)) As Integer

        File.AppendAllText(logfilename, vbNewLine & vbNewLine & "-- ****  " & tblName & "  ****")

        ' Example for ModelSpecsJoin with fields SpecsID and ModelID: "DELETE FROM ModelSpecsJoin
        ' output deleted.* FROM ModelSpecsJoin INNER JOIN (query ) AS selection ON
        ' selection.SpecsID = ModelSpecsJoin.SpecsID AND selection.ModelID =
        ' ModelSpecsJoin.ModelID".
        command.CommandText = String.Format("DELETE FROM " & tblName & " output deleted.* FROM {0} INNER JOIN ({1} ) AS selection ON ", tblName, selectionQuery)

        For Each onejoinField As String In joinFields
            command.CommandText = command.CommandText + "selection." + onejoinField + " = " + tblName + "." + onejoinField + " AND "
        Next
        ' Cuts the trailing "AND " (4 characters), leaving a trailing space. Every caller passes
        ' at least one join field, so the text always ends with "AND " here.
        command.CommandText = command.CommandText.Substring(0, command.CommandText.Length - 4)
        If command.Parameters.Count > 0 Then
            command.CommandText = command.CommandText + " WHERE "
        End If

        ' Each parameter becomes a filter on the column of the same name: "@ModelID" gives
        ' "ModelSpecsJoin.ModelID = @ModelID". The trailing "AND " is cut afterwards.
        For Each oneparm As SqlParameter In command.Parameters
            command.CommandText = command.CommandText + tblName + "." + oneparm.ParameterName.Substring(1, oneparm.ParameterName.Length - 1) + " = " + oneparm.ParameterName + " AND "
            reportStatus("With parameter: " & oneparm.ParameterName & " = " & oneparm.Value.ToString, "", True)
            File.AppendAllText(logfilename, vbNewLine & "--With parameter: " & oneparm.ParameterName & " = " & oneparm.Value.ToString)
        Next
        If command.Parameters.Count > 0 Then
            command.CommandText = command.CommandText.Substring(0, command.CommandText.Length - 4)
        End If
        reportStatus(command.CommandText, "", True)
        File.AppendAllText(logfilename, vbNewLine & "--" & command.CommandText)
        Dim recTable As New DataTable
        ' recTable is expected to receive the rows from OUTPUT deleted.*, and its row count is
        ' reported as the number deleted.
        ExecuteDBCommand(command, recTable)

        reportStatus(recTable.Rows.Count.ToString & " row(s) have been deleted from " & tblName, "", True)

        Dim logStr As String = String.Empty
        Dim rowStr As String
        For Each row As DataRow In recTable.Rows
            ' Each deleted row is turned into a log line by BuildInsertFromRow.
            rowStr = BuildInsertFromRow(row, tblName, New List(Of String), True, True, Nothing, 0)
            logStr = logStr & rowStr & vbNewLine
            ' The buffer is flushed once it passes 200000 characters, so the string does not hold
            ' every row at once. The remainder is written after the loop.
            If logStr.Length > 200000 Then
                File.AppendAllText(logfilename, vbNewLine & logStr)
                logStr = String.Empty
            End If
        Next
        File.AppendAllText(logfilename, vbNewLine & logStr)
        ' Nothing converts to 0 for an Integer, so the result never carries the row count.
        Return Nothing
    End Function

#End Region

End Class
