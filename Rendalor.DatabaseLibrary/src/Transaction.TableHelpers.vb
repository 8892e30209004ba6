Imports System.Data.Common

Partial Public Class Transaction

#Region "Class Variable Declarations And Properties"
#End Region

#Region "Public Methods"

    'This converts a datatable into an insert query.
    Private Function BuildInsertFromTable(ByVal table As DataTable, ByVal tableName As String, ByVal ignoreFields As List(Of String), Optional ByVal withoutput As Boolean = False) As String
        ' Only row 0 is passed on, so an empty table throws here and any further rows are ignored.
        Return BuildInsertFromRow(table.Rows(0), tableName, ignoreFields, Nothing, withoutput, Nothing, 0)
    End Function

    ''' <summary>
    ''' The WHERE text joins one test per non-ignored column with AND, e.g. ID=5, Name="O'Neil",
    ''' Flag=True with ID ignored gives " WHERE Name = 'O''Neil' AND Flag = 1 "; if every column is
    ''' ignored, the result is an empty string.
    ''' </summary>
    Private Function BuildWhereFromRow(ByVal row As DataRow, ByVal ignoreFields As List(Of String)) As String
        Dim where As String = String.Empty
        Dim i As Integer = 0
        For i = 0 To row.Table.Columns.Count - 1
            Dim fieldName As String = GetColumnName(row, i)
            Dim ignoreThisField As Boolean = False
            Dim newignorefieldname As String
            ' The match uses String.Equals and is case-sensitive, so an ignore entry that differs
            ' only in case does not exclude the column.
            For Each newignorefieldname In ignoreFields
                If fieldName.Equals(newignorefieldname) Then
                    ignoreThisField = True
                End If
            Next
            If ignoreThisField = False Then
                If where = String.Empty Then
                    where = " WHERE "
                Else
                    where &= " AND "
                End If
                where &= fieldName
                ' Null is tested first, then the value's type picks the form: DateTime as
                ' invariant ISO text with milliseconds, String quoted with single quotes doubled,
                ' Boolean as 1 or 0, a byte array only as "is not null", and anything else as
                ' invariant text so decimals use a period.
                If IsDBNull(row.Item(fieldName)) Then
                    where &= " IS NULL "
                ElseIf row(i).GetType Is GetType(DateTime) Then
                    where &= " = '" & CType(row.Item(fieldName), DateTime).ToString("yyyy-MM-dd'T'HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture) & "'"
                ElseIf row(i).GetType Is GetType(String) Then
                    where &= " = '" & row.Item(fieldName).Replace("'", "''") & "'"
                ElseIf row(i).GetType Is GetType(Boolean) Then
                    If CType(row.Item(fieldName), Boolean) = True Then
                        where &= " = 1 "
                    Else
                        where &= " = 0 "
                    End If
                ElseIf row(i).GetType Is GetType(Byte()) Then
                    where &= " is not null "
                Else
                    where &= " = " & Convert.ToString(row.Item(fieldName), System.Globalization.CultureInfo.InvariantCulture)
                End If
            End If
        Next
        ' The leading space in " WHERE " lets callers append the result straight onto a query.
        Return where
    End Function

    'Assuming there is just one row in table
    Private Function BuildWhereFromTable(ByVal table As DataTable, ByVal ignoreFields As List(Of String)) As String
        Return BuildWhereFromRow(table.Rows(0), ignoreFields)
    End Function

    ''' <summary>
    ''' Only changed columns go into the SET list: src A=1, B=null, C='x' against dest A=1, B=2,
    ''' C='y' skips A and gives "B= null, C= 'x'".
    ''' </summary>
    Private Function GetSetValuesForUpdate(ByVal srcTable As DataTable, ByVal destTable As DataTable, ByVal ignoreFields As List(Of String)) As String
        Dim vals As String = String.Empty
        Dim col As DataColumn
        Dim fieldName As String
        For Each col In srcTable.Columns
            ' Caption equals ColumnName unless it has been set, and destTable must have a column
            ' with that same text, or the lookup throws.
            fieldName = col.Caption
            If (ignoreFields.Contains(fieldName)) Then
                'do nothnig - we simply need to continue
                Continue For
            End If

            If IsDBNull(srcTable.Rows(0)(fieldName)) And IsDBNull(destTable.Rows(0)(fieldName)) Then
                'skip this field - we do not want to write a null vlaue to the DB, so we should skip the field 
                Continue For

            ElseIf (Not IsDBNull(srcTable.Rows(0)(fieldName))) And (Not IsDBNull(destTable.Rows(0)(fieldName))) Then
                ' Equals on boxed values also requires the same type, so Int32 5 against Int64 5
                ' counts as changed and is written.
                If srcTable.Rows(0)(fieldName).Equals(destTable.Rows(0)(fieldName)) Then
                    Continue For

                End If
            End If

            vals &= GetSetValue(fieldName, srcTable.Rows(0)(fieldName)) & ", "
        Next

        ' This removes the trailing ", "; an empty result means no column differs.
        If vals.Length > 2 Then
            vals = vals.Substring(0, vals.Length - 2)
        End If

        Return vals
    End Function

    ''' <summary>
    ''' Values other than DateTime, String and Boolean go through invariant Convert.ToString, e.g. a
    ''' Double 1.5 gives "col=1.5".
    ''' </summary>
    Private Function GetSetValue(ByVal column As String, ByVal obj As Object) As String
        If IsDBNull(obj) Then
            Return column & "= null"
        ElseIf obj.GetType Is GetType(DateTime) Then
            Return column & "= '" & CType(obj, DateTime).ToString("yyyy-MM-dd'T'HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture) & "'"
        ElseIf obj.GetType Is GetType(String) Then
            Return column & "= '" & obj.ToString.Replace("'", "''") & "'"
        ElseIf obj.GetType Is GetType(Boolean) Then
            If CType(obj, Boolean) = True Then
                Return column & "= 1"
            Else
                Return column & "= 0"
            End If
        End If
        Return column & "=" & Convert.ToString(obj, System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Columns are paired by position from table1's schema, and the first difference ends the
    ''' check, e.g. "Name row: 2 in table1: 'a' in table2: 'b'"; two empty tables count as the same.
    ''' </summary>
    Public Shared Function AreTablesSame(ByVal table1 As DataTable, ByVal table2 As DataTable, ByVal ignoreFields As List(Of String), Optional ByRef diffString As String = "") As Boolean
        ' diffString is cleared first, so a True result always leaves it empty.
        diffString = String.Empty
        If table1.Rows.Count <> table2.Rows.Count Then
            diffString = "Table1 row count: " + table1.Rows.Count.ToString + "  Table2 row count: " + table2.Rows.Count.ToString
            Return False
        End If
        Dim r As Integer
        Dim c As Integer
        Dim fieldName As String
        Dim ignoreField As Boolean
        For r = 0 To table1.Rows.Count - 1
            For c = 0 To table1.Columns.Count - 1
                fieldName = table1.Columns.Item(c).ColumnName
                ignoreField = False
                ' List.Contains compares against ColumnName with ordinal, case-sensitive equality.
                If ignoreFields.Contains(fieldName) Then
                    ignoreField = True
                End If
                If ignoreField = False Then
                    If Not areFieldsSame(table1.Rows(r)(c), table2.Rows(r)(c)) Then
                        diffString = fieldName & " row: " + r.ToString + " in table1: '" + table1.Rows(r)(c).ToString + "' in table2: '" + table2.Rows(r)(c).ToString + "'"
                        Return False
                    End If
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' UNION and INTERSECT both drop duplicates, so equal counts mean the distinct row sets match,
    ''' e.g. {1,2} and {2,3} give 3 against 1, which is False; row order and repeats do not matter.
    ''' </summary>
    Private Function DoQueriesFetchSame(ByVal command As DbCommand, ByVal query1 As String, ByVal query2 As String) As Boolean
        Dim result As New DataTable
        ' SQL requires a derived table to have an alias, hence "as a".
        command.CommandText = String.Format("select count (*) from ( {0} UNION {1} ) as a", query1, query2)
        ExecuteDBCommand(command, result)

        Dim result2 As New DataTable
        command.CommandText = String.Format("select count (*) from ( {0} INTERSECT {1} ) as a", query1, query2)
        reportStatus("Slow down here:" & command.CommandText)
        ExecuteDBCommand(command, result2)
        reportStatus("DoQueriesFetchSame")
        ' If the INTERSECT query returns no count row, the queries are treated as different.
        If result2.Rows.Count = 0 Then
            Return False
        End If
        ' The two counts are Objects, and = compares them by value through late binding.
        If result.Rows(0).Item(0) = result2.Rows(0).Item(0) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' DBNull matches DBNull or an empty string and nothing else; doubles within 1e-7 match, e.g.
    ''' 0.1+0.2 against 0.3; every other pair falls to Object.Equals, which also requires the same
    ''' type.
    ''' </summary>
    Public Shared Function areFieldsSame(ByVal object1 As Object, ByVal object2 As Object) As Boolean
        If IsDBNull(object1) Then
            If Not IsDBNull(object2) Then
                If TypeOf object2 Is String Then
                    If object2.Equals(String.Empty) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        ElseIf IsDBNull(object2) Then
            If TypeOf object1 Is String Then
                If object1.Equals(String.Empty) Then
                    Return True
                Else
                    Return False
                End If
            End If

            Return False
        End If


        If TypeOf object1 Is Double Then
            ' The tolerance is absolute, not scaled to the size of the values.
            If Math.Abs(object1 - object2) < 0.0000001 Then
                'They are essentially the same
                Return True

            End If

        End If
        If (object1.Equals(object2) = False) Then
            Return False
        End If

        Return True
    End Function

    Private Function plusOne(ByVal row As DataRow, ByVal colName As String) As Integer
        If IsDBNull(row.Item(colName)) Then
            Return 1
        Else
            ' A NULL MAX means the model has no sequence yet, so numbering starts at 1; otherwise
            ' MAX 7 gives 8.
            Return row(colName) + 1
        End If
    End Function

    'The only intent here is to move rows in a spec to nontested
    Public Sub MoveToNonTested(ByVal model As String, ByVal specs As DataTable)
        Dim row As DataRow
        ' For each spec row, the UPDATE clears both test flags only on join rows whose current
        ' flags still equal that row's values, so rows whose flags differ are left as they are.
        For Each row In specs.Rows
            Dim query = "update ModelSpecsJoin set ProductionTest=0, ServiceTest= 0 " _
            & " From  Specifications inner join ModelSpecsJoin on ModelSpecsJoin.SpecsID=Specifications.SpecsID" _
            & " inner join  Models on ModelSpecsJoin.ModelID=Models.ModelID" _
            & " Where ModelDescription='" & model.Replace("'", "''") & "'" _
            & " and Specifications.SpecsID=" & row("SpecsID").ToString _
            & " and ServiceTest= " & Convert.ToInt32(row("ServiceTest")).ToString _
            & " and ProductionTest=" & Convert.ToInt32(row("ProductionTest")).ToString
            NonQuery(query)
        Next
    End Sub

    'this routine takes a table and prepares it for an updating insert INTO MODELSPECSJOIN
    Private Sub PrepMSJRecordForInsert(ByVal command As DbCommand, ByRef table As DataTable, ByVal newModelID As Integer, ByVal newSpecsID As Integer)
        ' The row is repointed at the new model and spec before the maxima are read, so the
        ' sequence numbers come from the target model.
        table.Rows(0).Item("SpecsID") = newSpecsID
        table.Rows(0).Item("ModelID") = newModelID
        command.CommandText = "select max(ProductionSequence) as MaxProdSeq, max(ServiceSequence) as MaxServSeq, max(UtilitySequence) as MaxUtSeq, max(PilotSequence) as MaxPiSeq from ModelSpecsJoin where modelID=" & table.Rows(0).Item("ModelID").ToString
        Dim seqTable As New DataTable
        ExecuteDBCommand(command, seqTable)

        ' Each test flag that is set gets the next number after its model's maximum; a false flag
        ' keeps the sequence value the row already held.
        If (CType(table.Rows(0).Item("ProductionTest"), Boolean)) Then
            table.Rows(0).Item("ProductionSequence") = plusOne(seqTable.Rows(0), "MaxProdSeq")
        End If

        If (CType(table.Rows(0).Item("ServiceTest"), Boolean)) Then
            table.Rows(0).Item("ServiceSequence") = plusOne(seqTable.Rows(0), "MaxServSeq")
        End If

        If (CType(table.Rows(0).Item("PilotTest"), Boolean)) Then
            table.Rows(0).Item("PilotSequence") = plusOne(seqTable.Rows(0), "MaxPiSeq")
        End If

        If (CType(table.Rows(0).Item("UtilityTest"), Boolean)) Then
            table.Rows(0).Item("UtilitySequence") = plusOne(seqTable.Rows(0), "MaxUtSeq")
        End If
        'Also we need to get a filterID for the new Join record
        If IsDBNull(table.Rows(0).Item("MinSerialNumber")) Then
            table.Rows(0).Item("FilterID") = DBNull.Value 'even if default has been supplied in the table we will override it here
        Else
            Dim filterID As Integer = GetFilterIDWithInsert(command, CType(table.Rows(0).Item("MinSerialNumber"), String), CType(table.Rows(0).Item("MaxSerialNumber"), String), True)
            table.Rows(0).Item("FilterID") = filterID
        End If
        ' The revision is counted per model, spec and option code, with quotes in the option code
        ' doubled.
        command.CommandText = "SELECT MAX(Revision) FROM ModelSpecsJoin WHERE ModelID=" + table.Rows(0).Item("ModelID").ToString + "  and specsid= " + table.Rows(0).Item("SpecsID").ToString + " and optioncode='" + table.Rows(0).Item("OptionCode").ToString.Replace("'", "''") + "'"

        ' ExecuteDBCommand assigns a new DataTable through ByRef, so the sequence maxima in
        ' seqTable are replaced here.
        ExecuteDBCommand(command, seqTable)
        If seqTable.Rows.Count > 0 Then

            ' A NULL MAX (no earlier revision) leaves Revision as copied; a MAX of 2 gives 3.
            If Not IsDBNull(seqTable.Rows(0).Item(0)) Then
                table.Rows(0).Item("Revision") = seqTable.Rows(0).Item(0) + 1
            End If
        End If
        ' DateTime.Now is local time, not UTC.
        table.Rows(0).Item("DateEffective") = DateTime.Now
    End Sub

    ''' <summary>
    ''' The table passed in is discarded; the caller's variable receives a fresh DataTable holding
    ''' the reader's result.
    ''' </summary>
    Protected Sub ExecuteDBCommand(ByVal command As DbCommand, ByRef table As DataTable)
        Dim myDataReader As DbDataReader = command.ExecuteReader

        table = New DataTable
        table.Load(myDataReader)

        If myDataReader IsNot Nothing Then
            ' The IsClosed check skips Close when Load has already closed the reader.
            If Not myDataReader.IsClosed Then
                myDataReader.Close()
            End If
        End If
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' A logFileName longer than 3 characters sends each message to that file, preceded by a line
    ''' break, and verbose is then ignored; otherwise verbose decides whether the message goes to
    ''' the window.
    ''' </summary>
    Private Sub reportStatus(ByVal msg As String, Optional ByVal logFileName As String = "", Optional ByVal verbose As Boolean = True)

        If logFileName.Length > 3 Then
            System.IO.File.AppendAllText(logFileName, vbCrLf & msg)
        Else
            If verbose Then
                ' BeginInvoke returns at once, and the lambda keeps msg until UpdatingStatus runs
                ' on the window's thread.
                statusWindow.BeginInvoke(Sub() UpdatingStatus(msg))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Output is the message, a header of captions, then one line per row with "null" for DBNull,
    ''' e.g. "ID     Name     " followed by "1    null    ".
    ''' </summary>
    Private Sub reportStatus(ByVal msg As String, ByVal tbl As DataTable, Optional ByVal logfile As String = "", Optional ByVal verbose As Boolean = True)
        reportStatus(msg, logfile, verbose)

        Dim lineout As String = String.Empty
        Dim col As DataColumn

        For Each col In tbl.Columns
            lineout &= col.Caption & "     "
        Next
        reportStatus(lineout, logfile, verbose)

        Dim row As DataRow
        For Each row In tbl.Rows
            lineout = String.Empty
            For cellIndex As Integer = 0 To tbl.Columns.Count - 1
                If IsDBNull(row.Item(cellIndex)) Then
                    lineout &= "null"
                Else
                    lineout &= row.Item(cellIndex).ToString
                End If
                lineout &= "    "
            Next
            reportStatus(lineout, logfile, verbose)
        Next
    End Sub
#End Region

End Class
