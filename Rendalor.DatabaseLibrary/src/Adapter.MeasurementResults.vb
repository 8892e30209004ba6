Imports System.Data.OleDb

Partial Public Class Adapter

  ''' <summary>
  ''' Builds one SELECT that joins each measurement to its product, model, session details,
  ''' specification, test, test group and ModelSpecsJoin row, then fills table through QueryDB. Rows
  ''' are filtered by model list, status, group, test and measurement name, and sorted by
  ''' DateRevised. It returns False without querying when the status is rejected or the model is
  ''' empty; otherwise it returns QueryDB's result.
  ''' </summary>
  Public Function GetMeasurementResult(ByRef table As DataTable, ByVal productModel As String, ByVal groupDescription As String,
                                       ByVal testName As String, ByVal measurementName As String,
                                       Optional ByVal fields As String = "ModelDescription,SerialNumber,DateRevised,Passed,Result,SpecUnits,ResultLocation,ResultLocationDescription,TestSpecUpperLimit,TestSpecLowerLimit,TestTime,Station,FirmwareVersion,AMSVersion,ModelSpecsJoin.SpecsID AS SpecsID,ModelSpecsJoin.Revision as Revision",
                                       Optional ByVal status As ProductStatus = ProductStatus.Production) _
      As Boolean
    'query measurement data based on current pribary key.

    If (status And ProductStatus.Demo) <> 0 _
    OrElse ((status And ProductStatus.Dummy) <> 0) _
    OrElse ((status And ProductStatus.DevelopmentUnit) <> 0) _
    OrElse ((status And ProductStatus.Calibration) <> 0) Then
      SendError("Invalid Product Status " & status.ToString & " detected when getting measurement results.")
      Return False
    End If

    ' In VB a String compared with Nothing is also equal when it is "", so an empty model returns
    ' False here too, without any error message.
    If productModel = Nothing Then Return False

    Dim productWhereExpr As String = String.Empty
    ' InStr gives 0 when there is no comma, so a single model becomes one equality term. Single
    ' quotes are doubled so that a name such as O'X becomes the literal 'O''X'.
    If InStr(productModel, ",") = 0 Then
      productWhereExpr &= "ModelDescription='" & Replace(productModel, "'", "''") & "'"
    Else
      Dim s As String()
      s = Split(productModel, ",")
      ' For "A, B" the loop builds "(ModelDescription='A' OR ModelDescription='B' OR ". The Remove
      ' drops the final "OR ", giving "(ModelDescription='A' OR ModelDescription='B' )". Empty
      ' segments, such as the middle one in "A,,B", become ModelDescription='' terms rather than
      ' being skipped.
      productWhereExpr &= "("
      For Each model In s
        productWhereExpr &= "ModelDescription='" & Replace(model.Trim, "'", "''") & "' OR "
      Next
      productWhereExpr = productWhereExpr.Remove(productWhereExpr.LastIndexOf("OR "), 3)
      productWhereExpr &= ")"
    End If

    ' This fallback differs from the optional default: it leaves out ModelDescription and adds
    ' Products.ModelID and DateEffective. Passing "" or Nothing therefore does not reproduce the
    ' default column set.
    If String.IsNullOrEmpty(fields) Then
      fields = "SerialNumber,DateRevised,Passed,Result,SpecUnits,ResultLocation,ResultLocationDescription,TestSpecUpperLimit,TestSpecLowerLimit,TestTime,Station,FirmwareVersion,AMSVersion,ModelSpecsJoin.SpecsID AS SpecsID,ModelSpecsJoin.Revision as Revision,Products.ModelID, DateEffective"
    End If

    ' The joins are nested in parentheses in the Access style. Because every join is INNER, a
    ' measurement with no matching station, library, tester, program, firmware, specification,
    ' test or group row is dropped. The correlated subquery pairs each measurement with the
    ' ModelSpecsJoin row that was in force when it was taken. If rows are effective on day 10 and
    ' day 50 and the measurement is on day 30, only the day-10 row matches.
    Dim sql As String = "SELECT " & fields &
        " FROM (((Products INNER JOIN Models ON Products.ModelID = Models.ModelID) " &
        "INNER JOIN (Measurements INNER JOIN " &
        "(((((SessionDetail INNER JOIN StationList ON SessionDetail.StationID=StationList.StationID) " &
        "INNER JOIN LibraryDetail ON SessionDetail.LibraryID=LibraryDetail.LibraryID) " &
        "INNER JOIN TesterList ON SessionDetail.TesterID=TesterList.TesterID) " &
        "INNER JOIN ProgramDetail ON SessionDetail.ProgramID=ProgramDetail.ProgramID) " &
        "INNER JOIN FirmwareDetail ON SessionDetail.FirmwareID=FirmwareDetail.FirmwareID) " &
        "ON Measurements.SessionID=SessionDetail.SessionID) " &
        "ON Products.ProductID = Measurements.ProductID) " &
        "INNER JOIN (Specifications INNER JOIN (Tests INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID) " &
        "ON Specifications.TestID = Tests.TestID) " &
        "ON Measurements.SpecsID = Specifications.SpecsID) " &
        "INNER JOIN ModelSpecsJoin ON Measurements.SpecsID = ModelSpecsJoin.SpecsID and Products.ModelID = ModelSpecsJoin.ModelID" &
        " WHERE " & productWhereExpr & " AND " &
        GetSQLProductStatus(status) & "AND TestGroup.GroupDescription='" & Replace(groupDescription, "'", "''") &
        "' AND Tests.Test='" & Replace(testName, "'", "''") &
        "' AND Tests.Measurement='" & Replace(measurementName, "'", "''") &
        "' AND DateEffective = (SELECT MAX(T2.DateEffective) FROM ModelSpecsJoin AS T2 WHERE T2.ModelID = Products.ModelID AND T2.SpecsID = Measurements.SpecsID AND T2.DateEffective <= Measurements.DateRevised)" &
        " ORDER BY DateRevised"

    SendUpdate("Querying Measurements for test results...")

    ' table is passed ByRef, so QueryDB fills or replaces the caller's table. Its Boolean becomes
    ' this function's result.
    Return QueryDB(table, sql, True, CommandBehavior.Default)
  End Function

  ''' <summary>
  ''' Fetches the distinct SerialNumber and Options pairs for the given models and status, newest
  ''' serial first. It then removes rows in memory whose Options do not satisfy optionsName. It
  ''' returns False on a rejected status, an empty model or a failed query, and True otherwise, even
  ''' when no rows remain.
  ''' </summary>
  Public Function GetSerialNumbersBasedOnModelOptions(ByRef table As DataTable, ByVal productModel As String, ByVal optionsName As String,
                                                      Optional ByVal status As ProductStatus = ProductStatus.Production) _
      As Boolean
    ' DISTINCT applies to the pair, so one serial number appears once for each different Options
    ' string stored for it.
    Dim fields As String = "Distinct SerialNumber, Options"

    If (status And ProductStatus.Demo) <> 0 _
    OrElse ((status And ProductStatus.Dummy) <> 0) _
    OrElse ((status And ProductStatus.DevelopmentUnit) <> 0) _
    OrElse ((status And ProductStatus.Calibration) <> 0) Then
      SendError("Invalid Product Status " & status.ToString & " detected when getting serial numbers.")
      Return False
    End If
    If productModel = Nothing Then Return False

    ' This builds the same single-model or OR-list expression as GetMeasurementResult, with the
    ' same quote doubling and trailing "OR " removal.
    Dim productWhereExpr As String = String.Empty
    If InStr(productModel, ",") = 0 Then
      productWhereExpr &= "ModelDescription='" & Replace(productModel, "'", "''") & "'"
    Else
      Dim s As String()
      s = Split(productModel, ",")
      productWhereExpr &= "("
      For Each model In s
        productWhereExpr &= "ModelDescription='" & Replace(model.Trim, "'", "''") & "' OR "
      Next
      productWhereExpr = productWhereExpr.Remove(productWhereExpr.LastIndexOf("OR "), 3)
      productWhereExpr &= ")"
    End If

    ' The INNER JOIN to ProductStatus on Products.ProductStatus = StatusID also drops products
    ' whose status value has no StatusID row.
    Dim sql As String = "SELECT " & fields &
        " FROM Products INNER JOIN Models ON Products.ModelID = Models.ModelID" &
        " INNER JOIN ProductStatus ON Products.ProductStatus = ProductStatus.StatusID" &
        " WHERE " & productWhereExpr & " " &
        " AND " & GetSQLProductStatus(status) &
        " ORDER BY SerialNumber DESC"

    SendUpdate("Querying Products for serial number results...")

    If Not QueryDB(table, sql, True, CommandBehavior.Default) Then
      Return False
    End If
    ' optionsName must not be Nothing here, because the filter calls Trim on it before anything
    ' else.
    FilterProductsTableByOptions(table, optionsName)

    Return True
  End Function

  ''' <summary>
  ''' Keeps a row only if its Options column contains every required code and none of the excluded
  ''' ones. Entries in options starting with "-" are exclusions; all other entries are required.
  ''' With options "A, -B", a row with "A;C" is kept, a row with "A/B" is removed, and a row with
  ''' "C" is removed. Matching is exact and case-sensitive, through List.Contains.
  ''' </summary>
  Private Sub FilterProductsTableByOptions(ByRef table As DataTable, ByVal options As String)

    options = options.Trim
    ' "none" in any letter case, a blank string or "0" means no filtering, and the table is left
    ' untouched.
    If options.ToLower.Equals("none") Then Return
    If options.Equals(String.Empty) Then Return
    If options.Equals("0") Then Return


    Dim optionSplit = options.Split(",")
    Dim negOpList As New List(Of String)
    Dim posOpList As New List(Of String)
    For Each op In optionSplit
      ' Trimming here lets " -B" be recognised as an exclusion. The "-" is kept in the stored
      ' entry and stripped only when comparing.
      op = op.Trim
      If op.StartsWith("-") Then
        negOpList.Add(op)
      Else
        posOpList.Add(op)
      End If
    Next
    ' The loop runs backwards so that RemoveAt(i) only shifts rows already visited. A forward loop
    ' would skip the row that follows each removal.
    For i As Integer = table.Rows.Count - 1 To 0 Step -1
      Dim opSplit = New String() {",", ";", "/"}
      ' Row options may be separated by comma, semicolon or slash. A DBNull Options value gives ""
      ' and so the list {""}; such a row fails any required code but passes pure exclusions.
      Dim availOps = New List(Of String)(table.Rows(i).Item("Options").ToString.Split(opSplit, StringSplitOptions.None))
      For j As Integer = 0 To availOps.Count - 1
        availOps(j) = availOps(j).Trim
      Next
      Dim toDelete = False
      For Each neg In negOpList
        ' Substring(1) drops the leading "-". The first excluded code found removes the row, and
        ' toDelete then skips the required-code checks, since row i no longer exists.
        If availOps.Contains(neg.Substring(1)) Then
          table.Rows.RemoveAt(i)
          toDelete = True
          Exit For
        End If
      Next
      If toDelete Then Continue For

      ' The row is removed as soon as one required code is missing, and the outer loop moves on to
      ' i - 1.
      For Each pos In posOpList
        If Not availOps.Contains(pos) Then
          table.Rows.RemoveAt(i)
          toDelete = True
          Exit For
        End If
      Next

    Next
  End Sub

  ''' <summary>
  ''' Turns a comma-separated serial list into SQL string literals for an IN clause. Each item is
  ''' trimmed, one surrounding pair of single or double quotes is removed and the doubled quotes
  ''' inside are undone, then the item is re-quoted with single quotes doubled. For example, A1,
  ''' 'B''2', "C3" becomes 'A1','B''2','C3': B''2 unescapes to B'2 and escapes back to 'B''2'.
  ''' </summary>
  Private Function QuoteSerialNumberList(ByVal serialNumberList As String) As String
    Dim items As New List(Of String)
    ' VB's Split returns a single empty element for "" or Nothing, so an empty list yields '' and
    ' the IN clause then matches only an empty serial number.
    For Each item In Split(serialNumberList, ",")
      Dim value As String = item.Trim
      ' The Length >= 2 guard leaves a lone quote character as-is; it is then escaped into a
      ' one-character literal.
      If value.Length >= 2 AndAlso value.StartsWith("'") AndAlso value.EndsWith("'") Then
        value = value.Substring(1, value.Length - 2).Replace("''", "'")
      ElseIf value.Length >= 2 AndAlso value.StartsWith("""") AndAlso value.EndsWith("""") Then
        value = value.Substring(1, value.Length - 2).Replace("""""", """")
      End If
      items.Add("'" & Replace(value, "'", "''") & "'")
    Next
    Return String.Join(",", items)
  End Function

  ''' <summary>
  ''' Works like GetMeasurementResult, but also restricts rows to the serial numbers in
  ''' serialNumberList and applies option rules. With an empty optionsName, SQL keeps only products
  ''' whose Options is NULL or LIKE 'NONE', and no filter runs afterwards. Otherwise all options are
  ''' fetched, and FilterProductsTableByOptions prunes the rows after a successful query.
  ''' </summary>
  Public Function GetMeasurementResultBaseOnOptionsSelectedSN(ByRef table As DataTable, ByVal productModel As String, ByVal groupDescription As String,
                                                              ByVal testName As String, ByVal measurementName As String, ByVal optionsName As String, ByVal serialNumberList As String,
                                                              Optional ByVal fields As String = "ModelDescription,SerialNumber,DateRevised,Passed,Result,SpecUnits,ResultLocation,ResultLocationDescription,TestSpecUpperLimit,TestSpecLowerLimit,TestTime,Station,FirmwareVersion,AMSVersion,ModelSpecsJoin.SpecsID AS SpecsID,ModelSpecsJoin.Revision as Revision",
                                                              Optional ByVal status As ProductStatus = ProductStatus.Production) _
      As Boolean

    'query measurement data based on current pribary key.

    If (status And ProductStatus.Demo) <> 0 _
    OrElse ((status And ProductStatus.Dummy) <> 0) _
    OrElse ((status And ProductStatus.DevelopmentUnit) <> 0) _
    OrElse ((status And ProductStatus.Calibration) <> 0) Then
      SendError("Invalid Product Status " & status.ToString & " detected when getting measurement results.")
      Return False
    End If

    If productModel = Nothing Then Return False

    Dim productWhereExpr As String = String.Empty
    If InStr(productModel, ",") = 0 Then
      productWhereExpr &= "ModelDescription='" & Replace(productModel, "'", "''") & "'"
    Else
      Dim s As String()
      s = Split(productModel, ",")
      productWhereExpr &= "("
      For Each model In s
        productWhereExpr &= "ModelDescription='" & Replace(model.Trim, "'", "''") & "' OR "
      Next
      productWhereExpr = productWhereExpr.Remove(productWhereExpr.LastIndexOf("OR "), 3)
      productWhereExpr &= ")"
    End If

    If String.IsNullOrEmpty(fields) Then
      fields = "SerialNumber,DateRevised,Passed,Result,SpecUnits,ResultLocation,ResultLocationDescription,TestSpecUpperLimit,TestSpecLowerLimit,TestTime,Station,FirmwareVersion,AMSVersion,ModelSpecsJoin.SpecsID AS SpecsID,ModelSpecsJoin.Revision as Revision,Products.ModelID, DateEffective"
    End If

    ' FilterProductsTableByOptions reads the Options column, so it is appended whenever option
    ' filtering will run. The check is a substring test, so any field text containing "Options"
    ' suppresses the append, while "*" already includes the column.
    If Not String.IsNullOrEmpty(optionsName) AndAlso Not fields.Contains("Options") AndAlso Not (fields = "*") Then
      fields &= ",Products.Options"
    End If

    ' The text ends in "' AND " so that a condition must follow. The empty-options branch inserts
    ' the Options condition, and sqlAfter always closes the statement with the DateEffective
    ' condition and ORDER BY.
    Dim sql As String = "SELECT " & fields &
        " FROM (((Products INNER JOIN Models ON Products.ModelID = Models.ModelID) " &
        "INNER JOIN (Measurements INNER JOIN " &
        "(((((SessionDetail INNER JOIN StationList ON SessionDetail.StationID=StationList.StationID) " &
        "INNER JOIN LibraryDetail ON SessionDetail.LibraryID=LibraryDetail.LibraryID) " &
        "INNER JOIN TesterList ON SessionDetail.TesterID=TesterList.TesterID) " &
        "INNER JOIN ProgramDetail ON SessionDetail.ProgramID=ProgramDetail.ProgramID) " &
        "INNER JOIN FirmwareDetail ON SessionDetail.FirmwareID=FirmwareDetail.FirmwareID) " &
        "ON Measurements.SessionID=SessionDetail.SessionID) " &
        "ON Products.ProductID = Measurements.ProductID) " &
        "INNER JOIN (Specifications INNER JOIN (Tests INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID) " &
        "ON Specifications.TestID = Tests.TestID) " &
        "ON Measurements.SpecsID = Specifications.SpecsID) " &
        "INNER JOIN ModelSpecsJoin ON Measurements.SpecsID = ModelSpecsJoin.SpecsID AND Products.ModelID = ModelSpecsJoin.ModelID" &
        " WHERE " & productWhereExpr & " AND Products.SerialNumber IN (" & QuoteSerialNumberList(serialNumberList) & ") AND " & GetSQLProductStatus(status) &
        " AND TestGroup.GroupDescription='" & Replace(groupDescription, "'", "''") &
        "' AND Tests.Test='" & Replace(testName, "'", "''") &
        "' AND Tests.Measurement='" & Replace(measurementName, "'", "''") &
        "' AND "
    Dim sqlAfter As String = " DateEffective = (SELECT MAX(T2.DateEffective) FROM ModelSpecsJoin AS T2 WHERE T2.ModelID = Products.ModelID AND T2.SpecsID = Measurements.SpecsID AND T2.DateEffective <= Measurements.DateRevised)" &
           " ORDER BY DateRevised"

    SendUpdate("Querying Measurements for test results...")
    Dim function1Result As Boolean = False
    If String.IsNullOrEmpty(optionsName) Then
      ' The inserted text ends in "AND" with no space, but sqlAfter starts with a space, so the
      ' two join correctly.
      sql = sql & "(Products.Options IS NULL OR Products.Options LIKE 'NONE') AND" & sqlAfter
      function1Result = QueryDB(table, sql, True, CommandBehavior.Default)
    Else
      sql = sql & sqlAfter
      function1Result = QueryDB(table, sql, True, CommandBehavior.Default)
      ' Passing "None" or "0" as optionsName returns products of every option set, because the
      ' filter treats those as no filtering. An empty optionsName instead limits SQL to NULL or
      ' NONE options.
      If function1Result Then
        FilterProductsTableByOptions(table, optionsName)
      End If
    End If
    Return function1Result
  End Function

  ''' <summary>
  ''' Same selection and option handling as GetMeasurementResultBaseOnOptionsSelectedSN, but the
  ''' spec-revision condition is replaced by a per-product, per-spec run choice. firstRunOnly keeps
  ''' the earliest measurement, and otherwise the latest is kept. Status values are not screened
  ''' here; status goes straight into GetSQLProductStatus.
  ''' </summary>
  Public Function GetMeasurementResultBasedOnOptionsSelectedSNNoDuplicateSN(ByRef table As DataTable, ByVal productModel As String, ByVal groupDescription As String,
                                                                            ByVal testName As String, ByVal measurementName As String, ByVal optionsName As String, ByVal serialNumberList As String,
                                                                            ByVal firstRunOnly As Boolean,
                                                                            Optional ByVal fields As String = "ModelDescription,SerialNumber,DateRevised,Passed,Result,SpecUnits,ResultLocation,ResultLocationDescription,TestSpecUpperLimit,TestSpecLowerLimit,TestTime,Station,FirmwareVersion,AMSVersion,ModelSpecsJoin.SpecsID AS SpecsID,ModelSpecsJoin.Revision as Revision",
                                                                            Optional ByVal status As ProductStatus = ProductStatus.Production) _
      As Boolean

    If productModel = Nothing Then Return False

    Dim productWhereExpr As String = String.Empty
    If InStr(productModel, ",") = 0 Then
      productWhereExpr &= "ModelDescription='" & Replace(productModel, "'", "''") & "'"
    Else
      Dim s As String()
      s = Split(productModel, ",")
      productWhereExpr &= "("
      For Each model In s
        productWhereExpr &= "ModelDescription='" & Replace(model.Trim, "'", "''") & "' OR "
      Next
      productWhereExpr = productWhereExpr.Remove(productWhereExpr.LastIndexOf("OR "), 3)
      productWhereExpr &= ")"
    End If

    If String.IsNullOrEmpty(fields) Then
      ' This fallback omits ModelDescription, Products.ModelID and DateEffective.
      fields = "SerialNumber,DateRevised,Passed,Result,SpecUnits,ResultLocation,ResultLocationDescription,TestSpecUpperLimit,TestSpecLowerLimit,TestTime,Station,FirmwareVersion,AMSVersion,ModelSpecsJoin.SpecsID AS SpecsID,ModelSpecsJoin.Revision as Revision"
    End If
    Dim minMaxString As String

    ' If a product has three measurements for one spec, MIN keeps the earliest one and MAX the
    ' latest. Measurements sharing that same DateRevised all survive.
    If firstRunOnly Then minMaxString = "MIN" Else minMaxString = "MAX"

    If Not String.IsNullOrEmpty(optionsName) AndAlso Not fields.Contains("Options") AndAlso Not (fields = "*") Then
      fields &= ",Products.Options"
    End If

    Dim sqlBefore As String = ""
    Dim sqlAfter As String = ""
    Dim sql As String
    sqlBefore = "SELECT " & fields &
        " FROM (((Products INNER JOIN Models ON Products.ModelID = Models.ModelID) " &
        "INNER JOIN (Measurements INNER JOIN " &
        "(((((SessionDetail INNER JOIN StationList ON SessionDetail.StationID=StationList.StationID) " &
        "INNER JOIN LibraryDetail ON SessionDetail.LibraryID=LibraryDetail.LibraryID) " &
        "INNER JOIN TesterList ON SessionDetail.TesterID=TesterList.TesterID) " &
        "INNER JOIN ProgramDetail ON SessionDetail.ProgramID=ProgramDetail.ProgramID) " &
        "INNER JOIN FirmwareDetail ON SessionDetail.FirmwareID=FirmwareDetail.FirmwareID) " &
        "ON Measurements.SessionID=SessionDetail.SessionID) " &
        "ON Products.ProductID = Measurements.ProductID) " &
        "INNER JOIN (Specifications INNER JOIN (Tests INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID) " &
        "ON Specifications.TestID = Tests.TestID) " &
        "ON Measurements.SpecsID = Specifications.SpecsID) " &
        "INNER JOIN ModelSpecsJoin ON Measurements.SpecsID = ModelSpecsJoin.SpecsID AND Products.ModelID = ModelSpecsJoin.ModelID" &
        " WHERE " & productWhereExpr & " AND Products.SerialNumber IN (" & QuoteSerialNumberList(serialNumberList) & ") AND " & GetSQLProductStatus(status) &
        " AND TestGroup.GroupDescription='" & Replace(groupDescription, "'", "''") &
        "' AND Tests.Test='" & Replace(testName, "'", "''") &
        "' AND Tests.Measurement='" & Replace(measurementName, "'", "''") &
        "' AND "
    ' The subquery scans all Measurements for the same spec and product, ignoring the other WHERE
    ' filters. A run outside the serial list or status still cannot change which date is picked,
    ' since ProductID is fixed.
    sqlAfter = " DateRevised = (Select " & minMaxString & "(DateRevised) FROM Measurements A WHERE A.SpecsID = ModelSpecsJoin.SpecsID AND A.ProductID = Products.ProductID)" &
          " ORDER BY DateRevised"

    SendUpdate("Querying Measurements for test results...")
    Dim function1Result As Boolean = False
    If String.IsNullOrEmpty(optionsName) Then
      ' sqlBefore ends with "AND " and sqlAfter begins with a space, so either branch yields a
      ' complete WHERE clause.
      sql = sqlBefore & "(Products.Options IS NULL OR Products.Options LIKE 'NONE') AND" & sqlAfter
      function1Result = QueryDB(table, sql, True, CommandBehavior.Default)
    Else
      sql = sqlBefore & sqlAfter
      function1Result = QueryDB(table, sql, True, CommandBehavior.Default)
      If function1Result Then
        FilterProductsTableByOptions(table, optionsName)
      End If
    End If
    Return function1Result

  End Function

  ''' <summary>
  ''' Like GetMeasurementResult, without serial or option filters, but keeping for each product and
  ''' spec only the measurement with the minimum DateRevised (firstRunOnly) or the maximum. Status
  ''' values are passed to GetSQLProductStatus without the flag screening the other queries do.
  ''' </summary>
  Public Function GetMeasurementResultNoDuplicateSN(ByRef table As DataTable, ByVal productModel As String, ByVal groupDescription As String,
                                                    ByVal testName As String, ByVal measurementName As String, ByVal firstRunOnly As Boolean,
                                                    Optional ByVal fields As String = "ModelDescription,SerialNumber,DateRevised,Passed,Result,SpecUnits,ResultLocation,ResultLocationDescription,TestSpecUpperLimit,TestSpecLowerLimit,TestTime,Station,FirmwareVersion,AMSVersion,ModelSpecsJoin.SpecsID AS SpecsID,ModelSpecsJoin.Revision as Revision",
                                                    Optional ByVal status As ProductStatus = ProductStatus.Production) As Boolean

    If productModel = Nothing Then Return False
    Dim minMaxString As String
    Dim productWhereExpr As String = String.Empty

    If InStr(productModel, ",") = 0 Then
      productWhereExpr &= "ModelDescription='" & Replace(productModel, "'", "''") & "'"
    Else
      Dim s As String()
      s = Split(productModel, ",")
      productWhereExpr &= "("
      For Each model In s
        productWhereExpr &= "ModelDescription='" & Replace(model.Trim, "'", "''") & "' OR "
      Next
      productWhereExpr = productWhereExpr.Remove(productWhereExpr.LastIndexOf("OR "), 3)
      productWhereExpr &= ")"
    End If

    If String.IsNullOrEmpty(fields) Then
      fields = "SerialNumber,DateRevised,Passed,Result,SpecUnits,ResultLocation,ResultLocationDescription,TestSpecUpperLimit,TestSpecLowerLimit,TestTime,Station,FirmwareVersion,AMSVersion,ModelSpecsJoin.SpecsID AS SpecsID,ModelSpecsJoin.Revision as Revision"
    End If

    ' MIN selects each product's first run of the spec, and MAX its most recent run.
    If firstRunOnly Then minMaxString = "MIN" Else minMaxString = "MAX"
    Dim sql As String = "SELECT " & fields &
        " FROM (((Products INNER JOIN Models ON Products.ModelID = Models.ModelID) " &
        "INNER JOIN (Measurements INNER JOIN " &
        "(((((SessionDetail INNER JOIN StationList ON SessionDetail.StationID=StationList.StationID) " &
        "INNER JOIN LibraryDetail ON SessionDetail.LibraryID=LibraryDetail.LibraryID) " &
        "INNER JOIN TesterList ON SessionDetail.TesterID=TesterList.TesterID) " &
        "INNER JOIN ProgramDetail ON SessionDetail.ProgramID=ProgramDetail.ProgramID) " &
        "INNER JOIN FirmwareDetail ON SessionDetail.FirmwareID=FirmwareDetail.FirmwareID) " &
        "ON Measurements.SessionID=SessionDetail.SessionID) " &
        "ON Products.ProductID = Measurements.ProductID) " &
        "INNER JOIN (Specifications INNER JOIN (Tests INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID) " &
        "ON Specifications.TestID = Tests.TestID) " &
        "ON Measurements.SpecsID = Specifications.SpecsID) " &
        "INNER JOIN ModelSpecsJoin ON Measurements.SpecsID = ModelSpecsJoin.SpecsID and Products.ModelID = ModelSpecsJoin.ModelID WHERE " &
        productWhereExpr & " AND " & GetSQLProductStatus(status) &
        " AND TestGroup.GroupDescription='" & Replace(groupDescription, "'", "''") &
        "' AND Tests.Test='" & Replace(testName, "'", "''") &
        "' AND Tests.Measurement='" & Replace(measurementName, "'", "''") &
        "' AND DateRevised = (Select " & minMaxString & "(DateRevised) FROM Measurements A WHERE A.SpecsID = ModelSpecsJoin.SpecsID and A.ProductID = Products.ProductID)" &
        " ORDER BY DateRevised"

    SendUpdate("Querying Measurements for test results...")
    Return QueryDB(table, sql, True, CommandBehavior.Default)

  End Function

  ''' <summary>
  ''' Runs GetMeasurementResultLatest, then filters its rows by the option code of row 0's Options
  ''' value, using the OptionCode column. Success of the first query with no rows returns True with
  ''' the table untouched. The non-Service query adds Options and OptionCode to the fields unless
  ''' fields is "*".
  ''' </summary>
  Public Function GetMeasurementResultLatestAndFilterOptions(ByRef table As DataTable, ByVal serialNumber As String, ByVal productModel As String, ByVal station As StationType, Optional ByVal fields As String = "Test,Measurement,Result,Passed", Optional ByVal testID As Long = 0, Optional ByVal status As ProductStatus = ProductStatus.Production) As Boolean
    Dim query1 As Boolean
    query1 = GetMeasurementResultLatest(table, serialNumber, productModel, station, fields, testID, status)
    If Not query1 Then Return False
    If table.Rows.Count = 0 Then Return True
    Dim selectedOptionCode As String
    Dim table2 As New DataTable
    selectedOptionCode = String.Empty

    ' OrElse ensures Trim is never called on a DBNull value. A null or blank Options value selects
    ' the code "None".
    If (IsDBNull(table.Rows(0).Item("Options"))) OrElse table.Rows(0).Item("Options").trim.Equals("") Then
      selectedOptionCode = "None"
    Else
      selectedOptionCode = table.Rows(0).Item("Options")
    End If

    ' Only row 0 decides the option code; in the non-Service path every row shares one serial
    ' number and model.
    FilterDataBasedOnOptionCode(table, table2, selectedOptionCode, "OptionCode")
    ' Because table is ByRef, the caller's variable now refers to this new copy of the filtered
    ' rows.
    table = table2.Copy
    Return True

  End Function

  ''' <summary>
  ''' Returns one product's most recent measurement of each spec, skipping MoreTesting rows and
  ''' keeping only specs enabled for the given station. The Service station is handed wholly to
  ''' GetMeasurementResultLatestService before any checks. Otherwise trans.Type chooses between
  ''' Access-style nested joins and a flat join chain, with the same filters.
  ''' </summary>
  Public Function GetMeasurementResultLatest(ByRef table As DataTable, ByVal serialNumber As String, ByVal productModel As String, ByVal station As StationType, Optional ByVal fields As String = "Test,Measurement,Result,Passed", Optional ByVal testID As Long = 0, Optional ByVal status As ProductStatus = ProductStatus.Production) As Boolean
    'query to find the latest DateRevised for the current primary key and substitute that data for all measurement fields.

    If (station = StationType.Service) Then
      Return GetMeasurementResultLatestService(table, serialNumber, productModel, station, fields, testID, status)
    End If

    ' Or evaluates both sides; Nothing or "" for either argument returns False.
    If serialNumber = Nothing Or productModel = Nothing Then Return False

    If String.IsNullOrEmpty(fields) Then
      fields = "Test,Measurement,Result,Passed"
    End If

    ' Both columns are appended so that GetMeasurementResultLatestAndFilterOptions can read
    ' Options and filter on OptionCode. These are substring checks, so a field list already
    ' mentioning them gets no duplicate.
    If Not fields.Contains("OptionCode") And Not (fields = "*") Then
      fields += ",OptionCode"
    End If

    If Not fields.Contains("Options") And Not (fields = "*") Then
      fields += ",Options"
    End If

    Dim testWhereExpr As String
    ' A testID of 0 means every test; any other value adds a numeric TestID equality.
    If testID <> 0 Then
      testWhereExpr = " AND Tests.TestID=" & testID
    Else
      testWhereExpr = ""
    End If
    Dim sql As String
    If trans.Type = Transaction.TransactionType.MSAccess Then
      ' Column names are built from the enum name, so a StationType member X selects on XTest and
      ' sorts by XSequence. The subquery picks each spec's latest DateRevised for this product,
      ' and MoreTesting must equal DBBool's false literal.
      sql = "SELECT " & fields &
          " FROM ((Measurements LEFT JOIN (ModelSpecsJoin LEFT JOIN (Specifications LEFT JOIN " &
          "(Tests LEFT JOIN TestGroup ON Tests.GroupID=TestGroup.GroupID)" &
          "ON Specifications.TestID=Tests.TestID) ON ModelSpecsJoin.SpecsID=Specifications.SpecsID) " &
          "ON Measurements.SpecsID=ModelSpecsJoin.SpecsID)LEFT JOIN (Products LEFT JOIN Models " &
          "ON Products.ModelID=Models.ModelID) ON Measurements.ProductID=Products.ProductID) " &
          "LEFT JOIN (((((SessionDetail LEFT JOIN StationList ON SessionDetail.StationID=StationList.StationID) " &
          "LEFT JOIN LibraryDetail ON SessionDetail.LibraryID=LibraryDetail.LibraryID) " &
          "LEFT JOIN TesterList ON SessionDetail.TesterID=TesterList.TesterID) " &
          "LEFT JOIN ProgramDetail ON SessionDetail.ProgramID=ProgramDetail.ProgramID) " &
          "LEFT JOIN FirmwareDetail ON SessionDetail.FirmwareID=FirmwareDetail.FirmwareID) " &
          "ON Measurements.SessionID=SessionDetail.SessionID " &
          "WHERE ModelDescription='" & Replace(productModel, "'", "''") & "' AND SerialNumber='" & Replace(serialNumber, "'", "''") & "' " &
          "AND " & GetSQLProductStatus(status) & _
          " AND DateRevised=(SELECT MAX(DateRevised) " &
          "FROM Measurements WHERE ModelSpecsJoin.SpecsID=Measurements.SpecsID AND Products.ProductID=Measurements.ProductID AND ModelSpecsJoin.ModelID = Products.ModelID) " &
          "AND MoreTesting=" & DBBool(False, Nothing) & " AND " & station.ToString & "Test=" & DBBool(True, Nothing) & testWhereExpr & " ORDER BY " & station.ToString & "Sequence"
    Else
      ' This branch has the same filters as the Access form, but with aliased session tables and
      ' the station test flag qualified by ModelSpecsJoin. TOP 1 over MAX(DateRevised) still
      ' yields the single latest date per spec and product.
      sql = "SELECT " & fields &
          " FROM Measurements LEFT JOIN Products on Measurements.ProductID = Products.ProductID" &
          " LEFT JOIN Specifications ON Measurements.SpecsID = Specifications.SpecsID" &
          " LEFT JOIN Tests ON Tests.TestID = Specifications.TestID" &
          " LEFT JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID" &
          " LEFT JOIN Models ON Products.ModelID = Models.ModelID" &
          " LEFT JOIN ModelSpecsJoin ON Models.ModelID = ModelSpecsJoin.ModelID AND Specifications.SpecsID = ModelSpecsJoin.SpecsId" &
          " LEFT JOIN SessionDetail SD ON Measurements.SessionID = SD.SessionID" &
          " LEFT JOIN StationList SL ON SD.StationID = SL.StationID" &
          " LEFT JOIN LibraryDetail LD ON SD.LibraryID = LD.LibraryID" &
          " LEFT JOIN TesterList TL ON SD.TesterID = TL.TesterID" &
          " LEFT JOIN ProgramDetail PD ON SD.ProgramID = PD.ProgramID" &
          " LEFT JOIN FirmwareDetail FD ON SD.FirmwareID=FD.FirmwareID" &
          " WHERE ModelDescription = '" & Replace(productModel, "'", "''") & "'" &
          " AND SerialNumber = '" & Replace(serialNumber, "'", "''") & "'" &
          " AND " & GetSQLProductStatus(status) &
          " AND Measurements.MoreTesting = " & DBBool(False, Nothing) &
          " AND ModelSpecsJoin." & station.ToString & "Test = " & DBBool(True, Nothing) & testWhereExpr &
          " AND DateRevised = (SELECT TOP 1 MAX(DateRevised) FROM Measurements M2 " &
          " WHERE ModelSpecsJoin.SpecsID = M2.SpecsID AND Products.ProductID = M2.ProductID " &
          "AND ModelSpecsJoin.ModelID = Products.ModelID) " &
      "ORDER BY " & station.ToString & "Sequence"
    End If


    SendUpdate("Querying Measurements for latest test results...")
    ' SendUpdate runs before the query, and QueryDB's Boolean is returned unchanged.
    Return QueryDB(table, sql, True, CommandBehavior.Default)
  End Function

 End Class
