' Copies the test point set of one source test into the destination database that `command` runs
' against, linking `destTestID` to a destination SetID and reusing a matching set where one is
' found. The `lookupSetID` table acts as a cache between calls. When the source SetID is already
' in it, only a TestPointSet row for the destination test is inserted. Otherwise the destination
' is searched for an identical set, first under the same SetID and then by candidate test points.
' If none matches, a new SetID is allocated and the test points and their extension rows are
' copied. The TestPointSet row for the destination test is then inserted or updated, the set
' extension is copied for new sets only, and the source-to-destination SetID pair is added to
' `lookupSetID`.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Data.Common
Imports ADOX
Imports ADODB

Partial Public Class Transaction

	' stores the location of the database this transaction is linked to.

	Private Sub CopyTestPoints(ByVal srcTran As Transaction, ByVal srcTestID As Integer, ByVal destTestID As Integer, ByVal command As System.Data.Common.DbCommand, Optional ByVal logfile As String = "", Optional ByVal verbose As Boolean = True, Optional ByRef lookupSetID As DataTable = Nothing)

		Dim selectCmd As String
		Dim chk4same As Boolean = False

		'*************************************************************************************************
		'* Initialize variables and definitions.											*
		'*************************************************************************************************
		Dim beginTime As Date = Date.Now
		' Ends up as the destination SetID the destination test is linked to. It is 0 until a
		' match is found or a new SetID is allocated.
		Dim lastSetID As Integer = 0

		'*************************************************************************************************
		'* Step 1) Copy the testpointset data into command.								*
		'*************************************************************************************************
		Dim sourceTestPointSetTable As New DataTable
		Dim sourceTestPointTable As New DataTable
		Dim destTestPointTable As New DataTable
		' Each row is one test point of the source test's set, with extension columns appended.
		' The left join keeps test points that have no extension row.
		Dim queryStr As String = "select TestPoints.*, TestPointsExtension.*  from testpointset inner join testpoints on testpointset.setid=testpoints.setid " & _
								 " left join TestPointsExtension on TestPointsExtension.TestPointID=testpoints.TestPointID "
		selectCmd = queryStr & " where testID=" & srcTestID.ToString & " order by testpoints.TestPointSequence"

		'* Get the testpointset record
		srcTran.QueryRecordFromTable(sourceTestPointSetTable, selectCmd, CommandBehavior.Default)
		' From here `queryStr` drops the testpointset join, so destination lookups can filter test
		' points by SetID or by column values alone.
		queryStr = "select TestPoints.*, TestPointsExtension.*  from testpoints left join TestPointsExtension on TestPointsExtension.TestPointID=testpoints.TestPointID "
		Dim checkSetSize As Boolean = False
		If sourceTestPointSetTable.Rows.Count > 0 Then
			' Only row 0's SetID is used, since every row belongs to the same set. The match is
			' made on text; for example, source SetID 7 gives the filter "sourceSetID='7'".
			Dim filteredRows() As DataRow = lookupSetID.Select("sourceSetID='" & sourceTestPointSetTable.Rows(0).Item("SetID").ToString & "'")
			If filteredRows.Length > 0 Then
				' Re-queries only the testpointset columns, because the joined rows carry test
				' point columns that the TestPointSet insert below would not accept.
				selectCmd = "select TestPointSet.* from testpointset where testID=" & srcTestID.ToString
				sourceTestPointSetTable = New DataTable
				srcTran.QueryRecordFromTable(sourceTestPointSetTable, selectCmd, CommandBehavior.Default)
				'* Set the TestID & the SetID
				sourceTestPointSetTable.Rows(0).Item("TestID") = destTestID
				' Points the destination test at the destination SetID already recorded for this
				' source set, so nothing else is copied.
				sourceTestPointSetTable.Rows(0).Item("SetID") = filteredRows(0).Item("destinSetID")
				reportStatus(InsertFromRow(destTestPointTable, command, sourceTestPointSetTable.Rows(0), "TestPointSet", New List(Of String)({"none"}), False, 0), logfile, verbose)
				' Returns before the mapping is added at the end, since `lookupSetID` already
				' holds it.
				Return
			Else
				Dim newRow As DataRow = lookupSetID.NewRow
				newRow.Item("sourceSetID") = sourceTestPointSetTable.Rows(0).Item("SetID")
				'*************************************************************************************************
				'* Step 1) Check whether any matching set already exists in destination database. Steps:
				'*************************************************************************************************
				'* Check if a matching set exists in command.
				' From the sourceTestPointSetTable for this testid, use the setid to obtain all the testpoints.
				' Now use only the testpointset to check if there is an exact match in the destination table.

				command.CommandText = queryStr & " where SetID= " & sourceTestPointSetTable.Rows(0).Item("SetID").ToString & " order by testpoints.TestPointSequence"
				' First attempt: load the destination test points stored under the same SetID
				' number as the source set, then compare them with the source rows, ignoring the
				' key columns.
				ExecuteDBCommand(command, destTestPointTable)
				Dim sourceSetExists As Boolean = False
				'* Insert set doesn't already exist in the database, we need to check if a set with different Testpoints exist
				If AreTablesSame(sourceTestPointSetTable, destTestPointTable, New List(Of String)({"TestPointID", "SetID", "TestID"}), "") Then
					'* Match found ... Fetch the SetID to be assigned to destDB TestPointset table and testpoints table.
					lastSetID = destTestPointTable.Rows(0).Item("SetID")
					sourceSetExists = True
				Else	'* No match found ... Testpoints differ
					Dim matchfound As Boolean = False

					' Second attempt: find destination test points whose non-key columns equal
					' those of the source's last test point, which is the highest
					' TestPointSequence because of the earlier order by. The SetIDs of these rows
					' become the candidates checked below.
					command.CommandText = queryStr & BuildWhereFromRow(sourceTestPointSetTable.Rows(sourceTestPointSetTable.Rows.Count - 1), New List(Of String)({"TestPointID", "TestPointID1", "SetID", "SetID1", "SetID2", "TestID"}))
					ExecuteDBCommand(command, destTestPointTable)
					If destTestPointTable.Rows.Count > 0 Then
						Dim setsWithEnoughTestPoints As DataTable = New DataTable()
						If checkSetSize Then
							' When `checkSetSize` is set, this lists destination SetIDs whose test
							' point count equals the source set's row count. Only those sets are
							' then compared in full.
							command.CommandText = "select SetID, count(*) as cnt from TestPoints left join TestPointsExtension on TestPoints.TestPointID=TestPointsExtension.TestPointID " & _
								" group by SetID having count(*) = " & sourceTestPointSetTable.Rows.Count.ToString()
							ExecuteDBCommand(command, setsWithEnoughTestPoints)
							Dim srcTest As DataTable = New DataTable()
							srcTran.QueryRecordFromTable(srcTest, "select distinct Test, Measurement from Tests INNER JOIN TestPointSet on Tests.TestID=TestPointSet.TestID where setid=" + sourceTestPointSetTable.Rows(0).Item("SetID").ToString(), CommandBehavior.Default)
							Dim filteredsetsWithEnoughTestPoints As DataTable = New DataTable()
							If srcTest.Rows.Count > 0 Then
								' add a where clause for each measurements and parameters for each line
								command.CommandText = "select distinct setid from Tests " & _
									" INNER JOIN   TestPointSet" & _
									" on Tests.TestID=TestPointSet.TestID where "
								Dim counter As Integer = 0
								For Each row As DataRow In srcTest.Rows()
									' Adds one OR-ed Test/Measurement pair per source row,
									' doubling single quotes. The counter stops the loop once a
									' little over twenty terms have been added.
									command.CommandText = command.CommandText + (String.Format("(Test like '{0}' and Measurement like '{1}') or ", row.Item("Test").ToString().Replace("'", "''"), row.Item("Measurement").ToString().Replace("'", "''")))
									If (counter > 20) Then Exit For
									counter = counter + 1
								Next
								' eliminate the last or
								command.CommandText = command.CommandText.Substring(0, command.CommandText.Length - 3)
								ExecuteDBCommand(command, filteredsetsWithEnoughTestPoints)
							End If
						End If
						' When both transactions share the same source and `chk4same` is set,
						' candidate sets are compared by running two cross-database SELECTs
						' through `DoQueriesFetchSame`, instead of loading each set into a table.
						If (srcTran.source.Equals(source) And chk4same) Then
							Dim cmd_filter As String = "SELECT "
							Dim cmd_filter_dest As String = "SELECT "
							' The column list comes from the source table's captions, leaving out
							' TestPointID, TestPointID1 and SetID so that only data columns are
							' compared.
							For Each col As DataColumn In sourceTestPointSetTable.Columns
								If (col.Caption.Equals("TestPointID")) Then
									' don't include
								Else If (col.Caption.Equals("TestPointID1")) Then
									' don't include
								Else If (col.Caption.Equals("SetID")) Then
									' don't include
								Else
									cmd_filter = cmd_filter + col.Caption + ", "
									cmd_filter_dest = cmd_filter_dest + col.Caption + ", "
								End If
							Next
							' eliminate the last " , " and Add FROM .. WHERE ..
							cmd_filter = cmd_filter.Substring(0, cmd_filter.Length - 2)
							cmd_filter_dest = cmd_filter_dest.Substring(0, cmd_filter_dest.Length - 2)
							' {0} is a database name and {1} a SetID. The same template serves
							' both the source query and each destination candidate.
							Dim where_st As String = " FROM [{0}].dbo.TestPoints left join  [{0}].dbo.TestPointsExtension on [{0}].dbo.TestPoints.TestPointID=[{0}].dbo.TestPointsExtension.TestPointID where Setid={1}"
							cmd_filter = cmd_filter + String.Format(where_st, srcTran.DatabaseName(), sourceTestPointSetTable.Rows(0).Item("SetID").ToString)
							For Each testsetrow As DataRow In destTestPointTable.Rows()
								If (DoQueriesFetchSame(command, cmd_filter, cmd_filter_dest + String.Format(where_st, Me.DatabaseName(), CStr(testsetrow.Item("SetID"))))) Then
									lastSetID = testsetrow.Item("SetID")
									matchfound = True
									Exit For
								End If
							Next
						Else
							Dim index As Integer
							' Get all the testpointsets that match for each testpoint in reverse order
							For index = destTestPointTable.Rows.Count - 1 To 0 Step -1
								Dim testsetrow As DataRow = destTestPointTable.Rows(index)
								If (checkSetSize) Then
									filteredRows = setsWithEnoughTestPoints.Select("SetID=" & CStr(testsetrow.Item("SetID")))
								End If
								If (Not checkSetSize OrElse filteredRows.Length > 0) Then
									' now copy this testpointset from the src.
									command.CommandText = queryStr & " WHERE TestPoints.SetID=" & CStr(testsetrow.Item("SetID")) & " order by TestPointSequence"
									sourceTestPointTable = New DataTable
									ExecuteDBCommand(command, sourceTestPointTable)
									' Both tables are ordered by TestPointSequence, so the
									' comparison presumably depends on matching row order.
									If AreTablesSame(sourceTestPointTable, sourceTestPointSetTable, New List(Of String)({"TestPointID", "TestPointID1", "SetID", "TestID", "SetID1", "SetID2"}), "") Then
										matchfound = True
										lastSetID = sourceTestPointTable.Rows(0).Item("SetID")

										Exit For
									End If
								End If
							Next

						End If
					End If

					If (matchfound) Then
						' Passes an empty logfile, so this message goes only to status reporting.
						reportStatus("Found SetID=" + lastSetID.ToString(), "", verbose)
						sourceSetExists = True
					Else
						'* Check if setid doesn't exist, by fetching max(setid).
						command.CommandText = "select count (*) from testpointset"
						ExecuteDBCommand(command, destTestPointTable)
						' An empty testpointset table starts numbering at 1. Otherwise the new
						' SetID is MAX+1; for example, a maximum of 41 gives 42.
						If destTestPointTable.Rows(0).Item(0) = 0 Then
							lastSetID = 1
						Else
							destTestPointTable = New DataTable
							command.CommandText = "SELECT MAX(SetID) from testpointset"
							ExecuteDBCommand(command, destTestPointTable)
							lastSetID = destTestPointTable.Rows(0).Item(0) + 1
						End If

						'* Copy testpointset from source to destination database.
						Dim sourceTemp As New DataTable
						Dim sourceTempExt As New DataTable
						' Re-reads the source test points without extension columns so each row
						' fits the TestPoints insert. The extension rows are read separately.
						selectCmd = "select TestPoints.* from testpointset inner join testpoints on testpointset.setid=testpoints.setid where testID=" & srcTestID.ToString
						'* Get the testpoints records
						srcTran.QueryRecordFromTable(sourceTemp, selectCmd, CommandBehavior.Default)
						selectCmd = "select TestPointsExtension.* from testpointset inner join testpoints on testpointset.setid=testpoints.setid inner join TestPointsExtension on testpoints.TestPointID=TestPointsExtension.TestPointID where testID=" & srcTestID.ToString
						'* Get the extension records
						srcTran.QueryRecordFromTable(sourceTempExt, selectCmd, CommandBehavior.Default)
						For Each row As DataRow In sourceTemp.Rows
							row.Item("SetID") = lastSetID
							' TestPointID is left out of the insert, so the destination assigns a
							' new ID.
							reportStatus(InsertFromRow(destTestPointTable, command, row, "TestPoints", New List(Of String)({"TestPointID"}), False, 0), logfile, verbose)
							' check if testpointid in extension table exists...
							Dim rowsEx() As DataRow = sourceTempExt.Select("TestPointID=" & row.Item("TestPointID").ToString())
							' The extension row is copied only when exactly one row matches the
							' old TestPointID.
							If (rowsEx.Length = 1) Then
								' Re-keys the extension row to the TestPointID read from the first
								' row of `destTestPointTable` after the insert, so it attaches to
								' the new test point.
								rowsEx(0).Item("TestPointID") = destTestPointTable.Rows(0).Item("TestPointID")
								command.CommandText = BuildInsertFromRow(rowsEx(0), "TestPointsExtension", New List(Of String)({"none"}), False, False, Nothing, 0)
								reportStatus(command.CommandText, logfile, verbose)
								command.ExecuteNonQuery()
							End If
						Next
					End If
				End If

				' This is the second part of fetching the setid..
				'* Get the SetID from destination testpointset table
				'* The set was found...just update the SetID for new TestID.
				Dim destTempTest As New DataTable
				Dim destTempSet As New DataTable
				' The destination test may already have a testpointset row. If it does, that row
				' is updated; if not, a new row is inserted.
				command.CommandText = "SELECT SetID FROM testpointset WHERE TestID = " & destTestID.ToString
				ExecuteDBCommand(command, destTempSet)

				If destTempSet.Rows.Count = 0 Then
					' Only row 0 is used, after it is re-keyed to `destTestID` and `lastSetID`.
					selectCmd = "select TestPointSet.* from testpointset inner join testpoints on testpointset.setid=testpoints.setid where testID=" & srcTestID.ToString & " order by testpoints.TestPointSequence"
					srcTran.QueryRecordFromTable(destTempTest, selectCmd, CommandBehavior.Default)
					destTempTest.Rows(0).Item("TestID") = destTestID
					destTempTest.Rows(0).Item("SetID") = lastSetID
					reportStatus(InsertFromRow(destTestPointTable, command, destTempTest.Rows(0), "TestPointSet", New List(Of String)({"none"}), False, 0), logfile, verbose)
				Else
					command.CommandText = "UPDATE testpointset Set SetID=" & lastSetID.ToString & " WHERE TestID = " & destTestID.ToString
					command.ExecuteNonQuery()
					reportStatus(command.CommandText, logfile, verbose)

				End If

				'*************************************************************************************************
				'* Step 2) Save the testpointsetextension data in command.															*
				'*************************************************************************************************
				If (Not sourceSetExists) Then
					' Set extension data is copied only for a newly created set. A reused set
					' keeps the extension it already has in the destination.
					Dim sourceTempSetExt As New DataTable
					selectCmd = "select TestPointSetExtension.* from testpointset inner join TestPointSetExtension on testpointset.setid=TestPointSetExtension.setid " & _
								"where testid=" & srcTestID.ToString
					srcTran.QueryRecordFromTable(sourceTempSetExt, selectCmd, CommandBehavior.Default)

					' Skipped when the source set has no extension row or its SetID is null.
					If sourceTempSetExt.Rows.Count > 0 AndAlso Not IsDBNull(sourceTempSetExt.Rows(0).Item("SetID")) Then
						command.CommandText = "SELECT testpointsetextension.SetID FROM testpointset inner join TestPointSetExtension on testpointset.setid=TestPointSetExtension.setid WHERE TestID=" & destTestID.ToString
						ExecuteDBCommand(command, destTempSet)

						'* The set was found...just update the SetID for new TestID.
						If destTempSet.Rows.Count = 0 Then
							' Only row 0 is re-keyed, while the whole table is built into the
							' insert.
							sourceTempSetExt.Rows(0).Item("SetID") = lastSetID
							command.CommandText = BuildInsertFromTable(sourceTempSetExt, "TestPointSetExtension", New List(Of String)({"none"}), False)
							reportStatus(command.CommandText, logfile, verbose)
							command.ExecuteNonQuery()
						Else
							' UPDATE … FROM with a join re-points the extension rows already
							' linked to the destination test's set.
							command.CommandText = "UPDATE TestPointSetExtension SET SetID=" & lastSetID.ToString & _
								" FROM testpointset inner join TestPointSetExtension on testpointset.setid=TestPointSetExtension.setid WHERE TestID=" & destTestID.ToString
							command.ExecuteNonQuery()
							reportStatus(command.CommandText, logfile, verbose)
						End If
					End If
				End If
				' Records the mapping so a later call for the same source SetID takes the fast
				' path near the top.
				newRow.Item("destinSetID") = lastSetID
				lookupSetID.Rows.Add(newRow)
			End If
		End If

	End Sub

End Class
