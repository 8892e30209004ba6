Imports System.IO
Imports Rendalor.DatabaseLibrary.Transaction
Imports System.Text.RegularExpressions

Partial Public Class Adapter


#Region "*****GENERIC SQL FUNCTIONS*****"

    ''' <summary>
    ''' Deletes one TestAttributes row, matched on test ID, key and the model ID resolved from its
    ''' description. It refuses to run in backup mode. It returns True only when the primary
    ''' transaction runs the DELETE without an exception.
    ''' </summary>
    Public Function DeleteTaIDFromTestAttributes(TestID As Long, modelDesc As String, TestKey As String) As Boolean
        If BackupMode = True Then
            SendError("Cannot delete Taid from 'TestAttributes' in backup mode")
            Return False
        End If
        Dim err As Boolean = True
        Dim strCMD As String = ""
        Dim modelid As Long = Nothing
        ' GetModelID fills modelid by reference. A False result means the description has no
        ' model, so nothing is deleted.
        If GetModelID(modelid, modelDesc) = False Then
            'if model desc maps are bad
            MsgBox("Failed to get model ID for '" & modelDesc & "'", MsgBoxStyle.Exclamation, "Model Not Found")
            Return False
        End If
        ' Single quotes in TestKey are doubled so they stay inside the literal, e.g. O'Ring
        ' becomes 'O''Ring'. TestID and modelid are numeric and are appended as they are.
        strCMD = "DELETE FROM TestAttributes WHERE TestID=" & TestID & " AND TestKey = '" & Replace(TestKey, "'", "''") & "' AND ModelID =" & modelid
        Try
            ' Only the two transaction exception types are caught here. Any other exception from
            ' DDLCommand propagates to the caller.
            trans.DDLCommand(strCMD)
        Catch ex As Transaction.OpenDBFailedException
            ' A connection failure is not returned at once. It clears err so the disconnect
            ' handling below can raise the event and switch to backup mode.
            err = False 'Transaction failed because database is not connected
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        End Try
        If err Then
            If BackupMode Then RaiseEvent DatabaseReconnected()
        Else
            ' DatabaseDisconnected is raised only on the change from primary to backup, not on
            ' every failed call. The delete itself is not retried against backupTrans, so the
            ' method still returns False.
            If BackupMode = False Then
                RaiseEvent DatabaseDisconnected()
            End If
            If backupTrans IsNot Nothing Then
                BackupMode = True
            End If
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Renders a Boolean as a literal for the engine of ts, or of the primary trans when ts is
    ''' omitted. Access gets True or False bare, while SQL gets 'True' or 'False' in quotes. QueryDB
    ''' relies on that quoted form when it rewrites queries for the Access backup. Any other
    ''' transaction type throws ArgumentException.
    ''' </summary>
    Protected Function DBBool(aBoolean As Boolean, Optional ts As Transaction = Nothing) As String
        Dim tsType As Transaction.TransactionType = trans.Type
        If ts Is Nothing Then
            tsType = trans.Type
        Else
            tsType = ts.Type
        End If
        Select Case tsType
            Case Transaction.TransactionType.MSAccess
                Return aBoolean.ToString
            Case Transaction.TransactionType.SQL
                Return "'" & aBoolean.ToString & "'"
            Case Else
                Throw New ArgumentException("Invalid transaction type '" & tsType.ToString & "' specified", "trans")
        End Select
    End Function

    ''' <summary>
    ''' Converts a VB Like pattern to the wildcard syntax of the target engine. Access already uses
    ''' VB wildcards and gets the pattern unchanged. For SQL, "AB?*[!0-9]" becomes "AB_%[^0-9]".
    ''' Other engine types throw ArgumentException.
    ''' </summary>
    Protected Function DBLikePatternFromVB(vbPattern As String, Optional ts As Transaction = Nothing) As String
        Dim tsType As Transaction.TransactionType = trans.Type
        If ts Is Nothing Then
            tsType = trans.Type
        Else
            tsType = ts.Type
        End If
        Select Case tsType
            Case Transaction.TransactionType.MSAccess
                Return vbPattern
            Case Transaction.TransactionType.SQL
                vbPattern = vbPattern.Replace("?", "_") 'Convert VB single char flag to SQL single char flag
                vbPattern = vbPattern.Replace("*", "%") 'Convert VB 0 to many char flag to SQL 0 to many char flag
                vbPattern = vbPattern.Replace("[!", "[^") 'Convert VB single char not flag to SQL single char not flag
                Return vbPattern
            Case Else
                Throw New ArgumentException("Invalid transaction type '" & tsType.ToString & "' specified", "trans")
        End Select
    End Function

#End Region    'Shared code and functions

#Region "*****Specify if a new version of an existing part #*****"

#End Region
#Region "*****Calibration table get/add/set functions*****"

    ''' <summary>
    ''' Validates the table and saves its rows through SyncCalibration on the primary transaction. A
    ''' null table or a table with no columns is an error. A table with columns but no rows returns
    ''' True without touching the database.
    ''' </summary>
    Public Function AddCalibration(calibration As DataTable) As Boolean
        If (calibration Is Nothing) Then
            SendError("Null parameter: Provide a valid table with the 'Products' table schema")
            Return False
        End If
        If calibration.Columns.Count > 0 Then
            If calibration.Rows.Count = 0 Then Return True
        Else
            SendError("Columns cannot be zero")
            Return False
        End If
        SendUpdate("Saving data to 'Calibrations' table...")
        Dim err As Boolean = True
        Dim savedRowCount As Integer
        Try
            'Save new data
            err = SyncCalibration(calibration, trans, savedRowCount)
            ' err is SyncCalibration's result. False means a lookup failed, an open calibration
            ' already existed, or an insert failed. Rows inserted before that point are not rolled
            ' back here.
            If Not err Then Return False
        Catch ex As Transaction.OpenDBFailedException
            ' The connection failure is reported only through the DatabaseDisconnected event. No
            ' error message is sent.
            RaiseEvent DatabaseDisconnected()
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        Catch ex As Exception
            SendError(ex.ToString)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Inserts each row as a new calibration, but only if no open calibration (status 1, 2 or 3)
    ''' exists for the same serial number and model. It stops at the first row that fails. Each row
    ''' needs SerialNumber and ModelID columns, and ModelID must parse as a Long from its string
    ''' form. recordsSaved counts the inserts, e.g. with three rows where the second is a duplicate,
    ''' one row is added and False is returned.
    ''' </summary>
    Private Function SyncCalibration(table As DataTable, ByRef ts As Transaction, Optional ByRef recordsSaved As Integer = 0) As Boolean

        Dim calID As Long
        For Each Row As DataRow In table.Rows
            'Check if calibration is already in database
            If GetActiveCalibrationID(calID, CStr(Row("SerialNumber")), Long.Parse(CStr(Row("ModelID")))) = False Then
                'Unable to retrieve calibrationID
                Return False
            End If
            ' GetActiveCalibrationID reports zero when no open calibration matches. A nonzero ID
            ' means this row would duplicate it.
            If calID = 0 Then
                'Add new calibration
                Dim columnTable As New DataTable
                ' A fresh table with the Calibrations schema is built for every row. ImportRow
                ' copies the values of columns whose names match, so extra source columns are left
                ' out of the insert.
                If Not GetTableColumnSchema(columnTable, "Calibrations") Then Return False
                columnTable.ImportRow(Row)
                Dim addCalError As Integer
                ' InsertRecordToTable returning zero is treated as failure. Any other value counts
                ' as one saved record.
                addCalError = ts.InsertRecordToTable(columnTable, "Calibrations")
                If addCalError = 0 Then
                    Return False    'Failure to add calibration to database
                Else
                    recordsSaved += 1
                End If
            Else
                'duplicate calibration exists
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' An ID of zero is rejected because zero is the "no calibration" value from
    ''' GetActiveCalibrationID. All columns of the matching row are returned through QueryDB,
    ''' including its backup fallback.
    ''' </summary>
    Public Function GetCalibrationInformation(ByRef table As DataTable, calibrationID As Long) As Boolean
        If (calibrationID = 0) Then Return False
        Dim strCMD As String = "SELECT * FROM Calibrations WHERE CalibrationID = " & calibrationID
        SendUpdate("Querying Calibrations table for calibration information  ...")
        Return QueryDB(table, strCMD)
    End Function

    ''' <summary>
    ''' Only CalDate and CalCompletionDate are accepted. Any other field name returns False without
    ''' a query. The date is written in the non-regional string form between the engine's date
    ''' delimiters. Success requires exactly one updated row.
    ''' </summary>
    Public Function SetCalibrationDateField(calibrationID As Long, fieldName As String, value As Date) As Boolean
        Dim updateFields As String = fieldName & "="
        Dim condition As String = "CalibrationID=" & calibrationID
        If fieldName = "CalDate" Or fieldName = "CalCompletionDate" Then
            updateFields &= DBDateDelimiter(trans) & trans.ConvertDateToStringNonRegional(value) & DBDateDelimiter(trans)
            Try
                If Not trans.UpdateRecordInTable("Calibrations", updateFields, condition) = 1 Then Return False
            Catch ex As Transaction.OpenDBFailedException
                RaiseEvent DatabaseDisconnected()
            Catch ex As Transaction.TransactionException
                SendError(ex.TransactionString & vbCrLf & ex.ToString)
                Return False
            Catch ex As Exception
                SendError(ex.ToString)
                Return False
            End Try
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes a single field of one calibration. Field names containing CalibrationID are refused,
    ''' so the key cannot be changed this way.
    ''' </summary>
    Public Function SetCalibrationField(calibrationID As Long, fieldName As String, value As String) As Boolean
        If fieldName.Contains("CalibrationID") Then Return False
        Dim updateFields As String = fieldName & "="
        Dim condition As String = "CalibrationID=" & calibrationID
        ' Quotes are removed, not doubled, so O'Brien is stored as OBrien. An empty result is
        ' written as NULL.
        value = value.Replace("'", "")
        If String.IsNullOrEmpty(value) Then
            updateFields &= "NULL"
        ElseIf fieldName = "RendalorReference" Or _
        fieldName = "Customer" Or _
        fieldName = "Notes" Or _
        fieldName = "CalDate" Or _
        fieldName = "CalCompletionDate" Then
            ' Only these named text and date fields are quoted. Every other field gets value
            ' inserted bare, so the caller must supply a valid literal, e.g. 3 for a numeric
            ' column.
            updateFields &= "'" & value & "'"
        Else
            updateFields &= value
        End If
        Try
            ' Exactly one row must change. An unknown ID (zero rows) also yields False.
            If Not trans.UpdateRecordInTable("Calibrations", updateFields, condition) = 1 Then Return False
        Catch ex As Transaction.OpenDBFailedException
            RaiseEvent DatabaseDisconnected()
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        Catch ex As Exception
            SendError(ex.ToString)
            Return False
        End Try
        Return True
    End Function

    Public Function GetServiceProductModels(ByRef table As DataTable) As Boolean
        ' DBBool gives the engine's Boolean literal. For SQL the text reads Service ='True', which
        ' QueryDB can rewrite to =True if it falls back to the Access backup.
        Dim strCMD As String = "SELECT ModelID,ModelDescription FROM Models WHERE Service =" & DBBool(True) & " ORDER BY ModelDescription"
        Return QueryDB(table, strCMD)
    End Function

    ''' <summary>
    ''' Finds the single open calibration (CalStatus 1, 2 or 3) for a serial number and model. One
    ''' match sets calibrationID. No match sets it to zero and still returns True. Several matches
    ''' are an error and return False.
    ''' </summary>
    Public Function GetActiveCalibrationID(ByRef calibrationID As Long, serialNumber As String, modelID As Long) As Boolean

        Dim calIDstring As String
        Dim calIDtbl As New DataTable

        ' In VB an empty string equals Nothing, and Nothing as a Long is zero. So an empty serial
        ' number or a model ID of zero returns False without a query.
        If serialNumber = Nothing Or modelID = Nothing Then Return False
        calIDstring = "SELECT CalibrationID FROM Calibrations WHERE SerialNumber = '" & Replace(serialNumber, "'", "''") & "' AND ModelID=" & modelID & " AND CalStatus IN (1,2,3)"
        SendUpdate("Querying Calibrations for Calibration ID...")
        If Not QueryDB(calIDtbl, calIDstring) Then Return False
        If calIDtbl.Rows.Count = 1 Then
            calibrationID = CLng(calIDtbl.Rows(0)("CalibrationID"))
            SendUpdate("Calibration ID " & calibrationID & " found")
        ElseIf calIDtbl.Rows.Count = 0 Then
            calibrationID = 0
            SendUpdate("Serial #" & serialNumber & " not found...")
        Else
            SendError("Multiple open calibrations found...")
            Return False
        End If
        Return True
    End Function

#End Region

#Region "*****Test get/add/set/delete functions*****"

    ''' <summary>
    ''' Picks the FirmwareVariation TestValue for a test and model that best fits a firmware package
    ''' version. testID must parse as a Long. The model is matched with LIKE, so wildcards in
    ''' productModel widen the match. A single row is used regardless of its version. Without any
    ''' rows the method returns False with testValue empty.
    ''' </summary>
    Public Function GetTestValueForFirmwareVersion(ByRef testValue As String, packageVer As String, productModel As String, testID As String) As Boolean
        Dim success As Boolean = False
        testValue = String.Empty
        Dim sqlString As String
        Dim numericTestID As Long
        If Not Long.TryParse(testID, numericTestID) Then Return False
        sqlString = "Select TestValue  FROM (((Models INNER JOIN  ModelSpecsJoin ON Models.ModelID = ModelSpecsJoin.ModelID) INNER JOIN  Specifications ON ModelSpecsJoin.SpecsID = Specifications.SpecsID) INNER JOIN  Tests ON Specifications.TestID = Tests.TestID) INNER JOIN  TestAttributes ON Tests.TestID = TestAttributes.TestID  where Tests.TestID = " & numericTestID & " and ModelDescription like '" & Replace(productModel, "'", "''") & "' and TestKey like 'FirmwareVariation'"
        Dim table As New DataTable
        If QueryDB(table, sqlString) Then
            If table.Rows.Count = 1 Then
                testValue = CStr(table.Rows(0)("TestValue"))
                success = True
            ElseIf table.Rows.Count > 1 Then

                ' Each TestValue is comma separated, and its first field is the version compared
                ' with packageVer. CInt throws if a version part is not numeric.
                Dim packageMajor As Integer = 0, packageMinor As Integer = 0
                Dim testMajor, testMinor As Integer
                GetMajorMinorFromFirmwareVersion(packageMajor, packageMinor, packageVer)
                Dim i As Integer = 0
                Dim LowerMajorLowerMinor_Index As Integer = -1
                Dim GreaterMajorLowerMinor As Integer = -1
                Dim tempMinor As Integer = -1

                For Each Row As DataRow In table.Rows
                    Dim TestVersion As String() = Split(CStr(Row("TestValue")), ",")
                    GetMajorMinorFromFirmwareVersion(testMajor, testMinor, TestVersion(0))
                    ' An exact major.minor match wins at once and ends the loop.
                    If testMajor = packageMajor And testMinor = packageMinor Then
                        testValue = CStr(Row("TestValue"))
                        success = True
                        Exit For
                    End If

                    ' A row is a candidate when its version is below the package version. It
                    ' replaces the current best when it is the first candidate or a higher version
                    ' than the best so far. With package 2.3 and rows 1.9, 2.1 and 2.5, the
                    ' candidates are 1.9 and then 2.1, so 2.1 is chosen.
                    If ((testMajor = packageMajor And testMinor < packageMinor) Or testMajor < packageMajor) AndAlso _
                    (LowerMajorLowerMinor_Index = -1 Or GreaterMajorLowerMinor < testMajor Or (GreaterMajorLowerMinor = testMajor And tempMinor < testMinor)) Then
                        GreaterMajorLowerMinor = testMajor
                        tempMinor = testMinor
                        LowerMajorLowerMinor_Index = i
                    End If
                    i = i + 1
                Next
                ' The nearest lower version is used only when no exact match was found. If every
                ' row is higher, success stays False.
                If LowerMajorLowerMinor_Index >= 0 And success = False Then
                    testValue = CStr(table.Rows(LowerMajorLowerMinor_Index)("TestValue"))
                    success = True
                End If
            End If

        End If
        Return success

    End Function

    ''' <summary>
    ''' Splits a version on dots and strips one leading non-digit character from the first part, so
    ''' V2.10.3 gives major 2 and minor 10. Results come back only through major and minor. A
    ''' version with no dot has no second part, and indexing it throws IndexOutOfRangeException.
    ''' </summary>
    Private Function GetMajorMinorFromFirmwareVersion(ByRef major As Integer, ByRef minor As Integer, fwversion As String) As Boolean
        Dim arrVersion As String() = Split(fwversion, ".")
        Dim set_Serial As Match = Regex.Match(arrVersion(0), "\D")
        If set_Serial.Success And set_Serial.Index = 0 Then
            arrVersion(0) = arrVersion(0).Substring(1)
        End If
        major = CInt(arrVersion(0))
        minor = CInt(arrVersion(1))
    End Function

#End Region    'FirmwarePackages functions

#Region "*****Log database operations*****"

    ''' <summary>
    ''' Replaces the caller's table with a new one and fills it with the whole Log table, newest
    ''' LogID first.
    ''' </summary>
    Public Function GetLog(ByRef table As DataTable)
        table = New DataTable
        Dim strCMD As String = "SELECT * FROM Log order by LogID desc"
        Return QueryDB(table, strCMD)
    End Function

    Public Function DoesLogExist() As Boolean
        If TableExists("Log") Then Return True
        Return False
    End Function

#End Region    'Log functions

#Region "*****Get Open Calibrations/CalHistory functions*****"

    ''' <summary>
    ''' Lists open calibrations (CalStatus 1, 2 or 3) joined to Models so the model description is
    ''' available, oldest CalDate first. When fields is empty, a default column list is used.
    ''' </summary>
    Public Function GetOpenCalibrations(ByRef table As DataTable, Optional fields As String = "") As Boolean
        Dim strCMD As String = ""

        If String.IsNullOrEmpty(fields) Then
            fields = "ModelDescription,SerialNumber,Customer,RendalorReference,CalStatus"
        End If
        ' The connectivity probe runs first. If it fails, DatabaseDisconnected is raised before
        ' QueryDB is called.
        If TestMasterConnectivity() Then
            strCMD = "SELECT " & fields & " FROM Calibrations INNER JOIN Models ON Calibrations.ModelID=Models.ModelID WHERE CalStatus IN (1,2,3) ORDER BY CalDate"
        Else
            RaiseEvent DatabaseDisconnected()
        End If
        Return QueryDB(table, strCMD)
    End Function

    ''' <summary>
    ''' Returns calibration history for a model and serial number, then adds a Cal Type column.
    ''' condition is appended as raw SQL. The lookup only applies when at least one of productModel
    ''' and serialNumber is non-empty, and then both are compared, so an empty one must match an
    ''' empty stored value.
    ''' </summary>
    Public Function GetCalHistory(ByRef table As DataTable, serialNumber As String, productModel As String, Optional fields As String = "", Optional condition As String = "") As Boolean
        Dim strCMD As String = ""
        Dim drRow As DataRow

        If String.IsNullOrEmpty(fields) Then
            fields = "Customer,RendalorReference,CalDate,CalStatus"
        End If

        Dim productsTable As New DataTable
        If Not GetTableColumnSchema(productsTable, "Products") Then Return False
        ' When Products has a CalibrationType column, Products is joined three times under the
        ' aliases PreCal, MidCal and PostCal. The MidCal and PostCal joins are LEFT joins, so a
        ' calibration without a mid or post product still appears with nulls.
        If productsTable.Columns.Contains("CalibrationType") Then
            fields &= ",PreCal.CalibrationType as PreCalibrationType, MidCal.CalibrationType as MidCalibrationType, PostCal.CalibrationType as PostCalibrationType"
            strCMD = "SELECT " & fields & " FROM (((Calibrations INNER JOIN Models ON Calibrations.ModelID=Models.ModelID) inner join Products as PreCal on Calibrations.PreCalProductID=PreCal.ProductID) left join Products as MidCal on Calibrations.MidCalProductID=MidCal.ProductID) left join Products as PostCal on Calibrations.PostCalProductID = PostCal.ProductID "
        Else
            strCMD = "SELECT " & fields & " FROM Calibrations INNER JOIN Models ON Calibrations.ModelID=Models.ModelID "
        End If

        If TestMasterConnectivity Then
            If Not (productModel.Equals(String.Empty) And serialNumber.Equals(String.Empty)) Then
                strCMD &= " WHERE ModelDescription='" & Replace(productModel, "'", "''") & "' AND Calibrations.SerialNumber='" & Replace(serialNumber, "'", "''") & "'"
            End If
            If condition <> "" Then
                ' condition is joined with AND if a WHERE was already added, otherwise it starts
                ' the WHERE clause.
                If strCMD.Contains("WHERE") Then
                    strCMD &= " AND " & condition
                Else
                    strCMD &= " WHERE " & condition
                End If
            End If
        Else
            RaiseEvent DatabaseDisconnected()
        End If

        If Not QueryDB(table, strCMD) Then Return False

        'Modify table to show "Cal Type": either Premium or Accredited
        table.Columns.Add(New DataColumn("Cal Type", GetType(String)))
        For Each drRow In table.Rows
            drRow("Cal Type") = CalibrationType.Premium.ToString
            ' The PreCalibrationType, MidCalibrationType and PostCalibrationType columns exist
            ' only when the three-way join was used, so the same schema check guards reading them.
            ' CalStatus must be among the selected fields.
            If productsTable.Columns.Contains("CalibrationType") Then
                If drRow("CalStatus") = CalibrationStatus.Complete Or drRow("CalStatus") = CalibrationStatus.PostCal Then
                    If Not IsDBNull(drRow("PostCalibrationType")) AndAlso drRow("PostCalibrationType") = CalibrationType.Accredited Then
                        drRow("Cal Type") = CalibrationType.Accredited.ToString
                    End If
                ElseIf drRow("CalStatus") = CalibrationStatus.MidCal Then
                    If Not IsDBNull(drRow("MidCalibrationType")) AndAlso drRow("MidCalibrationType") = CalibrationType.Accredited Then
                        drRow("Cal Type") = CalibrationType.Accredited.ToString
                    End If
                ElseIf drRow("CalStatus") = CalibrationStatus.PreCal Then
                    If Not IsDBNull(drRow("PreCalibrationType")) AndAlso drRow("PreCalibrationType") = CalibrationType.Accredited Then
                        drRow("Cal Type") = CalibrationType.Accredited.ToString
                    End If
                End If
            End If
        Next
        Return True
    End Function


#End Region    'Open Calibrations/CalHistory functions

#Region "*****PARTS/PARTHISTORY GET FUNCTIONS -- For SQL"


    ''' <summary>
    ''' filter is raw SQL placed after WHERE and must be non-empty. Each row combines a part with
    ''' one of its PartHistory versions.
    ''' </summary>
    Public Function GetParts(ByRef table As DataTable, filter As String) As Boolean
        Dim strCmd As String
        strCmd = "SELECT Parts.*, PartHistory.* FROM Parts INNER JOIN PartHistory on Parts.PartID=PartHistory.PartID  WHERE " & filter
        SendUpdate("Querying 'Parts' table ...")
        Return QueryDB(table, strCmd)
    End Function

    ''' <summary>
    ''' Restricts parts to those linked to the model through ModelPartsJoin. filter is raw SQL
    ''' appended after AND.
    ''' </summary>
    Public Function GetPartsForModel(ByRef table As DataTable, model As String, filter As String) As Boolean
        Dim strCmd As String
        strCmd = "SELECT Parts.*, PartHistory.* FROM Models INNER JOIN ModelPartsJoin on Models.ModelID=ModelPartsJoin.ModelID " & _
        " INNER JOIN Parts on Parts.PartID=ModelPartsJoin.PartID INNER JOIN PartHistory on Parts.PartID=PartHistory.PartID " & _
        " WHERE ModelDescription = '" & Replace(model, "'", "''") & "' AND " & filter
        SendUpdate("Querying 'Parts' table ...")
        Return QueryDB(table, strCmd)
    End Function

    ''' <summary>
    ''' Selects the version marked Current of the named part for a model. The Boolean literal comes
    ''' from DBBool.
    ''' </summary>
    Public Function GetCurrentPartVersionForModelByDescription(ByRef table As DataTable, model As String, partDescription As String) As Boolean
        Dim strConstraint As String
        strConstraint = " Parts.[Description] = '" & Replace(partDescription, "'", "''") & "' AND PartHistory.[Current]= " & DBBool(True)
        Return GetPartsForModel(table, model, strConstraint)
    End Function

    ''' <summary>
    ''' Same lookup as the Current version, but for the version flagged InTest.
    ''' </summary>
    Public Function GetTestPartVersionForModelByDescription(ByRef table As DataTable, model As String, partDescription As String) As Boolean
        Dim strConstraint As String
        strConstraint = " Parts.[Description] = '" & Replace(partDescription, "'", "''") & "' AND PartHistory.[InTest]= " & DBBool(True)
        Return GetPartsForModel(table, model, strConstraint)
    End Function

    ''' <summary>
    ''' Returns every model-independent part row whose part number matches and whose history version
    ''' is Current.
    ''' </summary>
    Public Function GetAllCurrentPartVersionsByPN(ByRef table As DataTable, partNumber As String) As Boolean
        Dim strConstraint
        strConstraint = " PartNumber = '" & Replace(partNumber, "'", "''") & "' AND PartHistory.[Current] = " & DBBool(True)
        Return GetParts(table, strConstraint)
    End Function

    ''' <summary>
    ''' Same as the Current lookup, but for the versions flagged InTest.
    ''' </summary>
    Public Function GetAllTestPartVersionsByPN(ByRef table As DataTable, partNumber As String) As Boolean
        Dim strConstraint
        strConstraint = " PartNumber = '" & Replace(partNumber, "'", "''") & "' AND PartHistory.[InTest] = " & DBBool(True)
        Return GetParts(table, strConstraint)
    End Function

#End Region    'Parts/Part History functions

#Region "****Generic Database Query Functions*****"

    ''' <summary>
    ''' Runs a stored procedure on the primary transaction. A result of 1 is mapped to -1 (VB True
    ''' as an Integer), and anything else to 0. There is no backup fallback and no exception
    ''' handling here.
    ''' </summary>
    Public Function ExecuteStoreProc(ByRef table As DataTable, storeProcName As String, listOfItems As Array, storeProcReturnType As String) As Integer
        Dim err As Integer
        Dim successFlag As Integer
        err = trans.QueryRecordFromProc(table, storeProcName, listOfItems, storeProcReturnType)
        If err <> 1 Then
            successFlag = 0
        Else
            successFlag = -1
        End If
        Return successFlag
    End Function

    ''' <summary>
    ''' Central read path for the queries in this file. When a transaction is open (transactionCount
    ''' above zero), the primary trans is not used and the call goes straight to the failure branch.
    ''' </summary>
    Protected Function QueryDB(ByRef table As DataTable, query As String, Optional recoverOnFailure As Boolean = True, Optional behavior As CommandBehavior = CommandBehavior.Default) As Boolean
        Dim err As Boolean = True
        If transactionCount = 0 Then
            Try
                trans.QueryRecordFromTable(table, query, behavior)
            Catch ex As Transaction.OpenDBFailedException
                err = False   'Transaction failed because database is not connected
            Catch ex As Transaction.TransactionException
                ' A query error on the primary is reported and returned. It does not trigger the
                ' backup fallback.
                SendError(ex.TransactionString & vbCrLf & ex.ToString)
                Return False
            End Try
        Else    'Transaction currently open. Cannot use primary trans object
            err = False
        End If
        If err Then
            ' Success only raises DatabaseReconnected. BackupMode itself is cleared by
            ' TestMasterConnectivity, not here.
            If BackupMode Then
                RaiseEvent DatabaseReconnected()
            End If
        Else
            If BackupMode = False Then RaiseEvent DatabaseDisconnected()

            ' With recovery enabled and a backup available, the same query is rerun on
            ' backupTrans. On success BackupMode is set, so later callers know the backup is in
            ' use.
            If recoverOnFailure Then    'If recover option is enabled, then try to recover by using backup trans object
                If backupTrans Is Nothing Then
                    SendError("Backup not available to save measurement results")
                    Return False
                End If

                'Convert SQL-statements to be MSAccess compatible
                query = query.Replace("='True'", "=True")
                query = query.Replace("='False'", "=False")

                Try
                    backupTrans.QueryRecordFromTable(table, query, behavior)
                Catch ex As Transaction.TransactionException
                    SendError(ex.TransactionString & vbCrLf & ex.ToString)
                    Return False
                Catch ex As Exception
                    SendError(ex.ToString)
                    Return False
                End Try
                BackupMode = True
            Else
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Probes the primary database by listing its table names. For Access, the file at DataSource
    ''' must exist first. SQL has no pre-check, and an unknown type throws. A successful probe
    ''' clears BackupMode, which is the only place in this file that does so, and it does not raise
    ''' DatabaseReconnected.
    ''' </summary>
    Private Function TestMasterConnectivity() As Boolean
        If trans.Type = Transaction.TransactionType.MSAccess Then
            If System.IO.File.Exists(trans.DataSource) = False Then
                Return False
            End If
        ElseIf trans.Type = Transaction.TransactionType.SQL Then
        Else
            Throw New InvalidOperationException("Unknown TransactionType value: " & CInt(trans.Type))
        End If

        Dim testTable As New DataTable
        Try
            trans.GetTableNames(testTable)
            BackupMode = False
        Catch ex As Transaction.OpenDBFailedException
            Return False
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & vbCrLf & ex.ToString)
            Return False
        Catch ex As Exception
            SendError(ex.ToString)
            Return False
        End Try
        Return True
    End Function

#End Region

End Class   'Adapter Class
