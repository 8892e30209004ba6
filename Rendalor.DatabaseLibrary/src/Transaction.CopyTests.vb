' Copies the test definitions behind a chosen list of specifications for one model from the
' database of another Transaction (srcTran) into this Transaction's database, all within one
' SqlTransaction. Each source specification/test pair passing the station filter is handled in
' turn. If the destination already holds a test with the same content and identical test points,
' setup, attributes and report details, it is reused by linking Specifications and ModelSpecsJoin
' rows. Otherwise the group, test, specification, ModelSpecsJoin row, setup and points are
' inserted fresh. Progress is posted to statusWindow through BeginInvoke, and all inserts commit
' together at the end or roll back on a caught database or invalid-operation error.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Linq
Imports System.Threading

Partial Public Class Transaction

#Region "Methods: Copy from one database to another - Test definition tables ONLY"

    ''' <summary>
    ''' Copies all tests from one database for a specific model to another database
    ''' </summary>
    ''' <param name="srcTran">Contains the source transaction to the source database with Tests and TestSetup tables</param>
    ''' <param name="srcModel">Source model to copy from.</param>
    ''' <param name="destModel">Destination model name</param>
    ''' <param name="specifications">List of SpecificationID's to be copied; NOTE: implies the tests that are represented by the specification</param>
    ''' <param name="station">Determine which station field should be considered: Production, Utility, Service or Pilot</param>
    ''' <param name="threadStarted">Indicates if the status thread has already been started by the caller</param>
    ''' <param name="verbose">Indicates if the warning and information notices are to be shown.</param>
    Public Function CopyTestsSQLToSQLWithTPExtensions(ByVal srcTran As Transaction, ByVal srcModel As String, ByVal destModel As String, ByVal specifications As List(Of String),
                                                      ByVal station As Adapter.StationType, Optional ByVal threadStarted As Boolean = False, Optional ByVal verbose As Boolean = True)
        ' cn and cmd start as Nothing and are used right after Connect, so Connect must supply
        ' both an open connection and a command for it.
        Dim cn As DbConnection = Nothing
        Dim cmd As DbCommand = Nothing
        ' Set only when an InvalidOperationException is caught; it suppresses MarkTaskEnded and
        ' makes the function return False instead of True.
        Dim EndFunction = False

        Connect(cn, cmd)
        ' The destination connection must be SQL Server for this cast to succeed; every statement
        ' run through cmd joins tx, so the whole copy commits or rolls back as one unit.
        Dim tx As SqlTransaction = CType(cn.BeginTransaction, SqlTransaction)
        cmd.Connection = cn
        cmd.CommandText = Nothing
        cmd.Transaction = tx

        Try
            ' ********************************
            ' TEST DEFINITION TABLES
            ' ********************************
            Dim thr As System.Threading.Thread
            Dim modelID As Integer
            Dim s As String
            Dim sourceModelID As Integer
            Dim sourceSpecsList As DataTable
            Dim instTestDetail As String
            ' Holds the answer from the last duplicate-test prompt: "SKIPPED" after No, "COPIED"
            ' after Yes. Once warnings are turned off, "SKIPPED" makes later duplicates skip
            ' silently.
            Dim PrintWarningDialog As String = String.Empty
            ' Starts from verbose, so with verbose False no prompt is ever shown;
            ' PrintWarningDialog then stays empty and duplicates are never skipped, only compared.
            Dim showWarnings As Boolean = verbose
            ' Makes the follow-up "keep seeing warnings?" question appear at most once per call.
            Dim saveDontShowAgain = True
            Dim i As Integer
            Dim specsNum As Integer
            Dim testID As Integer

            Dim beginTime As DateTime, endTime As DateTime
            Dim destinTP As DataTable
            ' One flag per destination candidate test; True means its points, setup, attributes
            ' and report details matched the source test.
            Dim copySetupAndTP() As Boolean
            Try
                ' testTP carries the Message and tables that the status-window callbacks read, so
                ' Message is set just before each BeginInvoke that displays it.
                Dim testTP As CopyJob
                testTP = New CopyJob()
                testTP.Owner = Me
                Dim completedTests As CopyJob.RecordProgressLog = Nothing
                ' A caller that already runs the status thread passes threadStarted True;
                ' otherwise the thread and its window are created here before any BeginInvoke on
                ' statusWindow.
                If Not threadStarted Then
                    thr = New Threading.Thread(AddressOf TaskStatus)
                    thr.Start()
                    ' This waits for the status thread to make the window before statusWindow is
                    ' first invoked.
                    WaitForStatusWindow()
                    statusWindow.BeginInvoke(New Action(AddressOf ShrinkWindowFinal))
                End If

                testTP.GroupTable = New DataTable
                destinTP = New DataTable
                ' The destination ModelID is looked up by description; a missing model is created
                ' with OUTPUT inserted.*, so both branches leave the new or existing row in
                ' GroupTable.
                cmd.CommandText = "SELECT ModelID from MODELS where ModelDescription = '" & EscapeSqlText(destModel) & "'"
                ExecuteDBCommand(cmd, testTP.GroupTable)
                If testTP.GroupTable.Rows.Count = 0 Then
                    testTP.Message = "Creating model " & destModel & " in " & source & " " & dbName
                    statusWindow.BeginInvoke(New Action(AddressOf testTP.AppendMessageStart))
                    testTP.GroupTable = New DataTable
                    cmd.CommandText = "insert into models (ModelDescription) output inserted.* values( '" & EscapeSqlText(destModel) & "' )"
                    ExecuteDBCommand(cmd, testTP.GroupTable)
                Else
                    testTP.Message = "Begin copy from " & srcTran.DataSource & " " & srcTran.DatabaseName & " to " & source & " " & dbName
                    statusWindow.BeginInvoke(New Action(AddressOf testTP.AppendMessageEnd))
                End If
                ' Reads the first column of the first row, which must be ModelID both for the
                ' SELECT result and for the inserted row.
                modelID = CInt(testTP.GroupTable.Rows(0).Item(0))

                testTP.GroupTable = New DataTable
                ' The source model must already exist; with no matching row, Rows(0) throws.
                srcTran.QueryRecordFromTable(testTP.GroupTable, "SELECT ModelID from MODELS where ModelDescription = '" & EscapeSqlText(srcModel) & "'", CommandBehavior.Default)
                sourceModelID = CInt(testTP.GroupTable.Rows(0).Item(0))

                testTP.RecordTable = New DataTable
                ' build the specifications string based on the list provided
                s = "SELECT Specifications.SpecsID, Tests.TestID FROM ModelSpecsJoin  INNER JOIN  Specifications ON ModelSpecsJoin.SpecsID = Specifications.SpecsID INNER JOIN Tests ON Specifications.TestID = Tests.TestID WHERE Specifications.SpecsID IN ("
                ' specsNum is an Integer while the list holds strings, so with Option Strict Off
                ' each entry is converted to a number here; a non-numeric entry fails the
                ' conversion.
                For Each specsNum In specifications
                    s = s + CStr(specsNum) + ","
                Next
                ' Drops the trailing comma. Example: {"12","15"} gives "IN (12,15,", which becomes
                ' "IN (12,15) and ModelSpecsJoin.ModelID=" plus the source ID.
                s = s.Substring(0, s.Length - 1) + ") and ModelSpecsJoin.ModelID=" & CStr(sourceModelID)


                ' The station chooses both the flag column the rows must have set and the sequence
                ' column that orders them; instTestDetail keeps that flag name for the later
                ' Specifications and ModelSpecsJoin queries, defaulting to ProductionTest.
                instTestDetail = "ProductionTest"
                If station = Adapter.StationType.Production Then
                    s = s + " and ProductionTest=1 ORDER BY ProductionSequence"
                ElseIf station = Adapter.StationType.Pilot Then
                    instTestDetail = "PilotTest"
                    s = s + " and PilotTest=1 ORDER BY PilotSequence"
                ElseIf station = Adapter.StationType.Utility Then
                    instTestDetail = "UtilityTest"
                    s = s + " and UtilityTest=1 ORDER BY UtilitySequence"
                ElseIf station = Adapter.StationType.Service Then
                    instTestDetail = "ServiceTest"
                    s = s + " and ServiceTest=1 ORDER BY ServiceSequence"
                End If
                srcTran.QueryRecordFromTable(testTP.RecordTable, s, CommandBehavior.Default)
                Dim testtmp As DataRow

                beginTime = System.DateTime.Now
                ' Counts processed records for the progress log; it begins at 1 and rises once per
                ' record after that record's log callback is queued.
                testTP.RecordIndex = 1
                ' Created once, before the loop, so the same table is handed to every
                ' CopyTestPoints call across all copied tests.
                sourceSpecsList = New DataTable
                sourceSpecsList.Columns.Add(New DataColumn("sourceSetID", GetType(Integer)))
                sourceSpecsList.Columns.Add(New DataColumn("destinSetID", GetType(Integer)))
                For Each testtmp In testTP.RecordTable.Rows
                    ' A new progress object is made for each record and built from the previous
                    ' one; delegates already queued stay bound to their own instance, so later
                    ' tables do not overwrite what an earlier callback reads.
                    completedTests = New CopyJob.RecordProgressLog(completedTests)
                    completedTests.Context = testTP
                    statusWindow.BeginInvoke(New Action(AddressOf completedTests.LogRecordProgress))

                    testTP.RecordIndex = testTP.RecordIndex + 1
                    Dim destMSJ As DataTable = New DataTable
                    Dim linkedRow As Integer = 0
                    Dim srcTests As DataTable = New DataTable
                    Dim destSpecs As DataTable = New DataTable
                    completedTests.SpecsTable = New DataTable
                    ' build new query based on TestID from specifications
                    Dim strSQLtmp = "SELECT GroupDescription, ServiceGroupDescription, Tests.* from  Tests LEFT JOIN TestGroup on Tests.GroupID=TestGroup.GroupID LEFT JOIN  ServiceTestGroup on ServiceTestGroup.ServiceGroupID=Tests.ServiceGroupID"
                    s = strSQLtmp + " WHERE TestID = " & testtmp("TestID").ToString
                    srcTests.TableName = "Tests"
                    srcTran.QueryRecordFromTable(srcTests, s, CommandBehavior.Default)

                    testTP.Message = ControlChars.CrLf & "***" + ControlChars.CrLf & "Source TestID = " & testtmp("TestID").ToString + "; TestDescription: " + srcTests.Rows(0).Item("TestDescription") +
                                 "; MeasurementDescription: " + srcTests.Rows(0).Item("MeasurementDescription") + "; GroupDescription: " + srcTests.Rows(0).Item("GroupDescription")

                    statusWindow.BeginInvoke(New Action(AddressOf completedTests.AppendMessageRaw))

                    completedTests.TestTable = New DataTable
                    ' The destination is searched on every source column except the three IDs, so
                    ' existing tests are found by content; several destination rows can match.
                    cmd.CommandText = strSQLtmp & BuildWhereFromTable(srcTests, New List(Of String)({"TestID", "GroupID", "ServiceGroupID"}))
                    ExecuteDBCommand(cmd, completedTests.TestTable)

                    s = "select ModelDescription, Specifications.* from Specifications inner join modelspecsjoin on Specifications.specsid=ModelSpecsJoin.specsid inner join  models on models.modelid=modelspecsjoin.ModelID "
                    ' Re-reads the source specification for the source model with the station flag
                    ' set; this row becomes the template for destination Specifications rows.
                    s = s + " where ModelDescription ='" + EscapeSqlText(srcModel) + "' and " + instTestDetail + "=1 and  Specifications.SpecsID=" & testtmp("SpecsID").ToString
                    srcTran.QueryRecordFromTable(destSpecs, s, CommandBehavior.Default)
                    ' More than one row means the source link is ambiguous, so the copy aborts;
                    ' zero rows would instead fail at Rows(0) below.
                    If destSpecs.Rows.Count > 1 Then
                        testTP.Message = source + " " + dbName + " contains duplicate specification records. " + s
                        statusWindow.BeginInvoke(New Action(AddressOf completedTests.AppendMessageLine))
                        Throw New TransactionException(testTP.Message)
                    End If
                    testTP.Message = "Source SpecsID: " + destSpecs.Rows(0)("SpecsID").ToString
                    statusWindow.BeginInvoke(New Action(AddressOf completedTests.AppendMessageBreak))

                    ' The source ModelSpecsJoin row, with its serial-number range from the filter
                    ' table, becomes the template for the destination ModelSpecsJoin insert.
                    s = "select ModelSpecsJoin.*, MinSerialNumber, MaxSerialNumber from modelspecsjoin inner join  models on models.modelid=modelspecsjoin.ModelID left join modelspecsfilter on modelspecsjoin.filterid=modelspecsfilter.filterid "
                    s = s + " where ModelDescription ='" + EscapeSqlText(srcModel) + "'  and " + instTestDetail + "=1 and  Specsid= " & destSpecs.Rows(0)("SpecsID").ToString
                    srcTran.QueryRecordFromTable(destMSJ, s, CommandBehavior.Default)
                    If destMSJ.Rows.Count > 1 Then
                        testTP.Message = source + " " + dbName + " contains duplicate ModelSpecsJoin records. " + s
                        statusWindow.BeginInvoke(New Action(AddressOf completedTests.AppendMessageSpacer))
                        Throw New TransactionException(testTP.Message)
                    End If

                    ' A non-empty TestTable means tests with identical content already exist in
                    ' the destination, so they are checked for reuse before anything is inserted.
                    If completedTests.TestTable.Rows.Count > 0 Then

                        ' This source test is already in the database, so check to make sure the setup and points are the same
                        cmd.CommandText =
                            "SELECT Tests.* from Tests inner join Specifications on Tests.TestID=Specifications.TestID inner join ModelSpecsJoin on ModelSpecsJoin.SpecsID=Specifications.SpecsID  inner join TestGroup on TestGroup.GroupID=Tests.GroupID WHERE TestDescription = '" +
                            EscapeSqlText(completedTests.TestTable.Rows(0)("TestDescription")) + "' and MeasurementDescription = '" + EscapeSqlText(completedTests.TestTable.Rows(0)("MeasurementDescription")) + "'  and GroupDescription ='" +
                            EscapeSqlText(completedTests.TestTable.Rows(0)("GroupDescription")) + "' and ModelID=" & modelID
                        ' This result only decides whether a duplicate for the destination model
                        ' exists and should prompt or be skipped; the candidates compared below
                        ' stay in completedTests.TestTable.
                        ExecuteDBCommand(cmd, testTP.GroupTable)
                        ' Silent skip applies only after the user turned warnings off while
                        ' answering No; after Yes, duplicates go straight to the comparison.
                        If testTP.GroupTable.Rows.Count > 0 And Not showWarnings And PrintWarningDialog.Equals("SKIPPED") Then
                            reportStatus("Skipping test", "", True)
                            Continue For
                        ElseIf testTP.GroupTable.Rows.Count > 0 And showWarnings Then
                            testTP.Message = source + " " + dbName + " already contains " + completedTests.TestTable.Rows(0)("TestDescription") + " " + completedTests.TestTable.Rows(0)("MeasurementDescription") + " in test group: " + completedTests.TestTable.Rows(0)("GroupDescription") + " for " & destModel
                            reportStatus(testTP.Message, "", True)

                            ' Yes continues to the comparison, No skips this test, Cancel aborts
                            ' the whole copy by throwing.
                            Dim response As MsgBoxResult = MsgBox(testTP.Message & ControlChars.CrLf & ControlChars.CrLf & "Do you want to continue?" & ControlChars.CrLf & "Note: This may cause issues when ATE builds the test list tree view." & ControlChars.CrLf & ControlChars.CrLf & "Click Yes to Continue, No to skip this test, Cancel to stop the whole transaction.",
                                                          MsgBoxStyle.YesNoCancel)
                            If response = MsgBoxResult.No Then ' User chose No.
                                PrintWarningDialog = "SKIPPED"
                            ElseIf response = MsgBoxResult.Yes Then ' User chose Yes.
                                PrintWarningDialog = "COPIED"
                            End If
                            ' Example: the first duplicate answered No, then No to this question,
                            ' leaves showWarnings False and PrintWarningDialog "SKIPPED", so every
                            ' later duplicate takes the skip at the top without prompting.
                            If saveDontShowAgain Then
                                If MsgBox("Do you want to continue seeing warning like this?  If you choose NO, all tests like that will be " & PrintWarningDialog & ".",
                                          MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                    showWarnings = True
                                Else
                                    showWarnings = False
                                End If
                                saveDontShowAgain = False
                            End If
                            If response = MsgBoxResult.No Then
                                reportStatus("Skipping test", "", True)
                                Continue For
                            ElseIf response = MsgBoxResult.Cancel Then
                                testTP.Message = "Transaction is canceled by user input."
                                reportStatus(testTP.Message, "", True)
                                Throw New TransactionException(testTP.Message)
                            End If
                        End If
                        ' Every candidate starts as a match and is cleared by the first comparison
                        ' that differs.
                        ReDim copySetupAndTP(completedTests.TestTable.Rows.Count - 1)
                        For i = 0 To completedTests.TestTable.Rows.Count - 1
                            copySetupAndTP(i) = True
                        Next
                        ' For each candidate, the checks run in order: points, then setup, then
                        ' attributes, then report details. A later check runs only if the earlier
                        ' ones matched, and the ID columns are left out because IDs differ between
                        ' databases.
                        For i = 0 To completedTests.TestTable.Rows.Count - 1
                            ' Compare Test Point and Test Point Extension
                            strSQLtmp = "SELECT * from TestPointSet inner join TestPoints on TestPointSet.SetID=TestPoints.SetID " &
                                " left join TestPointSetExtension on TestPointSet.SetID=TestPointSetExtension.SetID " &
                                "left join TestPointsExtension on TestPointsExtension.TestPointID=TestPoints.TestPointID " &
                                " WHERE TestID="
                            Dim sORDERBY = " ORDER BY TestPointSequence"
                            ' The source side is always the single source test, srcTests.Rows(0);
                            ' only the destination side changes with i.
                            s = strSQLtmp + srcTests.Rows(0)("TestID").ToString + sORDERBY

                            testTP.GroupTable = New DataTable
                            srcTran.QueryRecordFromTable(testTP.GroupTable, s, CommandBehavior.Default)
                            cmd.CommandText = strSQLtmp + completedTests.TestTable.Rows(i)("testID").ToString + sORDERBY
                            ExecuteDBCommand(cmd, destinTP)
                            ' The SetID1 exclusion covers the second SetID column produced by
                            ' joining TestPointSetExtension.
                            If Not AreTablesSame(testTP.GroupTable, destinTP, New List(Of String)({"TestID", "SetID", "SetID1", "TestPointID"}), "") Then
                                copySetupAndTP(i) = False
                            Else

                                ' Compare Test Setup
                                strSQLtmp = "SELECT TestSetup.* from TestSetupJoin inner join TestSetup on TestSetupJoin.SetupID=TestSetup.SetupID WHERE TestID="
                                sORDERBY = " ORDER BY SetupSequence"
                                s = strSQLtmp + srcTests.Rows(0)("TestID").ToString + sORDERBY

                                testTP.GroupTable = New DataTable
                                srcTran.QueryRecordFromTable(testTP.GroupTable, s, CommandBehavior.Default)
                                cmd.CommandText = strSQLtmp + completedTests.TestTable.Rows(i)("testID").ToString + sORDERBY
                                ExecuteDBCommand(cmd, destinTP)
                                If Not AreTablesSame(testTP.GroupTable, destinTP, New List(Of String)({"SetupID"}), "") Then
                                    copySetupAndTP(i) = False
                                Else

                                    ' Compare Test Attributes
                                    strSQLtmp = "SELECT TestKey,TestValue FROM TestAttributes where not TestKey IN ('ExtReportID') and ModelID= "
                                    sORDERBY = " order by TestKey,TestValue"
                                    s = strSQLtmp + CStr(sourceModelID) + " and TestID=" + srcTests.Rows(0)("TestID").ToString + sORDERBY
                                    testTP.GroupTable = New DataTable
                                    srcTran.QueryRecordFromTable(testTP.GroupTable, s, CommandBehavior.Default)
                                    cmd.CommandText = strSQLtmp + CStr(modelID) + " and TestID=" + completedTests.TestTable.Rows(i)("testID").ToString + sORDERBY
                                    ExecuteDBCommand(cmd, destinTP)
                                    ' A destination with no attributes counts as matching; the
                                    ' Continue For on a mismatch also skips the report-title check
                                    ' for this candidate.
                                    If destinTP.Rows.Count > 0 Then
                                        If Not AreTablesSame(testTP.GroupTable, destinTP, New List(Of String)({"Taid", "TestID", "ModelID"}), "") Then
                                            copySetupAndTP(i) = False
                                            Continue For
                                        End If
                                    End If

                                    ' Compare Test Report Title
                                    strSQLtmp = "SELECT ExtReportDetail.* FROM (select * from TestAttributes where TestKey='ExtReportID') as  TA inner join ExtReportDetail on TA.TestValue=ExtReportDetail.ExtReportID and ModelID="
                                    sORDERBY = " order by ModelID,ReportOptionCode"
                                    s = strSQLtmp + CStr(sourceModelID) + "  and TestID=" + srcTests.Rows(0)("TestID").ToString + sORDERBY
                                    testTP.GroupTable = New DataTable
                                    srcTran.QueryRecordFromTable(testTP.GroupTable, s, CommandBehavior.Default)
                                    cmd.CommandText = strSQLtmp + CStr(modelID) + "  and TestID=" + completedTests.TestTable.Rows(i)("testID").ToString + sORDERBY
                                    ExecuteDBCommand(cmd, destinTP)
                                    ' As with attributes, report details are compared only when
                                    ' the destination has some, and ExtReportID and ReportSequence
                                    ' are ignored.
                                    If destinTP.Rows.Count > 0 Then
                                        If Not AreTablesSame(testTP.GroupTable, destinTP, New List(Of String)({"ExtReportID", "ReportSequence"}), "") Then
                                            copySetupAndTP(i) = False
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' Test if the data all mached between source and detiation
                        Dim haveAMacth = False
                        For i = 0 To completedTests.TestTable.Rows.Count - 1
                            If copySetupAndTP(i) Then
                                haveAMacth = True
                            End If
                        Next
                        ' With no matching candidate, clearing TestTable sends control to the
                        ' new-test branch below, which inserts a fresh test.
                        If Not haveAMacth Then
                            ' No matching test at the destination, so copy it as a new test
                            completedTests.TestTable.Clear()
                        Else
                            ' If we get here son th eData Enter is the sameter the destinatin and we are ok to ruturn that data
                            Dim specsList As Integer(,) = New Integer(completedTests.TestTable.Rows.Count - 1, 0) {}

                            For j = 0 To completedTests.TestTable.Rows.Count - 1
                                specsList(j, 0) = 0
                                If copySetupAndTP(j) Then
                                    ' Looks in the destination for specifications with the same
                                    ' values as the source specification that belong to this
                                    ' matched candidate's TestID.
                                    cmd.CommandText = "SELECT * FROM Specifications " & BuildWhereFromTable(destSpecs, New List(Of String)({"TestID", "SpecsID", "ModelDescription", "ProductionTest"})) _
                                                      & " AND TestID = " & completedTests.TestTable.Rows(j)("TestID").ToString
                                    ExecuteDBCommand(cmd, testTP.GroupTable)
                                    ' ReDim Preserve can only change the last dimension, which is
                                    ' why candidates sit in the fixed first dimension. Example:
                                    ' two candidates, the second matching three specs, widens the
                                    ' array from (1,0) to (1,2).
                                    If testTP.GroupTable.Rows.Count - 1 > specsList.GetUpperBound(1) Then
                                        ReDim Preserve specsList(completedTests.TestTable.Rows.Count - 1, testTP.GroupTable.Rows.Count - 1)
                                    End If
                                    ' Slots beyond this candidate's match count are reset to 0 so
                                    ' they are ignored when the IN list is built.
                                    For cntr = 0 To specsList.GetUpperBound(1)
                                        specsList(j, cntr) = 0
                                        If cntr < testTP.GroupTable.Rows.Count Then
                                            specsList(j, cntr) = CInt(testTP.GroupTable.Rows(cntr).Item("SpecsID"))
                                        End If
                                    Next
                                End If
                            Next
                            ' Checks whether any matching specification is already linked to the
                            ' destination model with the station flag set.
                            cmd.CommandText = "SELECT * FROM ModelSpecsJoin WHERE modelID=" & modelID & " and " & instTestDetail & "=1 and SpecsID in ("
                            Dim whereIN = String.Empty
                            For j = 0 To specsList.GetUpperBound(0)
                                For k = 0 To specsList.GetUpperBound(1)
                                    If specsList(j, k) > 0 Then
                                        If whereIN.Length = 0 Then
                                            ' linkedRow marks the candidate that supplied the
                                            ' first specification ID, and testID for the reused
                                            ' test is later taken from that row.
                                            linkedRow = j
                                        End If
                                        whereIN = whereIN & CStr(specsList(j, k)) & ", "
                                    End If
                                Next
                            Next
                            ' No matching destination specification exists, so a new one is
                            ' created for a matched candidate; because the loop keeps overwriting,
                            ' the last matched candidate wins.
                            If (whereIN.Length = 0) Then
                                For m = 0 To copySetupAndTP.GetUpperBound(0)
                                    If copySetupAndTP(m) = True Then
                                        testID = CInt(completedTests.TestTable.Rows(m).Item("TestID"))
                                        linkedRow = m
                                    End If
                                Next
                                ' Pointing the source specification at the destination TestID
                                ' before inserting links the new specification to the reused test.
                                destSpecs.Rows(0).Item("TestID") = testID

                                ' The insert must leave the new row in completedTests.SpecsTable,
                                ' since its SpecsID is read from there for the ModelSpecsJoin row.
                                reportStatus(InsertFromRow(completedTests.SpecsTable, cmd, destSpecs.Rows(0), "Specifications",
                                                           New List(Of String)({"SpecsID", "ModelDescription", "ProductionTest", "ServiceTest", "UtilityTest", "PilotTest"}), False, 0), "", True)
                                If verbose Then
                                    statusWindow.BeginInvoke(New Action(AddressOf completedTests.LogSpecsId))
                                End If
                                ' Update new Specifications ID in ModelSpecsJoin
                                PrepMSJRecordForInsert(cmd, destMSJ, modelID, CInt(completedTests.SpecsTable.Rows(0).Item("SpecsID")))
                                cmd.CommandText = BuildInsertFromTable(destMSJ, "ModelSpecsJoin", New List(Of String)({"ModelDescription", "MinSerialNumber", "MaxSerialNumber"}), False)
                                reportStatus(cmd.CommandText, "", True)
                                cmd.ExecuteNonQuery()
                            Else
                                ' UPDATE THE CURRENT MODEL AND SPEC TO INCLUDE THE INSTRUMENT DETAIL TEST
                                cmd.CommandText += whereIN.Substring(0, whereIN.Length - 2) + ")"
                                ExecuteDBCommand(cmd, testTP.GroupTable)
                                ' Existing links are only reported; nothing is written for this
                                ' test.
                                If testTP.GroupTable.Rows.Count <> 0 Then
                                    For Each fm In testTP.GroupTable.Rows
                                        reportStatus("Destination database already contains records for this test: " + BuildWhereFromRow(fm, New List(Of String)({"none"})).Substring(5), "", True)
                                    Next
                                Else

                                    ' Check to see if the record is there but with the flagged off.
                                    cmd.CommandText = cmd.CommandText.Replace(instTestDetail + "=1", instTestDetail + " = 0")
                                    Dim destMSJRecord As DataTable = New DataTable
                                    ExecuteDBCommand(cmd, destMSJRecord)
                                    If destMSJRecord.Rows.Count = 0 Then
                                        ' Insert new MSJ for new test
                                        ' 1.) Capture new Specifications ID in ModelSpecsJoin
                                        PrepMSJRecordForInsert(cmd, destMSJ, modelID, CInt(whereIN.Split(","c)(0)))

                                        ' 2.) Add new ModelSpecsJoin to table
                                        cmd.CommandText = BuildInsertFromTable(destMSJ, "ModelSpecsJoin", New List(Of String)({"ModelDescription", "MinSerialNumber", "MaxSerialNumber"}), False)
                                        cmd.ExecuteNonQuery()
                                        reportStatus(cmd.CommandText, "", True)

                                    Else
                                        ' Update Model Spec Joint Table
                                        cmd.CommandText = "Update ModelSpecsJoin SET " + instTestDetail + "=1 " &
                                                          BuildWhereFromRow(destMSJRecord.Rows(0), New List(Of String)({"none"}))        ' Filter by the full values or the record in question
                                        cmd.ExecuteNonQuery()
                                        reportStatus(cmd.CommandText, "", True)
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Reached both when no destination test matched content and when the
                    ' comparison found no equal candidate.
                    If completedTests.TestTable.Rows.Count = 0 Then
                        ' Destination Test Does Not Exist
                        If Not IsDBNull(srcTests.Rows(0)("GroupID")) Then
                            cmd.CommandText = "SELECT * FROM TestGroup WHERE GroupDescription='" + EscapeSqlText(srcTests.Rows(0)("GroupDescription")) + "'"
                            ExecuteDBCommand(cmd, testTP.GroupTable)
                            If testTP.GroupTable.Rows.Count = 0 Then
                                cmd.CommandText = "INSERT INTO TestGroup (GroupDescription) OUTPUT INSERTED.* VALUES ('" + EscapeSqlText(srcTests.Rows(0)("GroupDescription")) + "')"
                                ExecuteDBCommand(cmd, testTP.GroupTable)
                                reportStatus(cmd.CommandText, "", True)
                                If verbose Then
                                    statusWindow.BeginInvoke(New Action(AddressOf completedTests.LogGroupId))
                                End If
                            End If
                            srcTests.Rows(0)("GroupID") = testTP.GroupTable.Rows(0)("GroupID")
                        End If

                        ' The service group is resolved or created by description; with no
                        ' description, the test is inserted with a null ServiceGroupID.
                        If Not IsDBNull(srcTests.Rows(0)("ServiceGroupDescription")) Then
                            srcTests.Rows(0)("ServiceGroupID") = GetServiceGroupIDWithInsert(cmd, CStr(srcTests.Rows(0)("ServiceGroupDescription")), True, "")
                        Else
                            srcTests.Rows(0)("ServiceGroupID") = DBNull.Value
                        End If

                        ' copy database structure  
                        reportStatus(InsertFromRowWithOutput(completedTests.TestTable, cmd, srcTests.Rows(0), "Tests", New List(Of String)({"GroupDescription", "ServiceGroupDescription", "TestID"}), False), "", True)
                        If verbose Then
                            statusWindow.BeginInvoke(New Action(AddressOf completedTests.LogTestId))
                        End If

                        ' The specification must point at the new TestID before it is inserted,
                        ' and ModelSpecsJoin needs the new SpecsID, so this order is required.
                        destSpecs.Rows(0)("TestID") = completedTests.TestTable.Rows(0)("TestID")
                        testID = CInt(completedTests.TestTable.Rows(0)("TestID"))


                        ' insert into Specifications
                        reportStatus(InsertFromRowWithOutput(completedTests.SpecsTable, cmd, destSpecs.Rows(0), "Specifications",
                                                             New List(Of String)({"SpecsID", "ModelDescription", "ProductionTest", "ServiceTest", "UtilityTest", "PilotTest"}), False), "", True)
                        If verbose Then
                            statusWindow.BeginInvoke(New Action(AddressOf completedTests.LogSpecsIdAlt))
                        End If

                        ' Add New record to the ModelSpecsJoin
                        PrepMSJRecordForInsert(cmd, destMSJ, modelID, CInt(completedTests.SpecsTable.Rows(0).Item("SpecsID")))
                        cmd.CommandText = BuildInsertFromTable(destMSJ, "ModelSpecsJoin", New List(Of String)({"ModelDescription", "MinSerialNumber", "MaxSerialNumber"}), False)
                        reportStatus(cmd.CommandText, "", True)
                        cmd.ExecuteNonQuery()

                        ' Setup and points are copied from the source TestID to the new TestID
                        ' after the test row exists; sourceSpecsList is shared with
                        ' CopyTestPoints.
                        CopyTestSetup(srcTran, CInt(srcTests.Rows(0)("TestID")), CInt(completedTests.TestTable.Rows(0)("TestID")), cmd, "", verbose)
                        CopyTestPoints(srcTran, CInt(srcTests.Rows(0)("TestID")), CInt(completedTests.TestTable.Rows(0)("TestID")), cmd, "", verbose, sourceSpecsList)
                    Else
                        ' A reused test uses the destination row whose specification was linked
                        ' above.
                        testID = CInt(completedTests.TestTable.Rows(linkedRow).Item("TestID"))
                    End If
                    ' Runs for both new and reused tests, copying attributes and report titles
                    ' from the source model/test pair to the destination pair.
                    CopyTestAttributesAndReportTitles(srcTran, CInt(srcTests.Rows(0)("TestID")), CInt(sourceModelID), testID, CInt(modelID), cmd, "", verbose)

                    ' Let the user know that we have completed the specification.
                    reportStatus("Done with " + srcTests.Rows(0)("TestDescription") + " " + srcTests.Rows(0)("MeasurementDescription") + " " + srcTests.Rows(0)("GroupDescription"), "", True)
                Next

                statusWindow.BeginInvoke(New Action(AddressOf AddBlankLineAgain))

                ' Commit all records to the database.
                testTP.Message = "Commiting transaction ..."
                statusWindow.BeginInvoke(New Action(AddressOf testTP.AppendMessageNote))
                ' Commit happens only after every record is processed, so an exception anywhere in
                ' the loop leaves nothing committed.
                tx.Commit()
                statusWindow.BeginInvoke(New Action(AddressOf ShowDoneFinal))

                endTime = System.DateTime.Now
                ' Calculate the Hours and Minutes the copy procedure took to complete
                testTP.Hours = CInt(DateDiff(DateInterval.Hour, beginTime, endTime))
                testTP.Minutes = CInt(DateDiff(DateInterval.Minute, beginTime, endTime)) - (testTP.Hours * 60)

                statusWindow.BeginInvoke(New Action(AddressOf testTP.LogExecutionTime))

            Catch ex As OleDbException
                statusWindow.BeginInvoke(New Action(AddressOf ShowRollbackFinal))
                tx.Rollback()
                ' The source or destination failure is wrapped with the last query text held in s.
                Throw New TransactionException("Failed to execute OLE query", s, ex)
            Catch ex As System.Data.SqlClient.SqlException
                statusWindow.BeginInvoke(New Action(AddressOf ShowRollbackLast))
                tx.Rollback()
                Throw New TransactionException("Failed to execute SQL query", s, ex)
            Catch ex As InvalidOperationException
                ' This case is handled without rethrowing: it rolls back and ends with a False
                ' return.
                statusWindow.BeginInvoke(New Action(AddressOf ShowRollbackClosing))
                tx.Rollback()
                EndFunction = True
            End Try
        Finally
            ' Runs on every exit path, clearing the command and disconnecting; MarkTaskEnded is
            ' posted unless the invalid-operation path already showed its closing message.
            cmd.Connection = cn
            cmd.CommandText = Nothing
            Disconnect(cn)
            If Not EndFunction Then
                statusWindow.BeginInvoke(New Action(AddressOf MarkTaskEnded))
            End If
        End Try
        If EndFunction Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can be placed inside an SQL string literal.
    ''' </summary>
    Private Shared Function EscapeSqlText(ByVal value As Object) As String
        ' Convert.ToString returns an empty string for Nothing or DBNull, so null fields become
        ' ''. Example: it's becomes it''s, which SQL reads back as it's inside quotes.
        Return Convert.ToString(value).Replace("'", "''")
    End Function

#End Region


End Class
