Imports MSScriptControl
Imports System.Data.Odbc
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Globalization


Partial Public Class Adapter

#Region "Data Members"

#End Region

#Region "Adapter Sync Functions"
    ''' <summary>
    ''' Updates one column of the Products row with this productID and returns True only when
    ''' exactly one row changes. The steps run in order: refuse in backup mode, refuse key or
    ''' malformed column names, build the SET text, run the update, then apply the shared
    ''' connection-state handling.
    ''' </summary>
    Public Function SetProductsField(ByVal productID As Long, ByVal fieldName As String, ByVal value As String) As Boolean

        ' The backup-mode check comes first, so no SQL is built and no connection is attempted
        ' while writes are blocked.
        If BackupMode Then
            SendError("Cannot set 'Products' fields in backup mode")
            Return False
        End If

        ' The test is Contains, not equality, so any name that includes ProductID or ModelID is
        ' refused, such as "ModelIDOld".
        If fieldName.Contains("ProductID") Or fieldName.Contains("ModelID") Then
            Return False
        End If

        ' The field name is placed into the SQL text unquoted. Only letters, digits and
        ' underscores pass, so "Serial Number" or "a;b" return False before any query runs.
        If Not IsColumnName(fieldName) Then
            Return False
        End If

        Dim condition As String
        Dim setValue As String

        condition = "ProductID=" & CStr(productID)

        setValue = fieldName & "="
        ' Single quotes are removed, not doubled, so "O'Brien" is stored as "OBrien". A value made
        ' only of quotes becomes empty and is then written as NULL.
        If value IsNot Nothing Then value = value.Replace("'", "")
        If String.IsNullOrEmpty(value) Then
            ' set field to NULL in the Database if value is NULL
            setValue &= "NULL"
        Else
            ' These two columns are written as bare numbers. A value that does not parse returns
            ' False with no update. For example, "1,000" parses with thousands separators allowed
            ' and is written as 1000.
            If fieldName = "ProductStatus" Or fieldName = "CalibrationType" Then
                Dim number As String = Nothing
                If Not ToSqlNumber(value, number) Then
                    Return False
                End If
                setValue &= number
            Else
                ' Every other column is written as a quoted text literal, whatever its database
                ' type.
                setValue &= "'" & value & "'"
            End If
        End If

        ' This stays True unless opening the database fails. Every other failure returns at once,
        ' so the block after Try only sees success or a lost connection.
        Dim dbConnected As Boolean = True
        Try
            ' If no row matches (an unknown productID) or more than one row changes, the method
            ' returns False without touching BackupMode or raising events.
            If trans.UpdateRecordInTable("Products", setValue, condition) <> 1 Then
                Return False
            End If
        Catch ex1 As Transaction.OpenDBFailedException
            dbConnected = False
        Catch ex2 As Transaction.TransactionException
            SendError(ex2.TransactionString & vbCrLf & ex2.ToString())
            Return False
        Catch ex3 As Exception
            SendError(ex3.ToString())
            Return False
        End Try

        ' This connection-state block is repeated in the other writers in this class. Success
        ' while BackupMode is set raises DatabaseReconnected. A failed open raises
        ' DatabaseDisconnected only on the change out of normal mode, and then switches to
        ' BackupMode only if backupTrans exists.
        If dbConnected Then
            If BackupMode Then
                ' We are already in backup mode
                ' Notify the application that we reconnected to the provider
                RaiseEvent DatabaseReconnected()
            End If
        Else
            ' Failed to connect
            If Not BackupMode Then
                ' We were not in backup mode
                ' Notify the application that we lost a connection to the provider
                RaiseEvent DatabaseDisconnected()
            End If
            ' Without a backup transaction, BackupMode stays False. The next call therefore tries
            ' the main database again and raises DatabaseDisconnected again if it fails.
            If backupTrans IsNot Nothing Then
                ' We have a provider to back up to
                BackupMode = True
            End If
            ' A lost connection always returns False, even when backup mode was just entered. The
            ' value is not written anywhere.
            Return False
        End If


        Return True

    End Function


    ''' <summary>
    ''' Marks a product as shipped with two statements: a shippedDate stamp set to the current local
    ''' time in Manufacturing, and ProductStatus = Shipped in Products. Both go to RunInTransaction
    ''' together, and its result is returned. There is no backup-mode check or connection-state
    ''' handling here.
    ''' </summary>
    Public Function ShipProduct(ByVal productID As Long) As Boolean

        Dim commands As New List(Of String)
        commands.Add("update Manufacturing set shippedDate = " _
                         & DBDateDelimiter(Nothing) _
                         & trans.ConvertDateToStringNonRegional(Now) _
                         & DBDateDelimiter(Nothing) _
                         & " where ProductID = " & productID.ToString())
        ' The status is stored as the enum's integer value, not its name.
        commands.Add("update Products set ProductStatus = " & CInt(ProductStatus.Shipped).ToString() _
                         & " where ProductID = " & productID.ToString())

        Return trans.RunInTransaction(commands, "")


    End Function

    ''' <summary>
    ''' Follows the same steps as SetProductsField but for the Manufacturing table. The name filter
    ''' and the choice of which column is written as a number differ, and the same single-row rule
    ''' and connection-state handling apply.
    ''' </summary>
    Public Function SetManufacturingField(ByVal productID As Long, ByVal fieldName As String, ByVal value As String) As Boolean

        If BackupMode Then
            SendError("Cannot set 'Manufacturing' fields in backup mode")
            Return False
        End If

        ' Names containing "Manufacturing" are refused. ProductID itself passes this check and is
        ' handled as a number below.
        If fieldName.Contains("Manufacturing") Then
            Return False
        End If

        If Not IsColumnName(fieldName) Then
            Return False
        End If

        Dim condition As String
        Dim setValue As String

        condition = "ProductID=" & CStr(productID)

        setValue = fieldName & "="
        If value IsNot Nothing Then value = value.Replace("'", "")
        If String.IsNullOrEmpty(value) Then
            ' set field to NULL in the Database if value is NULL
            setValue &= "NULL"
        Else
            ' ProductID is the only column converted through ToSqlNumber here. Every other value,
            ' dates included, is written as quoted text with its quotes removed.
            If fieldName = "ProductID" Then
                Dim number As String = Nothing
                If Not ToSqlNumber(value, number) Then
                    Return False
                End If
                setValue &= number
            Else
                setValue &= "'" & value & "'"
            End If
        End If

        Dim dbConnected As Boolean = True
        Try
            If trans.UpdateRecordInTable("Manufacturing", setValue, condition) <> 1 Then
                Return False
            End If
        Catch ex1 As Transaction.OpenDBFailedException
            dbConnected = False
        Catch ex2 As Transaction.TransactionException
            SendError(ex2.TransactionString & vbCrLf & ex2.ToString())
            Return False
        Catch ex3 As Exception
            SendError(ex3.ToString())
            Return False
        End Try

        If dbConnected Then
            If BackupMode Then
                ' We are already in backup mode
                ' Notify the application that we reconnected to the provider
                RaiseEvent DatabaseReconnected()
            End If
        Else
            ' Failed to connect
            If Not BackupMode Then
                ' We were not in backup mode
                ' Notify the application that we lost a connection to the provider
                RaiseEvent DatabaseDisconnected()
            End If
            If backupTrans IsNot Nothing Then
                ' We have a provider to back up to
                BackupMode = True
            End If
            Return False
        End If


        Return True

    End Function

    ''' <summary>
    ''' Returns True only for a non-empty name made entirely of letters, digits and underscores.
    ''' Char.IsLetterOrDigit also accepts non-ASCII letters and digits. Nothing and "" both return
    ''' False.
    ''' </summary>
    Private Shared Function IsColumnName(ByVal name As String) As Boolean
        If String.IsNullOrEmpty(name) Then
            Return False
        End If
        For Each ch As Char In name
            If Not (Char.IsLetterOrDigit(ch) OrElse ch = "_"c) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Parses with the invariant culture and formats the result again, so the output contains only
    ''' digits, an optional minus sign and a dot. "-3.50" stays "-3.50" because Decimal keeps its
    ''' scale. "1e3" fails because exponents are not allowed. On failure, number is left unchanged.
    ''' </summary>
    Private Shared Function ToSqlNumber(ByVal value As String, ByRef number As String) As Boolean
        Dim d As Decimal
        If Not Decimal.TryParse(value, NumberStyles.Number, CultureInfo.InvariantCulture, d) Then
            Return False
        End If
        number = d.ToString(CultureInfo.InvariantCulture)
        Return True
    End Function

    ''' <summary>
    ''' Copies measurement rows from table into the database through ts in stages. First it drops
    ''' rows already stored, then resolves each new row's SessionDetail ID through SyncSubTable,
    ''' inserts the rows, records asset usage, and finally updates each product's FWVersion.
    ''' recordsSaved receives the insert count.
    ''' </summary>
    Private Function SyncMeasurement(ByVal table As DataTable, ByRef ts As Transaction, Optional ByRef recordsSaved As Integer = 0) As Boolean

        ' Clone copies the column schema only, so newMeas starts with no rows.
        Dim newMeas As DataTable = table.Clone
        Dim condition As String
        ' For each of these tables, the primary-key ID is resolved into the SessionDetail row
        ' before SessionDetail itself is looked up.
        Dim subtables As IList(Of String) = New String() {"StationList", "TesterList", "LibraryDetail", "ProgramDetail", "FirmwareDetail"}


        ' Add the measurements that do not already exist in the database
        For Each r As DataRow In table.Rows
            Dim oldMeas As DataTable = New DataTable
            ' A measurement already counts as stored when ProductID, SpecsID and DateRevised all
            ' match. The date is formatted and delimited for ts's backend.
            condition = "SELECT MeasurementID FROM Measurements WHERE ProductID=" & r("ProductID") & " AND SpecsID=" & r("SpecsID")
            condition &= " AND DateRevised=" & DBDateDelimiter(ts) & ts.ConvertDateToStringNonRegional(CDate(r("DateRevised"))) & DBDateDelimiter(ts)
            ts.QueryRecordFromTable(oldMeas, condition, CommandBehavior.Default)
            ' Rows that already exist are skipped without any message.
            If oldMeas.Rows.Count = 0 Then
                newMeas.ImportRow(r)
            End If
        Next

        ' When nothing is new, True is returned without the asset-usage or FWVersion steps that
        ' follow.
        If newMeas.Rows.Count = 0 Then
            Return True
        End If

        Dim newMeasurementsTable As DataTable = New DataTable
        ' Only columns present in both this schema and the source are copied. Extra source columns
        ' are dropped, and missing ones keep their defaults.
        If Not GetMeasurementsTableSchema(newMeasurementsTable, False) Then
            Return False
        End If

        For Each r As DataRow In newMeas.Rows
            ' Add each new Measurement record
            Dim m As DataRow = newMeasurementsTable.NewRow
            For Each col As DataColumn In newMeasurementsTable.Columns
                If newMeas.Columns.Contains(col.ColumnName) Then
                    m(col.ColumnName) = r(col.ColumnName)
                End If
            Next

            ' Create each SessionDetail table row and get the SessionDetailID value
            ' Copy it to the Measurement record
            Dim sessDetList As New DataTable
            ' sessDetRow is never added to sessDetList. It only carries the resolved IDs from one
            ' SyncSubTable call to the next.
            If Not GetTableColumnSchema(sessDetList, "SessionDetail") Then
                Return False
            End If
            Dim sessDetRow As DataRow = sessDetList.NewRow
            ' The order matters. Each call writes its table's ID into sessDetRow, and the
            ' SessionDetail lookup below uses those IDs as its column values. On any failure False
            ' is returned, and rows already inserted through ts are not undone here.
            For Each st As String In subtables

                If Not SyncSubTable(sessDetRow, r, st, ts) Then
                    Return False
                End If
            Next


            ' Finds or creates the SessionDetail row matching the collected IDs and copies its key
            ' into the measurement row m.
            If Not SyncSubTable(m, sessDetRow, "SessionDetail", ts) Then
                Return False
            End If

            ' The row is added only after all of its sub-table IDs are resolved.
            newMeasurementsTable.Rows.Add(m)
        Next

        ' Add the new Measurement records to the database
        recordsSaved = ts.InsertRecordToTable(newMeasurementsTable, "Measurements")


        ' Add new asset usages
        For Each r As DataRow In newMeasurementsTable.Rows
            ' MeasurementIDs are assigned by the database, so each inserted row is read back by
            ' its ProductID, SpecsID and DateRevised to get MeasurementID and AssetUsed for
            ' AddMeasurementAssetInfo.
            Dim mas As New DataTable
            condition = "SELECT MeasurementID, AssetUsed FROM Measurements WHERE ProductID = " & r("ProductID").ToString() & " AND SpecsID = " & r("SpecsID").ToString()
            condition &= " AND DateRevised = " & DBDateDelimiter(ts) & ts.ConvertDateToStringNonRegional(CDate(r("DateRevised"))) & DBDateDelimiter(ts)
            ts.QueryRecordFromTable(mas, condition, CommandBehavior.Default)
            AddMeasurementAssetInfo(mas)
        Next

        ' This loops over the original table, not only the new rows, so FWVersion is set for every
        ' product in the input. Quotes are doubled here, whereas the public setters strip them.
        For Each r As DataRow In table.Rows

            Dim setValue As String = "FWVersion='" & r("FirmwareVersion").ToString().Replace("'", "''") & "'"
            condition = "ProductID=" & r("ProductID")
            ' Each ProductID must match exactly one Products row. A failure here returns False
            ' after the measurements have already been inserted.
            If ts.UpdateRecordInTable("Products", setValue, condition) <> 1 Then
                SendError("Failed to update record in Products table" & _
                          vbCrLf & "Set Values: " & setValue & vbCrLf & "Conditions: " & condition)
                Return False
            End If

        Next

        Return True
    End Function

    ''' <summary>
    ''' Finds or creates the row in subtableName whose non-key columns equal the same-named values
    ''' in parentTableRow, then copies its primary key into subtableRow. The table must have a
    ''' primary key, and parentTableRow must contain every non-key column.
    ''' </summary>
    Private Function SyncSubTable(ByRef subtableRow As DataRow, ByRef parentTableRow As DataRow, ByVal subtableName As String, ByRef ts As Transaction) As Boolean

        ' Check if the measurement already has a sessionDetailID
        Dim subTableList As New DataTable
        If Not GetTableColumnSchema(subTableList, subtableName) Then
            Return False
        End If

        ' Get ID column name
        Dim columnName As String = subTableList.PrimaryKey(0).ColumnName

        ' Generate column name list, value list and condition list
        '       Column name list will look like    "(Column1, Column2, Column3)"
        '       Value list will look like          "(Value1, Value2, Value3)"
        '       Condition list will look like     "Column1=Value1 AND Column2=Value2 AND Column3=Value3"
        '
        Dim colNameList As String = ""
        Dim valList As String = ""
        Dim condList As String = ""
        For Each c As DataColumn In subTableList.Columns

            ' The key column is left out, so the database assigns it on insert and it plays no
            ' part in the match.
            If c.ColumnName = columnName Then
                ' Do not add this column to any of the lists. It is the record's ID column
            Else
                colNameList &= c.ColumnName & ","

                condList &= c.ColumnName & "="

                ' Text is quoted with its quotes doubled. A DBNull text value becomes '' and not
                ' NULL, so it matches a stored empty string. Other types are added to the SQL
                ' unquoted.
                If c.DataType Is GetType(String) Then
                    ' Column is of type String
                    Dim val As String = String.Empty
                    If Not IsDBNull(parentTableRow(c.ColumnName)) Then
                        ' Replace all single apostrophes with two apostrophes.
                        ' Example: l'object -> l''object
                        val = parentTableRow(c.ColumnName).replace("'", "''")
                    End If
                    valList &= "'" & val & "',"
                    condList &= "'" & val & "'"
                Else
                    ' Column is a numeric data type
                    valList &= parentTableRow(c.ColumnName) & ","
                    condList &= parentTableRow(c.ColumnName)
                End If

                condList &= " AND "
            End If

        Next

        ' For example, key StationID plus columns StationName and Port give "StationName,Port",
        ' "'A',3" and "StationName='A' AND Port=3". At least one non-key column is needed for
        ' these Remove calls.
        colNameList = colNameList.Remove(colNameList.Length - 1)
        valList = valList.Remove(valList.Length - 1)
        ' 5 is the length of the trailing " AND ".
        condList = condList.Remove(condList.Length - 5)


        Dim SQLquery As String = "SELECT " & columnName & " FROM " & subtableName & " WHERE " & condList
        Dim dt As New DataTable
        ts.QueryRecordFromTable(dt, SQLquery, CommandBehavior.Default)

        ' When no row matches, the new row is inserted and then read back with the same condition
        ' to get its generated ID. If several rows match, the first one's ID is used.
        If dt.Rows.Count = 0 Then
            Dim recordsSaved As Integer = ts.InsertRecordToTable(subtableName, colNameList, valList)

            If recordsSaved = 0 Then
                SendError("'" & CStr(recordsSaved) & "' record(s) not saved in " & subtableName)
                Return False
            End If

            dt = New DataTable  'clear table
            ts.QueryRecordFromTable(dt, SQLquery, CommandBehavior.Default)

        End If

        ' Copy the sub table's ID
        subtableRow(columnName) = dt.Rows(0)(columnName)

        Return True
    End Function

    ''' <summary>
    ''' Inserts every row of table into TestPointResults through ts. Only a count of zero is treated
    ''' as failure, which includes an empty input table. A partial save returns True.
    ''' </summary>
    Private Function SyncTestPointResults(ByVal table As DataTable, ByRef ts As Transaction) As Boolean

        Dim recordsSaved As Integer

        recordsSaved = ts.InsertRecordToTable(table, "TestPointResults")

        If recordsSaved = 0 Then
            SendError("'" & CStr(recordsSaved) & "' record(s) not saved in TestPointResults")
            Return False
        End If

        Return True

    End Function


#End Region

#Region "Synchronization Utility Functions"


    ''' <summary>
    ''' Reads the first measurement row's SpecsID and ProductID, then uses two QueryDB lookups to
    ''' get TestID, SerialNumber, ModelDescription and ProductStatus. Each lookup must return
    ''' exactly one row. If the second lookup fails, testID has already been assigned.
    ''' </summary>
    Private Function GetMeasurementParams(ByVal measurement As DataTable, _
                                          ByRef serialNumber As String, _
                                          ByRef productModel As String, _
                                          ByRef testID As Long, _
                                          ByRef prodStatus As Adapter.ProductStatus) As Boolean

        Dim dt As New DataTable
        ' Only Rows(0) is read, so the measurement table must contain at least one row.
        Dim query As String = "SELECT TestID FROM Specifications WHERE SpecsID=" & measurement.Rows(0)("SpecsID")
        If Not QueryDB(dt, query, True, CommandBehavior.Default) Then
            SendError("Query failed: " & query)
            Return False
        End If

        If dt.Rows.Count <> 1 Then
            SendError("Could not get TestID for given measurement" & vbCrLf & query)
            Return False
        End If

        Try
            ' Any value that does not parse as a Long is reported through SendError and returns
            ' False.
            testID = Long.Parse(dt.Rows(0)("TestID"))
        Catch ex As Exception
            SendError(ex.ToString())
            Return False
        End Try

        dt = New DataTable
        query = "SELECT SerialNumber,ModelDescription,ProductStatus FROM Products " & _
                    "INNER JOIN Models ON Products.ModelID=Models.ModelID " & _
                    "WHERE ProductID=" & measurement.Rows(0)("ProductID")
        If Not QueryDB(dt, query, True, CommandBehavior.Default) Then
            SendError("Query failed: " & query)
            Return False
        End If

        If dt.Rows.Count <> 1 Then
            SendError("Could not get SerialNumber and ModelDescription for given measurement" & vbCrLf & query)
            Return False
        End If

        serialNumber = dt.Rows(0)("SerialNumber")
        productModel = dt.Rows(0)("ModelDescription")
        prodStatus = dt.Rows(0)("ProductStatus")

        Return True
    End Function

    ''' <summary>
    ''' For each product row, looks up its ProductID by serial number, model and status. Unknown
    ''' products get new Products and Manufacturing rows. For known products, the input row's
    ''' Options and ProductStatus are overwritten with the database values. recordsSaved counts new
    ''' products only.
    ''' </summary>
    Private Function SyncProduct(ByVal table As DataTable, ByRef ts As Transaction, Optional ByRef recordsSaved As Integer = 0) As Boolean

        For Each r As DataRow In table.Rows
            Dim productID As Long

            ' Rows missing any of these three values are skipped without an error.
            If r.IsNull("SerialNumber") Or _
                r.IsNull("ModelID") Or _
                r.IsNull("ProductStatus") Then
                Continue For
            End If

            Dim prodStatus As Adapter.ProductStatus = r("ProductStatus")
            Dim prodStatFilter As Adapter.ProductStatus
            ' Production and Uninitialized are combined into one flag value, so the lookup treats
            ' them as a single status group. Every other status is passed as it stands.
            If prodStatus = Adapter.ProductStatus.Production Or prodStatus = Adapter.ProductStatus.Uninitialized Then
                prodStatFilter = ProductStatus.Uninitialized Or ProductStatus.Production
            Else
                prodStatFilter = prodStatus
            End If

            If Not GetProductID(productID, r("SerialNumber"), Long.Parse(r("ModelID")), prodStatFilter) Then
                Return False
            End If

            ' A negative ID means failure and 0 means not found. Any positive ID leads to the
            ' update branch below.
            If productID < 0 Then
                Return False
            End If
            If productID = 0 Then
                ' Add the product
                Dim destProducts As DataTable = New DataTable
                If Not GetProductsTableSchema(destProducts, False) Then
                    Return False
                End If


                ' ImportRow copies only the columns whose names exist in destProducts.
                destProducts.ImportRow(r)

                Dim savedCount As Integer = ts.InsertRecordToTable(destProducts, "Products")

                If savedCount = 0 Then
                    Return False
                End If

                ' Get the ProductID
                If Not GetProductID(productID, r("SerialNumber"), Long.Parse(r("ModelID")), prodStatus) Then
                    Return False
                End If


                ' The lookup after the insert uses the exact status, not the combined filter. If
                ' it finds nothing, False is returned and the inserted Products row remains.
                If productID = 0 Then
                    Return False
                End If

                ' Add Manufacturing information
                Dim mt As DataTable = New DataTable
                ' The Manufacturing row is built from the same source row, and its ProductID is
                ' replaced with the ID just found.
                If Not GetTableColumnSchema(mt, "Manufacturing") Then
                    Return False
                End If
                mt.ImportRow(r)
                mt.Rows(0)("ProductID") = productID
                savedCount = ts.InsertRecordToTable(mt, "Manufacturing")

                If savedCount = 0 Then
                    Return False
                End If

                ' One count per product, although two rows were inserted for it.
                recordsSaved += 1
            Else
                ' Product already exists in the database
                Dim options As String = ""
                Dim prodStat As ProductStatus

                ' If this lookup fails, r is left unchanged and the loop continues.
                If GetOptionsFromProdId(options, prodStat, productID) Then
                    r("Options") = options
                    r("ProductStatus") = prodStat
                End If
            End If
        Next

        Return True
    End Function

#End Region

#Region "MoreTesting Database Flag"
    ''' <summary>
    ''' Sets MoreTesting to true for one measurement, with the same backup-mode and connection-state
    ''' handling as the setters above. Any nonzero update count is success. Exceptions other than
    ''' the two Transaction types propagate to the caller.
    ''' </summary>
    Public Function SetTestForMoreTesting(ByVal measurementID As Long) As Boolean

        If measurementID = 0 Then
            Return False
        End If

        If BackupMode Then
            SendError("Cannot set test for 'More' testing in backup mode")
            Return False
        End If

        Dim dbConnected As Boolean = True

        Try
            If trans.UpdateRecordInTable("Measurements", "MoreTesting=" & DBBool(True, Nothing), "MeasurementID=" & measurementID) = 0 Then
                SendError("MoreTesting field not set for MeasurementID " & CStr(measurementID))
                Return False
            End If
        Catch ex1 As Transaction.OpenDBFailedException
            dbConnected = False
        Catch ex2 As Transaction.TransactionException
            SendError(ex2.TransactionString & vbCrLf & ex2.ToString())
            Return False
        End Try

        If dbConnected Then
            If BackupMode Then
                ' We are already in backup mode
                ' Notify the application that we reconnected to the provider
                RaiseEvent DatabaseReconnected()
            End If
        Else
            ' Failed to connect
            If Not BackupMode Then
                ' We were not in backup mode
                ' Notify the application that we lost a connection to the provider
                RaiseEvent DatabaseDisconnected()
            End If
            If backupTrans IsNot Nothing Then
                ' We have a provider to back up to
                BackupMode = True
            End If
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Sets the flag to either value, with no backup-mode check and no connection-state events. A
    ''' failed open reaches the final Catch and returns False without a message.
    ''' </summary>
    Public Function SetMoreTestingFlag(ByVal measurementID As Long, ByVal flag As Boolean) As Boolean
        If measurementID = 0 Then
            Return False
        End If

        Try
            If trans.UpdateRecordInTable("Measurements", "MoreTesting=" & DBBool(flag, Nothing), "MeasurementID=" & measurementID) = 0 Then
                SendError("MoreTesting field not set for MeasurementID " & CStr(measurementID))
                Return False
            End If
        Catch ex2 As Transaction.TransactionException
            SendError(ex2.TransactionString & vbCrLf & ex2.ToString())
            Return False
        Catch ex3 As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns True and sets moreTesting only when exactly one row matches. Otherwise moreTesting
    ''' is left as the caller passed it.
    ''' </summary>
    Public Function GetMoreTestingFlag(ByVal measurementID As Long, ByRef moreTesting As Boolean) As Boolean
        Dim query As String
        Dim dt As New DataTable
        query = "SELECT moreTesting FROM Measurements WHERE measurementID=" & CStr(measurementID)
        If Not QueryDB(dt, query, True, CommandBehavior.Default) Then
            Return False
        End If

        If dt.Rows.Count() = 1 Then
            moreTesting = CBool(dt.Rows(0)(0))
            Return True
        End If

        Return False
    End Function

#End Region

#Region "TestSetupJoin table clean up"

    ''' <summary>
    ''' Deletes every TestSetupJoin row for the given TestID through DDLCommand. The affected row
    ''' count is not checked, so a TestID with no rows still returns True.
    ''' </summary>
    Protected Function DeleteTestIDFromTestSetupJoin(ByVal testID As Long) As Boolean

        If BackupMode Then
            SendError("Cannot delete TestID from 'TestSetupJoin' in backup mode")
            Return False
        End If

        Dim query As String
        Dim dbConnected As Boolean = True
        query = "DELETE FROM TestSetupJoin WHERE TestID=" & CStr(testID)

        Try
            trans.DDLCommand(query)
        Catch ex1 As Transaction.OpenDBFailedException
            dbConnected = False
        Catch ex2 As Transaction.TransactionException
            SendError(ex2.TransactionString & vbCrLf & ex2.ToString())
            Return False
        End Try

        If dbConnected Then
            If BackupMode Then
                ' We are already in backup mode
                ' Notify the application that we reconnected to the provider
                RaiseEvent DatabaseReconnected()
            End If
        Else
            ' Failed to connect
            If Not BackupMode Then
                ' We were not in backup mode
                ' Notify the application that we lost a connection to the provider
                RaiseEvent DatabaseDisconnected()
            End If
            If backupTrans IsNot Nothing Then
                ' We have a provider to back up to
                BackupMode = True
            End If
            Return False
        End If

        Return True
    End Function

#End Region

#Region " TestAttributes table clean up "

    ''' <summary>
    ''' Deletes one TestAttributes row. With tblCleanup set, it also deletes the linked
    ''' ExtReportDetail row when this attribute is the only one using that report.
    ''' </summary>
    Public Function DeleteTaIDFromTestAttributes(ByVal Taid As String, Optional ByVal tblCleanup As Boolean = False) As Boolean

        If BackupMode Then
            SendError("Cannot delete Taid from 'TestAttributes' in backup mode")
            Return False
        End If

        Dim taidNumber As Long
        ' Taid arrives as text but goes into SQL, so it is parsed as an invariant integer and
        ' rewritten in plain form. For example, " 42" becomes "42" and "+7" becomes "7". Anything
        ' else returns False.
        If Not Long.TryParse(Taid, NumberStyles.Integer, CultureInfo.InvariantCulture, taidNumber) Then
            SendError("Invalid Taid: " & Taid)
            Return False
        End If
        Taid = CStr(taidNumber)

        Dim query As String
        Dim dbConnected As Boolean = True

        Try

            If tblCleanup = True Then

                Dim extReportFlg As Boolean = False

                Dim dt As New DataTable
                ' The subquery finds the ExtReportID this Taid points to. The outer query lists
                ' every ExtReportID attribute that uses that same report. QueryDB's result is
                ' ignored, so a failed query yields zero rows and only the attribute is deleted.
                query = "select * from TestAttributes inner join ExtReportDetail on TestAttributes.TestValue=ExtReportDetail.ExtReportID where testkey='ExtReportID' and TestValue = (select ExtReportID from TestAttributes inner join ExtReportDetail on TestAttributes.TestValue=ExtReportDetail.ExtReportID where testkey='ExtReportID' and Taid=" & Taid & ")"

                dt = New DataTable
                QueryDB(dt, query, True, CommandBehavior.Default)

                If dt.Rows.Count() = 1 Then
                    extReportFlg = True
                End If

                ' Exactly one row means no other attribute shares the report, so the report detail
                ' can be deleted as well.
                If extReportFlg = True Then

                    ' Delete the ExtReportID and TaID from the database
                    Dim commands As New List(Of String)
                    ' Both deletes go to RunInTransaction, and its result is returned directly,
                    ' bypassing the connection-state block below.
                    commands.Add("DELETE FROM ExtReportDetail WHERE ExtReportID=" & dt.Rows(0)("ExtReportID"))
                    commands.Add("DELETE FROM TestAttributes WHERE Taid=" & Taid)

                    Return trans.RunInTransaction(commands, "")
                Else
                    query = "DELETE FROM TestAttributes WHERE Taid=" & Taid
                    trans.DDLCommand(query)
                End If


            Else

                ' Without cleanup, only the attribute row is deleted. DDLCommand's result is not
                ' checked, so an unknown Taid still returns True.
                query = "DELETE FROM TestAttributes WHERE Taid=" & Taid
                trans.DDLCommand(query)

            End If

        Catch ex1 As Transaction.OpenDBFailedException
            dbConnected = False
        Catch ex2 As Transaction.TransactionException
            SendError(ex2.TransactionString & vbCrLf & ex2.ToString())
            Return False
        End Try

        If dbConnected Then
            If BackupMode Then
                ' We are already in backup mode
                ' Notify the application that we reconnected to the provider
                RaiseEvent DatabaseReconnected()
            End If
        Else
            ' Failed to connect
            If Not BackupMode Then
                ' We were not in backup mode
                ' Notify the application that we lost a connection to the provider
                RaiseEvent DatabaseDisconnected()
            End If
            If backupTrans IsNot Nothing Then
                ' We have a provider to back up to
                BackupMode = True
            End If
            Return False
        End If

        Return True
    End Function

#End Region


End Class
