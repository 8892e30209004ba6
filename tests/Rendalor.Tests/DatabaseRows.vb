''' <summary>Rows the job tests put in the program's databases, through the project's own Transaction.</summary>
Public Module DatabaseRows

    ''' <summary>Inserts one row through the given Transaction (DataTable insert); gives back the last key of keyColumn.</summary>
    Public Function AddRow(trans As Transaction, table As String, keyColumn As String, ParamArray pairs As Object()) As Long
        Dim t As New DataTable(table)
        For i = 0 To pairs.Length - 1 Step 2
            t.Columns.Add(CStr(pairs(i)), pairs(i + 1).GetType())
        Next
        t.Rows.Add(Enumerable.Range(0, pairs.Length \ 2).Select(Function(i) pairs(2 * i + 1)).ToArray())
        Assert.Equal(1, trans.InsertRecordToTable(t, table))
        If keyColumn Is Nothing Then Return 0
        Dim key As New DataTable
        trans.QueryRecordFromTable(key, "SELECT MAX(" & keyColumn & ") AS k FROM " & table)
        Return CLng(key.Rows(0)("k"))
    End Function

End Module
