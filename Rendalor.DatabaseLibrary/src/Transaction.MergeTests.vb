Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports SysADOX = ADOX
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Threading
Imports Rendalor.DatabaseLibrary.Adapter
Partial Public Class Transaction

#Region "Database Table functions"

    ''' <summary>
    ''' Merges the tests of srcModel in srcTran's database into destModel in this database. Each
    ''' selected source spec must match exactly one destination spec through matchFields. For a
    ''' match, it picks separate actions for the Tests, Specifications, ModelSpecsJoin, setup, point
    ''' and attribute rows. When commit is True, those actions are written in one SqlTransaction per
    ''' test. failedTbl is rebuilt on every call. The result is False only when an
    ''' InvalidOperationException abandoned the loop.
    ''' </summary>
    Public Function MergeTests(ByVal srcTran As Transaction, ByVal srcModel As String, ByVal destModel As String, ByVal specifications As List(Of String), _
                               ByVal importantFields As IList(Of String), ByVal editableFields As IList(Of String), ByVal matchFields As IList(Of String), _
                               ByVal productionT As Boolean, ByVal serviceT As Boolean, ByVal pilotT As Boolean, ByVal utilityT As Boolean, _
                               ByVal logfile As String, ByVal commit As Boolean, ByVal copyOnFailure As Boolean, ByVal moveUnmatchedToNonTested As Boolean, _
                               ByRef failedTbl As DataTable)
        ' Reset to Nothing at the start of each committed test, so the Catch blocks roll back only
        ' a transaction that was actually begun for that test.
        Dim sqlTran As SqlClient.SqlTransaction
        ' Holds the destination TestPointSet SetID read during the point comparison. It is
        ' declared at method level, so it keeps its last value when a later test's destination has
        ' no point set.
        Dim setID As Integer
        Dim filterID As Integer
        ' groupID, serviceGroupID, filterID and specID are filled during each test's commit, and
        ' read later in that same commit to build the UPDATE and INSERT statements.
        Dim groupID As Integer
        Dim serviceGroupID As Integer
        Dim specID As Integer

        ' Used only to compute the elapsed time printed in the closing summary.
        Dim startTime As DateTime = DateTime.Now
        ' One row per source spec whose destination match count was not exactly one and that was
        ' not queued for copying. The Found column holds that count, so 0 means no match and 2 or
        ' more means an ambiguous match.
        failedTbl = New DataTable
        failedTbl.Columns.Add(New DataColumn("SpecsID", GetType(Integer)))
        failedTbl.Columns.Add(New DataColumn("Criteria", GetType(String)))
        failedTbl.Columns.Add(New DataColumn("Found", GetType(Integer)))
        failedTbl.Columns.Add(New DataColumn("ProductionTest", GetType(Boolean)))
        failedTbl.Columns.Add(New DataColumn("ServiceTest", GetType(Boolean)))
        failedTbl.Columns.Add(New DataColumn("UtilityTest", GetType(Boolean)))
        failedTbl.Columns.Add(New DataColumn("PilotTest", GetType(Boolean)))
        ' The status window runs on its own thread. WaitForStatusWindow is called before the first
        ' BeginInvoke on statusWindow, and every later status-window call is marshalled through
        ' BeginInvoke.
        Dim t As New Thread(AddressOf TaskStatus)
        t.Start()
        WaitForStatusWindow()
        statusWindow.BeginInvoke(New Action(AddressOf ExpandWindowAgain))
        Dim destTable As New DataTable
        ' Resolves the destination model description to its ModelID. Single quotes are doubled so
        ' the description stays inside the SQL literal. Zero rows, or several rows with the same
        ' description, both stop the merge before anything is read from the source.
        QueryRecordFromTable(destTable, "SELECT ModelID from MODELS where ModelDescription = '" & Replace(destModel, "'", "''") & "'", CommandBehavior.Default)
        If destTable.Rows.Count <> 1 Then
            Throw New TransactionException("Failed to find model: " & destModel & " in " & source & " " & dbName)
        End If

        Dim destModelID As Integer = CType(destTable.Rows(0).Item(0), Integer)

        destTable = New DataTable
        ' Same lookup on the source connection, reusing destTable. The thrown message names the
        ' source database so the two failures can be told apart.
        srcTran.QueryRecordFromTable(destTable, "SELECT ModelID from MODELS where ModelDescription = '" & Replace(srcModel, "'", "''") & "'", CommandBehavior.Default)
        If destTable.Rows.Count <> 1 Then
            Throw New TransactionException("Failed to find model: " & srcModel & " in " & srcTran.source & " " & srcTran.dbName)
        End If
        Dim srcModelID As Integer = CType(destTable.Rows(0).Item(0), Integer)

        Dim srcTestTable As New DataTable
        ' The SELECT always starts with SpecsID and TestID. The seven fixed columns follow, then
        ' any matchFields and importantFields not already listed. The same column list is later
        ' run against the destination, so source and destination rows share column names.
        Dim commandString As String = "SELECT Specifications.SpecsID, Tests.TestID"
        Dim fields As New List(Of String)
        fields.Add("TestDescription") : fields.Add("MeasurementDescription") : fields.Add("GroupDescription") : fields.Add("ServiceTest")
        fields.Add("ProductionTest") : fields.Add("PilotTest") : fields.Add("UtilityTest")
        ' Contains keeps each column once. For example, matchFields {"TestDescription","Units"}
        ' adds only Units, because TestDescription is already present.
        For Each f As String In matchFields
            If Not fields.Contains(f) Then
                fields.Add(f)
            End If
        Next
        For Each f As String In importantFields
            If Not fields.Contains(f) Then
                fields.Add(f)
            End If
        Next
        For Each f As String In fields
            commandString &= ", " & f
        Next
        Dim commandString2 As String
        ' Chains model membership to specs, tests and test groups, so each result row is one spec
        ' of the model together with its test and group description.
        Dim fromString As String = " FROM ModelSpecsJoin " & _
                " INNER JOIN  Specifications ON ModelSpecsJoin.SpecsID = Specifications.SpecsID " & _
                "INNER JOIN Tests ON Specifications.TestID = Tests.TestID " & _
                " INNER JOIN TestGroup on TestGroup.GroupID=Tests.GroupID "
        commandString &= fromString
        ' Builds the station-type filter as an OR group and the matching ORDER BY sequence list.
        ' For example, with productionT and serviceT set, the result is " and (  ProductionTest=1
        ' OR  ServiceTest=1  )" ordered by ProductionSequence, then ServiceSequence.
        commandString2 = " and ( "
        Dim orderByString As String = " ORDER BY "
        If productionT Then
            commandString2 &= " ProductionTest=1 OR "
            orderByString &= " ProductionSequence, "
        End If
        If serviceT Then
            commandString2 &= " ServiceTest=1 OR "
            orderByString &= " ServiceSequence, "
        End If
        If pilotT Then
            commandString2 &= " PilotTest=1 OR "
            orderByString &= " PilotSequence, "
        End If
        If utilityT Then
            commandString2 &= " UtilityTest=1 OR "
            orderByString &= " UtilitySequence, "
        End If
        ' Drops the trailing "OR " (three characters) and the trailing ", " (two characters) left
        ' by the last flag that was appended.
        commandString2 = commandString2.Substring(0, commandString2.Length - 3)
        orderByString = orderByString.Substring(0, orderByString.Length - 2)
        commandString2 &= " )"
        Dim cmdLimit As String = commandString & " WHERE "
        ' An empty specifications list selects every spec of the source model. Each string entry
        ' is converted to Integer by the loop variable, so a non-numeric entry raises a cast
        ' exception before any query runs.
        If specifications.Count > 0 Then
            cmdLimit &= " Specifications.SpecsID IN ("
            For Each v As Integer In specifications
                cmdLimit &= v & ","
            Next
            ' Replaces the trailing comma with the closing parenthesis. For example, {"12","40"}
            ' gives " Specifications.SpecsID IN (12,40) and ".
            cmdLimit = cmdLimit.Substring(0, cmdLimit.Length - 1) & ") and "
        End If
        cmdLimit &= " ModelSpecsJoin.ModelID=" & srcModelID
        cmdLimit = cmdLimit & commandString2 & orderByString
        ' Source rows arrive in station-sequence order, which is the order the tests are merged
        ' and reported in.
        srcTran.QueryRecordFromTable(srcTestTable, cmdLimit, CommandBehavior.Default)

        Dim setSetupSeq As String = String.Empty
        Dim setSpecs As String = String.Empty
        ' SpecsIDs of specs that failed to match; only its Count is reported at the end.
        Dim specsIDtoCopy As New List(Of Integer)
        ' Specs with zero destination matches, queued when copyOnFailure is set. They are copied
        ' after the loop rather than merged.
        Dim specsCopyTable As New DataTable
        specsCopyTable.Columns.Add(New DataColumn("SpecsID", GetType(Integer)))
        specsCopyTable.Columns.Add(New DataColumn("ProductionTest", GetType(Boolean)))
        specsCopyTable.Columns.Add(New DataColumn("ServiceTest", GetType(Boolean)))
        specsCopyTable.Columns.Add(New DataColumn("PilotTest", GetType(Boolean)))
        specsCopyTable.Columns.Add(New DataColumn("UtilityTest", GetType(Boolean)))
        Dim failedList As New List(Of String)
        Dim notFoundList As New List(Of String)
        Dim conDest As DbConnection = Nothing
        Dim cmdDest As DbCommand = Nothing
        ' Set to True when an InvalidOperationException ends the loop. It suppresses the summary
        ' and the finished status, and makes the function return False.
        Dim beginTransaction As Boolean = False
        Dim ndx As Integer = 0

        reportStatus("Merge selected tests from " & srcTran.source & " " & srcTran.DatabaseName & " " & srcModel & " to " & source & " " & DatabaseName & " " & destModel, "", True)
        For Each srcTestRow As DataRow In srcTestTable.Rows
            'copy tests
            ndx += 1
            'create WHERE clause
            Dim wrk As String = String.Empty
            ' Builds the destination WHERE clause from the source row's matchFields values.
            ' Doubles are written unquoted, and all other values are quoted with their quotes
            ' doubled. A DBNull value turns into '' through ToString, so it matches an empty
            ' string rather than NULL.
            For Each column As String In matchFields
                If TypeOf (srcTestRow(column)) Is Double Then
                    wrk &= column & "=" & srcTestRow(column).ToString & " AND "
                Else
                    wrk &= column & "='" & Replace(srcTestRow(column).ToString, "'", "''") & "' AND "
                End If

            Next
            ' Appends the destination ModelID and the same station-type filter used for the
            ' source. For example, TestDescription "Volt's" with ModelID 7 gives
            ' "TestDescription='Volt''s' AND ModelID=7 and ( ...ProductionTest=1 )".
            wrk &= "ModelID=" & destModelID.ToString & commandString2 'specify ModelID and testtype in WHERE clause

            setSpecs = vbCrLf & vbCrLf & "*** SpecsID= " & srcTestRow("SpecsID").ToString & " *** " & "Matching criteria: " & wrk
            reportStatus(setSpecs, "", True)
            ' The criteria go to the status window every time, and to logfile only when a log path
            ' was given.
            If logfile.Length > 0 Then
                reportStatus(setSpecs, logfile, True)
            End If
            Dim foundTable As New DataTable
            ' Uses the same column list as the source query, so foundTable's row can be compared
            ' column by column with srcTestRow for importantFields later on.
            QueryRecordFromTable(foundTable, commandString & " WHERE " & wrk, CommandBehavior.Default)
            ' Only a single match can be merged, because every later step reads foundTable.Rows(0)
            ' as the one destination counterpart.
            If foundTable.Rows.Count <> 1 Then
                Dim msg As String
                msg = "FAILED to find matching test Expected: 1, found: " & foundTable.Rows.Count.ToString
                reportStatus(vbCrLf & msg, "", True)

                ' No match with copyOnFailure set: the spec's station flags are kept so the copy
                ' after the loop can choose a station type. The test does not go through the merge
                ' steps below.
                If foundTable.Rows.Count = 0 And copyOnFailure Then
                    Dim row As DataRow = specsCopyTable.NewRow
                    row.Item("SpecsID") = srcTestRow.Item("SpecsID")
                    row.Item("ProductionTest") = srcTestRow.Item("ProductionTest")
                    row.Item("ServiceTest") = srcTestRow.Item("ServiceTest")
                    row.Item("PilotTest") = srcTestRow.Item("PilotTest")
                    row.Item("UtilityTest") = srcTestRow.Item("UtilityTest")
                    specsCopyTable.Rows.Add(row)
                    notFoundList.Add("SpecsID= " & srcTestRow("SpecsID").ToString & " " & wrk & "  Found: " & foundTable.Rows.Count.ToString)
                Else
                    specsIDtoCopy.Add(CType(srcTestRow.Item("SpecsID"), Integer))
                    failedList.Add("SpecsID= " & srcTestRow("SpecsID").ToString & " " & wrk & "  Found: " & foundTable.Rows.Count.ToString)
                    Dim rowFail As DataRow = failedTbl.NewRow
                    rowFail.Item("SpecsID") = srcTestRow.Item("SpecsID")
                    rowFail.Item("Criteria") = wrk
                    rowFail.Item("Found") = foundTable.Rows.Count
                    rowFail.Item("ProductionTest") = srcTestRow.Item("ProductionTest")
                    rowFail.Item("ServiceTest") = srcTestRow.Item("ServiceTest")
                    rowFail.Item("PilotTest") = srcTestRow.Item("PilotTest")
                    rowFail.Item("UtilityTest") = srcTestRow.Item("UtilityTest")
                    failedTbl.Rows.Add(rowFail)
                    Continue For
                End If
            Else
                Dim dstTestTable As New DataTable
                Dim srcMatchTable As New DataTable
                ' dstTestTable is filled from srcTran with the source test, and srcMatchTable from
                ' this database with the matched destination test. Each holds the Tests row plus
                ' both group descriptions, so groups can be compared by description instead of by
                ' ID.
                Dim selectCmd As String = "select Tests.*, GroupDescription, ServiceGroupDescription from tests left join ServiceTestGroup on tests.ServiceGroupID=ServiceTestGroup.ServiceGroupID left join TestGroup on tests.GroupID=TestGroup.GroupID where Tests.TestID="
                srcTran.QueryRecordFromTable(dstTestTable, selectCmd & srcTestRow("TestID").ToString, CommandBehavior.Default)
                QueryRecordFromTable(srcMatchTable, selectCmd & foundTable.Rows(0).Item("TestID").ToString, CommandBehavior.Default)
                Dim srcSetupJoinTable As New DataTable
                Dim setupCommand As String = "select SetupSequence,TestSetup.* from TestSetup inner join TestSetupJoin on TestSetup.SetupID=TestSetupJoin.SetupID where TestID="
                ' Source setup rows ordered by SetupSequence, so the comparisons below see the
                ' setup in the same order on both sides.
                srcTran.QueryRecordFromTable(srcSetupJoinTable, setupCommand & srcTestRow("TestID").ToString & " ORDER BY SetupSequence", CommandBehavior.Default)
                Dim srcTestPointsTable As New DataTable
                Dim pointCommand As String = " select * from TestPointSet inner join TestPoints on TestPointSet.SetID=testpoints.SetID left join TestPointSetExtension on testpointset.SetID=TestPointSetExtension.SetID left join TestPointsExtension on TestPointsExtension.TestPointID=testpoints.TestPointID where TestID="
                ' First checks whether the source test has any TestPointSet. The full join with
                ' points runs only if one exists, so a test without points leaves an empty table
                ' for the comparison.
                srcTran.QueryRecordFromTable(srcTestPointsTable, "select * from TestPointSet where TestID=" & srcTestRow("TestID").ToString, CommandBehavior.Default)
                If srcTestPointsTable.Rows.Count > 0 Then
                    srcTestPointsTable = New DataTable
                    srcTran.QueryRecordFromTable(srcTestPointsTable, pointCommand & srcTestRow("TestID").ToString & " order by TestPointSequence", CommandBehavior.Default)
                End If

                '0 = noChange, 1 = updateTests only, 2 = update TestSetup only (test's endures), 3=update TestPoints only (test's endures), 4=update Setup and testpoints 
                '5= Attempt to match test to another existing test, 6= Insert New test
                Dim insRowPurpose As Integer = 6
                ' dstID starts as the matched destination TestID, and may be replaced by another
                ' destination test or by a newly inserted one. srcID stays the source TestID for
                ' all later copying.
                Dim dstID As Integer = CType(srcMatchTable.Rows(0).Item("TestID"), Integer)
                Dim srcID As Integer = CType(dstTestTable.Rows(0).Item("TestID"), Integer)
                Dim reportNotEqual As String = String.Empty

                ' Compares the two Tests rows while ignoring the ID columns. Any difference text
                ' placed in reportNotEqual is shown right away.
                Dim sameTests As Boolean = AreTablesSame(dstTestTable, srcMatchTable, New List(Of String) From {"TestID", "ServiceGroupID", "GroupID"}, reportNotEqual)
                If Not sameTests Then reportStatus("+ Tests record is changed.  " & reportNotEqual, "", True)
                ' Checks whether any column outside editableFields differs, which decides whether
                ' the destination Tests row may be updated in place. The destination match's
                ' ServiceTest flag is passed along.
                Dim nonEditablesChanged As Boolean = HaveNonEditableChanges(dstTestTable, srcMatchTable, editableFields, reportNotEqual, CType(foundTable.Rows(0).Item("ServiceTest"), Boolean))
                Dim foundSpec As Boolean = False
                ' With an identical Tests row, foundSpec records whether the destination test
                ' backs exactly one Specifications row. Only then may its setup or points be
                ' rewritten in place without affecting other specs.
                If sameTests Then
                    Dim dstSpecsTable As New DataTable
                    QueryRecordFromTable(dstSpecsTable, "SELECT * FROM Specifications WHERE TestID=" & foundTable.Rows(0).Item("TestID").ToString, CommandBehavior.Default)
                    If dstSpecsTable.Rows.Count = 1 Then
                        foundSpec = True
                    End If

                End If
                Dim sameSetup As Boolean = False
                Dim samePoints As Boolean = False


                If sameTests = False Then
                    If foundSpec Then
                        GoTo cont1
                    End If
                    ' Tests rows that differ in non-editable columns skip the setup and point
                    ' comparisons. sameSetup and samePoints stay False, so none of the in-place
                    ' choices below can apply.
                    If nonEditablesChanged Then
                        GoTo cont
                    End If
                End If

cont1:
                Dim destSetupJoinTable As New DataTable
                QueryRecordFromTable(destSetupJoinTable, setupCommand & foundTable.Rows(0).Item("TestID").ToString & " ORDER BY SetupSequence", CommandBehavior.Default)
                ' The setup is compared ignoring TestID and SetupID, so the same setup content
                ' under different keys counts as equal.
                If AreTablesSame(srcSetupJoinTable, destSetupJoinTable, New List(Of String) From {"TestID", "SetupID"}, reportNotEqual) Then
                    sameSetup = True
                Else
                    reportStatus("+ TestSetup record is changed.  " & reportNotEqual, "", True)
                End If
                Dim dstTestPointsTable As New DataTable
                ' Uses the same two-step read as the source, so both point tables are empty when a
                ' test has no TestPointSet and therefore compare as equal.
                QueryRecordFromTable(dstTestPointsTable, "select * from TestPointSet where TestID= " & foundTable.Rows(0).Item("TestID").ToString, CommandBehavior.Default)
                If dstTestPointsTable.Rows.Count > 0 Then
                    dstTestPointsTable = New DataTable
                    QueryRecordFromTable(dstTestPointsTable, pointCommand & foundTable.Rows(0).Item("TestID").ToString & " order by TestPointSequence", CommandBehavior.Default)
                End If
                ' Ignores the key columns of the set, points and extension tables, including the
                ' numbered duplicates the joins produce, so only point content is compared.
                If AreTablesSame(srcTestPointsTable, dstTestPointsTable, New List(Of String) From {"TestID", "SetID", "SetID1", "SetID2", "TestPointID", "TestPointID1"}, reportNotEqual) Then
                    samePoints = True
                Else
                    reportStatus("+ TestPoints record is changed.  " & reportNotEqual, "", True)
                End If
cont:
                ' Decision, in order: everything equal gives 0. Setup and points equal with only
                ' editable Tests changes gives 1. Otherwise, an identical Tests row used by a
                ' single spec gives 4, 3 or 2, depending on which of points and setup changed. For
                ' example, setup changed with equal points gives 2.
                If sameTests And sameSetup And samePoints Then
                    insRowPurpose = 0
                ElseIf sameSetup And samePoints And Not nonEditablesChanged Then
                    insRowPurpose = 1
                ElseIf sameTests And foundSpec Then
                    If Not samePoints And Not sameSetup Then
                        insRowPurpose = 4
                    ElseIf Not samePoints Then
                        insRowPurpose = 3
                    ElseIf Not sameSetup Then
                        insRowPurpose = 2
                    End If
                End If
                ' Before inserting, looks for another destination test whose joined Tests, group,
                ' setup-join and point-set columns all equal the source's, with the listed key
                ' columns left out of the WHERE clause.
                If insRowPurpose = 6 Then
                    Dim command As String = " from Tests left join TestGroup on Tests.GroupID=TestGroup.GroupID " & _
                    "left join  ServiceTestGroup on Tests.ServiceGroupID=ServiceTestGroup.ServiceGroupID " & _
                    "left join  TestSetupJoin on Tests.TestID=TestSetupJoin.TestID " & _
                    "left join testsetup on TestSetupJoin.SetupID=TestSetup.setupID " & _
                    "left join  testpointset on testpointset.TestID=Tests.TestID " & _
                     "left join  TestPointSetExtension on TestPointSetExtension.setid=testpointset.SetID "
                    Dim dstResultTbl As New DataTable
                    Dim tblList As New DataTable
                    ' Takes the first row of the source test's left-joined rows as the template
                    ' for the match. The left joins keep the Tests row even when the test has no
                    ' setup or points.
                    srcTran.QueryRecordFromTable(dstResultTbl, "select * " & command & " where Tests.TestID= " & srcTestRow.Item("TestID").ToString, CommandBehavior.Default)
                    QueryRecordFromTable( _
                        tblList, _
                        "select distinct Tests.TestID " & command & _
                        BuildWhereFromRow(dstResultTbl.Rows(0), _
                        New List(Of String) From {"TestID", "TestID1", "TestID2", "GroupID", "GroupID1", "ServiceGroupID", "ServiceGroupID1", "SetupID", "SetupID1", "SetID", "SetID1"}), _
                        CommandBehavior.Default)
                    ' Each candidate must also match the source setup sequence and the full point
                    ' list. The first one that does switches to reuse (5) and becomes dstID.
                    For Each row As DataRow In tblList.Rows
                        Dim srcMatchTable2 As New DataTable
                        QueryRecordFromTable(srcMatchTable2, setupCommand & row.Item("TestID").ToString & " ORDER BY SetupSequence", CommandBehavior.Default)
                        If AreTablesSame(srcSetupJoinTable, srcMatchTable2, New List(Of String) From {"TestID", "SetupID"}, reportNotEqual) = True Then
                            Dim dstTestPointsTable2 As New DataTable
                            QueryRecordFromTable(dstTestPointsTable2, pointCommand & row.Item("TestID").ToString & " order by TestPointSequence", CommandBehavior.Default)
                            If AreTablesSame(srcTestPointsTable, dstTestPointsTable2, New List(Of String) From {"TestID", "SetID", "SetID1", "SetID2", "TestPointID", "TestPointID1"}, reportNotEqual) Then
                                insRowPurpose = 5
                                dstID = CType(row.Item("TestID"), Integer)
                                GoTo cont3
                            End If
                        End If

                    Next
                End If
cont3:
                ' Reports the chosen Tests action. A value that reaches the final Else is 6, and
                ' is set to 6 again before the insert is announced.
                If insRowPurpose <> 0 Then
                    If insRowPurpose = 1 Then
                        reportStatus("U  Tests record can be updated.  TestSetup and TestPoints did not change.", "", True)
                    ElseIf insRowPurpose = 2 Then
                        reportStatus("TestSetup will be updated. Tests record did not change.", "", True)
                    ElseIf insRowPurpose = 3 Then
                        reportStatus("TestPoints will be updated. Tests record did not change.", "", True)
                    ElseIf insRowPurpose = 4 Then
                        reportStatus("TestSetup and TestPoints will be updated. Tests record did not change.", "", True)
                    ElseIf insRowPurpose = 5 Then
                        reportStatus("Existing TestID = " & dstID.ToString & " will be used for this test merge.  ", "", True)
                    Else
                        insRowPurpose = 6
                        reportStatus("I  New Tests record will be inserted.  ", "", True)
                    End If
                End If
                ' Specifications action: 0 leaves the row alone, 1 updates it in place, 2 inserts
                ' a new row, and 3 reuses another existing row. srcTable3 holds the full source
                ' Specifications row.
                Dim insSpecPurpose As Integer = 2
                Dim specSetValues As String = String.Empty
                Dim srcTable3 As New DataTable
                srcTran.QueryRecordFromTable(srcTable3, "select * from Specifications where SpecsID=" & srcTestRow("SpecsID").ToString, CommandBehavior.Default)
                ' A newly inserted test cannot own any spec yet, so its spec is always inserted.
                If insRowPurpose = 6 Then
                    insSpecPurpose = 2
                ElseIf insRowPurpose = 5 Then
                    ' For a reused destination test, searches its Specifications rows for one
                    ' equal to the source (ignoring SpecsID and TestID) and reuses the first hit.
                    ' If none is found, insSpecPurpose stays 2 and a spec is inserted.
                    Dim table As New DataTable
                    QueryRecordFromTable(table, "select * from Specifications where TestID=" & dstID.ToString, CommandBehavior.Default)
                    ' Changes the Tests action to 2, so at commit time the reused test's Tests row
                    ' is neither inserted nor updated and only the setup comparison runs for it.
                    insRowPurpose = 2
                    For Each row As DataRow In table.Rows
                        'create new table with row
                        Dim t2 As DataTable = table.Clone
                        ' Each candidate row is placed alone in a cloned table, so AreTablesSame
                        ' compares one spec row against the single source row.
                        t2.ImportRow(row)
                        If AreTablesSame(srcTable3, t2, New List(Of String) From {"SpecsID", "TestID"}, "") Then
                            insSpecPurpose = 3
                            specID = CType(row.Item("SpecsID"), Integer)
                            GoTo cont5
                        End If
                    Next
                    GoTo cont5
                Else
                    Dim destSpecs As New DataTable
                    QueryRecordFromTable(destSpecs, "select * from Specifications where SpecsID=" & foundTable.Rows(0).Item("SpecsID").ToString, CommandBehavior.Default)
                    ' When the matched destination spec already equals the source, nothing is
                    ' written to it, and specID points at it for the ModelSpecsJoin step.
                    If AreTablesSame(srcTable3, destSpecs, New List(Of String) From {"SpecsID", "TestID"}, reportNotEqual) Then
                        insSpecPurpose = 0
                        specID = CType(destSpecs.Rows(0).Item("SpecsID"), Integer)
                    Else
                        reportStatus("+ Specifications record is changed: " & reportNotEqual, "", True)
                        Dim tble2 As New DataTable
                        ' Otherwise, looks among all specs of dstID for one equal to the source
                        ' that can be reused instead.
                        QueryRecordFromTable(tble2, "select * from Specifications WHERE TestID=" & dstID.ToString, CommandBehavior.Default)
                        For Each row As DataRow In tble2.Rows
                            'create new table with row
                            Dim t2 As DataTable = destSpecs.Clone
                            t2.ImportRow(row)
                            If AreTablesSame(srcTable3, t2, New List(Of String) From {"SpecsID", "TestID"}, "") Then
                                insSpecPurpose = 3
                                specID = CType(row.Item("SpecsID"), Integer)
                                GoTo cont4
                            End If
                        Next
cont4:
                        If insSpecPurpose <> 3 Then
                            tble2 = New DataTable
                            ' An in-place update needs the destination spec to be joined to
                            ' exactly one ModelSpecsJoin row, and no non-editable differences.
                            ' Otherwise a new spec is inserted so that other joins keep the old
                            ' values.
                            QueryRecordFromTable(tble2, "select * from ModelSpecsJoin WHERE SpecsID=" & foundTable.Rows(0).Item("SpecsID").ToString, CommandBehavior.Default)
                            If tble2.Rows.Count = 1 And Not HaveNonEditableChanges(srcTable3, destSpecs, editableFields, reportNotEqual, CType(foundTable.Rows(0).Item("ServiceTest"), Boolean)) Then
                                insSpecPurpose = 1
                                specID = CType(destSpecs.Rows(0).Item("SpecsID"), Integer)
                                specSetValues = GetSetValuesForUpdate(srcTable3, destSpecs, New List(Of String) From {"SpecsID", "TestID"})
                            Else
                                insSpecPurpose = 2
                            End If

                        End If
                    End If
                End If
cont5:

                If insSpecPurpose <> 0 Then
                    If insSpecPurpose = 1 Then
                        reportStatus("U  Specifications record will be updated.  " & specSetValues, "", True)
                    ElseIf insSpecPurpose = 2 Then
                        reportStatus("I  New Specifications record will be inserted.", "", True)
                    ElseIf insSpecPurpose = 3 Then
                        reportStatus("Another Specifications record will be re-used.", "", True)
                    End If
                End If
                Dim listUpdateFields As New List(Of String)
                ' listUpdateFields only needs to be non-empty; a non-empty list raises the
                ' Revision of a replacing ModelSpecsJoin row. Columns starting with SALESSPEC (in
                ' any letter case) are skipped unless the source spec is a service test. Each
                ' differing column adds the SpecsID once.
                For i As Integer = 0 To importantFields.Count - 1

                    Dim col As String = importantFields(i)
                    If (IsDBNull(srcTestRow("ServiceTest")) OrElse srcTestRow("ServiceTest") = False) And col.ToUpper.StartsWith("SALESSPEC") Then
                        Continue For
                    End If
                    If areFieldsSame(srcTestRow.Item(col), foundTable.Rows(0).Item(col)) = False Then listUpdateFields.Add(CStr(srcTestRow("SpecsID")))

                Next
                Dim insModelSpecsJoinPurpose As Integer = 2
                Dim selectTbl As New DataTable
                Dim selectTbl2 As New DataTable
                ' where2 selects the source join row and where3 the destination one. Both carry
                ' the station-type filter, and where3 is reused by the UPDATE statements at commit
                ' time.
                Dim where2 As String = " Where SpecsID=" & srcTestRow("SpecsID").ToString & " and modelID=" & srcModelID.ToString & _
                    commandString2
                Dim where3 As String = " where SpecsID=" & foundTable.Rows(0).Item("SpecsID").ToString & " and modelID=" & destModelID.ToString & _
                    commandString2
                ' The join row is wrapped in a subquery and left-joined to ModelSpecsFilter, so
                ' the serial-number bounds of its FilterID come back next to the join columns.
                Dim command2 As String = "select MinSerialNumber, MaxSerialNumber, MSJ.* from (select * from ModelSpecsJoin {0} ) as MSJ left join ModelSpecsFilter on MSJ.FilterID=ModelSpecsFilter.FilterID "
                srcTran.QueryRecordFromTable(selectTbl, String.Format(command2, where2), CommandBehavior.Default)
                QueryRecordFromTable(selectTbl2, String.Format(command2, where3), CommandBehavior.Default)
                Dim foundSerialRange As Boolean = False
                ' A serial range counts as new only when a source bound is non-null and differs.
                ' For example, a source Min of "A100" against a destination NULL sets the flag. A
                ' source NULL against a destination "A100" does not.
                If areFieldsSame(selectTbl.Rows(0).Item("MinSerialNumber"), selectTbl2.Rows(0).Item("MinSerialNumber")) = False And Not IsDBNull(selectTbl.Rows(0).Item("MinSerialNumber")) Then foundSerialRange = True
                If areFieldsSame(selectTbl.Rows(0).Item("MaxSerialNumber"), selectTbl2.Rows(0).Item("MaxSerialNumber")) = False And Not IsDBNull(selectTbl.Rows(0).Item("MaxSerialNumber")) Then foundSerialRange = True
                Dim joinSetValues As String
                ' nonEditablesChanged is reused here for the two ModelSpecsJoin rows, replacing
                ' its earlier Tests-row value.
                nonEditablesChanged = HaveNonEditableChanges(selectTbl, selectTbl2, editableFields, reportNotEqual, CType(foundTable.Rows(0).Item("ServiceTest"), Boolean))
                insModelSpecsJoinPurpose = 2
                ' The join row is updated in place only when the spec is untouched and no
                ' non-editable join columns changed. A new serial range, or any difference in the
                ' remaining columns, means an update; otherwise 0. Every other case replaces the
                ' join row (2).
                If insSpecPurpose = 0 And nonEditablesChanged = False Then
                    If foundSerialRange Then
                        insModelSpecsJoinPurpose = 1
                    Else
                        joinSetValues = GetSetValuesForUpdate(selectTbl, selectTbl2, New List(Of String) From {"MinSerialNumber", "MaxSerialNumber", "FilterID", "SpecsID", "ModelID", "Revision", "DateEffective", "ProductionSequence", "ServiceSequence", "PilotSequence", "UtilitySequence"})
                        If joinSetValues.Length > 0 Then
                            insModelSpecsJoinPurpose = 1
                        Else
                            insModelSpecsJoinPurpose = 0
                        End If
                    End If
                End If
                If insModelSpecsJoinPurpose <> 0 Then
                    If insModelSpecsJoinPurpose = 1 Then
                        reportStatus("U  ModelSpecsJoin will update because new FilterID or " & joinSetValues, "", True)
                    Else
                        reportStatus("I  ModelSpecsJoin record will be replaced.", "", True)
                        If listUpdateFields.Count > 0 Then reportStatus("ModelSpecsJoin revision will increment.", "", True)
                    End If
                End If

                ' Without commit, the pass only reports the planned actions. With commit, this
                ' test's writes share one connection and one transaction.
                If commit Then
                    Try
                        sqlTran = Nothing
                        ' Connect supplies conDest and cmdDest. Binding the command to sqlTran
                        ' makes every later ExecuteNonQuery and ExecuteDBCommand on cmdDest part
                        ' of this test's transaction. The cast requires a SqlClient connection.
                        Connect(conDest, cmdDest)
                        sqlTran = CType(conDest.BeginTransaction, System.Data.SqlClient.SqlTransaction)
                        cmdDest.Connection = conDest
                        cmdDest.CommandText = vbNullString
                        cmdDest.Transaction = sqlTran
                        Dim setGroupID As Boolean = False
                        Dim setServiceGroupID As Boolean = False

                        ' Only an update or an insert of the Tests row needs destination group
                        ' IDs. They are resolved by description through cmdDest, inside the
                        ' transaction, and only when the source description is non-null and
                        ' differs from the matched test's.
                        If insRowPurpose = 1 Or insRowPurpose = 6 Then
                            If areFieldsSame(dstTestTable.Rows(0).Item("ServiceGroupDescription"), srcMatchTable.Rows(0).Item("ServiceGroupDescription")) = False And Not IsDBNull(dstTestTable.Rows(0).Item("ServiceGroupDescription")) Then
                                setServiceGroupID = True
                                serviceGroupID = GetServiceGroupIDWithInsert(cmdDest, CType(dstTestTable.Rows(0).Item("ServiceGroupDescription"), String), commit, logfile)
                            End If

                            If areFieldsSame(dstTestTable.Rows(0).Item("GroupDescription"), srcMatchTable.Rows(0).Item("GroupDescription")) = False And Not IsDBNull(dstTestTable.Rows(0).Item("GroupDescription")) Then
                                setGroupID = True
                                groupID = GetGroupIDWithInsert(cmdDest, CType(dstTestTable.Rows(0).Item("GroupDescription"), String), commit, logfile)
                            End If
                        End If
                        If insRowPurpose = 1 Then
                            ' Starts from the differing Tests columns, leaving out IDs and
                            ' descriptions, then appends the remapped group IDs. A missing source
                            ' service-group description writes ServiceGroupID=null.
                            Dim setTests As String = GetSetValuesForUpdate(dstTestTable, srcMatchTable, New List(Of String) From {"TestID", "GroupID", "ServiceGroupID", "ServiceGroupDescription", "GroupDescription"})

                            If setServiceGroupID Then
                                If setTests.Length > 0 Then setTests &= ","
                                setTests &= " ServiceGroupID=" & serviceGroupID.ToString
                            ElseIf IsDBNull(dstTestTable.Rows(0).Item("ServiceGroupDescription")) Then
                                If setTests.Length > 0 Then setTests &= ","
                                setTests &= " ServiceGroupID=null"
                            End If
                            If setGroupID Then
                                If setTests.Length > 0 Then setTests &= ","
                                setTests &= " GroupID=" & groupID.ToString
                            End If
                            ' An empty SET list would produce invalid SQL, so the UPDATE is issued
                            ' only when something changed.
                            If setTests.Length > 0 Then
                                cmdDest.CommandText = "UPDATE Tests SET " & setTests & " WHERE TestID= " & dstID
                                cmdDest.ExecuteNonQuery()
                                reportStatus(cmdDest.CommandText, logfile, True)
                            End If
                        ElseIf insRowPurpose = 6 Then

                            ' The source Tests row becomes the insert template, so its group IDs
                            ' are replaced with destination IDs: a resolved ID, NULL, or the
                            ' matched destination test's existing ID.
                            If setServiceGroupID Then
                                dstTestTable.Rows(0).Item("ServiceGroupID") = serviceGroupID
                            Else
                                If IsDBNull(dstTestTable.Rows(0).Item("ServiceGroupDescription")) Then
                                    dstTestTable.Rows(0).Item("ServiceGroupID") = DBNull.Value
                                Else
                                    dstTestTable.Rows(0).Item("ServiceGroupID") = srcMatchTable.Rows(0).Item("ServiceGroupID")
                                End If
                            End If
                            If setGroupID Then
                                dstTestTable.Rows(0).Item("GroupID") = groupID
                            Else
                                dstTestTable.Rows(0).Item("GroupID") = srcMatchTable.Rows(0).Item("GroupID")
                            End If
                            ' The insert leaves out TestID and the two description columns. The
                            ' first row returned by ExecuteDBCommand carries the new TestID, which
                            ' becomes dstID for the Specifications insert and the copies below.
                            cmdDest.CommandText = BuildInsertFromTable(dstTestTable, "Tests", New List(Of String) From {"TestID", "GroupDescription", "ServiceGroupDescription"}, True)
                            Dim dataTable2 As DataTable

                            ExecuteDBCommand(cmdDest, dataTable2)
                            reportStatus("* New row in Tests table will be inserted because " & reportNotEqual, logfile, True)
                            reportStatus(cmdDest.CommandText, logfile, True)
                            dstID = CType(dataTable2.Rows(0)("TestID"), Integer)

                        End If
                        If insSpecPurpose = 1 Then
                            If specSetValues.Length > 0 Then
                                cmdDest.CommandText = "UPDATE Specifications SET " & specSetValues & " WHERE SpecsID= " & specID.ToString
                                cmdDest.ExecuteNonQuery()
                                reportStatus(cmdDest.CommandText, logfile, True)
                            End If
                        ElseIf insSpecPurpose = 2 Then
                            ' The source spec is re-pointed to dstID (new, reused or matched)
                            ' before insertion. The returned SpecsID is read back into specID so
                            ' the new ModelSpecsJoin row can refer to it.
                            srcTable3.Rows(0).Item("TestID") = dstID
                            cmdDest.CommandText = BuildInsertFromTable(srcTable3, "Specifications", New List(Of String) From {"SpecsID"}, True)
                            Dim dataTable2 As New DataTable

                            ExecuteDBCommand(cmdDest, dataTable2)
                            reportStatus(cmdDest.CommandText, logfile, True)
                            specID = CType(dataTable2.Rows(0)("SpecsID"), Integer)

                        End If
                        If foundSerialRange Then
                            ' Gets a destination FilterID for the source serial bounds through
                            ' cmdDest, so it is part of the same transaction as the join write
                            ' that uses it.
                            filterID = GetFilterIDWithInsert(cmdDest, CType(selectTbl.Rows(0).Item("MinSerialNumber"), String), CType(selectTbl.Rows(0).Item("MaxSerialNumber"), String), commit)
                        End If
                        If insModelSpecsJoinPurpose = 1 Then
                            Dim joinUpdateValues As String
                            ' With a new serial range, FilterID stays in the comparison after
                            ' being set to the destination filter, so the UPDATE writes it.
                            ' Without one, FilterID is excluded.
                            If foundSerialRange Then
                                selectTbl.Rows(0).Item("FilterID") = filterID
                                joinUpdateValues = GetSetValuesForUpdate(selectTbl, selectTbl2, New List(Of String) From {"MinSerialNumber", "MaxSerialNumber", "SpecsID", "ModelID", "Revision", "DateEffective", "ProductionSequence", "ServiceSequence", "PilotSequence", "UtilitySequence"})
                            Else
                                joinUpdateValues = GetSetValuesForUpdate(selectTbl, selectTbl2, New List(Of String) From {"MinSerialNumber", "MaxSerialNumber", "FilterID", "SpecsID", "ModelID", "Revision", "DateEffective", "ProductionSequence", "ServiceSequence", "PilotSequence", "UtilitySequence"})
                            End If
                            If joinUpdateValues.Length > 0 Then
                                cmdDest.CommandText = "UPDATE ModelSpecsJoin SET " & joinUpdateValues & where3
                                cmdDest.ExecuteNonQuery()
                                reportStatus(cmdDest.CommandText, logfile, True)
                            End If
                        ElseIf insModelSpecsJoinPurpose = 2 Then
                            ' The old destination join row is not deleted. Its four station flags
                            ' are cleared so it stops being active, and a replacement row is
                            ' inserted.
                            cmdDest.CommandText = "UPDATE ModelSpecsJoin SET ProductionTest=0, ServiceTest=0, PilotTest=0, UtilityTest=0 " & where3
                            cmdDest.ExecuteNonQuery()
                            reportStatus(cmdDest.CommandText, logfile, True)
                            ' The replacement takes the source join row's values but the
                            ' destination model, the resolved specID and the destination's
                            ' sequences. For example, a destination Revision of 3 with an
                            ' important field changed gives Revision 4.
                            selectTbl.Rows(0).Item("ModelID") = destModelID
                            selectTbl.Rows(0).Item("SpecsID") = specID
                            selectTbl.Rows(0).Item("ProductionSequence") = selectTbl2.Rows(0).Item("ProductionSequence")
                            selectTbl.Rows(0).Item("ServiceSequence") = selectTbl2.Rows(0).Item("ServiceSequence")
                            selectTbl.Rows(0).Item("PilotSequence") = selectTbl2.Rows(0).Item("PilotSequence")
                            selectTbl.Rows(0).Item("UtilitySequence") = selectTbl2.Rows(0).Item("UtilitySequence")
                            If listUpdateFields.Count > 0 Then
                                selectTbl.Rows(0).Item("Revision") = selectTbl2.Rows(0).Item("Revision") + 1
                            End If
                            If foundSerialRange Then
                                selectTbl.Rows(0).Item("FilterID") = filterID
                            Else
                                selectTbl.Rows(0).Item("FilterID") = selectTbl2.Rows(0).Item("FilterID")
                            End If

                            selectTbl.Rows(0).Item("DateEffective") = DateTime.Now
                            ' MinSerialNumber and MaxSerialNumber come from the filter join and
                            ' are not ModelSpecsJoin columns, so they are left out of the insert.
                            cmdDest.CommandText = BuildInsertFromTable(selectTbl, "ModelSpecsJoin", New List(Of String) From {"MinSerialNumber", "MaxSerialNumber"}, False)
                            reportStatus(cmdDest.CommandText, logfile, True)
                            cmdDest.ExecuteNonQuery()
                        End If

                        'Copy Setup, TestPoints, Attributes
                        Dim srcJoinTable As New DataTable
                        Dim dstJoinTable = New DataTable
                        ' The setup is handled only for the actions 2, 4 and 6. The destination
                        ' side is read through cmdDest so that a test inserted earlier in this
                        ' transaction is visible.
                        If insRowPurpose = 2 Or insRowPurpose = 4 Or insRowPurpose = 6 Then
                            srcJoinTable = New DataTable
                            dstJoinTable = New DataTable
                            Dim commandString4 As String = "select SetupSequence,TestSetup.* from TestSetup inner join TestSetupJoin on TestSetup.SetupID=TestSetupJoin.SetupID where TestID="
                            srcTran.QueryRecordFromTable(srcJoinTable, commandString4 & srcID.ToString & " ORDER BY SetupSequence", CommandBehavior.Default)
                            cmdDest.CommandText = commandString4 & dstID.ToString & " ORDER BY SetupSequence"
                            ExecuteDBCommand(cmdDest, dstJoinTable)
                            'compare testsetup 
                            If AreTablesSame(srcJoinTable, dstJoinTable, New List(Of String) From {"TestID", "SetupID"}, "") = False Then
                                ' A new test has no setup rows, so the delete is skipped.
                                ' Otherwise the destination setup joins are removed, and the
                                ' OUTPUT rows are logged, before CopyTestSetup recreates them from
                                ' the source.
                                If dstJoinTable.Rows.Count > 0 Then
                                    cmdDest.CommandText = "delete from TestSetupJoin output deleted.* where TestID=" & dstID.ToString
                                    Dim deletedTable As New DataTable
                                    ExecuteDBCommand(cmdDest, deletedTable)
                                    reportStatus(cmdDest.CommandText, deletedTable, logfile, True)
                                End If

                                CopyTestSetup(srcTran, srcID, dstID, cmdDest, logfile, True)
                            End If
                        End If
                        'Copy TestAttributes
                        srcJoinTable = New DataTable
                        dstJoinTable = New DataTable
                        Dim stringTestAttributes As String = "select * FROM (select * from TestAttributes where TestKey like 'ExtReportID' and ModelID={0} and TestID={1}) as TA inner join ExtReportDetail on TA.TestValue=ExtReportDetail.ExtReportID UNION ALL select * FROM  (select * from TestAttributes where not TestKey like 'ExtReportID' and ModelID={0} and TestID={1}) as TA left join (select * from ExtReportDetail where ExtReportID is null) as ExtReportDetail  on TA.TestValue=ExtReportDetail.ExtReportID ORDER BY TestKey"
                        ' Attributes are checked for every merged test, whatever its Tests action.
                        ' ExtReportID attributes are compared with their report detail joined in,
                        ' the other attributes are compared sorted by TestKey, and a difference in
                        ' either sets bExtReportEqual to False.
                        stringTestAttributes = "select * from (select * from TestAttributes where TestKey like 'ExtReportID' and ModelID={0} and TestID={1}) as TA inner join ExtReportDetail on TA.TestValue=ExtReportDetail.ExtReportID "
                        Dim sql As String = String.Format(stringTestAttributes, srcModelID, srcID)
                        srcTran.QueryRecordFromTable(srcJoinTable, sql, CommandBehavior.Default)
                        cmdDest.CommandText = String.Format(stringTestAttributes, destModelID, dstID)
                        ExecuteDBCommand(cmdDest, dstJoinTable)
                        Dim bExtReportEqual As Boolean = True
                        If AreTablesSame(srcJoinTable, dstJoinTable, New List(Of String) From {"ExtReportID", "Taid", "TestID", "ModelID", "TestValue"}, "") = False Then
                            bExtReportEqual = False
                        End If
                        srcJoinTable = New DataTable
                        dstJoinTable = New DataTable
                        stringTestAttributes = "select * from TestAttributes where not TestKey like 'ExtReportID' and ModelID={0} and TestID={1}  ORDER BY TestKey"
                        sql = String.Format(stringTestAttributes, srcModelID, srcID)
                        srcTran.QueryRecordFromTable(srcJoinTable, sql, CommandBehavior.Default)
                        cmdDest.CommandText = String.Format(stringTestAttributes, destModelID, dstID)
                        ExecuteDBCommand(cmdDest, dstJoinTable)
                        If AreTablesSame(srcJoinTable, dstJoinTable, New List(Of String) From {"ExtReportID", "Taid", "TestID", "ModelID", "TestValue"}, "") = False Then
                            bExtReportEqual = False
                        End If

                        If bExtReportEqual = False Then
                            ' On any attribute difference, all destination attributes of this test
                            ' and model are deleted, with the deleted rows logged, and copied
                            ' again from the source.
                            cmdDest.CommandText = "delete from TestAttributes output deleted.* where TestID=" & dstID.ToString & " and ModelID=" & destModelID.ToString
                            Dim deletedTable As New DataTable
                            ExecuteDBCommand(cmdDest, deletedTable)
                            reportStatus(cmdDest.CommandText, deletedTable, logfile, True)
                            CopyTestAttributesAndReportTitles(srcTran, srcID, srcModelID, dstID, destModelID, cmdDest, logfile, True)
                        End If

                        'TestPoints
                        If insRowPurpose = 3 Or insRowPurpose = 4 Or insRowPurpose = 6 Then
                            srcJoinTable = New DataTable
                            dstJoinTable = New DataTable
                            Dim extraFrom As String = " from TestPointSet inner join TestPoints on TestPointSet.SetID=testpoints.SetID left join TestPointSetExtension on testpointset.SetID=TestPointSetExtension.SetID left join TestPointsExtension on TestPointsExtension.TestPointID=testpoints.TestPointID where TestID="

                            'compare testpointset
                            Dim commandString4 As String = "select TestPointSet.* " & extraFrom
                            srcTran.QueryRecordFromTable(srcJoinTable, commandString4 & srcID.ToString, CommandBehavior.Default)
                            cmdDest.CommandText = commandString4 & dstID.ToString
                            ExecuteDBCommand(cmdDest, dstJoinTable)
                            If dstJoinTable.Rows.Count > 0 Then
                                ' Remembers the destination SetID so that a missing
                                ' TestPointSetExtension row can be inserted under it below.
                                setID = CType(dstJoinTable.Rows(0).Item("SetID"), Integer)
                            End If
                            If AreTablesSame(srcJoinTable, dstJoinTable, New List(Of String) From {"TestID", "SetID"}, "") = False Then
                                ' Source without a set but destination with one: the destination
                                ' set is deleted. When both have a set, the existing destination
                                ' set is updated in place.
                                If srcJoinTable.Rows.Count = 0 And dstJoinTable.Rows.Count > 0 Then
                                    'delete rows
                                    cmdDest.CommandText = "delete from TestPointSet output deleted.* where TestID=" & dstID.ToString
                                    Dim deletedTable As New DataTable
                                    ExecuteDBCommand(cmdDest, deletedTable)
                                    'report setID and testpoints deleted

                                    reportStatus(cmdDest.CommandText, deletedTable, logfile, True)
                                ElseIf dstJoinTable.Rows.Count > 0 Then
                                    'use dstSet, do not insert
                                    Dim stringTestPoint As String = GetSetValuesForUpdate(srcJoinTable, dstJoinTable, New List(Of String) From {"SetID", "TestID"})
                                    If stringTestPoint.Length > 0 Then
                                        cmdDest.CommandText = "UPDATE TestPointSet SET " & stringTestPoint & " WHERE TestID= " & CStr(dstJoinTable.Rows(0).Item("TestID")) & " AND SetID= " & CStr(dstJoinTable.Rows(0).Item("SetID"))
                                        cmdDest.ExecuteNonQuery()
                                        reportStatus(cmdDest.CommandText, logfile, True)
                                    End If
                                End If
                            End If
                            'compare testpointsetExtension
                            commandString4 = "select TestPointSetExtension.* " & extraFrom
                            srcJoinTable = New DataTable
                            dstJoinTable = New DataTable
                            srcTran.QueryRecordFromTable(srcJoinTable, commandString4 & srcID.ToString, CommandBehavior.Default)
                            cmdDest.CommandText = commandString4 & dstID.ToString
                            ExecuteDBCommand(cmdDest, dstJoinTable)
                            If AreTablesSame(srcJoinTable, dstJoinTable, New List(Of String) From {"SetID"}, "") = False Then
                                If srcJoinTable.Rows.Count = 0 And dstJoinTable.Rows.Count > 0 Then
                                    'delete row
                                    cmdDest.CommandText = "delete from TestPointSetExtension output deleted.* where SetID=" & dstJoinTable.Rows(0).Item("SetID").ToString
                                    Dim deletedTable As New DataTable
                                    ExecuteDBCommand(cmdDest, deletedTable)
                                    'report setID and testpoints deleted

                                    reportStatus(cmdDest.CommandText, deletedTable, logfile, True)
                                ElseIf dstJoinTable.Rows.Count > 0 Then
                                    ' The extension is left-joined, so a NULL SetID in the
                                    ' destination row means the set exists but has no extension
                                    ' row. The source extension is then inserted under the
                                    ' remembered destination SetID.
                                    If IsDBNull(dstJoinTable.Rows(0).Item("SetID")) Then
                                        'insert SetID.  Make sure srcJoinTable has SetID from inserted testpointset
                                        srcJoinTable.Rows(0).Item("SetID") = setID
                                        cmdDest.CommandText = BuildInsertFromRow(srcJoinTable.Rows(0), "TestPointSetExtension", New List(Of String)(New String() {}), False, False, Nothing, 0)
                                        cmdDest.ExecuteNonQuery()
                                        reportStatus(cmdDest.CommandText, logfile, True)
                                    Else
                                        Dim stringPoint As String = GetSetValuesForUpdate(srcJoinTable, dstJoinTable, New List(Of String) From {"SetID"})
                                        If stringPoint.Length > 0 Then
                                            cmdDest.CommandText = "UPDATE TestPointSetExtension SET " & stringPoint & " WHERE SetID= " & CStr(dstJoinTable.Rows(0).Item("SetID"))
                                        End If
                                        cmdDest.ExecuteNonQuery()
                                        reportStatus(cmdDest.CommandText, logfile, True)
                                    End If
                                End If
                            End If

                            srcJoinTable = New DataTable
                            dstJoinTable = New DataTable
                            commandString4 = "select TestPoints.*, TestPointsExtension.*  " & extraFrom
                            srcTran.QueryRecordFromTable(srcJoinTable, commandString4 & srcID.ToString & " ORDER BY TestPointSequence", CommandBehavior.Default)
                            cmdDest.CommandText = commandString4 & dstID.ToString & " ORDER BY TestPointSequence"
                            ExecuteDBCommand(cmdDest, dstJoinTable)
                            ' Any difference in the point rows or their extensions is handed to
                            ' CopyTestPoints, with dstID as the target test.
                            If AreTablesSame(srcJoinTable, dstJoinTable, New List(Of String) From {"TestID", "SetID", "TestPointID", "SetID1", "TestPointID1", "SetID2"}, "") = False Then
                                CopyTestPoints(srcTran, srcID, dstID, cmdDest, logfile, True, Nothing)
                            End If

                        End If
                        ' Commits only after every statement for this test has succeeded, so a
                        ' test's changes are applied together or not at all.
                        sqlTran.Commit()
                    Catch exp As OleDbException
                        ' OLE DB and SQL failures roll back the current test and end the whole
                        ' merge with a TransactionException. Tests committed in earlier iterations
                        ' stay committed.
                        statusWindow.BeginInvoke(New Action(AddressOf ShowRollbackRetry))
                        If sqlTran IsNot Nothing Then sqlTran.Rollback()
                        Throw New TransactionException("Failed to execute OLE query ", exp)
                    Catch exp As SqlException
                        statusWindow.BeginInvoke(New Action(AddressOf ShowRollbackCancel))
                        If sqlTran IsNot Nothing Then sqlTran.Rollback()
                        Throw New TransactionException("Failed to execute SQL query ", exp)
                    Catch exp As InvalidOperationException
                        ' An InvalidOperationException rolls back the current test and leaves the
                        ' loop. The summary and the finished status are skipped and the function
                        ' returns False, but the queued copies below still run.
                        statusWindow.BeginInvoke(New Action(AddressOf ShowRollbackReset))
                        If sqlTran IsNot Nothing Then sqlTran.Rollback()
                        beginTransaction = True
                        Exit For
                    Finally
                        ' Runs after each test, including on Exit For and on rethrow, so every
                        ' test opens and closes its own connection.
                        cmdDest.Connection = conDest
                        cmdDest.CommandText = vbNullString
                        Disconnect(conDest)
                    End Try

                End If
            End If
        Next
        ' The summary lists the specs queued for copying, then the failed specs.
        If beginTransaction = False Then
            reportStatus(vbCrLf & " ----- Merge Tests is complete. ----", "", True)
            Dim execTime As TimeSpan = DateTime.Now.Subtract(startTime)
            reportStatus(vbCrLf & "Execution time: " & execTime.Hours.ToString & " hours  " & execTime.Minutes.ToString & " min. " & execTime.Seconds.ToString & " sec. " & vbCrLf, "", True)
            reportStatus(vbCrLf & "To Copy:", "", True)
            For Each line As String In notFoundList
                reportStatus(line, "", True)
            Next
            reportStatus(vbCrLf & "Failed:", "", True)
            For Each line As String In failedList
                reportStatus(line, "", True)
            Next
            reportStatus(vbCrLf & " ----------------------", "", True)
            ' This count is the number of specs recorded as failed to match.
            reportStatus(vbCrLf & specsIDtoCopy.Count.ToString & " tests failed to merge without attempting to copy.", "", True)
            If copyOnFailure Then
                reportStatus("Copy if failed is on.  Number of tests to copy: " & specsCopyTable.Rows.Count.ToString, "", True)
                If commit Then reportStatus("Attempting to copy tests that failed to merge.", "", True)
            Else
                reportStatus("Copy if failed is off.", "", True)
            End If
            If commit Then
                ' Runs only on commit, with the caller's moveUnmatchedToNonTested choice.
                ReportTestsToMerge(srcTran, srcModel, destModel, moveUnmatchedToNonTested)
            End If
        End If

        If beginTransaction = False Then
            statusWindow.BeginInvoke(New Action(AddressOf ShowFinalDone))
            statusWindow.BeginInvoke(New Action(AddressOf MarkTaskFinished))
        End If
        ' Queued zero-match specs are copied one at a time, even when the loop was abandoned. The
        ' station type is the first true flag in the order Production, Service, Pilot, and
        ' otherwise Utility. For example, a spec flagged both Service and Pilot is copied as
        ' Service.
        If copyOnFailure And commit Then
            For Each row As DataRow In specsCopyTable.Rows
                Dim lst As New List(Of String)
                lst.Add(row("SpecsID").ToString)
                Dim stationKind As Adapter.StationType
                If CType(row("ProductionTest"), Boolean) Then
                    stationKind = Adapter.StationType.Production
                ElseIf CType(row("ServiceTest"), Boolean) Then
                    stationKind = Adapter.StationType.Service
                ElseIf CType(row("PilotTest"), Boolean) Then
                    stationKind = Adapter.StationType.Pilot
                Else
                    stationKind = Adapter.StationType.Utility
                End If
                CopyTestsSQLToSQLWithTPExtensions(srcTran, srcModel, destModel, lst, stationKind, True, True)
            Next
        End If
        ' False tells the caller that the merge stopped early on an InvalidOperationException.
        If beginTransaction = True Then
            Return False
        End If
        Return True
    End Function

#End Region

End Class
