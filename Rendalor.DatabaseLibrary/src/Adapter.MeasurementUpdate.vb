' Updates one measurement row in the Measurements table, writing only the columns whose original
' and current values differ, then refreshes the linked product's firmware version and rebuilds the
' measurement's asset links. Asset links are rebuilt by looking up the listed asset numbers in a
' separate station asset database, inserting into the main Assets table any asset it lacks, and
' saving join rows. Inserts go through SaveDataToTable or AddProducts, which write through the
' main transaction only when transactionCount is zero and otherwise fall back to the backup
' transaction. These paths raise DatabaseDisconnected or DatabaseReconnected and set BackupMode.
' Helpers escape quotes, pick the date delimiter for the database type and map certificate names
' to ids.
Partial Public Class Adapter

#Region "Fields"

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' A table that has columns but no rows returns True with nothing written; a null table, a
    ''' table with zero columns or one with more than one row returns False after SendError.
    ''' </summary>
    Public Function UpdateMeasurement(ByVal measurement As DataTable) As Boolean
        If measurement Is Nothing Then
            SendError("Null parameter: Provide a valid table with 'Measurements' table schema")
            Return False
        End If
        If measurement.Columns.Count > 0 Then
            If measurement.Rows.Count = 0 Then Return True
        Else
            SendError("Columns cannot be zero")
            Return False
        End If
        If measurement.Rows.Count > 1 Then
            SendError("Multiple measurements cannot be updated")
            Return False
        End If
        ' Columns in relatedCols are never written directly; a change to any of them sets this
        ' flag, and the session is then worked out again so that SessionID can be updated instead.
        Dim skipMeasAssetJoin As Boolean
        Dim relatedTables As IList(Of String) = New String() {"StationList", "TesterList", "LibraryDetail", "ProgramDetail", "FirmwareDetail"}
        Dim relatedCols As IList(Of String) = New String() {"Station", "Tester", "LibraryVersion", "AMSVersion", "FirmwareVersion"}
        skipMeasAssetJoin = False
        Dim success As Boolean = True
        Try
            'currently only one measurement can be updated for users
            If TypeOf measurement.Rows(0)("MeasurementID") Is DBNull OrElse measurement.Rows(0)("MeasurementID") = 0 Then
                SendError("MeasurementID to update not provided")
                Return False
            End If
            Dim sQuery As String = ""
            Dim where As String = CStr("MeasurementID=" & measurement.Rows(0)("MeasurementID"))

            Dim params As New List(Of System.Data.Common.DbParameter)
            Dim dataCounter As Integer = 0

            For Each col As DataColumn In measurement.Columns
                If col.ColumnName = "MeasurementID" Then Continue For 'not required to update
                ' This branch runs when either version is DBNull. The inner test then keeps only
                ' the case where exactly one of them is DBNull, so a column that is null both
                ' before and after is skipped.
                If TypeOf (measurement.Rows(0)(col.ColumnName, DataRowVersion.Original)) Is DBNull Or TypeOf (measurement.Rows(0)(col.ColumnName, DataRowVersion.Current)) Is DBNull Then
                    If TypeOf (measurement.Rows(0)(col.ColumnName, DataRowVersion.Current)) Is DBNull = False Or TypeOf (measurement.Rows(0)(col.ColumnName, DataRowVersion.Original)) Is DBNull = False Then
                        If relatedCols.Contains(col.ColumnName) Then
                            skipMeasAssetJoin = True
                        ElseIf TypeOf measurement.Rows(0)(col.ColumnName) Is Array AndAlso Not IsDBNull(measurement.Rows(0)(col.ColumnName)) Then 'array value
                            Dim paramName = "@data" & dataCounter.ToString
                            sQuery &= col.ColumnName & "=" & paramName & ","
                            Dim param = Trans.CreateDBParameter(paramName, measurement.Rows(0)(col.ColumnName))
                            dataCounter += 1
                            params.Add(param)
                        Else 'single value
                            ' If the current value became null, the column is written as
                            ' "Col=NULL,". Otherwise the value is quoted with any single quotes
                            ' doubled, so it's becomes 'it''s'.
                            If IsDBNull(measurement.Rows(0)(col.ColumnName)) Then sQuery &= col.ColumnName & "=NULL," Else sQuery &= col.ColumnName & "='" & EscapeSqlText(measurement.Rows(0)(col.ColumnName)) & "',"
                        End If
                    End If
                Else
                    ' When both values are non-null, Object.Equals decides whether the column
                    ' changed. Every changed scalar, numbers included, is written as a quoted
                    ' literal.
                    If Not Object.Equals(measurement.Rows(0)(col.ColumnName, DataRowVersion.Original), measurement.Rows(0)(col.ColumnName, DataRowVersion.Current)) Then
                        If relatedCols.Contains(col.ColumnName) Then
                            skipMeasAssetJoin = True
                        ElseIf TypeOf measurement.Rows(0)(col.ColumnName) Is Array AndAlso Not IsDBNull(measurement.Rows(0)(col.ColumnName)) Then 'array value
                            Dim paramName = "@data" & dataCounter.ToString
                            sQuery &= col.ColumnName & "=" & paramName & ","
                            Dim param = trans.CreateDBParameter(paramName, measurement.Rows(0)(col.ColumnName))
                            dataCounter += 1
                            params.Add(param)
                        Else 'single value
                            sQuery &= col.ColumnName & "='" & EscapeSqlText(measurement.Rows(0)(col.ColumnName)) & "',"
                        End If
                    End If
                End If
            Next
            ' The session is resolved through a chain. The row is copied into a measurement-schema
            ' table, each related table fills measurementDetailRow from that copy, and then
            ' SessionDetail fills sessionDetailRow from measurementDetailRow. Any False result
            ' aborts the update before anything is written.
            If skipMeasAssetJoin = True Then
                'get session detail table copy to fill session info
                Dim sessionDetailTable As New DataTable
                If GetMeasurementsTableSchema(sessionDetailTable, False) = False Then Return False
                Dim sessionDetailRow = sessionDetailTable.NewRow

                Dim measurementTable As New DataTable
                If GetMeasurementsTableSchema(measurementTable, True) = False Then Return False
                ' ImportRow copies the row into the table's schema. AcceptChanges then marks the
                ' copy Unchanged, so it carries only current values.
                measurementTable.ImportRow(measurement.Rows(0))
                measurementTable.AcceptChanges()

                'get measurement detail table copy to fill library, firmware version, program info
                Dim measurementDetailTable As New DataTable
                If GetTableColumnSchema(measurementDetailTable, "SessionDetail") = False Then Return False
                Dim measurementDetailRow = measurementDetailTable.NewRow

                For Each table In relatedTables
                    If SyncSubTable(measurementDetailRow, measurementTable.Rows(0), table, trans) = False Then Return False
                Next
                If SyncSubTable(sessionDetailRow, measurementDetailRow, "SessionDetail", trans) = False Then Return False
                ' CLng throws if SessionID is still DBNull, and the generic catch then returns
                ' False.
                sQuery &= "SessionID='" & CLng(sessionDetailRow("SessionID")) & "',"
            End If
            ' If nothing changed, the Measurements and Products updates are skipped, but execution
            ' still reaches the asset-link rebuild below.
            If String.IsNullOrEmpty(sQuery) = False Then
                ' This removes the trailing comma left by the last "Col=value," piece.
                sQuery = sQuery.Remove(sQuery.Length - 1)
                ' Booleans were quoted by the literal path, so under Access "Col='True'" becomes
                ' "Col=True".
                If trans.Type = Transaction.TransactionType.MSAccess Then
                    'to ensure the correct value is updated
                    sQuery = sQuery.Replace("='True'", "=True")
                    sQuery = sQuery.Replace("='False'", "=False")
                End If
                ' The parameterised path reports success as a Boolean. The plain path must report
                ' exactly one affected row.
                If params.Count > 0 Then
                    ' handle blob data
                    If trans.UpdateRecordInTableWithParam("Measurements", sQuery, where, params) = False Then
                        Return False
                    End If
                Else
                    If trans.UpdateRecordInTable("Measurements", sQuery, where) <> 1 Then Return False
                End If

#Region "Update product information"
                ' The product key is read from ProductID when the table has that column, and
                ' otherwise from a column literally named "Measurements.ProductID". The row must
                ' also carry FirmwareVersion, or the lookup throws into the generic catch. The
                ' Products update must affect exactly one row.
                Dim ID = "Measurements.ProductID"
                If measurement.Columns.Contains("ProductID") Then ID = "ProductID"
                sQuery = "FWVersion='" & EscapeSqlText(measurement.Rows(0)("FirmwareVersion")) & "'"
                where = "ProductID=" & measurement.Rows(0)(ID)
                If trans.UpdateRecordInTable("Products", sQuery, where) <> 1 Then Return False
#End Region

            End If
        Catch ex As Transaction.OpenDBFailedException
            success = False
        Catch ex As Transaction.TransactionException
            SendError(ex.TransactionString & ControlChars.NewLine & ex.ToString)
            Return False
        Catch ex As Exception
            SendError(ex.ToString)
            Return False
        End Try
        If success Then
            If BackupMode Then
                RaiseEvent DatabaseReconnected()
            End If
        Else
            If Not BackupMode Then
                RaiseEvent DatabaseDisconnected()
            End If
            If backupTrans IsNot Nothing Then BackupMode = True
            Return False
        End If

        'order of insertion should be maintained to maintain referencial integrity

        'currently only one measurement can be updated for users
        Dim AssetUsedTable As New DataTable
        ' If the join table's schema cannot be read, the update counts as done with no asset work.
        If GetTableColumnSchema(AssetUsedTable, "MeasurementAssetJoin") = False Then Return True

        ' All existing links for this measurement are deleted first, so the add below writes a
        ' full new set.
        trans.DDLCommand("DELETE from MeasurementAssetJoin WHERE MeasurementID=" & measurement.Rows(0)("MeasurementID"))
        Return AddMeasurementAssetInfo(measurement)
    End Function

    Private Function AddMeasurementAssetInfo(ByVal measurement As DataTable) As Boolean
        ' AssetUsed holds comma-separated asset numbers; a null or blank value means no links and
        ' returns True.
        If IsDBNull(measurement.Rows(0)("AssetUsed")) OrElse measurement.Rows(0)("AssetUsed").trim.Equals(String.Empty) Then
            'no assets.
            Return True
        End If
        'add asset information
        Dim measAssetJoin As New DataTable
        If GetTableColumnSchema(measAssetJoin, "MeasurementAssetJoin") = False Then Return True
        Dim assets As New DataTable
        If GetTableColumnSchema(assets, "Assets") = False Then Return True

        Dim measurementAsset As New DataTable

        ' Asset details come from the station asset database at stationAssetsMDBPath, not from the
        ' main transaction.
        Dim stationAssetsTrans As New Transaction(stationAssetsMDBPath)
        Dim assetNumbers() As String = measurement.Rows(0)("AssetUsed").Split(",")
        For ctr = 0 To assetNumbers.Length - 1
            ' Each number is trimmed, any embedded double quotes are doubled, and the result is
            ' wrapped in double quotes. For example, " A1, B2" becomes "A1", "B2" inside the IN
            ' list.
            assetNumbers(ctr) = """" & assetNumbers(ctr).Trim().Replace("""", """""") & """"
        Next
        stationAssetsTrans.QueryRecordFromTable(measurementAsset, "Select * from Assets where AssetNumber in (" & String.Join(", ", assetNumbers) & ")", CommandBehavior.Default)
        ' InsertAssetID holds the main database's AssetID for each asset, or DBNull when the asset
        ' must be inserted first; the later lookup as "insertAssetID" works because DataTable
        ' column names match without regard to case.
        measurementAsset.Columns.Add(New DataColumn("InsertAssetID", GetType(String)))

        Dim assetTable As DataTable
        For Each assetRow As DataRow In measurementAsset.Rows
            assetTable = New DataTable
            ' A failed remote lookup aborts the whole add. An empty result means no identical
            ' asset exists yet.
            If FindAssetInfoFromRemote(assetRow, assetTable) = False Then
                Return False
            End If
            If assetTable.Rows.Count = 0 Then
                'add equipment to asset
                Dim assetInfoRow As DataRow = assets.NewRow

                assetInfoRow("AssetNumber") = assetRow("AssetNumber")
                assetInfoRow("AssetModel") = assetRow("ModelNumber")
                assetInfoRow("AssetManufacturer") = assetRow("Manufacturer")
                assetInfoRow("AssetDescription") = assetRow("Description")
                assetInfoRow("AssetSerialNumber") = assetRow("SerialNumber")
                assetInfoRow("AssetCalRequired") = assetRow("IsCalRequired")
                assetInfoRow("AssetCalDueDate") = assetRow("CalDueDate")

                Dim certType As Integer
                ' CertificateType is copied only when the Assets schema has the column and the
                ' name maps to a known id.
                If assets.Columns.Contains("CertificateType") AndAlso
                    GetCertificateTypeFromName(assetRow("CertificateType"), certType) Then
                    assetInfoRow("CertificateType") = certType
                End If

                assets.Rows.Add(assetInfoRow)
                assetRow("insertAssetID") = DBNull.Value
            Else
                assetRow("insertAssetID") = assetTable.Rows(0)("AssetID")
            End If
        Next

        ' All new assets are saved in one batch before join rows are built, so that their
        ' generated AssetIDs can be found in the second pass.
        If assets.Rows.Count > 0 AndAlso SaveDataToTable(assets, "Assets") = False Then
            Return False
        End If

        Dim assetJoinRow As DataRow
        Dim assetID As DataTable
        ' Second pass: assets that were just inserted are looked up again to get their AssetID,
        ' and a miss returns False. Other assets use the id stored in the first pass.
        For Each asset As DataRow In measurementAsset.Rows
            assetJoinRow = measAssetJoin.NewRow
            assetJoinRow("MeasurementID") = measurement.Rows(0)("MeasurementID")
            If IsDBNull(asset("insertAssetID")) Then
                assetID = New DataTable
                If FindAssetInfoFromRemote(asset, assetID) = False Then Return False
                If assetID.Rows.Count = 0 Then
                    Return False
                End If
                assetJoinRow("AssetID") = assetID.Rows(0)("AssetID")
            Else
                assetJoinRow("AssetID") = asset("insertAssetID")
            End If
            measAssetJoin.Rows.Add(assetJoinRow)
        Next
        ' An empty join table counts as success without calling SaveDataToTable.
        Return measAssetJoin.Rows.Count = 0 OrElse SaveDataToTable(measAssetJoin, "MeasurementAssetJoin")

    End Function

    ''' <summary>
    ''' Builds an exact-match query on number, serial, model, manufacturer, description and the
    ''' calibration flag, and fills asset through QueryDB. The due date is compared only when
    ''' calibration is required, using the delimiter for the database type.
    ''' </summary>
    Public Function FindAssetInfoFromRemote(row As DataRow, ByRef asset As DataTable) As Boolean
        Dim query As String = "SELECT * FROM Assets WHERE AssetNumber = '" & EscapeSqlText(row("AssetNumber")) & "' and AssetSerialNumber = '" & EscapeSqlText(row("SerialNumber")) & "'"
        query &= GetSQLToMatchStrField("AssetModel", row("ModelNumber"))
        query &= GetSQLToMatchStrField("AssetManufacturer", row("Manufacturer"))
        query &= GetSQLToMatchStrField("AssetDescription", row("Description"))
        ' CBool throws if IsCalRequired is DBNull, so the source row must supply it.
        query &= " and AssetCalRequired = " & DBBool(CBool(row("IsCalRequired")), Nothing)
        If CBool(row("IsCalRequired")) Then
            query &= " and AssetCalDueDate = " & DBDateDelimiter() & trans.ConvertDateToStringNonRegional(CDate(row("CalDueDate"))) & DBDateDelimiter()
        End If
        Dim assetInfo As New DataTable
        Dim certType As Integer
        ' The certificate filter is added only when the Assets schema has that column and the
        ' source name maps to an id; otherwise assets match regardless of certificate.
        If GetTableColumnSchema(assetInfo, "Assets") AndAlso
            assetInfo.Columns.Contains("CertificateType") AndAlso
            GetCertificateTypeFromName(row("CertificateType"), certType) Then
            query &= " and CertificateType =" & certType.ToString
        End If
        Return QueryDB(asset, query, True, CommandBehavior.Default)
    End Function
#End Region

#Region "Private methods"

    ''' <summary>
    ''' Searches the CertificateName entries in order and returns the first key whose name Equals
    ''' the value. On DBNull or no match it returns False and leaves certType unchanged.
    ''' </summary>
    Private Function GetCertificateTypeFromName(value As Object, ByRef certType As Integer) As Boolean
        If IsDBNull(value) Then Return False
        For Each id In CertificateName.Keys
            If CertificateName(id).Equals(value) Then
                certType = id
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Blank or null values match either NULL or an empty string. An empty description gives " and
    ''' (AssetDescription is null or AssetDescription = '') ", and A'B gives " and AssetModel=
    ''' 'A''B'".
    ''' </summary>
    Private Function GetSQLToMatchStrField(columnName As String, value As Object) As String
        Dim andText As String = " and "
        If IsDBNull(value) OrElse value.ToString().Trim = String.Empty Then
            andText &= " (" & columnName & " is null or " & columnName & " = '') "
        Else
            andText &= columnName & "= '" & value.ToString.Replace("'", "''") & "'"
        End If
        Return andText
    End Function

    ''' <summary>
    ''' Concatenating with "" turns Nothing into an empty string before single quotes are doubled.
    ''' </summary>
    Private Shared Function EscapeSqlText(value As Object) As String
        Dim text As String = "" & value
        Return text.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Uses ts when it is given and trans otherwise. Access dates are wrapped in #, SQL dates in
    ''' single quotes, and any other type throws ArgumentException.
    ''' </summary>
    Private Function DBDateDelimiter(Optional ByVal ts As Transaction = Nothing) As String
        Dim transType As Transaction.TransactionType = trans.Type
        If ts Is Nothing Then
            transType = trans.Type
        Else
            transType = ts.Type
        End If
        If (transType = Transaction.TransactionType.MSAccess) Then
            Return "#"
        ElseIf (transType = Transaction.TransactionType.SQL) Then
            Return "'"
        Else
            Throw New ArgumentException("Invalid transaction type '" & transType.ToString & "' specified", "trans")
        End If
    End Function

    ''' <summary>
    ''' When transactionCount is nonzero, the main database is skipped and the table goes straight
    ''' to the backup. A failed open also falls back to the backup, while any other exception
    ''' returns False without trying it. A successful backup write sets BackupMode.
    ''' </summary>
    Private Function SaveDataToTable(ByVal table As DataTable, ByVal tblName As String) As Boolean
        Dim success As Boolean = True

        SendUpdate("Saving data to '" & tblName & "' table...")
        If transactionCount = 0 Then
            Try
                If SyncTable(table, tblName, Trans) = False Then Return False
            Catch ex As Transaction.OpenDBFailedException
                success = False
            Catch ex As Transaction.TransactionException
                SendError(ex.TransactionString & ControlChars.NewLine & ex.ToString)
                Return False
            Catch ex As Exception
                SendError(ex.ToString)
                Return False
            End Try
        Else
            success = False
        End If
        If success Then
            If BackupMode Then
                RaiseEvent DatabaseReconnected()
            End If
        Else
            If Not BackupMode Then
                RaiseEvent DatabaseDisconnected()
            End If
            'insert table into backup 
            If backupTrans Is Nothing Then
                SendError("Backup not available to save " & tblName)
                Return False
            End If
            Try
                If SyncTable(table, tblName, backupTrans) = False Then Return False
            Catch ex As Transaction.TransactionException
                SendError(ex.TransactionString & ControlChars.NewLine & ex.ToString)
                Return False
            Catch ex As Exception
                SendError(ex.ToString)
                Return False
            End Try
            BackupMode = True
        End If
        SendUpdate("Saved " & tblName)
        Return True
    End Function

    ''' <summary>
    ''' InsertRecordToTable returns the number of inserted records; zero counts as failure.
    ''' </summary>
    Private Function SyncTable(ByVal table As DataTable, ByVal tblName As String, ByRef ts As Transaction) As Boolean
        Dim recordNo As Integer
        recordNo = ts.InsertRecordToTable(table, tblName)
        If recordNo = 0 Then
            SendError("'" & recordNo & "' record(s) not saved in " & tblName)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds an IN list from the non-null MeasurementIDs, so IDs 5, null and 9 give "in (5, 9 )".
    ''' With no rows, or only null IDs, it returns True and leaves assetInfo untouched.
    ''' </summary>
    Public Function GetAssetsForMeasurements(measurement As DataTable, ByRef assetInfo As DataTable) As Boolean
        Dim query As String = "select MeasurementID, Assets.* from MeasurementAssetJoin inner join assets " & _
            " on MeasurementAssetJoin.AssetID=assets.assetid where MeasurementID in ("
        If measurement.Rows.Count = 0 Then Return True
        Dim first As Boolean = True
        For Each row As DataRow In measurement.Rows
            If IsDBNull(row("MeasurementID")) = False Then
                If first = False Then query &= ", "
                query &= row("MeasurementID")
                first = False
            End If
        Next
        If first Then Return True
        query &= " )"
        Return QueryDB(assetInfo, query, True, CommandBehavior.Default)
    End Function

    ''' <summary>
    ''' Uses the same main-or-backup fallback as SaveDataToTable, but through SyncProduct. The
    ''' closing message uses i after SyncProduct runs; with 5 rows and i of 3 it reads "Saved 3
    ''' record(s) [2 not saved]".
    ''' </summary>
    Public Function AddProducts(ByVal product As DataTable) As Boolean
        If product Is Nothing Then
            SendError("Null parameter: Provide a valid table with the 'Products' table schema")
            Return False
        End If
        If product.Columns.Count > 0 Then
            If product.Rows.Count = 0 Then Return True
        Else
            SendError("Columns cannot be zero")
            Return False
        End If
        Dim success As Boolean = True

        Dim i As Integer
        SendUpdate("Saving data to 'Products' table...")
        If transactionCount = 0 Then
            Try
                If SyncProduct(product, Trans, i) = False Then Return False
            Catch ex As Transaction.OpenDBFailedException
                success = False
            Catch ex As Transaction.TransactionException
                SendError(ex.TransactionString & ControlChars.NewLine & ex.ToString)
                Return False
            Catch ex As Exception
                SendError(ex.ToString)
                Return False
            End Try
        Else
            success = False
        End If
        If success Then
            If BackupMode Then
                RaiseEvent DatabaseReconnected()
            End If
        Else
            If (BackupMode = False) Then
                RaiseEvent DatabaseDisconnected()
            End If
            'insert table into backup 
            If backupTrans Is Nothing Then
                SendError("Backup not available to save product results")
                Return False
            End If
            Try
                If SyncProduct(product, backupTrans, i) = False Then Return False
            Catch ex As Transaction.TransactionException
                SendError(ex.TransactionString & ControlChars.NewLine & ex.ToString)
                Return False
            Catch ex As Exception
                SendError(ex.ToString)
                Return False
            End Try
            BackupMode = True
        End If
        SendUpdate("Saved " & i & " record(s) [" & (product.Rows.Count - i) & " not saved]")
        Return True
    End Function

#End Region

End Class
