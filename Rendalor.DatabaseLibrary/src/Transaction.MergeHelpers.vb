' Compares the test specifications of a source model and a destination model, and copies test data
' from a source Transaction into this one, which acts as the destination. GetDatabaseDiffs and
' ReportTestsToMerge find the tests present on only one side, report them, and can switch
' unmatched destination tests off. The Get...IDWithInsert functions look up a row on the
' destination and insert it when missing. The Copy... routines do the same for setups and report
' details, then link the copies to the destination test. Every destination write goes through the
' DbCommand the caller passes in, and each step overwrites its CommandText.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.Common
Imports MSScriptControl

Partial Public Class Transaction

    ''' <summary>
    ''' Runs one query template against two databases using three-part names, all on this
    ''' transaction's connection. Source EXCEPT destination fills tblToCopy; destination EXCEPT
    ''' source fills tblToMoveNonTested. For example, if the source model has tests A and B and the
    ''' destination has B and C, A goes to tblToCopy and C to tblToMoveNonTested. Each table then
    ''' gets its SpecsID from its own side's database.
    ''' </summary>
    Public Sub GetDatabaseDiffs(srcTran As Transaction, srcModel As String, destModel As String, ByRef tblToCopy As DataTable, ByRef tblToMoveNonTested As DataTable)
        Dim destQuery As String
        ' ModelDescription is matched with LIKE, so wildcard characters in a model name can select
        ' several models. The exact-match SpecsID lookup later uses = instead.
        Dim queryFormat As String = "SELECT GroupDescription, TestDescription, MeasurementDescription, OptionCode, ProductionTest, ServiceTest FROM  {0}.dbo.Models INNER JOIN  {0}.dbo.ModelSpecsJoin ON {0}.dbo.Models.ModelID = {0}.dbo.ModelSpecsJoin.ModelID INNER JOIN  {0}.dbo.Specifications ON {0}.dbo.ModelSpecsJoin.SpecsID = {0}.dbo.Specifications.SpecsID INNER JOIN  {0}.dbo.Tests ON {0}.dbo.Specifications.TestID = {0}.dbo.Tests.TestID " & vbTab & "LEFT JOIN  {0}.dbo.TestGroup on {0}.dbo.TestGroup.GroupID= {0}.dbo.tests.GroupID  WHERE (ProductionTest=1 or ServiceTest=1) and ModelDescription like '{1}'"
        ' Single quotes in the model are doubled so the name stays one SQL literal. The database
        ' name is inserted as is.
        Dim srcQuery As String = String.Format(queryFormat, srcTran.DatabaseName, Replace(srcModel, "'", "''"))
        destQuery = String.Format(queryFormat, DatabaseName, Replace(destModel, "'", "''"))
        ' EXCEPT compares all six columns, including both flags. A test that exists on both sides
        ' but with different ProductionTest or ServiceTest values therefore lands in both tables.
        QueryRecordFromTable(tblToCopy, srcQuery & " EXCEPT " & destQuery, CommandBehavior.Default)
        srcTran.AddSpecIDtoDataTable(tblToCopy, srcModel)
        QueryRecordFromTable(tblToMoveNonTested, destQuery & " EXCEPT " & srcQuery, CommandBehavior.Default)
        AddSpecIDtoDataTable(tblToMoveNonTested, destModel)
    End Sub

    ''' <summary>
    ''' Fills a SpecsID for each row by querying this instance's own database, since the table names
    ''' are unqualified. That is why GetDatabaseDiffs calls it on srcTran for the source rows.
    ''' </summary>
    Private Sub AddSpecIDtoDataTable(ByRef table As DataTable, model As String)
        ' If the column already exists, its values are simply overwritten row by row.
        If Not table.Columns.Contains("SpecsID") Then
            table.Columns.Add(New DataColumn("SpecsID", GetType(Integer)))
        End If
        Dim baseQuery As Object = "SELECT Specifications.SpecsID FROM  Models INNER JOIN  ModelSpecsJoin ON Models.ModelID = ModelSpecsJoin.ModelID INNER JOIN  Specifications ON ModelSpecsJoin.SpecsID = Specifications.SpecsID INNER JOIN  Tests ON Specifications.TestID = Tests.TestID " & vbTab & "LEFT JOIN  TestGroup on TestGroup.GroupID= tests.GroupID "
        Dim query As String
        Dim row As DataRow
        Dim specTable As DataTable
        For Each row In table.Rows
            ' SpecsID is excluded from the WHERE clause because it is the value being looked up.
            ' The model condition is appended with AND, which relies on BuildWhereFromRow
            ' producing a WHERE clause.
            query = CStr(baseQuery + BuildWhereFromRow(row, New List(Of String)({"SpecsID"})))
            query = query & " AND ModelDescription = '" & Replace(model, "'", "''") & "'"
            specTable = New DataTable()
            QueryRecordFromTable(specTable, query, CommandBehavior.Default)
            ' Takes the first matching spec. A row with no match makes Rows(0) throw and stops the
            ' loop part way through.
            row("SpecsID") = specTable.Rows(0)("SpecsID")
        Next
    End Sub

    ''' <summary>
    ''' Does nothing unless both transactions use the same DataSource. The diff queries reach both
    ''' databases through a single connection.
    ''' </summary>
    Private Sub ReportTestsToMerge(srcTran As Transaction, srcModel As String, destModel As String, moveUnmatchedToNonTested As Boolean)
        If Not DataSource.Equals(srcTran.DataSource) Then
            Return
        End If
        Dim tblToCopy As New DataTable()
        Dim tblToMoveNonTested As New DataTable()
        GetDatabaseDiffs(srcTran, srcModel, destModel, tblToCopy, tblToMoveNonTested)
        If tblToCopy.Rows.Count > 0 Then
            reportStatus(vbCrLf & vbCrLf & "The following are tests from source database that may still need to merge:", tblToCopy, "", True)
        End If
        Dim updateSql As Object
        Dim row As DataRow
        If tblToMoveNonTested.Rows.Count > 0 Then
            reportStatus(vbCrLf & vbCrLf & "The following are tests from destination database that may need to be moved to non-tested list:", tblToMoveNonTested, "", True)
            ' Moving happens only when the caller allows it and the user answers Yes. Each
            ' unmatched destination test then has both of its flags cleared.
            If moveUnmatchedToNonTested AndAlso MsgBox("Do you want to move unmatched tests on destination database to non-tested list? ", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                For Each row In tblToMoveNonTested.Rows
                    ' The exclusion list is empty, so the SpecsID added by AddSpecIDtoDataTable is
                    ' part of the WHERE clause. This narrows each UPDATE to that one spec of the
                    ' destination model.
                    updateSql = "UPDATE ModelSpecsJoin set ProductionTest=0, ServiceTest=0  FROM Models inner join ModelSpecsJoin on Models.ModelID=ModelSpecsJoin.ModelID inner join Specifications on ModelSpecsJoin.SpecsID=Specifications.SpecsID  inner join tests on tests.TestID=Specifications.TestID inner join TestGroup on TestGroup.GroupID=Tests.GroupID " & BuildWhereFromRow(row, New List(Of String)()) & " AND  ModelDescription='" & Replace(destModel, "'", "''") & "'"
                    ' Each statement is reported before it is executed, so the log shows it even
                    ' if NonQuery fails.
                    reportStatus(CStr(vbCrLf + updateSql), "", True)
                    NonQuery(CStr(updateSql))
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compares only the first row of each table, and compares columns by position. Both tables
    ''' therefore need at least one row and the same column order. Identifier and serial/revision
    ''' columns are skipped, as are the sales spec limits when includeService is False.
    ''' </summary>
    Private Function HaveNonEditableChanges(tableS As DataTable, tableD As DataTable, editableFields As IList(Of String), ByRef changeString As String, Optional includeService As Boolean = True) As Boolean
        changeString = String.Empty
        For columnIndex As Integer = 0 To tableS.Columns.Count - 1
            Dim caption As String = tableS.Columns(columnIndex).Caption
            If caption.Equals("TestType") Then Continue For
            If caption.Equals("ServiceGroupDescription") Then Continue For
            If caption.Equals("SalesSpecUpperLimit") And Not includeService Then Continue For
            If caption.Equals("SalesSpecLowerLimit") And Not includeService Then Continue For
            If caption.Equals("TestID") Then Continue For
            If caption.Equals("SpecsID") Then Continue For
            If caption.Equals("GroupID") Then Continue For
            If caption.Equals("ServiceGroupID") Then Continue For
            If caption.Equals("ModelID") Then Continue For
            If caption.Equals("Revision") Then Continue For
            If caption.Equals("MinSerialNumber") Then Continue For
            If caption.Equals("MaxSerialNumber") Then Continue For
            If caption.Equals("DateEffective") Then Continue For
            ' Stops at the first differing column that is not editable. changeString then holds a
            ' message such as "<caption> in source: <value> in destination: <value>", and any
            ' other differences go unreported.
            If Not editableFields.Contains(caption) AndAlso Not areFieldsSame(tableS.Rows(0)(columnIndex), tableD.Rows(0)(columnIndex)) Then
                changeString = caption & " in source: " & tableS.Rows(0)(columnIndex).ToString() & " in destination: " & tableD.Rows(0)(columnIndex).ToString()
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns True as soon as any listed field exists as a column. SalesSpec fields do not count
    ''' when includeService is False, and an empty list gives False.
    ''' </summary>
    Private Function ContainsImportantFields(table As DataTable, impFieldsChangeList As IList(Of String), Optional includeService As Boolean = True) As Boolean
        For Each field As String In impFieldsChangeList
            If table.Columns.Contains(field) Then
                If field.Contains("SalesSpec") And Not includeService Then
                    Continue For
                End If
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' On the first call, creates a temp file and hands its path back through the ByRef argument,
    ''' so later calls with that variable append to the same file. Each entry starts on a new line.
    ''' </summary>
    Private Sub LogMsgFile(ByRef msgFileName As String, text As String)
        If msgFileName = String.Empty Then
            msgFileName = Path.GetTempFileName()
        End If
        File.AppendAllText(msgFileName, vbCrLf & text)
    End Sub

    ''' <summary>
    ''' Get-or-insert: the OUTPUT INSERTED.* clause fills the same filterTable, so Rows(0) holds the
    ''' FilterID on both paths. commit only controls whether the insert is reported, not whether it
    ''' runs.
    ''' </summary>
    Private Function GetFilterIDWithInsert(command As DbCommand, minSerialNumber As String, maxSerialNumber As String, Optional commit As Boolean = True) As Integer
        Dim filterTable As New DataTable()
        command.CommandText = "SELECT * FROM ModelSpecsFilter WHERE MinSerialNumber='" & Replace(minSerialNumber, "'", "''") & "' and MaxSerialNumber= '" & Replace(maxSerialNumber, "'", "''") & "'"
        ExecuteDBCommand(command, filterTable)
        If filterTable.Rows.Count = 0 Then
            command.CommandText = "INSERT INTO ModelSpecsFilter (MinSerialNumber, MaxSerialNumber) output inserted.* VALUES ('" & Replace(minSerialNumber, "'", "''") & "', '" & Replace(maxSerialNumber, "'", "''") & "')"
            ExecuteDBCommand(command, filterTable)
            If commit Then
                reportStatus(command.CommandText, "", True)
            End If
        End If
        Return CInt(filterTable.Rows(0)("FilterID"))
    End Function

    ''' <summary>
    ''' Follows the same get-or-insert pattern as GetFilterIDWithInsert, keyed on the exact group
    ''' description, with the report written to logfile.
    ''' </summary>
    Private Function GetGroupIDWithInsert(command As DbCommand, groupDescription As String, Optional commit As Boolean = True, Optional logfile As String = "") As Integer
        Dim groupTable As New DataTable()
        command.CommandText = "SELECT * FROM TestGroup WHERE GroupDescription='" & Replace(groupDescription, "'", "''") & "'"
        ExecuteDBCommand(command, groupTable)
        If groupTable.Rows.Count = 0 Then
            command.CommandText = "INSERT INTO TestGroup (GroupDescription) OUTPUT INSERTED.* VALUES ('" & Replace(groupDescription, "'", "''") & "')"
            ExecuteDBCommand(command, groupTable)
            If commit Then
                reportStatus(command.CommandText, logfile, True)
            End If
        End If
        Return CInt(groupTable.Rows(0)("GroupID"))
    End Function

    ''' <summary>
    ''' Like the other get-or-insert helpers, but first checks in sys.columns whether ServiceGroupID
    ''' is an identity column. If it is, the database assigns the ID. If not, the next ID is
    ''' computed by hand.
    ''' </summary>
    Private Function GetServiceGroupIDWithInsert(command As DbCommand, serviceGroupDescription As String, Optional commit As Boolean = True, Optional logfile As String = "") As Integer
        Dim groupTable As New DataTable()
        command.CommandText = "SELECT * FROM ServiceTestGroup WHERE ServiceGroupDescription='" & Replace(serviceGroupDescription, "'", "''") & "'"
        ExecuteDBCommand(command, groupTable)
        If groupTable.Rows.Count = 0 Then
            Dim identityTable As New DataTable()
            command.CommandText = "SELECT is_identity FROM sys.columns WHERE object_id = object_id('ServiceTestGroup') AND name = 'ServiceGroupID'"
            ExecuteDBCommand(command, identityTable)
            If Not identityTable.Rows(0)("is_identity") Then
                Dim nextID As Integer
                Dim maxTable As New DataTable()
                command.CommandText = "select max(ServiceGroupID) from ServiceTestGroup"
                ExecuteDBCommand(command, maxTable)
                ' Takes the current maximum plus one. For example, a maximum of 12 gives 13, which
                ' is then inserted explicitly.
                nextID = CInt(maxTable.Rows(0)(0) + 1)
                command.CommandText = "INSERT INTO ServiceTestGroup (ServiceGroupDescription, ServiceGroupID) OUTPUT INSERTED.* VALUES ('" & Replace(serviceGroupDescription, "'", "''") & "', " & nextID & " )"
                ExecuteDBCommand(command, groupTable)
                If commit Then
                    reportStatus(command.CommandText, logfile, True)
                End If
            Else
                command.CommandText = "INSERT INTO ServiceTestGroup (ServiceGroupDescription) OUTPUT INSERTED.* VALUES ('" & Replace(serviceGroupDescription, "'", "''") & "')"
                ExecuteDBCommand(command, groupTable)
                If commit Then
                    reportStatus(command.CommandText, logfile, True)
                End If
            End If
        End If
        Return CInt(groupTable.Rows(0)("ServiceGroupID"))
    End Function

    ''' <summary>
    ''' Copies the setups of a source test, in SetupSequence order, to a destination test. An
    ''' identical TestSetup already on the destination is reused instead of being duplicated, and
    ''' each setup is then joined to destTestID with its original sequence number.
    ''' </summary>
    Private Sub CopyTestSetup(srcTran As Transaction, srcTestID As Integer, destTestID As Integer, command As DbCommand, Optional logfile As String = "", Optional verbose As Boolean = True)
        Dim query As String
        Dim existingSetup As DataTable
        Dim srcSetups As New DataTable()
        query = "SELECT SetupSequence, TestSetup.* from TestSetupJoin inner join TestSetup on TestSetupJoin.SetupID=TestSetup.SetupID WHERE TestID=" & srcTestID & " ORDER BY SetupSequence"
        ' Source setups are read through srcTran, while all lookups and inserts go through command
        ' on the destination.
        srcTran.QueryRecordFromTable(srcSetups, query, CommandBehavior.Default)
        existingSetup = New DataTable()
        Dim setupRow As DataRow
        Dim setupID As Integer
        Dim insertedSetup As DataTable
        For Each setupRow In srcSetups.Rows
            ' Matches on every setup column except SetupSequence, which is a join-table column,
            ' and SetupID, which differs between databases.
            command.CommandText = "SELECT * from TestSetup " & BuildWhereFromRow(setupRow, New List(Of String)({"SetupSequence", "SetupID"}))
            existingSetup = New DataTable()
            ExecuteDBCommand(command, existingSetup)
            insertedSetup = New DataTable()
            If existingSetup.Rows.Count = 0 Then
                ' InsertFromRow fills insertedSetup with the new row, and the next line reads the
                ' SetupID the destination generated from it.
                reportStatus(InsertFromRow(insertedSetup, command, setupRow, "TestSetup", New List(Of String)({"SetupID", "SetupSequence"}), False, 0), logfile, verbose)
                reportStatus(vbCrLf & "Inserted SetupID: " & insertedSetup.Rows(0)("SetupID").ToString(), logfile, verbose)
                setupID = CInt(insertedSetup.Rows(0)("SetupID"))
            Else
                setupID = CInt(existingSetup.Rows(0)("SetupID"))
            End If
            ' The join row is inserted even when an existing setup was reused, so several tests
            ' can share one TestSetup row.
            command.CommandText = "INSERT INTO TestSetupJoin (TestID, SetupID, SetupSequence) VALUES (" & destTestID & ", " & setupID & ", " & CStr(setupRow("SetupSequence")) & ")"
            reportStatus(command.CommandText, logfile, verbose)
            command.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>
    ''' Copies a source test's attributes to the destination test and model. Ordinary attributes are
    ''' re-keyed and inserted directly. ExtReportID attributes point to ExtReportDetail rows, which
    ''' are matched or inserted on the destination first, so the new attribute holds the
    ''' destination's report ID.
    ''' </summary>
    Private Sub CopyTestAttributesAndReportTitles(srcTran As Transaction, srcTestID As Integer, srcModelID As Integer, destTestID As Integer, destModelID As Integer, command As DbCommand, Optional logfile As String = "", Optional verbose As Boolean = True)
        Dim query As String
        Dim srcAttributes As New DataTable()
        query = "select * from TestAttributes  where not testkey = 'ExtReportID' and ModelID= " & srcModelID & " and testid=" & srcTestID.ToString()
        srcTran.QueryRecordFromTable(srcAttributes, query, CommandBehavior.Default)
        Dim srcReports As New DataTable()
        Dim attributeRow As DataRow
        Dim destReport As DataTable
        Dim reportRow As DataRow
        query = "select ExtReportDetail.* from (select * from TestAttributes  where testkey = 'ExtReportID' and ModelID=" & srcModelID & " and testid=" & srcTestID.ToString() & ") as ta inner join ExtReportDetail on ta.TestValue=ExtReportDetail.ExtReportID"
        srcTran.QueryRecordFromTable(srcReports, query, CommandBehavior.Default)
        For Each attributeRow In srcAttributes.Rows
            ' Only the in-memory source rows are changed here. The re-keyed row is then turned
            ' into an INSERT that leaves out Taid.
            attributeRow("TestID") = destTestID
            attributeRow("ModelID") = destModelID
            command.CommandText = BuildInsertFromRow(attributeRow, "TestAttributes", New List(Of String)({"Taid"}), False, False, Nothing, 0)
            reportStatus(command.CommandText, logfile, verbose)
            command.ExecuteNonQuery()
        Next
        For Each reportRow In srcReports.Rows
            destReport = New DataTable()
            ' Looks for an identical report on the destination by every column except its ID.
            command.CommandText = "SELECT * from ExtReportDetail " & BuildWhereFromRow(reportRow, New List(Of String)({"ExtReportID"}))
            ExecuteDBCommand(command, destReport)
            ' When no match is found, InsertFromRow fills destReport with the inserted row. Either
            ' way, Rows(0) below holds the destination ExtReportID, and the first match is used if
            ' there are several.
            If destReport.Rows.Count = 0 Then
                reportStatus(InsertFromRow(destReport, command, reportRow, "ExtReportDetail", New List(Of String)({"ExtReportID"}), True, 0), logfile, verbose)
                reportStatus("Inserted ExtReportID: " & destReport.Rows(0)("ExtReportID").ToString(), logfile, verbose)
            End If
            command.CommandText = "INSERT INTO TestAttributes (TestID, ModelID, TestKey, TestValue) VALUES (" & destTestID & ", " & destModelID & ", 'ExtReportID', " & CStr(destReport.Rows(0)("ExtReportID")) & ")"
            reportStatus(command.CommandText, logfile, verbose)
            command.ExecuteNonQuery()
        Next
    End Sub
End Class
